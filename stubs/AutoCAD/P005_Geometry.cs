// Stand-in for the CAD host's 2d curve geometry (Autodesk.AutoCAD.Geometry) used by 005: the line and arc
// segments of a polyline, and the integer list that transients take.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Point3d
    {
        /// <summary>The point of the plane at the plane's own 2d coordinates.</summary>
        public Point3d(Plane plane, Point2d point) : this(point.Convert3d(plane).ToArray()) { }
    }

    public partial class LineSegment2d
    {
        public LineSegment2d(Point2d start, Point2d end) { StartPoint = start; EndPoint = end; }
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public double Length => StartPoint.GetDistanceTo(EndPoint);
        /// <summary>The unit vector from start to end.</summary>
        public Vector2d Direction => StartPoint.GetVectorTo(EndPoint).GetNormal();
    }

    /// <summary>A circular arc from StartPoint to EndPoint, counter-clockwise or clockwise (IsClockWise). Its
    /// angles are counted in the arc's own sense, so EndAngle - StartAngle is the swept angle.</summary>
    public partial class CircularArc2d
    {
        /// <summary>The arc of a polyline segment with the given bulge (tan of a quarter of the swept angle,
        /// positive counter-clockwise).</summary>
        internal CircularArc2d(Point2d start, Point2d end, double bulge)
        {
            StartPoint = start; EndPoint = end;
            IsClockWise = bulge < 0;
            Vector2d chord = start.GetVectorTo(end);
            Vector2d left = new Vector2d(-chord.Y, chord.X);
            Center = start + chord * 0.5 + left * ((1 - bulge * bulge) / (4 * bulge));
            Radius = Center.GetDistanceTo(start);
            double sweep = 4 * Math.Atan(Math.Abs(bulge));
            double a = Math.Atan2(start.Y - Center.Y, start.X - Center.X);
            StartAngle = Plane.Normalize(IsClockWise ? -a : a);
            EndAngle = StartAngle + sweep;
        }
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public Point2d Center { get; }
        public double Radius { get; }
        public double StartAngle { get; }
        public double EndAngle { get; }
        public bool IsClockWise { get; }
    }

    public partial class IntegerCollection : List<int>
    {
        public IntegerCollection() { }
    }
}
