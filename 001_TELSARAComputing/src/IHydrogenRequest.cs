using System.Collections.Generic;

namespace TELSARA.Computing
{
    /// <summary>
    /// Everything a client needs to send one call and read back a typed result. Validate should run
    /// before the request is sent.
    /// </summary>
    public interface IHydrogenRequest<T> where T : HydrogenResponse
    {
        /// <summary>
        /// Gets the URL.
        /// </summary>
        /// <returns></returns>
        string GetUrl();

        /// <summary>
        /// Gets the HTTP method.
        /// </summary>
        /// <returns></returns>
        HttpMethod GetHttpMethod();

        /// <summary>
        /// Gets the URL parameters.
        /// </summary>
        /// <returns></returns>
        IDictionary<string, string> GetUrlParameters();

        /// <summary>
        /// Gets the request headers.
        /// </summary>
        /// <returns></returns>
        IDictionary<string, string> GetRequestHeaders();

        /// <summary>
        /// Gets the form URL encoded parameters.
        /// </summary>
        /// <returns></returns>
        IDictionary<string, string> GetFormParameters();

        /// <summary>
        /// Validates the required parameters for this request.
        /// </summary>
        void Validate();

        /// <summary>
        /// Gets the web exception handler.
        /// </summary>
        /// <returns></returns>
        IWebExceptionHandler GetWebExceptionHandler();
    }
}
