using Autodesk.AutoCAD.Interop;
using Autodesk.BELRETEC.Interop.UiLand;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace BelretecEarthWorkPlan
{
    /// <summary>
    /// The host as the add-in reaches it: its alert box and the active document of the
    /// BELRETEC interop API (model space and surfaces).
    /// </summary>
    public static class EWPApplication
    {
        /// <summary>
        /// ProgID of the interop application object that the host hands out.
        /// </summary>
        public const string BelretecApplicationProgId = "BelretecXUiLand.BelretecApplication";

        public static void MessageBox(string message)
        {
            AcadApp.ShowAlertDialog(message);
        }

        public static BelretecDocument BelretecXDocument
        {
            get
            {
                AcadApplication acadApplication = (AcadApplication)AcadApp.AcadApplication;
                BelretecApplication application = (BelretecApplication)acadApplication.GetInterfaceObject(BelretecApplicationProgId);
                return application.ActiveDocument;
            }
        }
    }
}
