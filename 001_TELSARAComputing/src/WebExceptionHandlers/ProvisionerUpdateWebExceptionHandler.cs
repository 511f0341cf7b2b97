/*
 * Maps 404 to ProvisionerDoesNotExistException after the base handler has run; statuses the base
 * maps throw before this check is reached.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class ProvisionerUpdateWebExceptionHandler : WebExceptionHandler
    {
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new ProvisionerDoesNotExistException(ErrorMessages.ProvisionerDoesNotExist, webException);
            }
        }
    }
}
