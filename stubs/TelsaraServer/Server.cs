// Stand-in for the Hydrogen REST API and the storage service: the HTTP side (listener, OAuth
// consumer key check, routing, status codes). State lives in memory; Hydrogen.cs and Storage.cs
// answer from it.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;
using Newtonsoft.Json.Linq;

namespace TelsaraServer
{
    /// <summary>An answer other than 200: the status code and the reason sent back.</summary>
    public class HttpError : Exception
    {
        public int Status { get; private set; }
        public HttpError(int status, string message) : base(message) { Status = status; }
    }

    /// <summary>One request as the handlers read it.</summary>
    public class Call
    {
        public HttpListenerContext Context;
        public string Method;
        public string[] Segments;
        public NameValueCollection Query;
        public NameValueCollection Form = new NameValueCollection();
        public byte[] Body;
        public JObject Consumer;

        public string Header(string name) { return Context.Request.Headers[name]; }
        public string Param(string name) { return Form[name] ?? Query[name]; }
        public bool Json { get { return Query["format"] == "json"; } }
    }

    public partial class Server : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly Dictionary<string, JObject> _consumers = new Dictionary<string, JObject>();
        private readonly object _lock = new object();
        private Thread _thread;

        public string Prefix { get; private set; }

        public Server(string prefix, string seedFile)
        {
            Prefix = prefix.EndsWith("/") ? prefix : prefix + "/";
            var seed = JObject.Parse(System.IO.File.ReadAllText(seedFile));
            foreach (JObject consumer in seed["consumers"] ?? new JArray())
            {
                _consumers[(string)consumer["key"]] = consumer;
            }
            foreach (JObject channel in seed["channels"] ?? new JArray())
            {
                _channels[(string)channel["id"]] = channel;
            }
            foreach (JObject provisioner in seed["provisioners"] ?? new JArray())
            {
                _provisioners[(string)provisioner["id"]] = provisioner;
            }
            _listener.Prefixes.Add(Prefix);
        }

        public void Start()
        {
            _listener.Start();
            _thread = new Thread(Loop) { IsBackground = true, Name = "TelsaraServer" };
            _thread.Start();
        }

        public void Dispose()
        {
            _listener.Close();
        }

