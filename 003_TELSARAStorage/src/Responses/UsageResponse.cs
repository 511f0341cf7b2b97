/*
 * Reads usage and quota from the service entry whose serviceId is "my".
 */
using System.Linq;
using TELSARA.Storage.Responses.XML;

namespace TELSARA.Storage.Responses
{
    public class UsageResponse
    {
        public long? CurrentUsage { get; set; }
        public long? Quota { get; set; }

        public UsageResponse(Usage usage)
        {
            var myService = usage.Service.ToList().Find(s => s.serviceId == "my");

            // With no "my" entry both values stay null; with several, Find keeps the first.
            if (myService != null)
            {
                CurrentUsage = myService.CurrentUsage;
                Quota = myService.Quota;
            }
        }

    }
}
