/*
 * Maps 404 to WorkerDoesNotExistException once the base handler has returned; other unmapped
 * statuses return normally and Execute yields null.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class WorkerUnregisterWebExceptionHandler : WebExceptionHandler
    {
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new WorkerDoesNotExistException(ErrorMessages.WorkerDoesNotExist, webException);
            }
        }
    }
}
