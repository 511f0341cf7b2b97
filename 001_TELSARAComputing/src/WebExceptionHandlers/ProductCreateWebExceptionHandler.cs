/*
 * Maps a failed product create call to typed exceptions, after the shared base handling.
 */
using TELSARA.Computing.Exceptions;
using System.Net;

namespace TELSARA.Computing.WebExceptionHandlers
{
    public class ProductCreateWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// Handles the HYDROGEN REST API exception.
        /// </summary>
        /// <param name="webException">The exception.</param>
        /// <exception cref="TELSARA.Computing.Exceptions.DuplicateChannelException"></exception>
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            // A 409 Conflict is reported as DuplicateChannelException carrying the
            // duplicate-product message; other statuses fall through without a throw.
            if (_httpStatusCode == HttpStatusCode.Conflict)
            {
                throw new DuplicateChannelException(ErrorMessages.DuplicateProduct, webException);
            }
        }
    }
}
