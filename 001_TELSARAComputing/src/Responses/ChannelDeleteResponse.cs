/*
 * Response to a channel delete, carrying only the "outcome" string read from the JSON.
 */
#region

using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    public class ChannelDeleteResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }
    }
}
