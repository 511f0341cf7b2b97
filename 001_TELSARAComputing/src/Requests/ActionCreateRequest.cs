/*
 * Describes a POST that creates an action at /action/v2/{ActionId}. It sends the action code and
 * optional JSON-serialized metadata as form fields, with the x-ads-force header set to true.
 * HydrogenClient.Execute calls Validate, GetUrl, GetHttpMethod, GetRequestHeaders and
 * GetFormParameters on it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using Newtonsoft.Json;
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;

namespace TELSARA.Computing.Requests
{
    public class ActionCreateRequest : HydrogenProvisioningRequest<GeneralResponse>
    {
        public String ActionId { get; set; }

        public String ActionCode { get; set; }

        public Object Metadata { get; set; }

        public ActionCreateRequest(
            String actionId,
            String actionCode)
        {
            ActionId = actionId;

            ActionCode = actionCode;
        }

        public override String GetUrl()
        {
            // Example: ActionId abc gives /action/v2/abc, which Execute appends to the server URL.
            return String.Format(CultureInfo.InvariantCulture, "/action/v2/{0}", ActionId);
        }

        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.POST;
        }

        public override void Validate()
        {
            // Only ActionId is checked; ActionCode and Metadata may be null.
            RequestValidator.ValidateRequired("ActionId", ActionId);
        }

        public override IDictionary<String, String> GetFormParameters()
        {
            var pamaters = _CreateDefaultUrlPamaters();
            // Metadata is sent as a single JSON string field; when it is null, null is passed as
            // the value.
            pamaters.Add("action-metadata", (Metadata != null) ? JsonConvert.SerializeObject(Metadata) : null);
            pamaters.Add("action-code", ActionCode);
            return pamaters;
        }

        public override IDictionary<String, String> GetRequestHeaders()
        {
            var headers = base.GetRequestHeaders();
            headers.Add("x-ads-force", "true");
            return headers;
        }
    }
}
