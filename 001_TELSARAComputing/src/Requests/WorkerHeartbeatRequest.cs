/*
 * Describes a PUT heartbeat for one worker. The worker id goes into the URL path, and the state
 * and statistics are form parameters added on top of the base request's defaults. Validate checks
 * the worker id through RequestValidator, and WorkerHeartbeatWebExceptionHandler handles web
 * errors for this call.
 */
#region

using System.Collections.Generic;
using System.Globalization;
using TELSARA.Computing.Models;
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using TELSARA.Computing.WebExceptionHandlers;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Requests
{
    public class WorkerHeartbeatRequest : HydrogenRequest<WorkerHeartbeatResponse>
    {
        /// <summary>
        ///     WorkerId of the worker being updated (required).
        /// </summary>
        public string WorkerId { get; set; }

        /// <summary>
        ///     New state of the worker (required).
        /// </summary>
        public WorkerState State { get; set; }

        /// <summary>
        ///     New statistics of the worker (required).
        /// </summary>
        public dynamic Statistics { get; set; }

        public WorkerHeartbeatRequest(string workerId)
        {
            WorkerId = workerId;
        }

        #region PublicMethods

        public override string GetUrl()
        {
            // The URL is formatted with the invariant culture, so WorkerId "w1" gives
            // "/worker/v2/heartbeat/w1"; the id is inserted exactly as given.
            return string.Format(CultureInfo.InvariantCulture, "/worker/v2/heartbeat/{0}", WorkerId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.PUT;
        }

        public override IDictionary<string, string> GetFormParameters()
        {
            var defaultParameters = _CreateDefaultUrlPamaters();

            defaultParameters.Add("worker-state", State);
            // A null Statistics is added as a null value; otherwise Json.NET turns it into JSON
            // text, so an anonymous object with jobs = 3 becomes {"jobs":3}.
            defaultParameters.Add("worker-statistics", Statistics == null ? null : JsonConvert.SerializeObject(Statistics));

            return defaultParameters;
        }

        public override IDictionary<string, string> GetUrlParameters()
        {
            return base.GetUrlParameters();
        }

        public override void Validate()
        {
            // Throws HydrogenApiException when WorkerId is null or empty.
            RequestValidator.ValidateRequired("WorkerId", WorkerId);
        }

        public override IWebExceptionHandler GetWebExceptionHandler()
        {
            return new WorkerHeartbeatWebExceptionHandler();
        }

        #endregion
    }
}
