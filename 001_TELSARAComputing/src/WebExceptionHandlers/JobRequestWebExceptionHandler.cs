using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    /// <summary>
    /// Maps a failed job request: 404 means a missing channel, 406 means overload, and 410 means
    /// the dispatched job has ended.
    /// </summary>
    public class JobRequestWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.ChannelDoesNotExistException"></exception>
        /// <exception cref="TELSARA.Computing.HydrogenApiException"></exception>
        /// <exception cref="TELSARA.Computing.Exceptions.JobAlreadyClosedOrTerminatedException"></exception>
        public override void HandleWebException(WebException webException)
        {
            // Sets _httpStatusCode before the checks below read it. The base maps 406 to an invalid
            // URL; here it means overload, mapped below.
            try
            {
                base.HandleWebException(webException);
            }
            catch (InvalidUrlException) when (_httpStatusCode == HttpStatusCode.NotAcceptable)
            {
            }

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new ChannelDoesNotExistException(ErrorMessages.ChannelDoesNotExist, webException);
            }

            // Overload has no typed exception of its own, so it becomes a general
            // HydrogenApiException.
            if (_httpStatusCode == HttpStatusCode.NotAcceptable)
            {
                throw new HydrogenApiException(ErrorMessages.ExcessiveLoad, webException);
            }

            // 410 Gone means the job dispatched to the worker was closed or terminated before it
            // could be requested.
            if (_httpStatusCode == HttpStatusCode.Gone)
            {
                throw new JobAlreadyClosedOrTerminatedException(ErrorMessages.JobAlreadyClosedOrTerminated, webException);
            }
        }
    }
}
