// Stand-in for the parts of the CAD host's application object used only by 006: the automation application
// object and the alert box (its text goes to the host's output).

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        private static Interop.AcadApplication acadApplication;

        /// <summary>The host's automation application object.</summary>
        public static object AcadApplication => acadApplication ?? (acadApplication = new Interop.AcadApplication());

        public static void ShowAlertDialog(string message) => HostSession.Out.WriteLine(message);
    }
}
