// Stand-in for the civil add-on's COGO points and drawing settings used by 005 (Autodesk.Civil.*): points
// with a number, a name and a location, kept in the drawing (drawing file kind "CogoPoint": "number", "name",
// "location": [x, y, z]), and the ambient unit settings the plug-in reads (foot / degree defaults).
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Settings;
using Newtonsoft.Json.Linq;

namespace Autodesk.Civil
{
    public enum AngleUnitType { Degree = 0, Grad = 1, Radian = 2 }
    public enum AngleFormatType { DecimalDegree = 0, DegreeMinuteSecond = 1, DegreeMinuteSecondSpaced = 2, DecimalDegreeMinuteSecond = 3 }
    public enum LinearUnitType { Foot = 0, Meter = 1, Inch = 2, Yard = 3, Mile = 4, Millimeter = 5, Centimeter = 6, Decimeter = 7, Kilometer = 8 }
    public enum ImperialToMetricConversionType { UsSurveyFoot = 0, InternationalFoot = 1 }
}

namespace Autodesk.Civil.Settings
{
    /// <summary>One setting value.</summary>
    public partial class SettingsProperty<T>
    {
        internal SettingsProperty(T value) { Value = value; }
        public T Value { get; set; }
    }

    public partial class SettingsAngle { public SettingsProperty<AngleUnitType> Unit { get; } = new SettingsProperty<AngleUnitType>(AngleUnitType.Degree); }
    public partial class SettingsDirection { public SettingsProperty<AngleFormatType> Format { get; } = new SettingsProperty<AngleFormatType>(AngleFormatType.DegreeMinuteSecond); }
    public partial class SettingsDistance { public SettingsProperty<LinearUnitType> Unit { get; } = new SettingsProperty<LinearUnitType>(LinearUnitType.Foot); }

    /// <summary>The drawing's ambient units: angle unit, direction format and distance unit.</summary>
    public partial class SettingsAmbient
    {
        public SettingsAngle Angle { get; } = new SettingsAngle();
        public SettingsDirection Direction { get; } = new SettingsDirection();
        public SettingsDistance Distance { get; } = new SettingsDistance();
    }

    public partial class SettingsUnitZone
    {
        public ImperialToMetricConversionType ImperialToMetricConversion { get; set; } = ImperialToMetricConversionType.UsSurveyFoot;
    }

    public partial class SettingsDrawing
    {
        public SettingsAmbient AmbientSettings { get; } = new SettingsAmbient();
        public SettingsUnitZone UnitZoneSettings { get; } = new SettingsUnitZone();
    }

    public partial class SettingsRoot
    {
        public SettingsDrawing DrawingSettings { get; } = new SettingsDrawing();
    }
}

namespace Autodesk.Civil.ApplicationServices
{
    public sealed partial class CivilDocument
    {
        private SettingsRoot settings;
        /// <summary>
        /// These settings are built on first use with fixed defaults (degree, degree-minute-second,
        /// foot, US survey foot) and are not read from or written to the drawing file, whereas
        /// Civil 3D keeps them in the drawing.
        /// </summary>
        public SettingsRoot Settings => settings ?? (settings = new SettingsRoot());
        public CogoPointCollection CogoPoints => new CogoPointCollection(Database);
        public ObjectIdCollection GetAllPointIds() => new ObjectIdCollection(CogoPoints.Cast<ObjectId>().ToArray());
    }
}

namespace Autodesk.Civil.DatabaseServices
{
    /// <summary>A surveyed point: number, optional name, location.</summary>
    public partial class CogoPoint : Entity
    {
        private uint number;
        private string name = "";
        private Point3d location;
        public uint PointNumber { get => number; set { BeforeWrite(); number = value; } }
        public string PointName { get => name; set { BeforeWrite(); name = value ?? ""; } }
        public Point3d Location => location;
        public double Easting { get => location.X; set { BeforeWrite(); location = new Point3d(value, location.Y, location.Z); } }
        public double Northing { get => location.Y; set { BeforeWrite(); location = new Point3d(location.X, value, location.Z); } }
        public double Elevation { get => location.Z; set { BeforeWrite(); location = new Point3d(location.X, location.Y, value); } }
        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            number = (uint?)j["number"] ?? 0;
            name = (string)j["name"] ?? "";
            location = DrawingFile.ToPoint3d(j["location"]);
        }
        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["number"] = number;
            j["name"] = name;
            j["location"] = DrawingFile.ToJson(location);
        }
    }

    /// <summary>The drawing's COGO points, in handle order. Add numbers a new point one above the highest number.</summary>
    public partial class CogoPointCollection : IEnumerable
    {
        private readonly Database db;
        internal CogoPointCollection(Database db) { this.db = db; }
        private IEnumerable<CogoPoint> Points => db.objects.Values.OfType<CogoPoint>().Where(p => !p.IsErased && !p.OwnerId.IsNull).ToList();
        public int Count => Points.Count();
        public IEnumerator GetEnumerator() => Points.Select(p => p.ObjectId).GetEnumerator();

        /// <summary>
        /// The useNextPointNumberSetting flag is ignored here, and a new point always gets one
        /// above the highest number among the drawing's points; in Civil 3D a true flag takes the
        /// number from the drawing's point-numbering settings.
        /// </summary>
        public ObjectId Add(Point3d location, bool useNextPointNumberSetting)
        {
            uint next = Points.Select(p => p.PointNumber).DefaultIfEmpty(0u).Max() + 1;
            var point = new CogoPoint { PointNumber = next, Easting = location.X, Northing = location.Y, Elevation = location.Z };
            return ((BlockTableRecord)db.ModelSpaceId.Find()).AppendEntity(point);
        }

        public void Remove(ObjectId pointId)
        {
            Transaction tr = db.TransactionManager.TopTransaction;
            DBObject point = tr != null ? tr.GetObject(pointId, OpenMode.ForWrite) : pointId.Find();
            point.Erase();
        }
    }
}
