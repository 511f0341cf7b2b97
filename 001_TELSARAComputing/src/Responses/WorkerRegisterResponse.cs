#region

using TELSARA.Computing.Models;
using Newtonsoft.Json;

#endregion

namespace TELSARA.Computing.Responses
{
    /// <summary>
    /// Reply to registration, giving the worker's state as WorkerState plus optional diagnostic and
    /// worker details.
    /// </summary>
    public class WorkerRegisterResponse : HydrogenResponse
    {
        /// <summary>
        ///     Other specific REST service information (optional).
        /// </summary>
        [JsonProperty("diagnostic")]
        public string Diagnostic { get; set; }

        /// <summary>
        ///     Current state of the worker (required).
        /// </summary>
        [JsonProperty("state")]
        public WorkerState State { get; set; }

        /// <summary>
        ///     Operation outcome (REQUIRED).
        /// </summary>
        [JsonProperty("outcome")]
        public string Outcome { get; set; }

        /// <summary>
        ///     Worker information relevant to the requesting entity (optional).
        /// </summary>
        [JsonProperty("worker")]
        public Worker Worker { get; set; }
    }
}
