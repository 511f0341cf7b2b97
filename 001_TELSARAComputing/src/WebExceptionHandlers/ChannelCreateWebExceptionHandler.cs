/*
 * Turns a 409 Conflict from channel creation into DuplicateChannelException that wraps the
 * original WebException. The base handler runs first, and this class adds nothing for any other
 * status.
 */
#region

using System.Net;
using TELSARA.Computing.Exceptions;

#endregion

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class ChannelCreateWebExceptionHandler : WebExceptionHandler
    {
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);
            if (_httpStatusCode == HttpStatusCode.Conflict)
            {
                throw new DuplicateChannelException(ErrorMessages.DuplicateChannel, webException);
            }
        }
    }
}
