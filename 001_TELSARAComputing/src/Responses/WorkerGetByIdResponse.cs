/*
 * Carries the single Worker read from the JSON key worker.
 */
using Newtonsoft.Json;
using TELSARA.Computing.Models;

namespace TELSARA.Computing.Responses
{
    public class WorkerGetByIdResponse : HydrogenResponse
    {
        [JsonProperty("worker")]
        public Worker Worker { get; set; }
    }
}
