/*
 * PUT request that updates a channel's metadata. It derives from HydrogenRequest, so its query
 * string carries format=json plus the metadata serialized as JSON. The constructor stores both
 * values, and Validate checks each through RequestValidator.
 */
using TELSARA.Computing.Responses;
using TELSARA.Computing.Utils;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Globalization;

namespace TELSARA.Computing.Requests
{
    public class ChannelMetadataUpdateRequest : HydrogenRequest<ChannelMetadataUpdateResponse>
    {
        #region Properties

        public string ChannelId { get; set; }
        /// <summary>
        /// Dynamic, so any object shape can be passed; it is converted to JSON only when
        /// GetUrlParameters runs.
        /// </summary>
        public dynamic Metadata { get; set; }
        #endregion

        #region Constructor
        public ChannelMetadataUpdateRequest(string channelId, dynamic metadata)
        {
            ChannelId = channelId;
            Metadata = metadata;
        }
        #endregion

        #region IHydrogenRequest
        public override HttpMethod GetHttpMethod()
        {
            return HttpMethod.PUT;
        }

        public override string GetUrl()
        {
            return string.Format(CultureInfo.InvariantCulture, "/channel/v2/{0}", ChannelId);
        }

        public override IDictionary<string, string> GetUrlParameters()
        {
            ParameterDictionary p = _CreateDefaultUrlPamaters();

            // The metadata goes into the query string, not the body. A null Metadata still adds
            // the key, with a null value.
            p.Add("channel-metadata", Metadata != null? JsonConvert.SerializeObject(Metadata): null);

            return p;
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("ChannelId", ChannelId);
            RequestValidator.ValidateRequired("Metadata", Metadata);
        }
        #endregion
    }
}
