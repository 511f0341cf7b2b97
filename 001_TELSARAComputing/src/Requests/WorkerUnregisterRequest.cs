/*
 * Describes a DELETE that removes a worker. It targets the same /worker/v2/{WorkerId} path as
 * registration but uses a different verb. It overrides no form-parameter or header methods,
 * requires WorkerId to be non-empty, and hands web errors to WorkerUnregisterWebExceptionHandler.
 */
#region

using System.Globalization;
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using TELSARA.Computing.WebExceptionHandlers;

#endregion

namespace TELSARA.Computing.Requests
{
    public class WorkerUnregisterRequest : HydrogenRequest<WorkerUnregisterResponse>
    {
        /// <summary>
        ///     WorkerId of the worker being unregister (required).
        /// </summary>
        public string WorkerId { get; set; }

        public WorkerUnregisterRequest(string workerId)
        {
            WorkerId = workerId;
        }

        #region PublicMethods

        public override string GetUrl()
        {
            return string.Format(CultureInfo.InvariantCulture, "/worker/v2/{0}", WorkerId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.DELETE;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("WorkerId", WorkerId);
        }

        public override IWebExceptionHandler GetWebExceptionHandler()
        {
            return new WorkerUnregisterWebExceptionHandler();
        }

        #endregion
    }
}
