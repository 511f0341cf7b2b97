/*
 * Maps 409 to DuplicateWorkerException once the base handler has returned; 500, 403, 405 and 406
 * are thrown by the base before this check.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class WorkerRegisterWebExceptionHandler : WebExceptionHandler
    {
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.Conflict)
            {
                throw new DuplicateWorkerException(ErrorMessages.DuplicateWorker, webException);
            }
        }
    }
}
