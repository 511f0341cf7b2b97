/*
 * Maps a failed job close call to typed exceptions: after the shared base handling, a 404 becomes
 * JobDoesNotExistException, whose message also covers a job already closed.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class JobCloseWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.JobDoesNotExistException"></exception>
        public override void HandleWebException(WebException webException)
        {
            // Comes before the status check, which reads _httpStatusCode; an exception thrown by
            // the base is not replaced.
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new JobDoesNotExistException(ErrorMessages.JobDoesNotExistOrAlreadyClosed, webException);
            }
        }
    }
}
