/*
 * Maps 404 to WorkerDoesNotExistException and 409 to WorkerStateConflictException after the base
 * handler has run. Statuses the base maps throw first, and any other status returns, so Execute
 * yields null.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class WorkerHeartbeatWebExceptionHandler : WebExceptionHandler
    {
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new WorkerDoesNotExistException(ErrorMessages.WorkerDoesNotExist, webException);
            }
            else if (_httpStatusCode == HttpStatusCode.Conflict)
            {
                throw new WorkerStateConflictException(ErrorMessages.WorkerAlreadyStopped, webException);
            }
        }
    }
}
