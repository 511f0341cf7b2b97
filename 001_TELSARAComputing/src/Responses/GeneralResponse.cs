/*
 * Minimal response that maps only the JSON "outcome" field to a string.
 */
#region

using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    public class GeneralResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }
    }
}
