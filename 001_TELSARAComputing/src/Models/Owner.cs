/*
 * Names who owns a job or worker: user, service, and a login name read from the JSON key login.
 */
using Newtonsoft.Json;
using System;

namespace TELSARA.Computing.Models
{
    public class Owner
    {
        [JsonProperty("user")]
        public String User { get; set; }

        [JsonProperty("login")]
        public String LoginName { get; set; }

        [JsonProperty("service")]
        public String Service { get; set; }
    }
}
