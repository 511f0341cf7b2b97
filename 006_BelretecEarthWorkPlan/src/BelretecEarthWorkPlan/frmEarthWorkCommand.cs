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
}
