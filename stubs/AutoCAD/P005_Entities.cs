// Stand-in for the CAD host's database kinds used by 005 (Autodesk.AutoCAD.DatabaseServices): arcs, 2d
// polylines, multiline text, angular dimensions, extents, layers, views and unit conversion. Drawing file kind
// "Polyline2d" ("vertices": [[x, y, bulge], ...], "closed"). Arcs, texts and dimensions are only built in
// memory as preview graphics.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Newtonsoft.Json.Linq;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.Colors
{
    public partial struct Transparency
    {
        public Transparency(byte alpha) { Alpha = alpha; }
        public byte Alpha { get; }
    }
}

namespace Autodesk.AutoCAD.Runtime
{
    /// <summary>The class of a kind of object; one instance per type, so classes compare by reference.</summary>
    public sealed partial class RXClass
    {
        static readonly Dictionary<Type, RXClass> classes = new Dictionary<Type, RXClass>();
        RXClass(Type type) { Type = type; }
        internal Type Type { get; }
        internal static RXClass Of(Type type)
        {
            lock (classes)
            {
                if (!classes.TryGetValue(type, out RXClass c)) classes[type] = c = new RXClass(type);
                return c;
            }
        }
    }

    public abstract partial class RXObject
    {
        public static RXClass GetClass(Type type) => RXClass.Of(type);
        /// <summary>A shallow copy of the object.</summary>
        public virtual object Clone() => MemberwiseClone();
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum LineWeight
    {
        ByLayer = -1,
        LineWeight000 = 0,
        LineWeight025 = 25,
    }

    public enum AttachmentPoint
    {
        TopLeft = 1,
        TopCenter = 2,
        TopRight = 3,
        MiddleLeft = 4,
        MiddleCenter = 5,
        MiddleRight = 6,
        BottomLeft = 7,
        BottomCenter = 8,
        BottomRight = 9,
    }

    public enum UnitsValue
    {
        Undefined = 0,
        Inches = 1,
        Feet = 2,
        Miles = 3,
        Millimeters = 4,
        Centimeters = 5,
        Meters = 6,
        Kilometers = 7,
        Yards = 10,
        Decimeters = 14,
    }

    public static partial class UnitsConverter
    {
        static double Meters(UnitsValue u)
        {
            switch (u)
            {
                case UnitsValue.Inches: return 0.0254;
                case UnitsValue.Feet: return 0.3048;
                case UnitsValue.Miles: return 1609.344;
                case UnitsValue.Millimeters: return 0.001;
                case UnitsValue.Centimeters: return 0.01;
                case UnitsValue.Meters: return 1;
                case UnitsValue.Kilometers: return 1000;
                case UnitsValue.Yards: return 0.9144;
                case UnitsValue.Decimeters: return 0.1;
                default: return 1;
            }
        }
        /// <summary>The factor that turns a length in from-units into to-units (Meters to Feet: 3.2808...).</summary>
        public static double GetConversionFactor(UnitsValue from, UnitsValue to) => Meters(from) / Meters(to);
    }

    public partial struct Extents3d
    {
        bool set;
        Point3d min, max;
        public Extents3d(Point3d min, Point3d max) { this.min = min; this.max = max; set = true; }
        public Point3d MinPoint => min;
        public Point3d MaxPoint => max;
        public void AddPoint(Point3d p)
        {
            if (!set) { min = max = p; set = true; return; }
            min = new Point3d(Math.Min(min.X, p.X), Math.Min(min.Y, p.Y), Math.Min(min.Z, p.Z));
            max = new Point3d(Math.Max(max.X, p.X), Math.Max(max.Y, p.Y), Math.Max(max.Z, p.Z));
        }
    }

    public abstract partial class Entity
    {
        public Colors.Transparency Transparency { get; set; }
        public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;
        /// <summary>
        /// Every kind that does not override this throws, Arc among them, whereas in AutoCAD an
        /// arc, a polyline or a dimension reports its extents.
        /// </summary>
        public virtual Extents3d GeometricExtents => throw new Exception(ErrorStatus.InvalidInput, "No extents.");
    }

    public partial struct ObjectId
    {
        public RXClass ObjectClass => Find() is DBObject o ? RXObject.GetClass(o.GetType()) : null;
        public DBObject GetObject(OpenMode mode) => db.TransactionManager.GetObject(this, mode);
    }

    public sealed partial class Database
    {
        public ObjectId LayerTableId => GetSingleton<LayerTable>();
        /// <summary>
        /// Always the null id in this stub, whereas AutoCAD gives the drawing's current dimension
        /// style.
        /// </summary>
        public ObjectId Dimstyle => ObjectId.Null;
    }

    public partial class LayerTable : SymbolTable { }
    public partial class LayerTableRecord : SymbolTableRecord { }
    /// <summary>A view: its centre and size in drawing units.</summary>
    public partial class ViewTableRecord : SymbolTableRecord
    {
        public Point2d CenterPoint { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
    }

