/*
 * Carries a page count and the list of Worker objects read from the JSON keys pages and workers.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using TELSARA.Computing.Models;

namespace TELSARA.Computing.Responses
{
    public class WorkerGetByFamilyResponse : HydrogenResponse
    {
        [JsonProperty("pages")]
        public Int32 Pages { get; set; }

        [JsonProperty("workers")]
        public List<Worker> Workers { get; set; }
    }
}
