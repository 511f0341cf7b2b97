/*
 * Empty response for worker unregistration; it reads nothing beyond what HydrogenResponse defines.
 */
namespace TELSARA.Computing.Responses
{
    public class WorkerUnregisterResponse : HydrogenResponse
    {
    }
}
