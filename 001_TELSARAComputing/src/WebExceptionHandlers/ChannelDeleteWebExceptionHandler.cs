/*
 * Turns a failed channel delete call into typed exceptions: the shared base handling runs first,
 * then a 404 is reported as a missing channel.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class ChannelDeleteWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.ChannelDoesNotExistException"></exception>
        public override void HandleWebException(WebException webException)
        {
            // Must run first because the check below reads _httpStatusCode, and any exception the
            // base throws takes precedence.
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new ChannelDoesNotExistException(ErrorMessages.ChannelDoesNotExist, webException);
            }
        }
    }
}
