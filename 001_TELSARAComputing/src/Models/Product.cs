/*
 * Holds a product as read from JSON: id, keywords, free-form metadata, and an update time read as
 * integer milliseconds through UnixDateTimeConverter.
 */
using TELSARA.Computing.Json;
using Newtonsoft.Json;
using System;

namespace TELSARA.Computing.Models
{
    public class Product
    {
        [JsonProperty("metadata")]
        public Object Metadata { get; set; }

        [JsonConverter(typeof(UnixDateTimeConverter))]
        [JsonProperty("updated at")]
        public DateTime UpdatedAt { get; set; }

        [JsonProperty("id")]
        public String Id { get; set; }

        [JsonProperty("keywords")]
        public String[] Keywords { get; set; }
    }
}
