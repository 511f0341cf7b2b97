/*
 * JSON model for instance spin-up settings, held by ContextCommon under aws-spinup-config. Each
 * property binds one hyphenated key through a Newtonsoft attribute, and the class has no logic.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace TELSARA.Computing.Models
{
    public class AwsSpinupConfig
    {
        #region Properties

        [JsonProperty("image-id")]
        public string ImageId
        {
            get;
            set;
        }

        [JsonProperty("instance-type")]
        public string InstanceType
        {
            get;
            set;
        }

        [JsonProperty("key-name")]
        public string KeyName
        {
            get;
            set;
        }

        /// <summary>
        /// As a non-nullable int, this stays 0 when the JSON omits min-count, and MaxCount behaves
        /// the same way.
        /// </summary>
        [JsonProperty("min-count")]
        public int MinCount
        {
            get;
            set;
        }

        [JsonProperty("max-count")]
        public int MaxCount
        {
            get;
            set;
        }

        [JsonProperty("placement")]
        public string Placement
        {
            get;
            set;
        }

        /// <summary>
        /// Left null, not an empty list, when the key is missing.
        /// </summary>
        [JsonProperty("security-group-ids")]
        public List<string> SecurityGroupIds
        {
            get;
            set;
        }

        [JsonProperty("user-data")]
        public string UserData
        {
            get;
            set;
        }

        #endregion
    }
}
