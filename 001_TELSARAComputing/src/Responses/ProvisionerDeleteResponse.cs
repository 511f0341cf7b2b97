/*
 * Adds no fields; only members inherited from HydrogenResponse are read.
 */
namespace TELSARA.Computing.Responses
{
    public class ProvisionerDeleteResponse : HydrogenResponse
    {
    }
}
