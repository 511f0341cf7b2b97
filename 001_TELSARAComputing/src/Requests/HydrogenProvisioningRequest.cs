/*
 * Abstract base for provisioning requests. It mirrors HydrogenRequest with the same XAds headers,
 * empty form and default WebExceptionHandler. Its default URL parameters start empty instead of
 * holding format=json. Subclasses supply the URL, the method and validation, and can override the
 * form or the exception handler.
 */
using TELSARA.Computing.Utils;
using System.Collections.Generic;

namespace TELSARA.Computing.Requests
{
    public abstract class HydrogenProvisioningRequest<T> : IHydrogenRequest<T> where T : HydrogenResponse
    {
        #region Abstract methods

        public abstract string GetUrl();

        public abstract HttpMethod GetHttpMethod();

        public abstract void Validate();
        
        #endregion

        #region Properties

        public string XAdsTracker { get; set; }

        public bool? XAdsBypass { get; set; }

        public bool? XAdsValidate { get; set; }

        #endregion

        #region Methods
        /// <summary>
        /// Returns a new empty dictionary on each call. ProvisionerUpdateRequest builds its form
        /// from it, so that form holds only the keys it adds.
        /// </summary>
        protected ParameterDictionary _CreateDefaultUrlPamaters()
        {
            return new ParameterDictionary();
        }

        protected ParameterDictionary _CreateDefaultRequestHeaders()
        {

            // Each call builds the headers from the current property values, so the properties
            // must be set before the headers are read.
            return new ParameterDictionary
            {
                { "x-ads-tracker", XAdsTracker },
                { "x-ads-bypass", XAdsBypass },
                { "x-ads-validate", XAdsValidate },
            };
        }

        public virtual IDictionary<string, string> GetUrlParameters()
        {
            return _CreateDefaultUrlPamaters();
        }

        public virtual IDictionary<string, string> GetFormParameters()
        {
            return new Dictionary<string, string>();
        }

        public virtual IDictionary<string, string> GetRequestHeaders()
        {
            return _CreateDefaultRequestHeaders();
        }

        public virtual IWebExceptionHandler GetWebExceptionHandler()
        {
            return new WebExceptionHandler();
        }
        #endregion
    }
}
