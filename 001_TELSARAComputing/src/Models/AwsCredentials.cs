/*
 * JSON model that binds the hyphenated aws-access-key-id and aws-secret-key fields to two string
 * properties through Newtonsoft attributes.
 */
using Newtonsoft.Json;

namespace TELSARA.Computing.Models
{
    public class AwsCredentials
    {
        #region Properties

        [JsonProperty("aws-access-key-id")]
        public string AccessKey
        {
            get;
            set;
        }

        [JsonProperty("aws-secret-key")]
        public string SecretKey
        {
            get;
            set;
        }

        #endregion
    }
}