    /// <summary>An arc counter-clockwise from StartAngle to EndAngle about Center.</summary>
    public partial class Arc : Curve
    {
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle)
        {
            Center = center; Radius = radius;
            StartAngle = Converter.Normalize(startAngle); EndAngle = Converter.Normalize(endAngle);
        }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
        public double TotalAngle => Converter.Normalize(EndAngle - StartAngle);
        public double Length => Radius * TotalAngle;
        public Point3d StartPoint => At(StartAngle);
        public Point3d EndPoint => At(EndAngle);
        Point3d At(double a) => new Point3d(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a), Center.Z);
    }

    /// <summary>A 2d polyline of vertices with bulges, as the older polyline kind keeps it.</summary>
    public partial class Polyline2d : Curve
    {
        internal readonly List<Point2d> points = new List<Point2d>();
        internal readonly List<double> bulges = new List<double>();
        public bool Closed { get; set; }
        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            Closed = Polyline.ReadVertices(j, points, bulges);
        }
        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            Polyline.WriteVertices(j, points, bulges, Closed);
        }
    }

    public partial class Polyline
    {
        /// <summary>Takes over the vertices, bulges and closure of a 2d polyline.</summary>
        public void ConvertFrom(Entity entity, bool transferId)
        {
            // The transferId argument is ignored here, so the 2d polyline keeps its own id,
            // whereas in AutoCAD a true flag hands that id over to this polyline.
            if (!(entity is Polyline2d p)) throw new Exception(ErrorStatus.WrongObjectType);
            while (NumberOfVertices > 0) RemoveVertexAt(0);
            for (int i = 0; i < p.points.Count; i++) AddVertexAt(i, p.points[i], p.bulges[i], 0, 0);
            Closed = p.Closed;
        }
        Point2d SegmentEnd(int index) => GetPoint2dAt(index + 1 < NumberOfVertices ? index + 1 : 0);
        public LineSegment2d GetLineSegment2dAt(int index)
        {
            if (GetBulgeAt(index) != 0) throw new Exception(ErrorStatus.InvalidInput, "Not a line segment.");
            return new LineSegment2d(GetPoint2dAt(index), SegmentEnd(index));
        }
        public CircularArc2d GetArcSegment2dAt(int index)
        {
            if (GetBulgeAt(index) == 0) throw new Exception(ErrorStatus.InvalidInput, "Not an arc segment.");
            return new CircularArc2d(GetPoint2dAt(index), SegmentEnd(index), GetBulgeAt(index));
        }
    }

    /// <summary>Multiline text; its extents are estimated from the characters and the text height.</summary>
    public partial class MText : Entity
    {
        public Point3d Location { get; set; }
        public double TextHeight { get; set; } = 0.2;
        public string Contents { get; set; } = "";
        public double Rotation { get; set; }
        public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
        public override Extents3d GeometricExtents
        {
            get
            {
                string[] lines = Contents.Split(new[] { "\r\n", "\n", "\\P" }, StringSplitOptions.None);
                int chars = 0;
                foreach (string l in lines) chars = Math.Max(chars, l.Length);
                double w = chars * TextHeight * 0.8, h = lines.Length * TextHeight * 1.5;
                // The box is centred on Location whatever the Attachment and Rotation are, whereas
                // in AutoCAD Location is the attachment point (top-left text runs right and down
                // from it) and rotation turns the box.
                return new Extents3d(new Point3d(Location.X - w / 2, Location.Y - h / 2, Location.Z), new Point3d(Location.X + w / 2, Location.Y + h / 2, Location.Z));
            }
        }
    }

    /// <summary>An angle dimension at center between the rays to the two line points; it measures the side
    /// of the angle that holds arcPoint (so it can exceed π).</summary>
    public partial class Point3AngularDimension : Entity
    {
        /// <summary>
        /// The dimensionStyle argument is dropped in this stub, whereas AutoCAD builds the
        /// dimension with that style.
        /// </summary>
        public Point3AngularDimension(Point3d centerPoint, Point3d xLine1Point, Point3d xLine2Point, Point3d arcPoint, string dimensionText, ObjectId dimensionStyle)
        {
            CenterPoint = centerPoint; XLine1Point = xLine1Point; XLine2Point = xLine2Point; ArcPoint = arcPoint;
            DimensionText = dimensionText;
        }
        public Point3d CenterPoint { get; set; }
        public Point3d XLine1Point { get; set; }
        public Point3d XLine2Point { get; set; }
        public Point3d ArcPoint { get; set; }
        public string DimensionText { get; set; }
        public int Dimaunit { get; set; }
        public int Dimadec { get; set; }
        public double Dimtxt { get; set; }
        public double Dimscale { get; set; }
        public double Measurement
        {
            get
            {
                double a1 = Dir(XLine1Point), sweep = Converter.Normalize(Dir(XLine2Point) - a1);
                return Converter.Normalize(Dir(ArcPoint) - a1) <= sweep ? sweep : 2 * Math.PI - sweep;
            }
        }
        double Dir(Point3d p) => Math.Atan2(p.Y - CenterPoint.Y, p.X - CenterPoint.X);
    }
}
