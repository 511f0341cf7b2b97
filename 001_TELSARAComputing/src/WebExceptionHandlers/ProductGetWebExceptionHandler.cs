using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    /// <summary>
    /// Product reads add no status mapping of their own, so every failure goes through the base
    /// handling alone.
    /// </summary>
    public class ProductGetWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        public override void HandleWebException(WebException webException)
        {
            // Kept as an override so a product-specific status can be added here later.
            base.HandleWebException(webException);
        }
    }
}
