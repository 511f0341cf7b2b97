/*
 * Maps a failed job flush call to typed exceptions; after the shared base handling, a 404 is
 * reported as a missing channel rather than a missing job.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class JobFlushWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.ChannelDoesNotExistException"></exception>
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            // Other statuses that pass the base handling return without an exception from this
            // override.
            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new ChannelDoesNotExistException(ErrorMessages.ChannelDoesNotExist, webException);
            }
        }
    }
}
