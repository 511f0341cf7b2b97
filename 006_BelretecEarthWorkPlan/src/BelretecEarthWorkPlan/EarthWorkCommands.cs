using System.Drawing.Design;
using System.Windows.Forms;
using Autodesk.AutoCAD.Interop.Common;
using Microsoft.VisualBasic;


namespace BelretecEarthWorkPlan
{
    /// <summary>
    /// Signature for handlers receiving a PropertySpecEventArgs from the sender.
    /// </summary>
    public delegate void PropertySpecEventHandler(object sender, PropertySpecEventArgs e);

    /// <summary>
    /// Event data of PropertySpecEventHandler.
    /// </summary>
    public class PropertySpecEventArgs : System.EventArgs
    {
    }

    /// <summary>
    /// The host command that opens the earthwork construction plan dialog.
    /// </summary>
    public class EarthWorkCommands
    {
        [Autodesk.AutoCAD.Runtime.CommandMethod("EarthWorkPlan")]
        public void EarthWorkPlan()
        {
            using (EarthWorkConstructionPlanUI form = new EarthWorkConstructionPlanUI())
                form.ShowPlanDialog();
        }
    }
}
