using System;
using System.Windows.Forms;
using Autodesk.BELRETEC.Interop.Land;
using Autodesk.BELRETEC.Interop.UiLand;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

namespace BelretecEarthWorkPlan
{
    public partial class EarthWorkConstructionPlanUI : Form
    {
        /// <summary>
        ///     表示网格旋转角度
        /// </summary>
        private double rotation_angle_value;
        private double m_nGridOriX;
        private double m_nGridOriY;
        private AcadLWPolyline m_PlContour;
        private EarthWorkConstructionPlanUI.ButtonStatus m_buttonclick;
        private ComboBox FinishedSurfaceComboBox;
        private ComboBox ExistingSurfaceComboBox;
        private TextBox GridPointYTextBox;
        private TextBox GridPointXTextBox;
        private ProgressBar CreatingPlanProgressBar;
        private GroupBox CreatingPlanGroupBox;
        private string horizontal_interval;
        private string vertical_interval;
        private double angle_between_grid_lines_value;
        private bool statistical_table;
        private bool distance_label;
        private string method;
        private System.Collections.ArrayList SurfaceArray;
        private BelretecSurfaces g_oAllSurfs;

        private void CreateButton_Click(object sender, EventArgs e)
        {
            bool planCreated = false;
            CreatingPlanGroupBox.Visible = true;
            CreatingPlanProgressBar.Visible = true;
            string existingSurfaceName = ExistingSurfaceComboBox.Text;
            string finishedSurfaceName = FinishedSurfaceComboBox.Text;
            string earthWorkEntityName = existingSurfaceName + "@" + finishedSurfaceName;
            Utilities.EarthWorkSetting.XSpace = Convert.ToDouble(horizontal_interval.TrimEnd('\''));
            Utilities.EarthWorkSetting.YSpace = Convert.ToDouble(vertical_interval.TrimEnd('\''));
            // Entities already drawn for this existing@finished surface pair are removed once the
            // intervals have read, so running again replaces the plan rather than adding a second
            // one; a grid that cannot be drawn keeps the old plan.
            bool drawable = angle_between_grid_lines_value == 1.570796326794895 && rotation_angle_value != Utilities.ERROR;
            if (drawable)
                DeleteThisEarthWorkEntities(ref Utilities.EarthWorkSetting, earthWorkEntityName);
            Utilities.EarthWorkSetting.DrawHorVerStatTable = statistical_table;
            Utilities.EarthWorkSetting.DrawStatGridSpace = distance_label;
            if (method == Properties.Resources.NameAccuracyMethod)
                Utilities.EarthWorkSetting.AccurateCalculate = true;
            else
                Utilities.EarthWorkSetting.AccurateCalculate = false;
            // Settings are written to file before drawing, so they are saved even if drawing
            // fails.
            Utilities.EarthWorkSetting.WriteToFile();
            ProgressBar empty = new ProgressBar();
            // Only a right angle between grid lines (pi/2, compared exactly) is drawn; any other
            // angle, or a rotation angle that did not read (ERROR), falls to the final else, which
            // reports that and leaves the form open.
            if (rotation_angle_value == 0.0 && angle_between_grid_lines_value == 1.570796326794895)
            {
                if (m_PlContour != null)
                    planCreated = DrawEarthWorkPline(existingSurfaceName, finishedSurfaceName, m_PlContour, ref Utilities.EarthWorkSetting, m_nGridOriX, m_nGridOriY, ref empty, ref CreatingPlanProgressBar);
                else
                    planCreated = DrawEarthWorkSurf(existingSurfaceName, finishedSurfaceName, ref Utilities.EarthWorkSetting, m_nGridOriX, m_nGridOriY, ref empty, ref CreatingPlanProgressBar);
            }
            else if (drawable)
            {
                Utilities.BasePoint[0] = Convert.ToDouble(GridPointXTextBox.Text.TrimEnd('\''));
                Utilities.BasePoint[1] = Convert.ToDouble(GridPointYTextBox.Text.TrimEnd('\''));
                Utilities.BasePoint[2] = 0.0;
                // Both surfaces are rotated by the negative grid angle about the typed base point
                // so the grid becomes axis-aligned for the draw calls; they are rotated back after
                // drawing, so an exception in between leaves them rotated.
                g_oAllSurfs[finishedSurfaceName].Rotate(Utilities.BasePoint, -rotation_angle_value);
                g_oAllSurfs[existingSurfaceName].Rotate(Utilities.BasePoint, -rotation_angle_value);
                if (m_PlContour != null)
                {
                    // The boundary gets the same temporary rotation as the surfaces so it stays
                    // aligned with them, and is restored right after drawing.
                    m_PlContour.Rotate(Utilities.BasePoint, -rotation_angle_value);
                    planCreated = DrawEarthWorkPline(existingSurfaceName, finishedSurfaceName, m_PlContour, ref Utilities.EarthWorkSetting, m_nGridOriX, m_nGridOriY, ref empty, ref CreatingPlanProgressBar);
                    m_PlContour.Rotate(Utilities.BasePoint, rotation_angle_value);
                }
                else
                    planCreated = DrawEarthWorkSurf(existingSurfaceName, finishedSurfaceName, ref Utilities.EarthWorkSetting, m_nGridOriX, m_nGridOriY, ref empty, ref CreatingPlanProgressBar);
                // Undoing the rotation must use the same base point and angle; Utilities.BasePoint
                // is shared, so it must not be changed by the draw calls.
                g_oAllSurfs[finishedSurfaceName].Rotate(Utilities.BasePoint, rotation_angle_value);
                g_oAllSurfs[existingSurfaceName].Rotate(Utilities.BasePoint, rotation_angle_value);
            }
            else
                EWPApplication.MessageBox(Properties.Resources.PromptGridCannotBeDrawn);
            // The button status is reset before the success check, so it is updated whether or not
            // drawing succeeded.
            m_buttonclick = ButtonStatus.Others;
            if (!planCreated)
                return;
            EWPApplication.MessageBox(Properties.Resources.PromptCreateEarthWorkConstructionPlanSucceed);
            Close();
        }

