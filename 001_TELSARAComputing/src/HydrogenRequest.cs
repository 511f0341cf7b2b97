/*
 * Abstract base for requests whose response type derives from HydrogenResponse. Subclasses supply
 * the URL, the HTTP method and validation. This class supplies defaults for the rest: a
 * format=json query parameter, headers built from the three XAds properties, an empty form and a
 * plain WebExceptionHandler. Each getter builds a new dictionary from the current property values,
 * so set the properties before the headers or parameters are read.
 */
using TELSARA.Computing.Utils;
using System.Collections.Generic;

namespace TELSARA.Computing
{
    public abstract class HydrogenRequest<T> : IHydrogenRequest<T> where T : HydrogenResponse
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
        /// Each call returns a new dictionary, so an override such as
        /// ChannelMetadataUpdateRequest.GetUrlParameters can add keys to it without touching other
        /// requests.
        /// </summary>
        protected ParameterDictionary _CreateDefaultUrlPamaters()
        {
            return new ParameterDictionary
            {
                { "format", "json" },
            };
        }

        /// <summary>
        /// The values are nullable bools or a string, so unset properties are still added under
        /// their keys rather than being left out.
        /// </summary>
        protected ParameterDictionary _CreateDefaultRequestHeaders()
        {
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

        public virtual IDictionary<string, string> GetRequestHeaders()
        {
            return _CreateDefaultRequestHeaders();
        }

        public virtual IWebExceptionHandler GetWebExceptionHandler()
        {
            return new WebExceptionHandler();
        }

        public virtual IDictionary<string, string> GetFormParameters()
        {
            return new Dictionary<string, string>();
        }
        #endregion
    }
}
