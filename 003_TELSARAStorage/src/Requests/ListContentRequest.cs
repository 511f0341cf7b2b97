/*
 * Builds a GET of one folder's listing. The user, service and folder ids form the path, and
 * Validate requires all three. An optional Filter is sent as a URL parameter next to the shared
 * defaults.
 */
using System.Collections.Generic;
using System.Globalization;
using TELSARA.Common;
using TELSARA.Computing;
using TELSARA.Computing.Utils;
using TELSARA.Storage.Responses;

namespace TELSARA.Storage.Requests
{
    public class ListContentRequest : StorageRequest<ListContentResponse>
    {
        public string UserId { get; set; }

        public string ServiceId { get; set; }

        public string FolderId { get; set; }

        /// <summary>
        /// The constructor leaves this null, so no filter parameter is sent unless it is assigned.
        /// </summary>
        public string Filter { get; set; }

        public ListContentRequest(string userId, string serviceId, string folderId)
        {
            UserId = userId;
            ServiceId = serviceId;
            FolderId = folderId;
        }

        public override string GetUrl()
        {
            return string.Format(CultureInfo.InvariantCulture, "/folders/v1/user/{0}/service/{1}/folder/{2}", UserId, ServiceId, FolderId);
        }

        public override IDictionary<string, string> GetUrlParameters()
        {
            var parameters = base.GetUrlParameters();
            // Null or empty filters are skipped; with Filter "a" the parameters become format=json
            // and filter=a.
            if(!string.IsNullOrEmpty(Filter))   
            {
                parameters.Add("filter", Filter);
            }
            return parameters;
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.GET;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("UserId", UserId);
            RequestValidator.ValidateRequired("ServiceId", ServiceId);
            RequestValidator.ValidateRequired("FolderId", FolderId);
        }
    }
}
