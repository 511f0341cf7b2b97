// Stand-in for the CAD host's selection (Autodesk.AutoCAD.EditorInput): SelectAll and SelectCrossingWindow with
// a SelectionFilter, and the editor's user interaction that moves a modal dialog out of the way while the
// command line prompts, as 007 uses them. A filter matches an entity that has every listed registered
// application's XData (DXF 1001), the only kind of filter item 007 gives.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.AutoCAD.EditorInput
{
    public partial class SelectionFilter
    {
        private readonly TypedValue[] values;
        public SelectionFilter(TypedValue[] value) { values = value ?? new TypedValue[0]; }
        public TypedValue[] GetFilter() => values.ToArray();

        internal bool Matches(Entity e)
        {
            foreach (TypedValue v in values)
            {
                if (v.TypeCode != (short)DxfCode.ExtendedDataRegAppName)
                    throw new NotSupportedException("The stand-in filters by registered application (1001) only, not by " + v.TypeCode + ".");
                if (e.GetXDataForApplication((string)v.Value) == null) return false;
            }
            return true;
        }
    }

    public partial class SelectionSet
    {
        private readonly ObjectId[] ids;
        internal SelectionSet(ObjectId[] ids) { this.ids = ids; }
        public int Count => ids.Length;
        public ObjectId[] GetObjectIds() => ids.ToArray();
    }

    public partial class PromptSelectionResult : PromptResult
    {
        internal PromptSelectionResult(ObjectId[] ids) : base(ids.Length > 0 ? PromptStatus.OK : PromptStatus.Error, null)
        {
            Value = ids.Length > 0 ? new SelectionSet(ids) : null;
        }
        /// <summary>Null when nothing was selected.</summary>
        public SelectionSet Value { get; }
    }

    /// <summary>Ends the user interaction: the dialog comes back.</summary>
    public sealed partial class EditorUserInteraction : IDisposable
    {
        private Form form;
        internal EditorUserInteraction(Form form) { this.form = form; }
        public void End()
        {
            if (form != null && !form.IsDisposed) form.Visible = true;
            form = null;
        }
        public void Dispose() => End();
    }

    public sealed partial class Editor
    {
        /// <summary>Every entity of the drawing that the filter matches.</summary>
        public PromptSelectionResult SelectAll(SelectionFilter filter) =>
            new PromptSelectionResult(Entities().Where(e => filter == null || filter.Matches(e)).Select(e => e.ObjectId).ToArray());

        /// <summary>The entities the filter matches that lie inside the window or cross its border.</summary>
        public PromptSelectionResult SelectCrossingWindow(Point3d pt1, Point3d pt2, SelectionFilter filter)
        {
            double x0 = Math.Min(pt1.X, pt2.X), x1 = Math.Max(pt1.X, pt2.X), y0 = Math.Min(pt1.Y, pt2.Y), y1 = Math.Max(pt1.Y, pt2.Y);
            return new PromptSelectionResult(Entities()
                .Where(e => (filter == null || filter.Matches(e)) && Crosses(Outline(e), x0, y0, x1, y1))
                .Select(e => e.ObjectId).ToArray());
        }

        /// <summary>Hides the dialog (the modal form of the control) until the returned object is disposed.</summary>
        public EditorUserInteraction StartUserInteraction(Control modalForm)
        {
            Form form = modalForm?.FindForm();
            if (form != null) form.Visible = false;
            return new EditorUserInteraction(form);
        }

        private IEnumerable<Entity> Entities() =>
            Document.Database.objects.Values.OfType<Entity>().Where(e => !e.IsErased && !e.OwnerId.IsNull).ToList();

        /// <summary>The outline of an entity as a chain of points; a lone point for a kind without one.</summary>
        private static List<Point2d> Outline(Entity e)
        {
            switch (e)
            {
                case Line l: return new List<Point2d> { new Point2d(l.StartPoint.X, l.StartPoint.Y), new Point2d(l.EndPoint.X, l.EndPoint.Y) };
                case Polyline p:
                    var pts = Enumerable.Range(0, p.NumberOfVertices).Select(p.GetPoint2dAt).ToList();
                    if (p.Closed && pts.Count > 0) pts.Add(pts[0]);
                    return pts;
                case Alignment a: return a.path.ToList();
                case Table t:
                    double x = t.Position.X, y = t.Position.Y;
                    return new List<Point2d> { new Point2d(x, y), new Point2d(x + t.Width, y), new Point2d(x + t.Width, y - t.Height), new Point2d(x, y - t.Height), new Point2d(x, y) };
                default: return new List<Point2d>();
            }
        }

        /// <summary>True when a point of the chain is in the window or one of its segments crosses it.</summary>
        private static bool Crosses(List<Point2d> pts, double x0, double y0, double x1, double y1)
        {
            if (pts.Any(p => p.X >= x0 && p.X <= x1 && p.Y >= y0 && p.Y <= y1)) return true;
            for (int i = 0; i + 1 < pts.Count; i++)
            {
                // Clip the segment against the window (Liang-Barsky): it crosses when some part remains.
                double t0 = 0, t1 = 1, dx = pts[i + 1].X - pts[i].X, dy = pts[i + 1].Y - pts[i].Y;
                double[] p = { -dx, dx, -dy, dy }, q = { pts[i].X - x0, x1 - pts[i].X, pts[i].Y - y0, y1 - pts[i].Y };
                bool inside = true;
                for (int k = 0; k < 4 && inside; k++)
                {
                    if (p[k] == 0) { if (q[k] < 0) inside = false; continue; }
                    double r = q[k] / p[k];
                    if (p[k] < 0) t0 = Math.Max(t0, r); else t1 = Math.Min(t1, r);
                    if (t0 > t1) inside = false;
                }
                if (inside) return true;
            }
            return false;
        }
    }
}
