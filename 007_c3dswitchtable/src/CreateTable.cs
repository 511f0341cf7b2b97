using System;
using System.Globalization;
using System.Windows.Forms;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace c3d_switchtable
{
    /// <summary>
    /// Main dialog of the c3d_switchtable command: the preset of the catalogue, the alignment, the
    /// colour, the row and text height and the table type; it draws the table with
    /// Functions.DrawTable. Type 1 lists every turnout, 2 the turnouts of the alignment, 3 the
    /// turnouts picked with Functions.SelectTurnouts.
    /// </summary>
    public partial class CreateTable : System.Windows.Forms.Form
    {
        /// <summary>
        /// The turnouts picked for a table of type 3.
        /// </summary>
        public ObjectIdCollection m_oids = new ObjectIdCollection();

        public CreateTable()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The colour names DrawTable parses, for the entries of Commands.colors: -1 by layer,
        /// -2 by block, 1 to 7 the standard colours, -3 the entry that opens the colour dialog.
        /// </summary>
        internal static string ColorName(short c)
        {
            switch (c)
            {
                case -1: return "By Layer";
                case -2: return "By Block";
                case 1: return "Red";
                case 2: return "Yellow";
                case 3: return "Green";
                case 4: return "Cyan";
                case 5: return "Blue";
                case 6: return "Magenta";
                case 7: return "White";
                case -3: return Ylib.getMsg(22, 52148); // Select colour...
                default: return "Color " + c;
            }
        }

        private void CreateTable_Load(object sender, EventArgs e)
        {
            Text = Ylib.getMsg(22, 52112); // Switch tables
            lblPreset.Text = Ylib.getMsg(22, 52113); // Table preset
            lblAlignment.Text = Ylib.getMsg(22, 52115); // Alignment
            lblColor.Text = Ylib.getMsg(22, 52118); // Colour
            lblRowHeight.Text = Ylib.getMsg(22, 52119); // Row height
            lblTextHeight.Text = Ylib.getMsg(22, 52141); // Text height
            groupBoxType.Text = Ylib.getMsg(22, 52142); // Table type
            radioAll.Text = Ylib.getMsg(22, 52143); // All turnouts
            radioAlignment.Text = Ylib.getMsg(22, 52144); // Turnouts of the alignment
            radioSelected.Text = Ylib.getMsg(22, 52145); // Selected turnouts
            btnDraw.Text = Ylib.getMsg(22, 52146); // Draw
            btnCancel.Text = Ylib.getMsg(22, 52147); // Cancel
            toolTip1.SetToolTip(btnEdit, Ylib.getMsg(22, 52149)); // Edit the table presets
            toolTip1.SetToolTip(btnPick, Ylib.getMsg(22, 52152)); // Pick the turnouts
            toolTip1.SetToolTip(btnColor, Ylib.getMsg(22, 52148)); // Select colour...

            Functions.RefreshTableList(comboBoxPreset);
            Functions.RefreshAlignmentList(comboBoxAlignment);
            foreach (short c in Commands.colors)
            {
                comboBoxColor.Items.Add(ColorName(c));
            }
            comboBoxColor.SelectedIndex = 0;
            RefreshPicked();
        }

        private void RefreshPicked()
        {
            lblPicked.Text = m_oids.Count.ToString();
        }

        /// <summary>
        /// Opens the preset editor on the chosen preset and, after OK, lists the catalogue again
        /// with the preset it returns chosen.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            using (EditTable form = new EditTable())
            {
                string chosen = comboBoxPreset.Text;
                form.m_cSelXMLNode = chosen;
                DialogResult res = form.ShowDialog(this);
                Functions.RefreshTableList(comboBoxPreset);
                int i = comboBoxPreset.FindStringExact(res == DialogResult.OK ? form.m_cSelXMLNode : chosen);
                if (i > -1) comboBoxPreset.SelectedIndex = i;
            }
        }

        private void btnPick_Click(object sender, EventArgs e)
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
            using (ed.StartUserInteraction(this))
            {
                Functions.SelectTurnouts(ref m_oids);
            }
            radioSelected.Checked = true;
            RefreshPicked();
        }

        /// <summary>
        /// The host's colour dialog chooses any colour index; it is listed as "Color N" before the
        /// entry that opens the dialog.
        /// </summary>
        private void btnColor_Click(object sender, EventArgs e)
        {
            Autodesk.AutoCAD.Windows.ColorDialog cd = new Autodesk.AutoCAD.Windows.ColorDialog();
            int last = comboBoxColor.Items.Count - 1;
            if (cd.ShowDialog() == DialogResult.OK)
            {
                string name = "Color " + cd.Color.ColorIndex;
                int i = comboBoxColor.FindStringExact(name);
                if (i < 0)
                {
                    comboBoxColor.Items.Insert(last, name);
                    i = last;
                }
                comboBoxColor.SelectedIndex = i;
            }
            else if (comboBoxColor.SelectedIndex == last)
            {
                comboBoxColor.SelectedIndex = 0;
            }
        }

        private void comboBoxColor_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (comboBoxColor.SelectedIndex == comboBoxColor.Items.Count - 1) btnColor_Click(sender, e);
        }

        private void btnDraw_Click(object sender, EventArgs e)
        {
            double rowHeight, textHeight;
            if (!double.TryParse(textBoxRowHeight.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out rowHeight) || rowHeight <= 0)
            {
                textBoxRowHeight.Focus();
                return;
            }
            if (!double.TryParse(textBoxTextHeight.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out textHeight) || textHeight <= 0)
            {
                textBoxTextHeight.Focus();
                return;
            }
            int type = radioAlignment.Checked ? 2 : radioSelected.Checked ? 3 : 1;
            if (type == 3 && m_oids.Count == 0)
            {
                MessageBox.Show(Ylib.getMsg(22, 52154)); // No turnouts are selected.
                return;
            }
            ObjectIdCollection toids = type == 3 ? m_oids : new ObjectIdCollection();

            Editor ed = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
            using (ed.StartUserInteraction(this))
            {
                Functions.DrawTable(comboBoxPreset.Text, rowHeight, textHeight, comboBoxColor.Text, type, comboBoxAlignment.Text, ref toids);
            }
            DialogResult = DialogResult.OK;
        }
    }
}