        private void Loop()
        {
            while (true)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (Exception)
                {
                    return; // the listener was closed
                }
                ThreadPool.QueueUserWorkItem(_ => Answer(context));
            }
        }

        private void Answer(HttpListenerContext context)
        {
            var call = new Call { Context = context, Method = context.Request.HttpMethod };
            try
            {
                call.Segments = context.Request.Url.AbsolutePath.Trim('/').Split('/').Select(Uri.UnescapeDataString).ToArray();
                call.Query = HttpUtility.ParseQueryString(context.Request.Url.Query);
                using (var body = new MemoryStream())
                {
                    context.Request.InputStream.CopyTo(body);
                    call.Body = body.ToArray();
                }
                if ((context.Request.ContentType ?? "").StartsWith("application/x-www-form-urlencoded"))
                {
                    call.Form = HttpUtility.ParseQueryString(Encoding.UTF8.GetString(call.Body));
                }
                lock (_lock)
                {
                    call.Consumer = Authorize(call);
                    Route(call);
                }
            }
            catch (HttpError error)
            {
                Error(call, error.Status, error.Message);
            }
            catch (Exception exception)
            {
                Error(call, 500, exception.Message);
            }
        }

        /// <summary>403 unless the OAuth Authorization header names a consumer key of the seed.</summary>
        private JObject Authorize(Call call)
        {
            string header = call.Header("Authorization");
            if (header == null || !header.StartsWith("OAuth "))
            {
                throw new HttpError(403, "OAuth Authorization header required");
            }
            // Only the consumer key is read. An OAuth 1.0 service would also verify the signature,
            // token, timestamp and nonce; this stub checks none of them, so any request with a
            // seeded key gets through, whatever it was signed with.
            Match key = Regex.Match(header, "oauth_consumer_key=\"([^\"]*)\"");
            JObject consumer;
            if (!key.Success || !_consumers.TryGetValue(Uri.UnescapeDataString(key.Groups[1].Value), out consumer))
            {
                throw new HttpError(403, "unknown consumer key");
            }
            return consumer;
        }

        private void Route(Call call)
        {
            string[] v;
            string m = call.Method;
            if ((v = Match(call, "worker/v2/heartbeat/*")) != null && m == "PUT") Reply(call, Heartbeat(call, v[0]));
            else if ((v = Match(call, "worker/v2/*")) != null && m == "POST") Reply(call, RegisterWorker(call, v[0]));
            else if (v != null && m == "DELETE") Reply(call, UnregisterWorker(v[0]));
            else if (v != null && m == "GET") Reply(call, call.Header("x-ads-query-mode") == "family" ? WorkersOfFamily(call, v[0]) : GetWorker(v[0]));
            else if ((v = Match(call, "channel/v2/*")) != null && m == "PUT") Reply(call, UpdateChannelMetadata(call, v[0]));
            else if ((v = Match(call, "action/v2/*")) != null && (m == "POST" || m == "PUT")) Reply(call, SetAction(call, v[0]));
            else if (v != null && m == "GET") Reply(call, GetAction(v[0]));
            else if ((v = Match(call, "provisioner/v2/*")) != null && m == "PUT") Reply(call, UpdateProvisioner(call, v[0]));
            else if (v != null && m == "DELETE") Reply(call, DeleteProvisioner(v[0]));
            else if ((v = Match(call, "provisioner/v2/*/feed/*")) != null && m == "GET") Reply(call, GetFeed(v[0], v[1]));
            else if ((v = Match(call, "folders/v1/user/*/service/*/folder/*")) != null) Folders(call, v[0], v[1], v[2]);
            else if ((v = Match(call, "files/v1/user/*/service/*/folder/*/file/*")) != null) Files(call, v[0], v[1], v[2], v[3]);
            else if ((v = Match(call, "files/v1/user/*/service/*/folder/*")) != null && m == "POST") StoreFile(call, v[0], v[1], v[2], null);
            else throw new HttpError(404, m + " " + string.Join("/", call.Segments) + " is not served");
        }

        /// <summary>The path's variable parts when it has the pattern's form ("*" = any one segment), else null.</summary>
        private static string[] Match(Call call, string pattern)
        {
            string[] parts = pattern.Split('/');
            if (parts.Length != call.Segments.Length)
            {
                return null;
            }
            var values = new List<string>();
            for (int i = 0; i < parts.Length; i++)
            {
                if (parts[i] == "*") values.Add(call.Segments[i]);
                else if (parts[i] != call.Segments[i]) return null;
            }
            return values.ToArray();
        }

        private static void Reply(Call call, JToken json)
        {
            Send(call, 200, "application/json", Encoding.UTF8.GetBytes(json.ToString(Newtonsoft.Json.Formatting.None)));
        }

        private static void Error(Call call, int status, string message)
        {
            bool xml = call.Segments != null && (call.Segments[0] == "files" || call.Segments[0] == "folders") && !call.Json;
            string body = xml ? XmlResponse(new Item[0], message) : new JObject { ["error"] = message }.ToString();
            Send(call, status, xml ? "application/xml" : "application/json", Encoding.UTF8.GetBytes(body));
        }

        private static void Send(Call call, int status, string contentType, byte[] body)
        {
            try
            {
                HttpListenerResponse response = call.Context.Response;
                response.StatusCode = status;
                response.ContentType = contentType;
                response.ContentLength64 = body.Length;
                response.OutputStream.Write(body, 0, body.Length);
                response.Close();
            }
            catch (Exception)
            {
                // the client went away
            }
        }

        private static long Now()
        {
            return (long)(DateTime.UtcNow - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalMilliseconds;
        }

        /// <summary>A JSON form or query value as a token; absent stays null.</summary>
        private static JToken ParseJson(string text)
        {
            return text == null ? null : JToken.Parse(text);
        }
    }
}
