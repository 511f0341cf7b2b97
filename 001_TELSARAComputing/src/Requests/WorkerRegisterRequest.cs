/*
 * Describes a POST that registers a worker at /worker/v2/{WorkerId}. Family, semantics and
 * metadata are form parameters added on top of the base defaults, and the prefix is sent as a
 * request header. Validate requires both WorkerId and Family, and
 * WorkerRegisterWebExceptionHandler handles web errors for this call.
 */
#region

using System.Collections.Generic;
using System.Globalization;
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using TELSARA.Computing.WebExceptionHandlers;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Requests
{
    public class WorkerRegisterRequest : HydrogenRequest<WorkerRegisterResponse>
    {
        /// <summary>
        ///     WorkerId of the worker being registered (required).
        /// </summary>
        public string WorkerId { get; set; }

        /// <summary>
        ///     The family of the worker being registered (required).
        /// </summary>
        public string Family { get; set; }

        /// <summary>
        ///     Semantics of the worker to register or update (optional).
        /// </summary>
        public dynamic Semantics { get; set; }

        /// <summary>
        ///     Metadata of the worker to register or update (optional).
        /// </summary>
        public dynamic Metadata { get; set; }

        /// <summary>
        /// Not part of the form body; GetRequestHeaders sends it as the x-ads-worker-prefix header.
        /// </summary>
        public string Prefix { get; set; }

        public WorkerRegisterRequest(string workerId, string family)
        {
            WorkerId = workerId;
            Family = family;
        }

        #region PublicMethods

        public override string GetUrl()
        {
            return string.Format(CultureInfo.InvariantCulture, "/worker/v2/{0}", WorkerId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.POST;
        }

        public override IDictionary<string, string> GetFormParameters()
        {
            var defaultParameters = _CreateDefaultUrlPamaters();
            defaultParameters.Add("worker-family", Family);
            // The optional dynamic values are serialized with Json.NET only when they are set; a
            // null Semantics or Metadata is added as a null value under its key.
            defaultParameters.Add("worker-semantics", Semantics == null ? null : JsonConvert.SerializeObject(Semantics));
            defaultParameters.Add("worker-metadata", Metadata == null ? null : JsonConvert.SerializeObject(Metadata));
            return defaultParameters;
        }

        public override IDictionary<string, string> GetRequestHeaders()
        {
            // Keeps the headers from the base class and adds the prefix header to them.
            var headers = base.GetRequestHeaders();
            headers.Add("x-ads-worker-prefix", Prefix);
            return headers;
        }

        public override IDictionary<string, string> GetUrlParameters()
        {
            // Returns null, where the heartbeat request defers to the base implementation.
            return null;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("WorkerId", WorkerId);
            // A null or empty WorkerId or Family throws HydrogenApiException, and WorkerId is
            // checked first.
            RequestValidator.ValidateRequired("Family", Family);
        }

        public override IWebExceptionHandler GetWebExceptionHandler()
        {
            return new WorkerRegisterWebExceptionHandler();
        }

        #endregion
    }
}
