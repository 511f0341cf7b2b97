#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Reply to a job update, giving the outcome and the job's resulting state.
    /// </summary>
    public class JobUpdateResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     State of the updated job.
        /// </summary>
        [JsonProperty("state")]
        public JobState State { get; set; }
    }
}
