/*
 * GET request for one action by id, built on the provisioning base. Because that base adds no
 * query parameters, the URL is the path alone, and the response binds to ActionGetResponse.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using System.Globalization;

namespace TELSARA.Computing.Requests
{
    public class ActionGetRequest: HydrogenProvisioningRequest<ActionGetResponse>
    {
        #region Properties
        public string ActionId { get; set; }
        #endregion

        #region Constructor
        public ActionGetRequest(string actionId)
        {
            ActionId = actionId;
        }
        #endregion

        #region IHydrogenRequest
        public override string GetUrl()
        {
            // ActionId "a1" gives /action/v2/a1, with the id inserted unescaped.
            return string.Format(CultureInfo.InvariantCulture, "/action/v2/{0}", ActionId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.GET;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("Id", ActionId);
        }
        #endregion
    }
}
