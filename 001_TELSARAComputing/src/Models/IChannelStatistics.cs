/*
 * Queue figures for one channel: queue size, its watermark, and the lowest and highest priority.
 */
namespace TELSARA.Computing.Models
{
    public interface IChannelStatistics
    {
        string ChannelId { get; set; }
        int QueueSize { get; set; }
        int Watermark { get; set; }
        int MinPriority { get; set; }
        int MaxPriority { get; set; }
    }
}
