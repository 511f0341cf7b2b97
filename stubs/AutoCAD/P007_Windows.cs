// Stand-in for the CAD host's colour dialog (Autodesk.AutoCAD.Windows.ColorDialog) as 007 uses it: it chooses
// a colour of the host's index (1-255). The host shows its palette; this one shows a plain number box.
using System.Windows.Forms;
using Autodesk.AutoCAD.Colors;

namespace Autodesk.AutoCAD.Windows
{
    public partial class ColorDialog
    {
        public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByAci, 1);

        public DialogResult ShowDialog()
        {
            using (var form = new Form { Text = "Select Color", FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false, ClientSize = new System.Drawing.Size(220, 80), StartPosition = FormStartPosition.CenterScreen })
            {
                var index = new NumericUpDown { Minimum = 1, Maximum = 255, Value = Color.ColorIndex >= 1 && Color.ColorIndex <= 255 ? Color.ColorIndex : 1, Location = new System.Drawing.Point(12, 12), Width = 80 };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new System.Drawing.Point(40, 46) };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(125, 46) };
                form.Controls.AddRange(new Control[] { index, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                DialogResult r = form.ShowDialog();
                if (r == DialogResult.OK) Color = Color.FromColorIndex(ColorMethod.ByAci, (short)index.Value);
                return r;
            }
        }
    }
}
