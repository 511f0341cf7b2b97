/*
 * Response to closing a job, mapping only the JSON "outcome" field.
 */
#region

using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    public class JobCloseResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }
    }
}
