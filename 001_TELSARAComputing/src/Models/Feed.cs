/*
 * JSON model for one feed entry: ids, a timestamp kept as a raw string, and untyped content.
 */
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class Feed
    {
        #region Properties

        [JsonProperty("id")]
        public string Id
        {
            get;
            set;
        }

        /// <summary>
        /// This key and feed id contain spaces and must match the payload exactly.
        /// </summary>
        [JsonProperty("provisioner id")]
        public string ProvisionerId
        {
            get;
            set;
        }

        [JsonProperty("feed id")]
        public string FeedId
        {
            get;
            set;
        }

        [JsonProperty("timestamp")]
        public string Timestamp
        {
            get;
            set;
        }

        /// <summary>
        /// Typed as object, so Newtonsoft fills it with whatever token arrives, for example a
        /// JObject when the content is a JSON object.
        /// </summary>
        [JsonProperty("content")]
        public object Content
        {
            get;
            set;
        }

        #endregion
    }
}
