/*
 * GET request for the workers of one family. It uses the same /worker/v2 path as
 * WorkerGetByIdRequest and tells the two apart through query headers added on top of the base
 * headers.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using System.Collections.Generic;
using System.Globalization;

namespace TELSARA.Computing.Requests
{
    public class WorkerGetByFamilyRequest : HydrogenRequest<WorkerGetByFamilyResponse>
    {
        #region Properties

        public string FamilyId { get; set; }
        public string Page { get; set; }
        #endregion

        #region Constructor
        public WorkerGetByFamilyRequest(string familyId)
        {
            FamilyId = familyId;
            // Preset so x-ads-bypass is sent as true unless the caller changes it after
            // construction.
            XAdsBypass = true;
        }
        #endregion

        #region IHydrogenRequest

        public override IDictionary<string, string> GetRequestHeaders()
        {
            // The base returns a new dictionary, so adding to it does not affect other requests.
            IDictionary<string, string> headers = base.GetRequestHeaders();
            headers.Add("x-ads-query-mode", "family");
            // Page is added even when null.
            headers.Add("x-ads-query-page", Page);
            return headers;
        }

        public override string GetUrl()
        {
            return string.Format(CultureInfo.InvariantCulture, "/worker/v2/{0}", FamilyId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.GET;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("FamilyId", FamilyId);
        }
        #endregion
    }
}
