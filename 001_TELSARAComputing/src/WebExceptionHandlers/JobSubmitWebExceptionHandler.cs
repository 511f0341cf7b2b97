using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    /// <summary>
    /// Maps a failed job submit onto channel-full, missing-channel, overload or duplicate-job
    /// failures.
    /// </summary>
    public class JobSubmitWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.ChannelFullException"></exception>
        /// <exception cref="TELSARA.Computing.Exceptions.ChannelDoesNotExistException"></exception>
        /// <exception cref="TELSARA.Computing.HydrogenApiException"></exception>
        /// <exception cref="TELSARA.Computing.Exceptions.DuplicateJobException"></exception>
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

            // The service answers 304 when the channel watermark is reached, so 304 here means a
            // full queue, not a cache hit.
            if (_httpStatusCode == HttpStatusCode.NotModified)
            {
                throw new ChannelFullException(ErrorMessages.ChannelWatermarkReached, webException);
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

            // 409 means a job with the same identity is already active and indexed.
            if (_httpStatusCode == HttpStatusCode.Conflict)
            {
                throw new DuplicateJobException(ErrorMessages.DuplicateJob, webException);
            }
        }
    }
}
