// Stand-in for the civil add-on's alignments (Autodesk.Civil.DatabaseServices.Alignment) as 007 uses them: the
// name, the design speeds by station, and the path (vertices from the start station on) that the native
// companion C3D_TurnOut.arx measures the turnouts' stations along. In the drawing file:
// {"type": "Alignment", "name": "A1", "startStation": 0, "path": [[x, y], ...], "designSpeeds": [[station, speed], ...]}
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Newtonsoft.Json.Linq;

namespace Autodesk.Civil.ApplicationServices
{
    public sealed partial class CivilDocument
    {
        /// <summary>The alignments of the drawing, in handle order.</summary>
        public ObjectIdCollection GetAlignmentIds() =>
            new ObjectIdCollection(Database.objects.Values.OfType<DatabaseServices.Alignment>().Where(a => !a.IsErased).Select(a => a.ObjectId).ToArray());
    }
}

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Alignment : Entity
    {
        private string name = "";
        private double startStation;
        internal List<Point2d> path = new List<Point2d>();
        internal List<DesignSpeed> speeds = new List<DesignSpeed>();

        public Alignment() { }

        public string Name { get => name; set { BeforeWrite(); name = value; } }
        public double StartingStation => startStation;
        /// <summary>The design speeds in the order of their stations.</summary>
        public DesignSpeedCollection DesignSpeeds => new DesignSpeedCollection(this);

        /// <summary>Moves the path; the stations stay with it.</summary>
        protected internal override void MoveBy(Vector3d d)
        {
            BeforeWrite();
            path = path.Select(p => new Point2d(p.X + d.X, p.Y + d.Y)).ToList();
        }

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            name = (string)j["name"] ?? "";
            startStation = (double?)j["startStation"] ?? 0;
            path = (j["path"] as JArray)?.Select(DrawingFile.ToPoint2d).ToList() ?? new List<Point2d>();
            speeds = (j["designSpeeds"] as JArray)?.Select(t => new DesignSpeed((double)t[0], (double)t[1])).OrderBy(s => s.Station).ToList() ?? new List<DesignSpeed>();
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["name"] = name;
            j["startStation"] = startStation;
            j["path"] = new JArray(path.Select(DrawingFile.ToJson));
            j["designSpeeds"] = new JArray(speeds.Select(s => new JArray(s.Station, s.Value)));
        }
    }

    public partial class DesignSpeed
    {
        internal DesignSpeed(double station, double value) { Station = station; Value = value; }
        public double Station { get; }
        public double Value { get; }
    }

    public partial class DesignSpeedCollection : IEnumerable
    {
        private readonly Alignment alignment;
        internal DesignSpeedCollection(Alignment alignment) { this.alignment = alignment; }
        public int Count => alignment.speeds.Count;
        public DesignSpeed this[int index] => alignment.speeds[index];
        public IEnumerator GetEnumerator() => alignment.speeds.GetEnumerator();
    }
}
