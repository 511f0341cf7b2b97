using System.Runtime.Serialization;

namespace TELSARA.Computing.Models
{
    /// <summary>
    /// Serialized through the EnumMember values, not the member names.
    /// </summary>
    [DataContract]
    public enum JobState
    {
        /// <summary>
        /// The job has been idling and not indexed by the Hydrogen API
        /// </summary>
        [EnumMember(Value = "idle")]
        Idle,
        /// <summary>
        /// The job has been indexed and queued by the Hydrogen API
        /// </summary>
        [EnumMember(Value = "queued")]
        Queued,
        /// <summary>
        /// The job has been delivered to a hydrogen Worker
        /// </summary>
        [EnumMember(Value = "delivered")]
        Delivered,
        /// <summary>
        /// The job is being processed by a Hydrogen worker
        /// </summary>
        [EnumMember(Value = "busy")]
        Busy,
        /// <summary>
        /// The job has been cancelled, i.e. the requestor has requested this job to be omitted
        /// </summary>
        [EnumMember(Value = "cancelled")]
        Cancelled,
        /// <summary>
        /// The job has been processed in full
        /// </summary>
        [EnumMember(Value = "complete")]
        Complete,
        /// <summary>
        /// The job has been aborted, due to an error of the system or similar
        /// </summary>
        [EnumMember(Value = "aborted")]
        Aborted,
        /// <summary>
        /// The job has been queued, but timed out
        /// </summary>
        [EnumMember(Value = "timed out")]
        TimedOut
    }
}
