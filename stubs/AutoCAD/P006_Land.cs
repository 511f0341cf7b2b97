// Stand-in for the BELRETEC land automation API (Autodesk.BELRETEC.Interop.Land and .UiLand) as used by 006:
// the application object and its active document (model space, surfaces by name, objects by handle), and
// surfaces with their name, points, rotation, elevation at a point and intersections with a polyline.
// A surface is a view on a Civil Surface of the drawing database (triangles read from the drawing file).
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.BELRETEC.Interop.Land;
using CivilSurface = Autodesk.Civil.DatabaseServices.Surface;

namespace Autodesk.BELRETEC.Interop.UiLand
{
    /// <summary>The land application object, handed out by AcadApplication.GetInterfaceObject.</summary>
    public partial class BelretecApplication
    {
        internal const string ProgId = "BelretecXUiLand.BelretecApplication";

        /// <summary>The host's current drawing.</summary>
        public BelretecDocument ActiveDocument => new BelretecDocument(Application.DocumentManager.MdiActiveDocument.Database);
    }

    public partial class BelretecDocument
    {
        private readonly Database database;

        internal BelretecDocument(Database database) { this.database = database; }

        public AcadModelSpace ModelSpace => new AcadModelSpace(database);

        public BelretecSurfaces Surfaces => new BelretecSurfaces(database);

        /// <summary>The entity with the handle (hexadecimal).</summary>
        public object HandleToObject(string handle)
        {
            ObjectId id = database.GetObjectId(false, new Handle(Convert.ToInt64(handle, 16)), 0);
            using (Transaction tr = database.TransactionManager.StartTransaction())
            {
                AcadEntity entity = AcadEntity.Wrap(id, tr.GetObject(id, OpenMode.ForRead));
                tr.Commit();
                return entity;
            }
        }
    }
}

namespace Autodesk.BELRETEC.Interop.Land
{
    public enum BelretecRoundingType
    {
        belretecRoundBasic = 0,
        belretecRoundDown = 1,
        belretecRoundUp = 2
    }

    /// <summary>The surfaces of a drawing, by name.</summary>
    public partial class BelretecSurfaces : IEnumerable
    {
        private readonly Database database;

        internal BelretecSurfaces(Database database) { this.database = database; }

        private List<BelretecSurface> All()
        {
            List<BelretecSurface> surfaces = new List<BelretecSurface>();
            using (Transaction tr = database.TransactionManager.StartTransaction())
            {
                BlockTable table = (BlockTable)tr.GetObject(database.BlockTableId, OpenMode.ForRead);
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForRead);
                foreach (ObjectId id in space)
                    if (tr.GetObject(id, OpenMode.ForRead) is CivilSurface)
                        surfaces.Add(new BelretecSurface(id));
                tr.Commit();
            }
            return surfaces;
        }

        public int Count => All().Count;

        public BelretecSurface this[string name]
        {
            get
            {
                foreach (BelretecSurface surface in All())
                    if (surface.Name == name)
                        return surface;
                throw new ArgumentException("The drawing has no surface named " + name + ".", nameof(name));
            }
        }

        public IEnumerator GetEnumerator() => All().GetEnumerator();
    }

    /// <summary>A surface of the drawing.</summary>
    public partial class BelretecSurface
    {
        private readonly ObjectId id;

        internal BelretecSurface(ObjectId id) { this.id = id; }

        private T Use<T>(OpenMode mode, Func<CivilSurface, T> action)
        {
            using (Transaction tr = id.Database.TransactionManager.StartTransaction())
            {
                T result = action((CivilSurface)tr.GetObject(id, mode));
                tr.Commit();
                return result;
            }
        }

        public string Name => Use(OpenMode.ForRead, s => s.Name);

        /// <summary>The surface's points as x1, y1, z1, x2, y2, z2, ...</summary>
        public object Points => Use(OpenMode.ForRead, s =>
        {
            List<double> coordinates = new List<double>();
            foreach (Point3d point in s.Vertices)
                coordinates.AddRange(point.ToArray());
            return coordinates.ToArray();
        });

        /// <summary>Turns the surface about the base point (x, y[, z]) by the angle in radians.</summary>
        public void Rotate(object basePoint, double rotationAngle)
        {
            Point3d center = new Point3d((double[])basePoint);
            Use(OpenMode.ForWrite, s =>
            {
                for (int i = 0; i < s.Vertices.Count; i++)
                    s.Vertices[i] = s.Vertices[i].RotateBy(rotationAngle, Vector3d.ZAxis, center);
                return 0;
            });
        }

        /// <summary>The elevation at the point, interpolated in the triangle that holds it; throws outside.</summary>
        public double FindElevationAtXY(double x, double y)
        {
            double? elevation = Use(OpenMode.ForRead, s => s.ElevationAt(x, y));
            if (elevation == null)
                throw new ArgumentException("The point (" + x + ", " + y + ") is outside the surface.");
            return elevation.Value;
        }

        /// <summary>
        /// Points (x, y, z, ...) where the polyline crosses the edges of the surface's triangles; the
        /// polyline's segments are taken as endless lines when the option extends the other entity.
        /// </summary>
        public object IntersectWith(object intersectObject, AcExtendOption option)
        {
            double[] vertices = (double[])((AcadLWPolyline)intersectObject).Coordinates;
            bool extend = option == AcExtendOption.acExtendOtherEntity || option == AcExtendOption.acExtendBoth;
            return Use(OpenMode.ForRead, s =>
            {
                List<double> points = new List<double>();
                foreach (int[] triangle in s.Triangles)
                {
                    for (int k = 0; k < 3; k++)
                    {
                        Point3d a = s.Vertices[triangle[k]], b = s.Vertices[triangle[(k + 1) % 3]];
                        for (int v = 0; v + 3 < vertices.Length; v += 2)
                        {
                            double px = vertices[v], py = vertices[v + 1];
                            double qx = vertices[v + 2] - px, qy = vertices[v + 3] - py;
                            double ex = b.X - a.X, ey = b.Y - a.Y;
                            double d = qx * ey - qy * ex;
                            if (d == 0)
                                continue;
                            double t = ((a.X - px) * ey - (a.Y - py) * ex) / d;
                            double u = ((a.X - px) * qy - (a.Y - py) * qx) / d;
                            if (u < 0 || u > 1 || (!extend && (t < 0 || t > 1)))
                                continue;
                            points.AddRange(new[] { a.X + u * ex, a.Y + u * ey, a.Z + u * (b.Z - a.Z) });
                        }
                    }
                }
                return points.ToArray();
            });
        }
    }
}
