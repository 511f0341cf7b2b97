/*
 * Carries a page count and the array of Feed entries read from the JSON keys pages and feed.
 */
using System;
using Newtonsoft.Json;
using TELSARA.Computing.Models;

namespace TELSARA.Computing.Responses
{
    public class ProvisionerGetFeedResponse : HydrogenResponse
    {
        [JsonProperty("pages")]
        public Int32 Pages { get; set; }

        [JsonProperty("feed")]
        public Feed[] Feeds { get; set; }
    }
}
