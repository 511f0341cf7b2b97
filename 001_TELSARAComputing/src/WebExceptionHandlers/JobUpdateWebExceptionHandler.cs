/*
 * Maps a failed job update call to typed exceptions by status code, after the shared base handling
 * runs. A 304 means the job is already terminated, a 404 that it is not indexed or is closed, and
 * a 409 that the requested state change is not allowed; any other status falls through without a
 * throw here.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class JobUpdateWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.JobAlreadyClosedOrTerminatedException"></exception>
        /// <exception cref="TELSARA.Computing.Exceptions.JobDoesNotExistException"></exception>
        /// <exception cref="TELSARA.Computing.Exceptions.JobStateConflictException"></exception>
        public override void HandleWebException(WebException webException)
        {
            // Runs first since the checks read _httpStatusCode; an exception from the base
            // preempts all three mappings.
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotModified)
            {
                throw new JobAlreadyClosedOrTerminatedException(ErrorMessages.UpdatingJobAlreadyTerminated, webException);
            }

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new JobDoesNotExistException(ErrorMessages.JobDoesNotExistOrAlreadyClosed, webException);
            }

            if (_httpStatusCode == HttpStatusCode.Conflict)
            {
                throw new JobStateConflictException(ErrorMessages.InvalidStateChange, webException);
            }
        }
    }
}
