/*
 * DELETE request for one provisioner, addressed by id in the path. It replaces the base's default
 * exception handler with ProvisionerDeleteWebExceptionHandler.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using System.Globalization;
using TELSARA.Computing.WebExceptionHandlers;
using Newtonsoft.Json;

namespace TELSARA.Computing.Requests
{
    public class ProvisionerDeleteRequest: HydrogenProvisioningRequest<ProvisionerDeleteResponse>
    {
        #region Properties

        public string ProvisionerId { get; set; }

        #endregion

        #region Constructor

        public ProvisionerDeleteRequest(string provisionerId)
        {
            ProvisionerId = provisionerId;
        }

        #endregion

        #region IHydrogenRequest

        public override string GetUrl()
        {
            // ProvisionerId "p1" gives /provisioner/v2/p1.
            return string.Format(CultureInfo.InvariantCulture, "/provisioner/v2/{0}", ProvisionerId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.DELETE;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("ProvisionerId", ProvisionerId);
        }
        /// <summary>
        /// Failures of this request go to the provisioner-delete handler instead of the base
        /// class's WebExceptionHandler.
        /// </summary>
        public override IWebExceptionHandler GetWebExceptionHandler()
        {
            return new ProvisionerDeleteWebExceptionHandler();
        }
        #endregion
    }
}
