using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    /// <summary>
    /// Channel reads add no status mapping of their own, so every failure goes through the base
    /// handling alone.
    /// </summary>
    public class ChannelGetWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException"></param>
        public override void HandleWebException(WebException webException)
        {
            // Kept as an override so a channel-specific status can be added here later.
            base.HandleWebException(webException);
        }
    }
}
