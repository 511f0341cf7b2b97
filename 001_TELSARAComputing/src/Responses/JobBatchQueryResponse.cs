#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;
using System.Runtime.Serialization;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// One page of a job query, with Pages giving the total page count.
    /// </summary>
    [DataContract]
    public class JobBatchQueryResponse : HydrogenResponse
    {
        /// <summary>
        ///     Total number of pages
        /// </summary>
        [JsonProperty("pages")]
        public int Pages { get; set; }

        /// <summary>
        ///     Job list
        /// </summary>
        [JsonProperty("jobs")]
        public Job[] Jobs { get; set; }

    }
}