        /// <summary>
        ///     基点坐标寻找的公用类，对于沿任意线段旋转的土方分析计算及图形绘制，首先远心点应该表示在剖面线上
        /// </summary>
        /// <param name="sDgnSurfName">地块曲面对象名称</param>
        public double[] FindBasePoint(string sDgnSurfName)
        {
            BelretecSurface surface = g_oAllSurfs[sDgnSurfName];
            double[] dGridCoordinates = (double[])surface.Points;
            int length = dGridCoordinates.Length;
            double[] dCoordinates = new double[4];
            // Takes x and y of the middle point of the flat x,y,z coordinate array.
            dCoordinates[0] = dGridCoordinates[length / 6 * 3];
            dCoordinates[1] = dGridCoordinates[length / 6 * 3 + 1];
            dCoordinates[2] = dCoordinates[0] + 100.0;
            dCoordinates[3] = dCoordinates[1];
            AcadLWPolyline acadLwPolyline = EWPApplication.BelretecXDocument.ModelSpace.AddLightWeightPolyline(dCoordinates);
            double[] basePoint = new double[3];
            basePoint[0] = dCoordinates[0];
            basePoint[1] = dCoordinates[1];
            basePoint[2] = 0.0;
            acadLwPolyline.Rotate(basePoint, rotation_angle_value);
            AcadLWPolyline perpendicularLine = EWPApplication.BelretecXDocument.ModelSpace.AddLightWeightPolyline(dCoordinates);
            // The second polyline is turned a further pi/2, perpendicular to the first.
            perpendicularLine.Rotate(basePoint, rotation_angle_value + 1.570796326794895);
            double moveDistance = 0.1;
            // The line moves off the surface along the section line; the start of the first line that
            // no longer crosses the surface is the base point.
            while (true)
            {
                object intersectPoints = surface.IntersectWith(acadLwPolyline, AcExtendOption.acExtendBoth);
                if (((double[])intersectPoints).Length == 0)
                {
                    acadLwPolyline.Delete();
                    perpendicularLine.Delete();
                    return basePoint;
                }
                // Each pass moves the line along the normal to the rotated direction, 0.1 further
                // than the pass before, so after n passes the offset is 0.05*n*(n+1); for an angle
                // of 0 the start drops by that amount in y.
                dCoordinates[0] = ((double[])acadLwPolyline.Coordinates)[0] + moveDistance * Math.Sin(rotation_angle_value);
                dCoordinates[1] = ((double[])acadLwPolyline.Coordinates)[1] - moveDistance * Math.Cos(rotation_angle_value);
                dCoordinates[2] = dCoordinates[0] + 100.0;
                dCoordinates[3] = dCoordinates[1];
                acadLwPolyline.Delete();
                basePoint[0] = dCoordinates[0];
                basePoint[1] = dCoordinates[1];
                basePoint[2] = 0.0;
                acadLwPolyline = EWPApplication.BelretecXDocument.ModelSpace.AddLightWeightPolyline(dCoordinates);
                acadLwPolyline.Rotate(basePoint, rotation_angle_value);
                moveDistance += 0.1;
            }
        }

    }
}
