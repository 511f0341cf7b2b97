/*
 * Sends the storage service's HTTP calls. Every public call builds its request through
 * CreateRequest, which sets the address, the format parameter, no caching and the OAuth header.
 * Uploads and folder calls then add a name and metadata through Describe, and all calls go out
 * through Send. Read deserializes the reply as an XML Response with one shared serializer, while
 * GetFile returns the raw bytes. Any WebException passes through StorageWebExceptionHandler before
 * it reaches the caller.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Cache;
using System.Web;
using System.Xml.Serialization;
using DotNetOpenAuth.OAuth;
using TELSARA.Common.Utils;
using TELSARA.Storage.Responses;
using TELSARA.Storage.Responses.XML;
using TELSARA.Storage.WebExceptionHandlers;

namespace TELSARA.Storage.Utils
{
    /// <summary>
    /// Sends the desktop consumer's calls to the storage service: each request is signed with the
    /// consumer's key and secret and the access token, and the XML Response of the reply is read
    /// into a StorageResponse. Names and metadata travel as x-ads-name and x-ads-meta-* headers.
    /// </summary>
    public static class StorageRestClient
    {
        /// <summary>
        /// Describe sets this header to the item's name.
        /// </summary>
        private const string NameHeader = "x-ads-name";
        /// <summary>
        /// Each metadata key becomes its own header, so the key "author" gives "x-ads-meta-author".
        /// </summary>
        private const string MetadataHeaderPrefix = "x-ads-meta-";

        /// <summary>
        /// Created once and reused by every Read call.
        /// </summary>
        private static readonly XmlSerializer ResponseSerializer = new XmlSerializer(typeof(Response));

        /// <summary>
        /// Base address of the storage service: the appSettings key "TELSARA.StorageServiceUrl" of
        /// the program's configuration file, unless the program sets it.
        /// </summary>
        public static string ServiceUrl { get; set; } = ConfigurationManager.AppSettings["TELSARA.StorageServiceUrl"];

        /// <summary>
        /// The whole reply body is copied into memory before the response is disposed. No request
        /// body is sent.
        /// </summary>
        public static byte[] GetFile(DesktopConsumer consumer, string filePath, string accessToken, out WebHeaderCollection headers)
        {
            using (HttpWebResponse response = Send(CreateRequest(consumer, "GET", filePath, accessToken, ResponseFormat.XML), null))
            using (var bytes = new MemoryStream())
            {
                headers = response.Headers;
                response.GetResponseStream().CopyTo(bytes);
                return bytes.ToArray();
            }
        }

        /// <summary>
        /// A null body means Send opens no request stream.
        /// </summary>
        public static StorageResponse DeleteFile(DesktopConsumer consumer, string filePath, string accessToken)
        {
            return Read(CreateRequest(consumer, "DELETE", filePath, accessToken, ResponseFormat.XML), null);
        }

        /// <summary>
        /// The caller's format is placed in the format URL parameter.
        /// </summary>
        public static StorageResponse List(DesktopConsumer consumer, string folderPath, string accessToken, ResponseFormat format)
        {
            return Read(CreateRequest(consumer, "GET", folderPath, accessToken, format), null);
        }

        /// <summary>
        /// fileName supplies both the x-ads-name value and the Content-Type.
        /// </summary>
        public static StorageResponse PutFile(DesktopConsumer consumer, string filePath, string accessToken, string fileName, byte[] bytes, Dictionary<string, string> metadata)
        {
            return Upload(consumer, "PUT", filePath, accessToken, fileName, bytes, metadata);
        }

        /// <summary>
        /// Posts the files one by one into the folder; the response lists every new file.
        /// </summary>
        public static StorageResponse PostFile(DesktopConsumer consumer, string folderPath, string accessToken, string[] fileNames)
        {
            // Each file is a separate POST, sent in order. An exception from one propagates, and
            // the later files are not sent.
            List<StorageResponse> responses = fileNames.Select(fileName => PostFile(consumer, folderPath, accessToken, fileName, null)).ToList();
            // Replies with null Files add nothing. Three names with one file each give
            // Files.Length 3 and itemsPerPage 3; an empty array gives 0.
            var response = new Response { Files = responses.SelectMany(r => r.Response.Files ?? new StoredItem[0]).ToArray() };
            response.itemsPerPage = response.Files.Length;
            return new StorageResponse { Response = response };
        }

        public static StorageResponse PostFile(DesktopConsumer consumer, string folderPath, string accessToken, string fileName, Dictionary<string, string> metadata)
        {
            // fileName is a local path, and the whole file is read into memory.
            return Upload(consumer, "POST", folderPath, accessToken, fileName, File.ReadAllBytes(fileName), metadata);
        }

        public static StorageResponse PutFolder(DesktopConsumer consumer, string folderPath, string accessToken, string folderName, Dictionary<string, string> metadata)
        {
            // An empty array rather than null makes Send set ContentLength to 0, so the request
            // carries an explicit empty body.
            return Read(Describe(CreateRequest(consumer, "PUT", folderPath, accessToken, ResponseFormat.XML), folderName, metadata), new byte[0]);
        }

        public static StorageResponse PostFolder(DesktopConsumer consumer, string folderPath, string accessToken, string folderName, Dictionary<string, string> metadata)
        {
            return Read(Describe(CreateRequest(consumer, "POST", folderPath, accessToken, ResponseFormat.XML), folderName, metadata), new byte[0]);
        }

        private static StorageResponse Upload(DesktopConsumer consumer, string method, string path, string accessToken, string fileName, byte[] bytes, Dictionary<string, string> metadata)
        {
            // Only the last path segment is sent as the name: "C:\data\plan.dwg" gives "plan.dwg".
            HttpWebRequest request = Describe(CreateRequest(consumer, method, path, accessToken, ResponseFormat.XML), Path.GetFileName(fileName), metadata);
            // The content type is looked up from the file extension.
            request.ContentType = MimeMapping.GetMimeMapping(fileName);
            return Read(request, bytes);
        }

        private static HttpWebRequest Describe(HttpWebRequest request, string name, Dictionary<string, string> metadata)
        {
            // Setting through the indexer replaces any earlier value of the same header.
            request.Headers[NameHeader] = name;
            if (metadata != null)
            {
                foreach (KeyValuePair<string, string> entry in metadata)
                {
                    request.Headers[MetadataHeaderPrefix + entry.Key] = entry.Value;
                }
            }
            return request;
        }

        private static HttpWebRequest CreateRequest(DesktopConsumer consumer, string method, string path, string accessToken, ResponseFormat format)
        {
            // Checked on every call, so a missing setting fails with this message before any
            // request is made.
            if (string.IsNullOrEmpty(ServiceUrl))
            {
                throw new InvalidOperationException("The storage service address is not set (appSettings key TELSARA.StorageServiceUrl).");
            }
            // Trailing slashes are removed so that the path's leading slash is not doubled.
            // ResponseFormat.XML gives "?format=xml", and this parameter is signed because
            // GetOAuthHeader reads the URI's query.
            var uri = new Uri(ServiceUrl.TrimEnd('/') + path + "?format=" + format.ToString().ToLowerInvariant());
            var request = (HttpWebRequest)WebRequest.Create(uri);
            request.Method = method;
            // Replies are neither taken from nor stored in the cache.
            request.CachePolicy = new HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore);
            var tokens = consumer.TokenManager;
            // The token manager supplies the secret for this access token. No form parameters are
            // passed, so the body never enters the signature.
            request.Headers.Add(HttpRequestHeader.Authorization, OAuthUtil.GetOAuthHeader(uri, tokens.ConsumerKey, tokens.ConsumerSecret,
                accessToken, tokens.GetTokenSecret(accessToken), method, null));
            return request;
        }

        private static StorageResponse Read(HttpWebRequest request, byte[] body)
        {
            // The response and its stream are both disposed once deserialization finishes.
            using (HttpWebResponse response = Send(request, body))
            using (Stream stream = response.GetResponseStream())
            {
                return new StorageResponse { Response = (Response)ResponseSerializer.Deserialize(stream) };
            }
        }

        /// <summary>
        /// Sends the body (if any) and returns the reply; an error status goes through the storage
        /// handler, so a 404 becomes NotFoundException and a 403 InvalidOAuthCredentialsException.
        /// </summary>
        private static HttpWebResponse Send(HttpWebRequest request, byte[] body)
        {
            try
            {
                if (body != null)
                {
                    // HttpWebRequest needs ContentLength set before GetRequestStream is called.
                    request.ContentLength = body.Length;
                    using (Stream stream = request.GetRequestStream())
                    {
                        stream.Write(body, 0, body.Length);
                    }
                }
                // GetResponse throws WebException for error status codes, which sends them into
                // the catch below.
                return (HttpWebResponse)request.GetResponse();
            }
            catch (WebException webException)
            {
                // The handler throws a typed exception for the statuses it recognizes. If it
                // returns instead, the original WebException is rethrown with its stack trace.
                new StorageWebExceptionHandler().HandleWebException(webException);
                throw;
            }
        }
    }
}
