/*
 * GET request for one feed entry of a provisioner. Both ids go into the path, and as a
 * HydrogenRequest it also adds format=json to the query string.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using System.Globalization;

namespace TELSARA.Computing.Requests
{
    public class ProvisionerGetFeedRequest: HydrogenRequest<ProvisionerGetFeedResponse>
    {
        #region Properties
        public string ProvisionerId { get; set; }

        public string FeedId { get; set; }
        #endregion

        #region Constructor
        public ProvisionerGetFeedRequest(string provisionerId, string feedId)
        {
            ProvisionerId = provisionerId;
            FeedId = feedId;
        }
        #endregion

        #region IHydrogenRequest
        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.GET;
        }

        public override string GetUrl()
        {
            // ProvisionerId "p1" and FeedId "f2" give /provisioner/v2/p1/feed/f2, with both ids
            // inserted unescaped.
            return string.Format(CultureInfo.InvariantCulture, "/provisioner/v2/{0}/feed/{1}", ProvisionerId, FeedId);
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("ProvisionerId", ProvisionerId);
            // Both ids are checked because an empty one would collapse a path segment.
            RequestValidator.ValidateRequired("FeedId", FeedId);
        }
        #endregion
    }
}
