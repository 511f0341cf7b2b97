/*
 * Maps a failed channel statistics call to typed exceptions, first through the shared base
 * handling and then by turning a 404 into ChannelDoesNotExistException.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class ChannelStatisticWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.ChannelDoesNotExistException"></exception>
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            // Any other status that the base lets through returns from here without throwing.
            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new ChannelDoesNotExistException(ErrorMessages.ChannelDoesNotExist, webException);
            }
        }
    }
}
