/*
 * JSON model for channel settings. It holds two flags, counts and a nested JobTimeoutConfig, each
 * bound to a key by a Newtonsoft attribute.
 */
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class ChannelParameters
    {
        #region Properties

        [JsonProperty("maintenance")]
        public bool Maintenance
        {
            get;
            set;
        }

        [JsonProperty("charging")]
        public bool Charging
        {
            get;
            set;
        }

        [JsonProperty("jobcount")]
        public int JobCount
        {
            get;
            set;
        }

        [JsonProperty("duration")]
        public int Duration
        {
            get;
            set;
        }

        [JsonProperty("timeoutconfig")]
        public JobTimeoutConfig TimeoutConfig
        {
            get;
            set;
        }

        /// <summary>
        /// The JSON key contains spaces and must match the payload exactly, or this value stays at
        /// 0.
        /// </summary>
        [JsonProperty("job query time range")]
        public int JobQueryTimeRange
        {
            get;
            set;
        }

        #endregion
    }
}
