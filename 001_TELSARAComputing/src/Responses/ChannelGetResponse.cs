/*
 * Response to a channel lookup, binding the JSON "channel" object to a Channel model.
 */
#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    public class ChannelGetResponse : HydrogenResponse
    {
        /// <summary>
        ///     Information about the channel.
        /// </summary>
        [JsonProperty("channel")]
        public Channel Channel { get; set; }
    }
}
