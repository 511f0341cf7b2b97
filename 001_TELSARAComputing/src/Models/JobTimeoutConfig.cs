/*
 * JSON model with two integer timeouts, each 0 when its key is missing.
 */
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class JobTimeoutConfig
    {
        #region Properties

        [JsonProperty("jobtimeout")]
        public int JobTimeout
        {
            get;
            set;
        }

        [JsonProperty("enginetimeout")]
        public int EngineTimeout
        {
            get;
            set;
        }

        #endregion
    }
}
