#region

using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Reply to a heartbeat. Unlike registration, the state here is plain text, not WorkerState.
    /// </summary>
    public class WorkerHeartbeatResponse : HydrogenResponse
    {
        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     Current state of the worker (REQUIRED).
        /// </summary>
        [JsonProperty("state")]
        public string State { get; set; }
    }
}
