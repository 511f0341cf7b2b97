/*
 * Sends one request object's call to the REST server and turns the JSON reply into a typed
 * response. Execute first has the request validate itself. It then builds the full URL from the
 * stored server URL plus the request's path and query pairs, and adds the request's headers and an
 * OAuth Authorization header signed with the stored key, secret and optional token pair. Next it
 * dispatches on the HTTP method to one of four private senders. Transport failures go to the
 * request's own exception handler; a non-empty body is deserialized with string enums allowed, and
 * a parse failure is wrapped in HydrogenApiException.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Cache;
using System.Web;
using System.Text;
using System.Collections.Generic;
using TELSARA.Common.Utils;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace TELSARA.Computing
{
    /// <summary>
    /// Client for calling the Hydrogen REST API. Any requests that cause a server error will return an HydrogenApiException.
    /// </summary>
    public class HydrogenClient : IHydrogenClient
    {
        /// <summary>
        /// Prefixed to each request path by _GenerateUrl with no separator added, so each path must
        /// carry its own leading slash.
        /// </summary>
        private String _serverUrl;
        private String _consumerKey;
        private String _consumerSecret;
        /// <summary>
        /// Stays null when the three-argument constructor is used, and that null token pair is what
        /// gets passed to the OAuth header builder.
        /// </summary>
        private String _accessToken;
        private String _tokenSecret;

        /// <summary>
        /// Initializes client to use specified Hydrogen REST API endpoint.
        /// </summary>
        /// <param name="serverUrl">Endpoint URL of Hydrogen REST API server to call</param>
        /// <param name="consumerKey">The client consumer key issued by the server</param>
        /// <param name="consumerSecret">The client consumer secret issued by the server</param>
        public HydrogenClient(
            String serverUrl, 
            String consumerKey,
            String consumerSecret)
        {
            _serverUrl = serverUrl;
            _consumerKey = consumerKey;
            _consumerSecret = consumerSecret;
        }

        /// <summary>
        /// Initializes client to use specified Hydrogen REST API endpoint using provided client tokens.
        /// </summary>
        /// <param name="serverUrl">Endpoint URL of Hydrogen REST API server to call</param>
        /// <param name="consumerKey">The client consumer key issued by the server</param>
        /// <param name="consumerSecret">The client consumer secret issued by the server</param>
        /// <param name="accessToken">The established client token (Do not include for new token); optional</param>
        /// <param name="tokenSecret">The client token secret with the server (Do not include for new token); optional</param>
        public HydrogenClient(
            String serverUrl,
            String consumerKey,
            String consumerSecret,
            String accessToken,
            String tokenSecret)
            : this(
                serverUrl,
                consumerKey,
                consumerSecret)
        {
            _accessToken = accessToken;
            _tokenSecret = tokenSecret;
        }

        /// <summary>
        /// Execute a Hydrogen REST API request
        /// </summary>
        /// <typeparam name="T">A Hydrogen REST API response</typeparam>
        /// <param name="request">A Hydrogen REST API resquest</param>
        /// <returns>The Hydrogen REST API response</returns>
        public T Execute<T>(IHydrogenRequest<T> request) where T : HydrogenResponse
        {
            // Runs before any URL or connection is built, so a request that fails validation sends
            // nothing.
            request.Validate();

            // SETUP HTTP CONNECTION

            String url = _GenerateUrl(request.GetUrl(), request.GetUrlParameters());
            HttpMethod httpMethod = request.GetHttpMethod();
            IDictionary<String, String> requestHeaders = request.GetRequestHeaders();

            var webRequest = WebRequest.Create(url) as HttpWebRequest;
            // The no-cache, no-store policy makes every call reach the server instead of being
            // answered from a local HTTP cache.
            webRequest.CachePolicy = new HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore);

            // Request headers go in before the Authorization header; a null or empty header map
            // adds nothing.
            if (requestHeaders != null && requestHeaders.Count > 0)
            {
                foreach (KeyValuePair<String, String> header in requestHeaders)
                {
                    webRequest.Headers.Add(header.Key, header.Value);
                }
            }

            // The signature covers the final URL, query string included, and the form parameters.
            // _Post and _Put call GetFormParameters again for the body, so it must return the same
            // pairs both times or the signed and sent values differ.
            webRequest.Headers.Add(HttpRequestHeader.Authorization.ToString(),
                OAuthUtil.GetOAuthHeader(new Uri(url), _consumerKey, _consumerSecret, _accessToken, _tokenSecret,
                                        httpMethod.ToString(), request.GetFormParameters()));

            String json = null;

            try
            {
                // GET is the HttpWebRequest default method, so _Get sets none; a method value
                // outside these four cases leaves json null and Execute returns null.
                switch (httpMethod)
                {
                    case HttpMethod.GET:
                        json = _Get(webRequest);
                        break;
                    case HttpMethod.POST:
                        json = _Post(webRequest, request.GetFormParameters());
                        break;
                    case HttpMethod.PUT:
                        json = _Put(webRequest, request.GetFormParameters());
                        break;
                    case HttpMethod.DELETE:
                        json = _Delete(webRequest);
                        break;
                }
            }
            catch (WebException webException)
            {
                // The handler either throws a more specific exception or returns; when it returns,
                // Execute returns null instead of a response.
                IWebExceptionHandler webExceptionHandler = request.GetWebExceptionHandler();
                webExceptionHandler.HandleWebException(webException);
                return null;
            }

            // A missing or empty body yields null rather than a default response object.
            if (String.IsNullOrEmpty(json))
            {
                return null;
            }

            // JSON TO HYDROGEN RESPONSE
            try
            {
                var jsonSerializerSettings = new JsonSerializerSettings();
                // StringEnumConverter lets enum properties, such as job and worker states, be read
                // from JSON strings.
                jsonSerializerSettings.Converters.Add(new StringEnumConverter());
                return JsonConvert.DeserializeObject<T>(json, jsonSerializerSettings);
            }
            catch (Exception exception)
            {
                throw new HydrogenApiException("An error occured while parsing json response to object.", exception);
            }
        }

        /// <summary>
        /// Appends each pair as key=value, with ? before the first and &amp; before the rest; only
        /// values go through UrlEncode. Example: pairs (page, 2) and (q, a b) turn /path into
        /// /path?page=2&amp;q=a+b.
        /// </summary>
        private String _GenerateUrl(String url, IDictionary<String, String> urlParameters)
        {
            url = _serverUrl + url;
            if (urlParameters != null)
            {
                var idx = 0;
                foreach (KeyValuePair<String, String> param in urlParameters)
                {
                    url += String.Format("{0}{1}={2}", (idx == 0) ? "?" : "&", param.Key, HttpUtility.UrlEncode(param.Value));
                    idx++;
                }
            }
            return url;
        }

        /// <summary>
        /// Reads the whole body as UTF-8 text; an error status makes GetResponse throw
        /// WebException, which Execute catches.
        /// </summary>
        private String _Get(HttpWebRequest webRequest)
        {
            using (HttpWebResponse httpResponse = (HttpWebResponse)webRequest.GetResponse())
            {
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream(), Encoding.UTF8))
                {
                    return streamReader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// ContentLength must be set before GetRequestStream is opened, and the body fully written
        /// before GetResponse sends the request.
        /// </summary>
        private String _Post(HttpWebRequest webRequest, IDictionary<String, String> formParameters)
        {
            webRequest.Method = "POST";
            webRequest.ContentType = "application/x-www-form-urlencoded";

            var bytes = _GetBytes(formParameters);
            webRequest.ContentLength = bytes.Length;

            using (Stream stream = webRequest.GetRequestStream())
            {
                stream.Write(bytes, 0, bytes.Length);

                using (HttpWebResponse httpResponse = (HttpWebResponse)webRequest.GetResponse())
                {
                    using (var streamReader = new StreamReader(httpResponse.GetResponseStream(), Encoding.UTF8))
                    {
                        return streamReader.ReadToEnd();
                    }
                }
            }
        }

        /// <summary>
        /// Sends no body; only the verb differs from _Get.
        /// </summary>
        private String _Delete(HttpWebRequest webRequest)
        {
            webRequest.Method = "DELETE";

            using (HttpWebResponse httpResponse = (HttpWebResponse)webRequest.GetResponse())
            {
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream(), Encoding.UTF8))
                {
                    return streamReader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Same steps as _Post, with the PUT verb.
        /// </summary>
        private String _Put(HttpWebRequest webRequest, IDictionary<String, String> formParameters)
        {
            webRequest.Method = "PUT";
            webRequest.ContentType = "application/x-www-form-urlencoded";

            var bytes = _GetBytes(formParameters);
            webRequest.ContentLength = bytes.Length;

            using (Stream stream = webRequest.GetRequestStream())
            {
                stream.Write(bytes, 0, bytes.Length);

                using (HttpWebResponse httpResponse = (HttpWebResponse)webRequest.GetResponse())
                {
                    using (var streamReader = new StreamReader(httpResponse.GetResponseStream(), Encoding.UTF8))
                    {
                        return streamReader.ReadToEnd();
                    }
                }
            }
        }

        /// <summary>
        /// Joins pairs as key=value&amp; and trims the trailing &amp;. Example: (a, 1) and (b,
        /// x&amp;y) give a=1&amp;b=x%26y; null or empty input gives a zero-length body.
        /// </summary>
        private byte[] _GetBytes(IDictionary<String, String> parameters)
        {
            String query = String.Empty;

            if (parameters != null && parameters.Count > 0)
            {
                foreach (KeyValuePair<String, String> parameter in parameters)
                {
                    query += parameter.Key + "=" + HttpUtility.UrlEncode(parameter.Value) + "&";
                }
            }

            return Encoding.UTF8.GetBytes(query.TrimEnd('&'));
        }

    }
}
