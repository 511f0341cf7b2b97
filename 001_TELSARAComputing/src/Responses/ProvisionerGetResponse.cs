#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Full provisioner record, including consumer secret, so instances should not be logged as
    /// they are.
    /// </summary>
    public class ProvisionerGetResponse : HydrogenResponse, IProvisioner
    {
        /// <summary>
        ///     Provisioner id (required).
        /// </summary>
        [JsonProperty("id")]
        public string Id { get; set; }

        /// <summary>
        ///     Provisioner consumer key (required).
        /// </summary>
        [JsonProperty("consumer key")]
        public string ConsumerKey { get; set; }

        /// <summary>
        ///     Provisioner consumer secret (required).
        /// </summary>
        [JsonProperty("consumer secret")]
        public string ConsumerSecret { get; set; }

        /// <summary>
        ///     State of the provisioner (required).
        /// </summary>
        [JsonProperty("state")]
        public string State { get; set; }

        /// <summary>
        ///     Provisioner metadata (optional).
        /// </summary>
        [JsonProperty("metadata")]
        public dynamic Metadata { get; set; }

        /// <summary>
        ///     Synchronization context (optional).
        /// </summary>
        [JsonProperty("context")]
        public dynamic Context { get; set; }
    }
}
