using System.Runtime.Serialization;

namespace TELSARA.Computing.Models
{
    /// <summary>
    /// Without DataContract on the enum, how these EnumMember values are used depends on the
    /// serializer.
    /// </summary>
    public enum WorkerState
    {
        /// <summary>
        /// The worker is active and has been indexed in Hydrogen API
        /// </summary>
        [EnumMember(Value = "running")]
        Running,
        /// <summary>
        /// The worker stopping in Hydrogen API and wait all current jobs to be closed or to timeout
        /// </summary>
        [EnumMember(Value = "stopping")]
        Stopping,
        /// <summary>
        /// The worker and all its jobs are terminated and not indexed in Hydrogen API
        /// </summary>
        [EnumMember(Value = "stopped")]
        Stopped
    }
}
