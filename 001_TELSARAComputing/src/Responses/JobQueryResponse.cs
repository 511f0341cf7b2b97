/*
 * Response to a job query. The DataContract attribute makes Json.NET opt-in, and the JsonProperty
 * attribute keeps the "Job" member bound.
 */
#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;
using System.Runtime.Serialization;

#endregion

namespace TELSARA.Computing.Responses
{
    [DataContract]
    public class JobQueryResponse : HydrogenResponse
    {
        /// <summary>
        ///     The requested job
        /// </summary>
        [JsonProperty("Job")]
        public Job Job { get; set; }
    }
}
