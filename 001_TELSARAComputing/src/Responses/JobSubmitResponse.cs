/*
 * Carries an outcome string and the Job object read from the JSON keys outcome and job.
 */
using System;
using Newtonsoft.Json;
using TELSARA.Computing.Models;

namespace TELSARA.Computing.Responses
{
    public class JobSubmitResponse : HydrogenResponse
    {
        [JsonProperty("outcome")]
        public String Outcome { get; set; }

        [JsonProperty("job")]
        public Job Job { get; set; }
    }
}
