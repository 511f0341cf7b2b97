/*
 * Holds a channel as read from the API's JSON, with its update time stored as integer milliseconds
 * under the key "updated at" and read through UnixDateTimeConverter.
 */
using TELSARA.Computing.Json;
using Newtonsoft.Json;
using System;

namespace TELSARA.Computing.Models
{
    public class Channel
    {
        /// <summary>
        /// Typed as Object, so whatever JSON shape the server sends is kept.
        /// </summary>
        [JsonProperty("metadata")]
        public Object Metadata { get; set; }

        [JsonProperty("watermark")]
        public Int32 Watermark { get; set; }

        [JsonConverter(typeof(UnixDateTimeConverter))]
        [JsonProperty("updated at")]
        public DateTime UpdatedAt { get; set; }

        [JsonProperty("id")]
        public String Id { get; set; }

        [JsonProperty("products")]
        public String[] Products { get; set; }

        [JsonProperty("keywords")]
        public String[] Keywords { get; set; }
    }
}
