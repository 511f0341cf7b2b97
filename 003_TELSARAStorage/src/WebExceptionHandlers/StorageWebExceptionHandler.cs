using TELSARA.Common.Exceptions;
using TELSARA.Computing;
using System.Net;

namespace TELSARA.Storage.WebExceptionHandlers
{
    public class StorageWebExceptionHandler : WebExceptionHandler
    {
        /// <summary>
        /// The base handler runs first; a 404 from the storage service means the file or folder is
        /// not there.
        /// </summary>
        public override void HandleWebException(WebException webException)
        {
            base.HandleWebException(webException);

            if (_httpStatusCode == HttpStatusCode.NotFound)
            {
                throw new NotFoundException("The file or folder could not be found.", webException);
            }
        }
    }
}
