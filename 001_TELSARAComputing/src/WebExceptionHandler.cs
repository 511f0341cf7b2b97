/*
 * Turns a WebException from a request into a library exception chosen by HTTP status. It reads the
 * status and body of the error response into protected fields, then throws for 500, 403, 405 and
 * 406. Any other status returns normally, after which HydrogenClient.Execute returns null. Derived
 * handlers call this first, then test further statuses from the stored fields.
 */
using TELSARA.Computing.Exceptions;
using System;
using System.IO;
using System.Net;
using System.Text;

namespace TELSARA.Computing
{
    public class WebExceptionHandler : IWebExceptionHandler
    {
        protected HttpStatusCode _httpStatusCode;
        protected String _responseBody;

        public virtual void HandleWebException(WebException webException)
        {
            using (HttpWebResponse httpResponse = webException.Response as HttpWebResponse)
            {
                // A failure with no HTTP response, such as a connection that never got a reply,
                // has no status to map, so it becomes the generic unknown error.
                if (httpResponse == null)
                {
                    throw new HydrogenApiException(ErrorMessages.UnknowWebException, webException);
                }

                try
                {
                    _httpStatusCode = httpResponse.StatusCode;

                    using (var streamReader = new StreamReader(httpResponse.GetResponseStream(), Encoding.UTF8))
                    {
                        _responseBody = streamReader.ReadToEnd();
                    }
                }
                catch
                {
                    throw new HydrogenApiException(ErrorMessages.UnknowWebException, webException);
                }
            }

            if (_httpStatusCode == HttpStatusCode.InternalServerError)
            {
                throw new HydrogenApiException(ErrorMessages.InternalServerError, webException);
            }
            else if (_httpStatusCode == HttpStatusCode.Forbidden)
            {
                throw new InvalidOAuthCredentialsException(ErrorMessages.InvalidOAuthCredentials, webException);
            }
            else if (_httpStatusCode == HttpStatusCode.MethodNotAllowed)
            {
                throw new NoPermissionException(ErrorMessages.NoPermission, webException);
            }
            else if (_httpStatusCode == HttpStatusCode.NotAcceptable)
            {
                throw new InvalidUrlException(ErrorMessages.InvalidUrl, webException);
            }
        }
    }
}
