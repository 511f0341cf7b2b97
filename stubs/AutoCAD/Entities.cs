// Stand-in for the CAD host's line and lightweight polyline entities (Autodesk.AutoCAD.DatabaseServices),
// the entity kinds shared by 005, 006 and 007. Drawing file kinds "Line" and "Polyline".
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Newtonsoft.Json.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Line : Curve
    {
        private Point3d start, end;

        public Line() { }
        public Line(Point3d pointer1, Point3d pointer2) { start = pointer1; end = pointer2; }

        public Point3d StartPoint { get => start; set { BeforeWrite(); start = value; } }
        public Point3d EndPoint { get => end; set { BeforeWrite(); end = value; } }
        public Vector3d Delta => start.GetVectorTo(end);
        public double Length => Delta.Length;
        /// <summary>The direction in the XY plane, counter-clockwise from the X axis, in [0, 2π).</summary>
        public double Angle => new Vector2d(end.X - start.X, end.Y - start.Y).Angle;
        public Vector3d Normal => Vector3d.ZAxis;

        protected internal override void MoveBy(Vector3d d) { BeforeWrite(); start += d; end += d; }

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            start = DrawingFile.ToPoint3d(j["start"]);
            end = DrawingFile.ToPoint3d(j["end"]);
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["start"] = DrawingFile.ToJson(start);
            j["end"] = DrawingFile.ToJson(end);
        }
    }

    /// <summary>A lightweight polyline: 2d vertices at an elevation, each with the bulge (tan of a quarter of the
    /// included angle, positive counter-clockwise) of the segment that starts there. Drawing file:
    /// "vertices": [[x, y, bulge], ...], "closed", "elevation".</summary>
    public partial class Polyline : Curve
    {
        private readonly List<Point2d> points = new List<Point2d>();
        private readonly List<double> bulges = new List<double>();
        private bool closed;
        private double elevation;

        public Polyline() { }
        public Polyline(int vertices) { }

        public int NumberOfVertices => points.Count;
        public bool Closed { get => closed; set { BeforeWrite(); closed = value; } }
        public double Elevation { get => elevation; set { BeforeWrite(); elevation = value; } }
        public Vector3d Normal => Vector3d.ZAxis;
        public bool HasBulges => bulges.Exists(b => b != 0);

        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth)
        {
            if (index < 0 || index > points.Count) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
            BeforeWrite();
            points.Insert(index, pt);
            bulges.Insert(index, bulge);
        }

        public void RemoveVertexAt(int index) { Check(index); BeforeWrite(); points.RemoveAt(index); bulges.RemoveAt(index); }
        public Point2d GetPoint2dAt(int index) { Check(index); return points[index]; }
        public Point3d GetPoint3dAt(int index) { Check(index); return new Point3d(points[index].X, points[index].Y, elevation); }
        public void SetPointAt(int index, Point2d pt) { Check(index); BeforeWrite(); points[index] = pt; }
        public double GetBulgeAt(int index) { Check(index); return bulges[index]; }
        public void SetBulgeAt(int index, double bulge) { Check(index); BeforeWrite(); bulges[index] = bulge; }

        public Point3d StartPoint => NumberOfVertices == 0 ? Point3d.Origin : GetPoint3dAt(0);
        public Point3d EndPoint => NumberOfVertices == 0 ? Point3d.Origin : closed ? GetPoint3dAt(0) : GetPoint3dAt(NumberOfVertices - 1);

        /// <summary>The length along all segments, arcs included.</summary>
        public double Length
        {
            get
            {
                double sum = 0;
                int n = closed ? points.Count : points.Count - 1;
                for (int i = 0; i < n; i++)
                {
                    double chord = points[i].GetDistanceTo(points[(i + 1) % points.Count]);
                    double b = bulges[i];
                    if (b == 0) { sum += chord; continue; }
                    double delta = 4 * Math.Atan(Math.Abs(b));
                    sum += chord / (2 * Math.Sin(delta / 2)) * delta;
                }
                return sum;
            }
        }

        protected internal override void MoveBy(Vector3d d)
        {
            BeforeWrite();
            for (int i = 0; i < points.Count; i++) points[i] = new Point2d(points[i].X + d.X, points[i].Y + d.Y);
            elevation += d.Z;
        }

        private void Check(int index)
        {
            if (index < 0 || index >= points.Count) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
        }

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            closed = ReadVertices(j, points, bulges);
            elevation = (double?)j["elevation"] ?? 0;
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            WriteVertices(j, points, bulges, closed);
            if (elevation != 0) j["elevation"] = elevation;
        }

        /// <summary>Reads "vertices" ([x, y, bulge] each) into the lists; returns "closed".</summary>
        internal static bool ReadVertices(JObject j, List<Point2d> points, List<double> bulges)
        {
            points.Clear(); bulges.Clear();
            foreach (JToken v in (JArray)j["vertices"] ?? new JArray())
            {
                points.Add(new Point2d((double)v[0], (double)v[1]));
                bulges.Add(((JArray)v).Count > 2 ? (double)v[2] : 0);
            }
            return (bool?)j["closed"] ?? false;
        }

        internal static void WriteVertices(JObject j, List<Point2d> points, List<double> bulges, bool closed)
        {
            var a = new JArray();
            for (int i = 0; i < points.Count; i++) a.Add(new JArray(points[i].X, points[i].Y, bulges[i]));
            j["vertices"] = a;
            j["closed"] = closed;
        }
    }
}
