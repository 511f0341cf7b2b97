#region

using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Result of flushing a channel: how many jobs were removed and from which channel.
    /// </summary>
    public class JobFlushResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     Channel that was flushed.
        /// </summary>
        [JsonProperty("channel")]
        public string ChannelId { get; set; }

        /// <summary>
        ///     Number of jobs removed.
        /// </summary>
        [JsonProperty("jobs")]
        public int Jobs { get; set; }
    }
}
