/*
 * Base class for storage requests. Each subclass supplies its URL, HTTP method and validation, and
 * may extend the URL parameters, headers and form fields this class creates.
 */
using System.Collections.Generic;
using TELSARA.Common;
using TELSARA.Computing;
using TELSARA.Storage.WebExceptionHandlers;

namespace TELSARA.Storage.Requests
{
    public abstract class StorageRequest<T> : IHydrogenRequest<T> where T : HydrogenResponse
    {
        public abstract string GetUrl();

        public abstract HttpMethod GetHttpMethod();

        public abstract void Validate();

        public string XAdsTracker { get; set; }
        public bool? XAdsBypass { get; set; }
        public bool? XAdsValidate { get; set; }

        /// <summary>
        /// Every request asks for JSON by default through format=json; a new dictionary is built on
        /// each call, so subclass additions never carry over into other calls.
        /// </summary>
        protected ParameterDictionary CreateDefaultUrlPamaters()
        {
            return new ParameterDictionary { {"format", "json"}};
        }

        protected ParameterDictionary CreateDefaultRequestHeaders()
        {
            // The three x-ads headers take their values from the nullable properties above.
            return new ParameterDictionary { 
                {"x-ads-tracker", this.XAdsTracker},
                {"x-ads-bypass", this.XAdsBypass},
                {"x-ads-validate", this.XAdsValidate}
            };
        }

        public virtual IDictionary<string, string> GetUrlParameters()
        {
            return CreateDefaultUrlPamaters();
        }

        public virtual IDictionary<string, string> GetRequestHeaders()
        {
            return CreateDefaultRequestHeaders();
        }

        public virtual IDictionary<string, string> GetFormParameters()
        {
            return new Dictionary<string, string>();
        }

        /// <summary>
        /// Hands back a new StorageWebExceptionHandler on each call.
        /// </summary>
        public virtual IWebExceptionHandler GetWebExceptionHandler()
        {
            return new StorageWebExceptionHandler();
        }
    }
}
