/*
 * Carries the outcome and diagnostic strings read from the JSON reply's outcome and diagnostic
 * keys.
 */
using System;
using Newtonsoft.Json;

namespace TELSARA.Computing.Responses
{
    public class ChannelMetadataUpdateResponse : HydrogenResponse
    {
        [JsonProperty("outcome")]
        public String Outcome { get; set; }

        [JsonProperty("diagnostic")]
        public String Diagnostic { get; set; }
    }
}
