// Stand-in for the CAD host's single-line text entity and the Civil surface, as used by 006. Both are kinds
// of the drawing file: { "type": "DBText", "text": "...", "position": [x, y, z], "height": h, "rotation": r }
// and { "type": "Surface", "name": "EG", "points": [[x, y, z], ...], "triangles": [[0, 1, 2], ...] }.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Newtonsoft.Json.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBText : Entity
    {
        private string text = "";
        private Point3d position;
        private double height, rotation;

        public string TextString { get => text; set { BeforeWrite(); text = value; } }
        public Point3d Position { get => position; set { BeforeWrite(); position = value; } }
        public double Height { get => height; set { BeforeWrite(); height = value; } }
        public double Rotation { get => rotation; set { BeforeWrite(); rotation = value; } }

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            text = (string)j["text"] ?? "";
            position = DrawingFile.ToPoint3d(j["position"]);
            height = (double?)j["height"] ?? 0;
            rotation = (double?)j["rotation"] ?? 0;
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["text"] = text;
            j["position"] = DrawingFile.ToJson(position);
            j["height"] = height;
            j["rotation"] = rotation;
        }
    }
}

namespace Autodesk.Civil.DatabaseServices
{
    /// <summary>A triangulated surface (TIN): its points and the triangles over them.</summary>
    public partial class Surface : Autodesk.AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; } = "";
        internal List<Point3d> Vertices { get; } = new List<Point3d>();
        internal List<int[]> Triangles { get; } = new List<int[]>();

        /// <summary>
        /// The elevation at (x, y) interpolated in the first triangle holding the point (edges
        /// included), or null when no triangle holds it.
        /// </summary>
        internal double? ElevationAt(double x, double y)
        {
            const double tolerance = 1e-9;
            foreach (int[] t in Triangles)
            {
                Point3d a = Vertices[t[0]], b = Vertices[t[1]], c = Vertices[t[2]];
                double d = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y);
                if (d == 0)
                    continue;
                double wa = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / d;
                double wb = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / d;
                double wc = 1 - wa - wb;
                if (wa >= -tolerance && wb >= -tolerance && wc >= -tolerance)
                    return wa * a.Z + wb * b.Z + wc * c.Z;
            }
            return null;
        }

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            Name = (string)j["name"] ?? "";
            Vertices.Clear();
            Vertices.AddRange(((JArray)j["points"] ?? new JArray()).Select(p => DrawingFile.ToPoint3d(p)));
            Triangles.Clear();
            Triangles.AddRange(((JArray)j["triangles"] ?? new JArray()).Select(t => t.ToObject<int[]>()));
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["name"] = Name;
            j["points"] = new JArray(Vertices.Select(p => DrawingFile.ToJson(p)));
            j["triangles"] = new JArray(Triangles.Select(t => new JArray(t)));
        }
    }
}
