// Stand-in for the CAD host's drawing file (a DWG): a plain JSON array with one object per saved database
// object ({"type": class name, "handle": hex, "xdata": {...}, ...the kind's own properties}).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public static partial class DrawingFile
    {
        /// <summary>The kind named in "type": a DBObject class of this assembly by its name (or full name).</summary>
        internal static Type KindOf(string name)
        {
            List<Type> kinds = typeof(DBObject).Assembly.GetTypes()
                .Where(t => typeof(DBObject).IsAssignableFrom(t) && !t.IsAbstract && (t.Name == name || t.FullName == name)).ToList();
            if (kinds.Count == 1) return kinds[0];
            throw new InvalidDataException(kinds.Count == 0 ? "Unknown object type \"" + name + "\" in the drawing file." : "Ambiguous object type \"" + name + "\": use the full class name.");
        }

        internal static string KindName(DBObject o)
        {
            Type t = o.GetType();
            return typeof(DBObject).Assembly.GetTypes().Count(x => x.Name == t.Name && typeof(DBObject).IsAssignableFrom(x)) > 1 ? t.FullName : t.Name;
        }

        /// <summary>Reads the file into db: every object is created and given its handle first, then each reads its
        /// properties (so it may look up others by handle). Entities go into model space.</summary>
        internal static void Load(Database db, string path)
        {
            JArray items = JArray.Parse(File.ReadAllText(path));
            var read = new List<KeyValuePair<DBObject, JObject>>();
            foreach (JObject j in items.Cast<JObject>().Where(j => j["handle"] != null))
                read.Add(Create(db, j, long.Parse((string)j["handle"], NumberStyles.HexNumber)));
            foreach (JObject j in items.Cast<JObject>().Where(j => j["handle"] == null))
                read.Add(Create(db, j, db.nextHandle));
            foreach (KeyValuePair<DBObject, JObject> p in read) p.Key.ReadJson(p.Value);
        }

        private static KeyValuePair<DBObject, JObject> Create(Database db, JObject j, long handle)
        {
            var obj = (DBObject)Activator.CreateInstance(KindOf((string)j["type"] ?? throw new InvalidDataException("An object without \"type\" in the drawing file.")));
            db.Register(obj, handle, obj is Entity ? db.ModelSpaceId : ObjectId.Null);
            return new KeyValuePair<DBObject, JObject>(obj, j);
        }

        /// <summary>The saved objects, in handle order, as the file holds them.</summary>
        internal static List<JObject> Items(Database db)
        {
            var list = new List<JObject>();
            foreach (DBObject o in db.objects.Values.ToList())
            {
                if (o.erased || !o.IsSaved) continue;
                var j = new JObject { ["type"] = KindName(o), ["handle"] = o.Handle.ToString() };
                o.WriteJson(j);
                list.Add(j);
            }
            return list;
        }

        internal static void Save(Database db, string path)
        {
            var sw = new StringWriter();
            sw.Write("[");
            List<JObject> items = Items(db);
            for (int i = 0; i < items.Count; i++)
                sw.Write((i == 0 ? "\n  " : ",\n  ") + items[i].ToString(Formatting.None));
            sw.Write("\n]\n");
            File.WriteAllText(path, sw.ToString());
        }

        public static JArray ToJson(Point3d p) => new JArray(p.X, p.Y, p.Z);
        public static JArray ToJson(Point2d p) => new JArray(p.X, p.Y);

        /// <summary>[x, y] or [x, y, z]; a missing token gives the origin.</summary>
        public static Point3d ToPoint3d(JToken t) =>
            t == null || t.Type == JTokenType.Null ? Point3d.Origin : new Point3d((double)t[0], (double)t[1], ((JArray)t).Count > 2 ? (double)t[2] : 0);

        public static Point2d ToPoint2d(JToken t) => t == null || t.Type == JTokenType.Null ? Point2d.Origin : new Point2d((double)t[0], (double)t[1]);

        /// <summary>"xdata": {"APP": [[code, value], ...], ...} into the flat list (1001 app, values...).</summary>
        internal static List<TypedValue> ReadXData(JToken t)
        {
            var list = new List<TypedValue>();
            if (t is JObject o)
                foreach (JProperty app in o.Properties())
                {
                    list.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, app.Name));
                    list.AddRange(ReadValues(app.Value));
                }
            return list;
        }

        internal static JObject WriteXData(List<TypedValue> xdata)
        {
            var o = new JObject();
            foreach (List<TypedValue> g in DBObject.Groups(xdata))
                o[(string)g[0].Value] = WriteValues(g.Skip(1));
            return o;
        }

        /// <summary>[[code, value], ...] into typed values; the code decides the CLR type of the value.</summary>
        public static List<TypedValue> ReadValues(JToken t)
        {
            var list = new List<TypedValue>();
            foreach (JToken pair in (JArray)t ?? new JArray())
            {
                int code = (int)pair[0];
                list.Add(new TypedValue(code, ReadValue(code, pair[1])));
            }
            return list;
        }

        public static JArray WriteValues(IEnumerable<TypedValue> values)
        {
            var a = new JArray();
            foreach (TypedValue v in values)
                a.Add(new JArray(v.TypeCode, v.Value is Point3d p ? ToJson(p) : v.Value == null ? JValue.CreateNull() : JToken.FromObject(v.Value)));
            return a;
        }

        private static object ReadValue(int code, JToken v)
        {
            if ((code >= 10 && code <= 18) || (code >= 1010 && code <= 1013)) return ToPoint3d(v);
            if ((code >= 38 && code <= 59) || (code >= 140 && code <= 149) || (code >= 1040 && code <= 1042)) return (double)v;
            if ((code >= 60 && code <= 79) || (code >= 170 && code <= 179) || (code >= 270 && code <= 289) || code == 1070) return (short)v;
            if ((code >= 90 && code <= 99) || code == 1071) return (int)v;
            if (code >= 160 && code <= 169) return (long)v;
            if (code >= 290 && code <= 299) return (bool)v;
            return (string)v;
        }
    }
}
