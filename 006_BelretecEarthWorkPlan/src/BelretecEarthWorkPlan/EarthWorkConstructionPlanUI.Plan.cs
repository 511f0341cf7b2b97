/*
 * Computes an earthwork grid plan for a pair of surfaces and draws it into model space as lines
 * and text. DrawEarthWorkSurf and DrawEarthWorkPline choose the extent: either the overlap of the
 * two surfaces' point extents, or a boundary polyline's bounding box together with its vertices.
 * Both hand that extent to DrawPlan. DrawPlan samples both surfaces at grid nodes aligned to the
 * origin and interval and takes h as finished minus existing. It works out each cell's fill and
 * cut with GridVolume or AccurateVolume, then draws the cells, node labels and totals. Every drawn
 * entity is tagged with XData holding the name "existing@finished". DeleteThisEarthWorkEntities
 * finds entities by that tag, so an earlier plan for the same pair can be erased.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.BELRETEC.Interop.Land;

namespace BelretecEarthWorkPlan
{
    /// <summary>
    /// The earthwork grid plan: elevations of both surfaces at the grid nodes, the cut and fill
    /// of every cell and their totals, drawn into model space.
    /// </summary>
    public partial class EarthWorkConstructionPlanUI
    {
        /// <summary>
        /// XData application under which every entity of a plan carries the plan's name.
        /// </summary>
        public const string PlanXDataApplication = "BELRETEC_EARTHWORKPLAN";

        /// <summary>
        /// Sub-cells per side of a cell in the accurate calculation.
        /// </summary>
        private const int AccurateDivisions = 4;

        /// <summary>
        /// Slack in the rounding of node indices, so a node lying on an extent edge still counts
        /// when floating-point error puts it just outside.
        /// </summary>
        private const double GridTolerance = 1e-9;

        /// <summary>
        /// Erases every entity an earlier Create drew for this surface pair.
        /// </summary>
        private void DeleteThisEarthWorkEntities(ref EO_Setting setting, string earthWorkEntityName)
        {
            // Matches are collected first and erased after the loop, so the model space collection
            // is not changed while it is being enumerated.
            List<AcadEntity> planEntities = new List<AcadEntity>();
            foreach (AcadEntity entity in EWPApplication.BelretecXDocument.ModelSpace)
            {
                object types, values;
                // The values array holds the application name at index 0 and the plan name at
                // index 1, as DrawPlan writes them. An entity without this application's XData
                // yields no array and is skipped.
                entity.GetXData(PlanXDataApplication, out types, out values);
                object[] data = values as object[];
                if (data != null && data.Length > 1 && earthWorkEntityName.Equals(data[1]))
                    planEntities.Add(entity);
            }
            foreach (AcadEntity entity in planEntities)
                entity.Delete();
        }

        /// <summary>
        /// Draws the plan over the part where both surfaces have elevations.
        /// </summary>
        private bool DrawEarthWorkSurf(string existingSurfaceName, string finishedSurfaceName, ref EO_Setting setting,
            double oriX, double oriY, ref ProgressBar cellProgressBar, ref ProgressBar rowProgressBar)
        {
            BelretecSurface existing = g_oAllSurfs[existingSurfaceName];
            BelretecSurface finished = g_oAllSurfs[finishedSurfaceName];
            double[] existingExtent = SurfaceExtent(existing);
            double[] finishedExtent = SurfaceExtent(finished);
            // Takes the intersection of the two extents: the larger of the minima and the smaller
            // of the maxima. For example, existing x 0..100 and finished x 20..150 give x 20..100.
            // Without overlap, max falls below min and the node counts drop to zero or below.
            double[] min = { Math.Max(existingExtent[0], finishedExtent[0]), Math.Max(existingExtent[1], finishedExtent[1]) };
            double[] max = { Math.Min(existingExtent[2], finishedExtent[2]), Math.Min(existingExtent[3], finishedExtent[3]) };
            // There is no boundary here, so every node with both elevations takes part.
            return DrawPlan(existingSurfaceName + "@" + finishedSurfaceName, existing, finished, setting,
                oriX, oriY, min, max, null, rowProgressBar);
        }

        /// <summary>
        /// Draws the plan over the boundary's extent, with only the cells inside the boundary.
        /// </summary>
        private bool DrawEarthWorkPline(string existingSurfaceName, string finishedSurfaceName, AcadLWPolyline boundary,
            ref EO_Setting setting, double oriX, double oriY, ref ProgressBar cellProgressBar, ref ProgressBar rowProgressBar)
        {
            double[] max = new double[2];
            double[] min = new double[2];
            List<double[]> vertices = new List<double[]>();
            Database database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            // The COM handle is a hexadecimal string; it is turned into a database Handle and
            // ObjectId so the polyline can be read through the managed API.
            ObjectId boundaryId = database.GetObjectId(false, new Handle(Convert.ToInt64(boundary.Handle, 16)), 0);
            using (EWPObjectReader<Polyline> reader = new EWPObjectReader<Polyline>(boundaryId))
            {
                // The bounding box sets the grid extent. Only vertex positions are kept, so
                // InsideBoundary treats each edge as a straight segment.
                Utilities.Polyline_GetBoundingBox(reader.DbObject, ref max, ref min);
                for (int i = 0; i < reader.DbObject.NumberOfVertices; i++)
                    vertices.Add(new[] { reader.DbObject.GetPoint2dAt(i).X, reader.DbObject.GetPoint2dAt(i).Y });
            }
            return DrawPlan(existingSurfaceName + "@" + finishedSurfaceName, g_oAllSurfs[existingSurfaceName],
                g_oAllSurfs[finishedSurfaceName], setting, oriX, oriY, min, max, vertices, rowProgressBar);
        }

        /// <summary>
        /// Returns false, with nothing drawn, when no cell has all four corners valid; the progress
        /// bar advances once per row of cells.
        /// </summary>
        private bool DrawPlan(string name, BelretecSurface existing, BelretecSurface finished, EO_Setting setting,
            double oriX, double oriY, double[] min, double[] max, List<double[]> boundary, ProgressBar progressBar)
        {
            double dx = setting.XSpace, dy = setting.YSpace;
            // Grid indices of the first and last node inside the extent.
            int i0 = (int)Math.Ceiling((min[0] - oriX) / dx - GridTolerance);
            int j0 = (int)Math.Ceiling((min[1] - oriY) / dy - GridTolerance);
            int nx = (int)Math.Floor((max[0] - oriX) / dx + GridTolerance) - i0 + 1;
            int ny = (int)Math.Floor((max[1] - oriY) / dy + GridTolerance) - j0 + 1;

            // Node elevations; h = F - E, NaN where the node is off a surface or outside the boundary.
            double[,] e = new double[Math.Max(nx, 0), Math.Max(ny, 0)];
            double[,] f = new double[Math.Max(nx, 0), Math.Max(ny, 0)];
            double[,] h = new double[Math.Max(nx, 0), Math.Max(ny, 0)];
            for (int i = 0; i < nx; i++)
            {
                for (int j = 0; j < ny; j++)
                {
                    double x = oriX + (i0 + i) * dx, y = oriY + (j0 + j) * dy;
                    e[i, j] = Elevation(existing, x, y);
                    f[i, j] = Elevation(finished, x, y);
                    // A NaN elevation on either surface also makes h NaN, since arithmetic with
                    // NaN stays NaN.
                    h[i, j] = (boundary == null || InsideBoundary(boundary, x, y)) ? f[i, j] - e[i, j] : double.NaN;
                }
            }

            AcadModelSpace modelSpace = EWPApplication.BelretecXDocument.ModelSpace;
            List<AcadEntity> drawn = new List<AcadEntity>();
            // Text height is one twelfth of the shorter interval; for 10 by 20 it is about 0.833.
            double textHeight = Math.Min(dx, dy) / 12.0;
            double[] rowFill = new double[Math.Max(ny, 0)], rowCut = new double[Math.Max(ny, 0)];
            double[] columnFill = new double[Math.Max(nx, 0)], columnCut = new double[Math.Max(nx, 0)];
            double totalFill = 0.0, totalCut = 0.0;
            // These start values leave lastI at -1 when no cell is counted, and that case is
            // reported below.
            int firstI = nx, lastI = -1, firstJ = ny, lastJ = -1;
            progressBar.Minimum = 0;
            // One step per row of cells; Math.Max keeps Maximum at 1 or more, even for a single
            // row.
            progressBar.Maximum = Math.Max(ny - 1, 1);
            progressBar.Value = 0;
            for (int j = 0; j < ny - 1; j++)
            {
                for (int i = 0; i < nx - 1; i++)
                {
                    if (!CellDrawn(h, i, j))
                        continue;
                    double x = oriX + (i0 + i) * dx, y = oriY + (j0 + j) * dy;
                    // Corners run counterclockwise from the lower left. AccurateVolume's bilinear
                    // fallback depends on this order.
                    double[] corners = { h[i, j], h[i + 1, j], h[i + 1, j + 1], h[i, j + 1] };
                    double fill, cut;
                    if (setting.AccurateCalculate)
                        AccurateVolume(existing, finished, x, y, dx, dy, corners, out fill, out cut);
                    else
                        GridVolume(dx * dy, corners, out fill, out cut);
                    rowFill[j] += fill;
                    rowCut[j] += cut;
                    columnFill[i] += fill;
                    columnCut[i] += cut;
                    totalFill += fill;
                    totalCut += cut;
                    firstI = Math.Min(firstI, i);
                    lastI = Math.Max(lastI, i);
                    firstJ = Math.Min(firstJ, j);
                    lastJ = Math.Max(lastJ, j);

                    // The lower and left edges of every cell, the upper and right ones where no
                    // drawn cell follows.
                    drawn.Add(modelSpace.AddLine(new[] { x, y, 0.0 }, new[] { x + dx, y, 0.0 }));
                    drawn.Add(modelSpace.AddLine(new[] { x, y, 0.0 }, new[] { x, y + dy, 0.0 }));
                    // A shared edge is drawn only once: the upper edge is also the lower edge of
                    // the cell above, when that cell is drawn.
                    if (!CellDrawn(h, i, j + 1))
                        drawn.Add(modelSpace.AddLine(new[] { x, y + dy, 0.0 }, new[] { x + dx, y + dy, 0.0 }));
                    if (!CellDrawn(h, i + 1, j))
                        drawn.Add(modelSpace.AddLine(new[] { x + dx, y, 0.0 }, new[] { x + dx, y + dy, 0.0 }));
                    // Fill is placed just above the cell centre and cut just below it.
                    AddText(modelSpace, drawn, "+" + Utilities.FormatDouble(fill, 2), x + dx / 2 - 2 * textHeight, y + dy / 2 + textHeight / 2, textHeight);
                    AddText(modelSpace, drawn, "-" + Utilities.FormatDouble(cut, 2), x + dx / 2 - 2 * textHeight, y + dy / 2 - 1.5 * textHeight, textHeight);
                }
                progressBar.Value = j + 1;
                progressBar.Refresh();
            }
            // No cell was counted, so no entity has been added yet when this returns false.
            if (lastI < 0)
            {
                EWPApplication.MessageBox(Properties.Resources.PromptNoGridCell);
                return false;
            }

            // Node labels: construction height upper left, finished elevation upper right,
            // existing elevation lower right.
            for (int i = 0; i < nx; i++)
            {
                for (int j = 0; j < ny; j++)
                {
                    // A node is labelled wherever h is defined, even if no drawn cell uses it.
                    if (double.IsNaN(h[i, j]))
                        continue;
                    double x = oriX + (i0 + i) * dx, y = oriY + (j0 + j) * dy;
                    string height = Utilities.RoundVal(h[i, j], 2, BelretecRoundingType.belretecRoundBasic);
                    // A plus sign is added only for positive heights.
                    AddText(modelSpace, drawn, (h[i, j] > 0 ? "+" : "") + height, x - 5 * textHeight, y + textHeight / 2, textHeight);
                    AddText(modelSpace, drawn, Utilities.RoundVal(f[i, j], 2, BelretecRoundingType.belretecRoundBasic), x + textHeight / 2, y + textHeight / 2, textHeight);
                    AddText(modelSpace, drawn, Utilities.RoundVal(e[i, j], 2, BelretecRoundingType.belretecRoundBasic), x + textHeight / 2, y - 1.5 * textHeight, textHeight);
                }
            }

            // Bounds of the drawn cells. lastI + 1 is used because a cell's index is that of its
            // lower-left node.
            double left = oriX + (i0 + firstI) * dx, right = oriX + (i0 + lastI + 1) * dx;
            double bottom = oriY + (j0 + firstJ) * dy, top = oriY + (j0 + lastJ + 1) * dy;
            if (setting.DrawHorVerStatTable)
            {
                // Row totals go to the right of each row at mid-height, and column totals go below
                // the plan.
                for (int j = firstJ; j <= lastJ; j++)
                    AddText(modelSpace, drawn, string.Format(Properties.Resources.FormatFillCut, Utilities.FormatDouble(rowFill[j], 2), Utilities.FormatDouble(rowCut[j], 2)),
                        right + textHeight, oriY + (j0 + j + 0.5) * dy, textHeight);
                for (int i = firstI; i <= lastI; i++)
                    AddText(modelSpace, drawn, string.Format(Properties.Resources.FormatFillCut, Utilities.FormatDouble(columnFill[i], 2), Utilities.FormatDouble(columnCut[i], 2)),
                        oriX + (i0 + i + 0.5) * dx - 3 * textHeight, bottom - 2.5 * textHeight, textHeight);
            }
            if (setting.DrawStatGridSpace)
            {
                for (int i = firstI; i <= lastI; i++)
                    AddText(modelSpace, drawn, Utilities.FormatDouble(dx, 2), oriX + (i0 + i + 0.5) * dx - textHeight, top + textHeight, textHeight);
                for (int j = firstJ; j <= lastJ; j++)
                    AddText(modelSpace, drawn, Utilities.FormatDouble(dy, 2), left - 6 * textHeight, oriY + (j0 + j + 0.5) * dy, textHeight);
            }
            AddText(modelSpace, drawn, string.Format(Properties.Resources.FormatTotalFill, Utilities.FormatDouble(totalFill, 2)), left, bottom - 4.5 * textHeight, textHeight);
            AddText(modelSpace, drawn, string.Format(Properties.Resources.FormatTotalCut, Utilities.FormatDouble(totalCut, 2)), left, bottom - 6 * textHeight, textHeight);

            // Tag the plan, and turn it onto the rotated grid: the surfaces were turned the other
            // way for the drawing.
            short[] xdataTypes = { (short)DxfCode.ExtendedDataRegAppName, (short)DxfCode.ExtendedDataAsciiString };
            // The plan name goes under the application name; DeleteThisEarthWorkEntities reads it
            // back from index 1.
            object[] xdataValues = { PlanXDataApplication, name };
            foreach (AcadEntity entity in drawn)
            {
                entity.SetXData(xdataTypes, xdataValues);
                // Every entity is turned about Utilities.BasePoint by the angle the dialog parsed.
                if (rotation_angle_value != 0.0)
                    entity.Rotate(Utilities.BasePoint, rotation_angle_value);
            }
            return true;
        }

        private static bool CellDrawn(double[,] h, int i, int j)
        {
            // The bounds check comes first, so h is never indexed past its edge. Asking about a
            // cell in the last row or column returns false.
            return i + 1 < h.GetLength(0) && j + 1 < h.GetLength(1)
                && !double.IsNaN(h[i, j]) && !double.IsNaN(h[i + 1, j]) && !double.IsNaN(h[i + 1, j + 1]) && !double.IsNaN(h[i, j + 1]);
        }

        /// <summary>
        /// Every entity goes into drawn, so that it is tagged and rotated at the end of DrawPlan.
        /// </summary>
        private static void AddText(AcadModelSpace modelSpace, List<AcadEntity> drawn, string text, double x, double y, double height)
        {
            drawn.Add(modelSpace.AddText(text, new[] { x, y, 0.0 }, height));
        }

        /// <summary>
        /// The surface's elevation at the point, NaN where the surface has none.
        /// </summary>
        private static double Elevation(BelretecSurface surface, double x, double y)
        {
            try
            {
                // Any exception from the lookup counts as no elevation at that point.
                return surface.FindElevationAtXY(x, y);
            }
            catch (System.Exception)
            {
                return double.NaN;
            }
        }

        /// <summary>
        /// Minimum x, y and maximum x, y of the surface's points.
        /// </summary>
        private static double[] SurfaceExtent(BelretecSurface surface)
        {
            double[] points = (double[])surface.Points;
            // With no points, the minima stay at MaxValue and the maxima at MinValue, so any
            // overlap computed from this extent is empty.
            double[] extent = { double.MaxValue, double.MaxValue, double.MinValue, double.MinValue };
            // Points are read as flat x, y, z triplets; an incomplete trailing triplet is ignored.
            for (int k = 0; k + 2 < points.Length; k += 3)
            {
                extent[0] = Math.Min(extent[0], points[k]);
                extent[1] = Math.Min(extent[1], points[k + 1]);
                extent[2] = Math.Max(extent[2], points[k]);
                extent[3] = Math.Max(extent[3], points[k + 1]);
            }
            return extent;
        }

        /// <summary>
        /// True inside the closed boundary or on its edge.
        /// </summary>
        private static bool InsideBoundary(List<double[]> boundary, double x, double y)
        {
            bool inside = false;
            // l trails k, starting at the last vertex, so the closing edge from the last vertex
            // back to the first is included.
            for (int k = 0, l = boundary.Count - 1; k < boundary.Count; l = k++)
            {
                double[] a = boundary[l], b = boundary[k];
                double ex = b[0] - a[0], ey = b[1] - a[1];
                double length = Math.Sqrt(ex * ex + ey * ey);
                double along = (x - a[0]) * ex + (y - a[1]) * ey;
                // On-edge test: the cross product gives the distance from the line scaled by the
                // length, and the projection must lie between 0 and length squared. The tolerance
                // grows with the edge length.
                if (Math.Abs((x - a[0]) * ey - (y - a[1]) * ex) <= 1e-7 * Math.Max(length, 1.0)
                    && along >= -1e-7 && along <= length * length + 1e-7)
                    return true;
                // Even-odd ray casting: each edge crossed to the right of the point toggles the
                // result. The division only runs when a and b lie on opposite sides of y, so ey is
                // never zero there.
                if ((a[1] > y) != (b[1] > y) && x < a[0] + (y - a[1]) * ex / ey)
                    inside = !inside;
            }
            return inside;
        }

        /// <summary>
        /// Four-corner grid formulas: one sign gives area times the mean height; mixed signs
        /// give fill = area (sum h+)^2 / (4 sum |h|) and cut likewise.
        /// </summary>
        private static void GridVolume(double area, double[] h, out double fill, out double cut)
        {
            double positive = 0.0, negative = 0.0;
            foreach (double height in h)
            {
                if (height > 0)
                    positive += height;
                else
                    negative -= height;
            }
            // Zero heights add to neither sum. Corners 1, 2, 3, 2 with area 100 give fill 100*8/4
            // = 200. Corners 2, 2, -1, -1 give positive 4 and negative 2, so fill = 1600/24 ≈
            // 66.67 and cut = 400/24 ≈ 16.67.
            if (positive == 0.0 || negative == 0.0)
            {
                fill = area * positive / 4;
                cut = area * negative / 4;
            }
            else
            {
                fill = area * positive * positive / (4 * (positive + negative));
                cut = area * negative * negative / (4 * (positive + negative));
            }
        }

        /// <summary>
        /// The cell in sub-cells sampled on both surfaces, each split into two triangles whose
        /// height is taken as linear, so the volume follows the zero line through them. A sample
        /// off a surface takes the height interpolated between the cell's corners.
        /// </summary>
        private static void AccurateVolume(BelretecSurface existing, BelretecSurface finished, double x, double y,
            double dx, double dy, double[] corners, out double fill, out double cut)
        {
            int n = AccurateDivisions;
            double[,] h = new double[n + 1, n + 1];
            for (int a = 0; a <= n; a++)
            {
                for (int b = 0; b <= n; b++)
                {
                    // u and v are fractions across the cell; with 4 divisions there are 25
                    // samples.
                    double u = (double)a / n, v = (double)b / n;
                    h[a, b] = Elevation(finished, x + u * dx, y + v * dy) - Elevation(existing, x + u * dx, y + v * dy);
                    if (double.IsNaN(h[a, b]))
                        h[a, b] = corners[0] * (1 - u) * (1 - v) + corners[1] * u * (1 - v) + corners[2] * u * v + corners[3] * (1 - u) * v;
                }
            }
            fill = 0.0;
            cut = 0.0;
            // Each sub-cell, dx*dy/n², is split into two triangles; a 10 by 10 cell with n 4 gives
            // 3.125 per triangle.
            double area = dx * dy / (2 * n * n);
            for (int a = 0; a < n; a++)
            {
                for (int b = 0; b < n; b++)
                {
                    // Both triangles share the diagonal from (a, b) to (a+1, b+1).
                    TriangleVolume(area, h[a, b], h[a + 1, b], h[a + 1, b + 1], ref fill, ref cut);
                    TriangleVolume(area, h[a, b], h[a + 1, b + 1], h[a, b + 1], ref fill, ref cut);
                }
            }
        }

        /// <summary>
        /// Fill and cut of a triangle with linearly varying height. Where the zero line crosses
        /// it, the corner alone on its side (h1) holds area h1^3 / (3 (h1 - h2)(h1 - h3)).
        /// </summary>
        private static void TriangleVolume(double area, double h1, double h2, double h3, ref double fill, ref double cut)
        {
            // total is the signed net volume, fill minus cut, over the triangle.
            double total = area * (h1 + h2 + h3) / 3;
            // A triangle whose corners are zero or share one sign falls wholly into one of these
            // two branches.
            if (h1 >= 0 && h2 >= 0 && h3 >= 0)
            {
                fill += total;
                return;
            }
            if (h1 <= 0 && h2 <= 0 && h3 <= 0)
            {
                cut -= total;
                return;
            }
            // Put the corner alone on its side first.
            if ((h2 > 0) != (h1 > 0) && (h2 > 0) != (h3 > 0))
            {
                double t = h1; h1 = h2; h2 = t;
            }
            else if ((h3 > 0) != (h1 > 0) && (h3 > 0) != (h2 > 0))
            {
                double t = h1; h1 = h3; h3 = t;
            }
            // For h1 = 3, h2 = h3 = -1 and area 1: total = 1/3 and alone = 27/48 = 0.5625, so fill
            // is 0.5625 and cut is 0.5625 - 0.3333 ≈ 0.229.
            double alone = area * h1 * h1 * h1 / (3 * (h1 - h2) * (h1 - h3));
            if (h1 > 0)
            {
                fill += alone;
                // Cut follows from net = fill - cut.
                cut += alone - total;
            }
            else
            {
                // With h1 negative, both factors in the denominator are negative and h1³ is
                // negative, so alone is negative and -alone is the cut.
                cut -= alone;
                fill += total - alone;
            }
        }
    }
}
