/*
 * GET request for one worker by id. It adds a query-fields header and a page header to the base
 * headers, and as a HydrogenRequest it also sends format=json.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using System.Collections.Generic;
using System.Globalization;

namespace TELSARA.Computing.Requests
{
    public class WorkerGetByIdRequest : HydrogenRequest<WorkerGetByIdResponse>
    {
        #region Properties
        public string WorkerId { get; set; }

        public int? Page { get; set; }
        #endregion

        #region Constructor
        public WorkerGetByIdRequest(string workerId)
        {
            WorkerId = workerId;
        }
        #endregion

        #region IHydrogenRequest
        public override IDictionary<string, string> GetRequestHeaders()
        {
            IDictionary<string, string> headers = base.GetRequestHeaders();
            headers.Add("x-ads-query-fields", "all");
            // ToString on a nullable int without a value returns an empty string, so an unset Page
            // sends an empty header, while Page 3 sends "3".
            headers.Add("x-ads-query-page", Page.ToString());
            return headers;
        }

        public override string GetUrl()
        {
            // WorkerId "w1" gives /worker/v2/w1, which is the same path shape as a family lookup.
            return string.Format(CultureInfo.InvariantCulture, "/worker/v2/{0}", WorkerId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.GET;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("WorkerId", WorkerId);
        }
        #endregion
    }
}
