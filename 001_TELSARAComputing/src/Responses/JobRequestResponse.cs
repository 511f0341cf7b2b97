#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Reply to a job request, giving the new job id with optional owner and metadata.
    /// </summary>
    public class JobRequestResponse : HydrogenResponse, IJobRequest
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     New job identifier.
        /// </summary>
        [JsonProperty("id")]
        public string Id { get; set; }

        /// <summary>
        ///     Job owner (optional).
        /// </summary>
        [JsonProperty("owner")]
        public Owner Owner { get; set; }

        /// <summary>
        ///     New job metadata (optional).
        /// </summary>
        [JsonProperty("metadata")]
        public dynamic Metadata { get; set; }
    }
}
