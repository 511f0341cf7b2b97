// Stand-in for the CAD host's COM automation API (Autodesk.AutoCAD.Interop and .Interop.Common) as used by
// 006: the application object that hands out the BELRETEC interop application, model space adding lines,
// lightweight polylines and text, and entities that are turned, tagged with XData and deleted. Every object
// is a view on an entity of the drawing database; each call opens it in its own transaction.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.BELRETEC.Interop.UiLand;

namespace Autodesk.AutoCAD.Interop
{
    /// <summary>The host's automation application object.</summary>
    public partial class AcadApplication
    {
        /// <summary>Hands out the automation object registered under the ProgID.</summary>
        public object GetInterfaceObject(string progId)
        {
            if (progId == BelretecApplication.ProgId)
                return new BelretecApplication();
            throw new ArgumentException("No automation object is registered as " + progId + ".", nameof(progId));
        }
    }
}

namespace Autodesk.AutoCAD.Interop.Common
{
    public enum AcExtendOption
    {
        acExtendNone = 0,
        acExtendThisEntity = 1,
        acExtendOtherEntity = 2,
        acExtendBoth = 3
    }

    /// <summary>A true color of the automation API.</summary>
    public partial class AcadAcCmColor
    {
        public int Red { get; set; }
        public int Green { get; set; }
        public int Blue { get; set; }
    }

    /// <summary>An entity of the drawing, reached through its object id.</summary>
    public partial class AcadEntity
    {
        internal AcadEntity(ObjectId id) { Id = id; }

        internal ObjectId Id { get; }

        public string Handle => Id.Handle.ToString();

        internal static AcadEntity Wrap(ObjectId id, DBObject obj)
        {
            if (obj is Polyline) return new AcadLWPolyline(id);
            return new AcadEntity(id);
        }

        /// <summary>Opens the entity in a transaction of its own, committed after the action.</summary>
        internal T Use<T>(OpenMode mode, Func<Entity, T> action)
        {
            using (Transaction tr = Id.Database.TransactionManager.StartTransaction())
            {
                T result = action((Entity)tr.GetObject(Id, mode));
                tr.Commit();
                return result;
            }
        }

        public void Delete() => Use(OpenMode.ForWrite, e => { e.Erase(); return 0; });

        /// <summary>Turns the entity about the base point (x, y[, z]) by the angle in radians.</summary>
        public void Rotate(object basePoint, double rotationAngle)
        {
            Point3d center = new Point3d((double[])basePoint);
            Use(OpenMode.ForWrite, e => { AcadGeometry.Turn(e, center, rotationAngle); return 0; });
        }

        /// <summary>Sets the XData of one application: type codes (1001 first, with the name) and values.</summary>
        public void SetXData(object xdataType, object xdataValue)
        {
            short[] types = (short[])xdataType;
            object[] values = (object[])xdataValue;
            ResultBuffer buffer = new ResultBuffer();
            for (int i = 0; i < types.Length; i++)
                buffer.Add(new TypedValue(types[i], values[i]));
            Use(OpenMode.ForWrite, e => { e.XData = buffer; return 0; });
        }

        /// <summary>The XData of the application as type codes and values, both null when it has none.</summary>
        public void GetXData(string appName, out object xdataType, out object xdataValue)
        {
            ResultBuffer buffer = Use(OpenMode.ForRead, e => e.GetXDataForApplication(appName));
            xdataType = null;
            xdataValue = null;
            if (buffer == null)
                return;
            List<short> types = new List<short>();
            List<object> values = new List<object>();
            foreach (TypedValue value in buffer)
            {
                types.Add(value.TypeCode);
                values.Add(value.Value);
            }
            xdataType = types.ToArray();
            xdataValue = values.ToArray();
        }
    }

    public partial class AcadLWPolyline : AcadEntity
    {
        internal AcadLWPolyline(ObjectId id) : base(id) { }

        /// <summary>The vertices as x1, y1, x2, y2, ...</summary>
        public object Coordinates => Use(OpenMode.ForRead, e =>
        {
            Polyline polyline = (Polyline)e;
            double[] coordinates = new double[2 * polyline.NumberOfVertices];
            for (int i = 0; i < polyline.NumberOfVertices; i++)
            {
                coordinates[2 * i] = polyline.GetPoint2dAt(i).X;
                coordinates[2 * i + 1] = polyline.GetPoint2dAt(i).Y;
            }
            return coordinates;
        });
    }

    /// <summary>The model space of a document.</summary>
    public partial class AcadModelSpace : IEnumerable
    {
        private readonly Database database;

        internal AcadModelSpace(Database database) { this.database = database; }

        private AcadEntity Append(Entity entity)
        {
            using (Transaction tr = database.TransactionManager.StartTransaction())
            {
                BlockTable table = (BlockTable)tr.GetObject(database.BlockTableId, OpenMode.ForRead);
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                ObjectId id = space.AppendEntity(entity);
                tr.AddNewlyCreatedDBObject(entity, true);
                tr.Commit();
                return AcadEntity.Wrap(id, entity);
            }
        }

        /// <summary>A lightweight polyline through the points x1, y1, x2, y2, ...</summary>
        public AcadLWPolyline AddLightWeightPolyline(object verticesList)
        {
            double[] coordinates = (double[])verticesList;
            Polyline polyline = new Polyline();
            for (int i = 0; i + 1 < coordinates.Length; i += 2)
                polyline.AddVertexAt(i / 2, new Point2d(coordinates[i], coordinates[i + 1]), 0, 0, 0);
            return (AcadLWPolyline)Append(polyline);
        }

        public AcadEntity AddLine(object startPoint, object endPoint)
            => Append(new Line(new Point3d((double[])startPoint), new Point3d((double[])endPoint)));

        public AcadEntity AddText(string textString, object insertionPoint, double height)
            => Append(new DBText { TextString = textString, Position = new Point3d((double[])insertionPoint), Height = height });

        public IEnumerator GetEnumerator()
        {
            List<AcadEntity> entities = new List<AcadEntity>();
            using (Transaction tr = database.TransactionManager.StartTransaction())
            {
                BlockTable table = (BlockTable)tr.GetObject(database.BlockTableId, OpenMode.ForRead);
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForRead);
                foreach (ObjectId id in space)
                    entities.Add(AcadEntity.Wrap(id, tr.GetObject(id, OpenMode.ForRead)));
                tr.Commit();
            }
            return entities.GetEnumerator();
        }
    }

    /// <summary>Plane geometry the automation stand-in shares.</summary>
    internal static class AcadGeometry
    {
        internal static Point3d Turn(Point3d point, Point3d center, double angle)
            => point.RotateBy(angle, Vector3d.ZAxis, center);

        /// <summary>Turns a line, a polyline or a text about the center in the XY plane.</summary>
        internal static void Turn(Entity entity, Point3d center, double angle)
        {
            if (entity is Line line)
            {
                line.StartPoint = Turn(line.StartPoint, center, angle);
                line.EndPoint = Turn(line.EndPoint, center, angle);
            }
            else if (entity is Polyline polyline)
            {
                Point2d center2d = new Point2d(center.X, center.Y);
                for (int i = 0; i < polyline.NumberOfVertices; i++)
                    polyline.SetPointAt(i, polyline.GetPoint2dAt(i).RotateBy(angle, center2d));
            }
            else if (entity is DBText text)
            {
                text.Position = Turn(text.Position, center, angle);
                text.Rotation += angle;
            }
            else
                throw new NotSupportedException(entity.GetType().Name + " cannot be rotated here.");
        }
    }
}
