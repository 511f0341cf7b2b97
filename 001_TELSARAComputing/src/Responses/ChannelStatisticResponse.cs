#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Queue statistics for one channel. Note that the JSON key for queue size contains a space.
    /// </summary>
    public class ChannelStatisticResponse : HydrogenResponse, IChannelStatistics
    {
        /// <summary>
        ///     Channel to get statistics of.
        /// </summary>
        [JsonProperty("channel")]
        public string ChannelId { get; set; }

        /// <summary>
        ///     The number of jobs currently in the channel's priority queue.
        /// </summary>
        [JsonProperty("queue size")]
        public int QueueSize { get; set; }

        /// <summary>
        ///     The current watermark for the specified channel.
        /// </summary>
        [JsonProperty("watermark")]
        public int Watermark { get; set; }

        /// <summary>
        ///     The minimum priority supported by the channel
        /// </summary>
        [JsonProperty("minPriority")]
        public int MinPriority { get; set; }

        /// <summary>
        ///     The maximum priority supported by the channel
        /// </summary>
        [JsonProperty("maxPriority")]
        public int MaxPriority { get; set; }
    }
}
