/*
 * Contract for an action: an identifier, a code string and untyped metadata.
 */
namespace TELSARA.Computing.Models
{
    public interface IAction
    {
        string Id { get; set; }
        string Code { get; set; }
        object Metadata { get; set; }
    }
}
