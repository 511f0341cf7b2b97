/*
 * Contract for a provisioner: consumer key and secret, untyped context and metadata, an identifier
 * and a state string.
 */
namespace TELSARA.Computing.Models
{
    public interface IProvisioner
    {
        string ConsumerKey { get; set; }
        string ConsumerSecret { get; set; }
        object Context { get; set; }
        object Metadata { get; set; }
        string Id{ get; set; }
        string State { get; set; }

    }
}
