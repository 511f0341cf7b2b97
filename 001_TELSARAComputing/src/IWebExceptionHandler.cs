using System.Net;

namespace TELSARA.Computing
{
    /// <summary>
    /// Turns a WebException into a specific failure; if it returns without throwing, no specific
    /// failure was matched.
    /// </summary>
    public interface IWebExceptionHandler
    {
        /// <summary>
        /// Handles the web exception.
        /// </summary>
        /// <param name="webException">The web exception.</param>
        void HandleWebException(WebException webException);
    }
}
