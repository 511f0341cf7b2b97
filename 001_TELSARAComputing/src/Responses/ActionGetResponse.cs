/*
 * Response for an action lookup that binds id, code and metadata, and also implements IAction.
 */
using TELSARA.Computing.Models;
using Newtonsoft.Json;

namespace TELSARA.Computing.Responses
{
    public class ActionGetResponse : HydrogenResponse, IAction
    {
        #region Properties
        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("code")]
        public string Code { get; set; }

        /// <summary>
        /// Dynamic, so Newtonsoft fills it with a JSON token such as a JObject.
        /// </summary>
        [JsonProperty("metadata")]
        public dynamic Metadata { get; set; }
        #endregion
    }
}
