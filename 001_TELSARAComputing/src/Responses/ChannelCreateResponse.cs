#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Result of creating a channel: the outcome text and the channel as the service stored it.
    /// </summary>
    public class ChannelCreateResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     Information about the created channel (Required).
        /// </summary>
        [JsonProperty("channel")]
        public Channel Channel { get; set; }
    }
}
