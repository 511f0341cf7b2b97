/*
 * Holds a job as read from the API's JSON: owner, state, channel id, retry and timeout counts,
 * three timestamps, and free-form status, annotations and metadata.
 */
using System;
using System.Runtime.Serialization;
using TELSARA.Computing.Json;
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    [DataContract]
    public class Job
    {
        [JsonProperty("status")]
        public Object Status { get; set; }

        [JsonProperty("annotations")]
        public Object Annotations { get; set; }

        [JsonProperty("metadata")]
        public Object Metadata { get; set; }

        [JsonProperty("owner")]
        public Owner Owner { get; set; }

        /// <summary>
        /// All three timestamps use UnixDateTimeConverter, so the JSON must carry integers here;
        /// any other token type makes reading throw.
        /// </summary>
        [JsonConverter(typeof(UnixDateTimeConverter))]
        [JsonProperty("submitted at")]
        public DateTime SubmittedAt { get; set; }

        [JsonConverter(typeof(UnixDateTimeConverter))]
        [JsonProperty("updated at")]
        public DateTime UpdatedAt { get; set; }

        [JsonConverter(typeof(UnixDateTimeConverter))]
        [JsonProperty("expires at")]
        public DateTime ExpiresAt { get; set; }

        [JsonProperty("timeout")]
        public Int32 Timeout { get; set; }

        /// <summary>
        /// Read through the serializer settings in HydrogenClient.Execute, whose
        /// StringEnumConverter accepts the state's string name.
        /// </summary>
        [JsonProperty("state")]
        public JobState State { get; set; }

        [JsonProperty("closed")]
        public Boolean Closed { get; set; }

        [JsonProperty("channel")]
        public String Channel { get; set; }

        [JsonProperty("retries")]
        public Int32 Retries { get; set; }

        [JsonProperty("id")]
        public String Id { get; set; }
    }
}
