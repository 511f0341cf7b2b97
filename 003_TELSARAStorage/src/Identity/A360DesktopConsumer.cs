using DotNetOpenAuth.OAuth;

namespace TELSARA.Identity
{
    /// <summary>
    /// The desktop OAuth consumer shared by the storage calls; its Consumer signs them. A null
    /// Consumer means none was set up.
    /// </summary>
    public class A360DesktopConsumer
    {
        public A360DesktopConsumer(DesktopConsumer consumer)
        {
            Consumer = consumer;
        }

        public DesktopConsumer Consumer { get; set; }
    }
}
