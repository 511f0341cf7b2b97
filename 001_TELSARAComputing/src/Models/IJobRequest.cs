namespace TELSARA.Computing.Models
{
    public interface IJobRequest
    {
        /// <summary>
        /// A job a worker receives from a channel.
        /// </summary>
        string Outcome { get; set; }
        string Id { get; set; }
        Owner Owner { get; set; }

        /// <summary>
        /// Context provided by the requestor
        /// </summary>
        object Metadata { get; set; }

    }
}
