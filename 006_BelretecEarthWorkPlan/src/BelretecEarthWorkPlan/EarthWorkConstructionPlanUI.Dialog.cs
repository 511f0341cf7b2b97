/*
 * Builds the earthwork plan dialog and keeps its inputs copied into fields. The constructor fills
 * the surface lists and loads the saved settings into the shared Utilities.EarthWorkSetting. It
 * then calls Input_Changed once, so the fields match the controls from the start. ShowPlanDialog
 * runs a loop: each pick button records itself in m_buttonclick and closes the form. The loop then
 * runs the editor prompt, writes a picked point into the text boxes or keeps a picked polyline in
 * m_PlContour, and shows the form again. Any other close ends the loop.
 */
using System;
using System.Collections;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.BELRETEC.Interop.Land;

namespace BelretecEarthWorkPlan
{
    public partial class EarthWorkConstructionPlanUI
    {
        /// <summary>
        /// Which button closed the dialog: the two that pick something in the drawing open it
        /// again afterwards.
        /// </summary>
        private enum ButtonStatus
        {
            /// <summary>
            /// Set by PickPointButton_Click; ShowPlanDialog then prompts for a point and reopens
            /// the dialog.
            /// </summary>
            PickGridPoint,
            SelectBoundary,
            /// <summary>
            /// ShowPlanDialog resets to this value before each showing, so a close by any other
            /// control ends its loop.
            /// </summary>
            Others
        }

        /// <summary>
        /// Lists the document's surfaces and shows the saved settings.
        /// </summary>
        public EarthWorkConstructionPlanUI()
        {
            InitializeComponent();
            // Item order matters: index 0 is the grid method and index 1 the accurate method,
            // which is how the settings are mapped onto the selection below.
            MethodComboBox.Items.Add(Properties.Resources.NameGridMethod);
            MethodComboBox.Items.Add(Properties.Resources.NameAccuracyMethod);
            g_oAllSurfs = EWPApplication.BelretecXDocument.Surfaces;
            SurfaceArray = new ArrayList();
            // Names are added in the order the collection enumerates them, and the same list feeds
            // both surface combo boxes.
            foreach (BelretecSurface surface in g_oAllSurfs)
                SurfaceArray.Add(surface.Name);
            ExistingSurfaceComboBox.Items.AddRange(SurfaceArray.ToArray());
            FinishedSurfaceComboBox.Items.AddRange(SurfaceArray.ToArray());
            // With no surfaces neither box gets a selection. With three surfaces, existing starts
            // on the first name (index 0) and finished on the last (index 2).
            if (SurfaceArray.Count > 0)
            {
                ExistingSurfaceComboBox.SelectedIndex = 0;
                FinishedSurfaceComboBox.SelectedIndex = SurfaceArray.Count - 1;
            }
            // The saved settings replace the shared Utilities.EarthWorkSetting before the controls
            // are filled from it.
            Utilities.EarthWorkSetting = EO_Setting.ReadFromFile();
            HorizontalIntervalTextBox.Text = Utilities.EarthWorkSetting.XSpace.ToString();
            VerticalIntervalTextBox.Text = Utilities.EarthWorkSetting.YSpace.ToString();
            StatisticalTableCheckBox.Checked = Utilities.EarthWorkSetting.DrawHorVerStatTable;
            DistanceLabelCheckBox.Checked = Utilities.EarthWorkSetting.DrawStatGridSpace;
            MethodComboBox.SelectedIndex = Utilities.EarthWorkSetting.AccurateCalculate ? 1 : 0;
            // Copies the initial control values into the fields, so they hold values even if no
            // input event fires before Create.
            Input_Changed(this, EventArgs.Empty);
        }

        /// <summary>
        /// Shows the dialog as the host's modal dialog until it is closed by Create or Cancel;
        /// the pick buttons close it for the prompt and it comes back with the result.
        /// </summary>
        public void ShowPlanDialog()
        {
            // The editor of the document that is active when the dialog opens is used for every
            // prompt in the loop.
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            do
            {
                m_buttonclick = ButtonStatus.Others;
                // Blocks until the form closes; m_buttonclick then tells which control closed it.
                Application.ShowModalDialog(this);
                if (m_buttonclick == ButtonStatus.PickGridPoint)
                {
                    PromptPointResult point = editor.GetPoint(new PromptPointOptions(Properties.Resources.PromptPickGridPoint));
                    // On cancel or any other status, the text boxes keep their previous values.
                    if (point.Status == PromptStatus.OK)
                    {
                        // The point is stored only as text; Input_Changed parses these boxes into
                        // the grid origin fields.
                        GridPointXTextBox.Text = point.Value.X.ToString();
                        GridPointYTextBox.Text = point.Value.Y.ToString();
                    }
                }
                else if (m_buttonclick == ButtonStatus.SelectBoundary)
                {
                    PromptEntityResult entity = editor.GetEntity(new PromptEntityOptions(Properties.Resources.PromptSelectBoundary));
                    if (entity.Status == PromptStatus.OK)
                    {
                        // The handle of the picked ObjectId, as a string, is looked up in the
                        // document's COM object model; anything that is not a lightweight polyline
                        // gives null.
                        m_PlContour = EWPApplication.BelretecXDocument.HandleToObject(entity.ObjectId.Handle.ToString()) as AcadLWPolyline;
                        // On a wrong pick only a message is printed and m_PlContour stays null;
                        // the dialog reopens either way.
                        if (m_PlContour == null)
                            editor.WriteMessage(Properties.Resources.PromptNotLWPolyline);
                    }
                }
            } while (m_buttonclick != ButtonStatus.Others);
        }

        /// <summary>
        /// Keeps the values CreateButton_Click reads in step with the inputs.
        /// </summary>
        private void Input_Changed(object sender, EventArgs e)
        {
            // A trailing apostrophe is trimmed before parsing; text that still fails to parse sets
            // the origin to 0, because TryParse writes 0 on failure.
            double.TryParse(GridPointXTextBox.Text.TrimEnd('\''), out m_nGridOriX);
            double.TryParse(GridPointYTextBox.Text.TrimEnd('\''), out m_nGridOriY);
            // The intervals are kept as text here, while the two angles are converted at once with
            // Utilities.StringToAngle2.
            horizontal_interval = HorizontalIntervalTextBox.Text;
            vertical_interval = VerticalIntervalTextBox.Text;
            rotation_angle_value = Utilities.StringToAngle2(RotationAngleTextBox.Text);
            angle_between_grid_lines_value = Utilities.StringToAngle2(GridLinesAngleTextBox.Text);
            statistical_table = StatisticalTableCheckBox.Checked;
            distance_label = DistanceLabelCheckBox.Checked;
            // The method is stored as the combo box's display text, not as its index.
            method = MethodComboBox.Text;
        }

        private void PickPointButton_Click(object sender, EventArgs e)
        {
            m_buttonclick = ButtonStatus.PickGridPoint;
            // Closing ends the ShowModalDialog call, after which ShowPlanDialog runs the point
            // prompt.
            Close();
        }

        private void SelectBoundaryButton_Click(object sender, EventArgs e)
        {
            m_buttonclick = ButtonStatus.SelectBoundary;
            Close();
        }
    }
}
