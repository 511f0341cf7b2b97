/*
 * Holds a worker as read from JSON: id, owner, keywords, state and update time, with family,
 * statistics and metadata left as free-form objects.
 */
using TELSARA.Computing.Json;
using Newtonsoft.Json;
using System;

namespace TELSARA.Computing.Models
{
    public class Worker
    {
        [JsonProperty("family")]
        public Object Family { get; set; }

        [JsonConverter(typeof(UnixDateTimeConverter))]
        [JsonProperty("updated at")]
        public DateTime UpdatedAt { get; set; }

        /// <summary>
        /// Read by HydrogenClient's StringEnumConverter from the state's string name; the update
        /// time above must be an integer millisecond count.
        /// </summary>
        [JsonProperty("state")]
        public WorkerState State { get; set; }

        [JsonProperty("statistics")]
        public Object Statistics { get; set; }

        [JsonProperty("metadata")]
        public Object Metadata { get; set; }

        [JsonProperty("owner")]
        public Owner Owner { get; set; }

        [JsonProperty("keywords")]
        public String[] Keywords { get; set; }

        [JsonProperty("id")]
        public String Id { get; set; }
    }
}
