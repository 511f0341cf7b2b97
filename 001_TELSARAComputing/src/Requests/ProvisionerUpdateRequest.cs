/*
 * PUT request that updates a provisioner. The id goes in the path, and the consumer key, consumer
 * secret, metadata and context go in form parameters. Metadata and Context are optional objects
 * that are serialized to JSON only when the form is built. Validate covers the three constructor
 * values only, and errors go to ProvisionerUpdateWebExceptionHandler.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using TELSARA.Computing.WebExceptionHandlers;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Globalization;

namespace TELSARA.Computing.Requests
{
    public class ProvisionerUpdateRequest: HydrogenProvisioningRequest<GeneralResponse>
    {
        #region Properties

        public string ProvisionerId { get; set; }

        public string ConsumerKey { get; set; }

        public string ConsumerSecret { get; set; }

        /// <summary>
        /// Untyped and optional; it is set after construction.
        /// </summary>
        public object Metadata { get; set; }

        public object Context { get; set; }

        #endregion

        #region Constructor
        public ProvisionerUpdateRequest(string provisionerId, string consumerKey, string consumerSecret)
        {
            ProvisionerId = provisionerId;
            ConsumerKey = consumerKey;
            ConsumerSecret = consumerSecret;
        }
        #endregion

        #region IHydrogenRequest
        public override string GetUrl()
        {
            return string.Format(CultureInfo.InvariantCulture, "/provisioner/v2/{0}", ProvisionerId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.PUT;
        }
        
        public override IDictionary<string, string> GetFormParameters()
        {
            // Starts from the provisioning base's empty dictionary, so the form carries exactly
            // the four keys below, while the URL parameters stay empty.
            ParameterDictionary p = _CreateDefaultUrlPamaters();

            p.Add("provisioner-consumer-key", ConsumerKey);
            p.Add("provisioner-consumer-secret", ConsumerSecret);
            // Metadata and Context are sent as JSON strings. When either is null, its key is still
            // added with a null value.
            p.Add("provisioner-metadata", Metadata != null? JsonConvert.SerializeObject(Metadata): null);
            p.Add("provisioner-context", Context != null? JsonConvert.SerializeObject(Context): null);

            return p;
        }
        
        public override void Validate()
        {
            RequestValidator.ValidateRequired("ProvisionerId", ProvisionerId);
            RequestValidator.ValidateRequired("ConsumerKey", ConsumerKey);
            RequestValidator.ValidateRequired("ConsumerSecret", ConsumerSecret);
        }

        /// <summary>
        /// Update failures go to this handler instead of the default WebExceptionHandler.
        /// </summary>
        public override IWebExceptionHandler GetWebExceptionHandler()
        {
            return new ProvisionerUpdateWebExceptionHandler();
        }
        #endregion
    }
}
