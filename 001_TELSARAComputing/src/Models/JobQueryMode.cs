/*
 * Three job query modes, named channel, product and graph.
 */
namespace TELSARA.Computing.Models
{
    public enum JobQueryMode
    {
        channel,
        product,
        graph
    }
}
