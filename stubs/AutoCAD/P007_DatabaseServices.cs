// Stand-in for the CAD host's registered application table, named-objects dictionary, dictionaries and
// Xrecords, the current layer and the host's file search (Autodesk.AutoCAD.DatabaseServices) as 007 uses them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Newtonsoft.Json.Linq;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        /// <summary>The table of application names that XData may use.</summary>
        public ObjectId RegAppTableId => GetSingleton<RegAppTable>();
        /// <summary>The root dictionary of the drawing (kept in the drawing file with what it holds).</summary>
        public ObjectId NamedObjectsDictionaryId => GetSingleton<DBDictionary>();
    }

    public partial class RegAppTable : SymbolTable
    {
    }

    public partial class RegAppTableRecord : SymbolTableRecord
    {
    }

    /// <summary>Names mapped to the objects the dictionary owns; enumerating gives its entries in name order.</summary>
    public partial class DBDictionary : DBObject, IEnumerable
    {
        private SortedDictionary<string, long> entries = new SortedDictionary<string, long>(StringComparer.OrdinalIgnoreCase);

        private IEnumerable<KeyValuePair<string, long>> Live =>
            entries.Where(e => db?.Find(e.Value) is DBObject o && !o.erased).ToList();

        public bool Contains(string entryName) => Live.Any(e => string.Equals(e.Key, entryName, StringComparison.OrdinalIgnoreCase));

        /// <summary>The id of the entry; a missing name throws (eKeyNotFound).</summary>
        public ObjectId GetAt(string entryName)
        {
            foreach (KeyValuePair<string, long> e in Live)
                if (string.Equals(e.Key, entryName, StringComparison.OrdinalIgnoreCase)) return new ObjectId(db, e.Value);
            throw new Exception(ErrorStatus.KeyNotFound, entryName);
        }

        /// <summary>Adds the object under the name (replacing an entry of that name); a new object becomes
        /// database-resident, owned by the dictionary.</summary>
        public ObjectId SetAt(string searchKey, DBObject newValue)
        {
            if (db == null) throw new Exception(ErrorStatus.NotInDatabase);
            BeforeWrite();
            if (newValue.db == null) db.AddObject(newValue, ObjectId);
            else newValue.ownerId = ObjectId;
            entries.Remove(searchKey);
            entries[searchKey] = newValue.handle;
            return newValue.ObjectId;
        }

        public IEnumerator GetEnumerator() => Live.Select(e => new DBDictionaryEntry(e.Key)).GetEnumerator();

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            entries = new SortedDictionary<string, long>(StringComparer.OrdinalIgnoreCase);
            if (j["entries"] is JObject o)
                foreach (JProperty p in o.Properties())
                {
                    long h = Convert.ToInt64((string)p.Value, 16);
                    entries[p.Name] = h;
                    if (db?.Find(h) is DBObject owned) owned.ownerId = ObjectId;
                }
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            var o = new JObject();
            foreach (KeyValuePair<string, long> e in entries) o[e.Key] = e.Value.ToString("X");
            j["entries"] = o;
        }
    }

    public partial struct DBDictionaryEntry
    {
        public string m_key;
        internal DBDictionaryEntry(string key) { m_key = key; }
    }

    /// <summary>A record of typed values kept in a dictionary.</summary>
    public partial class Xrecord : DBObject
    {
        private List<TypedValue> data = new List<TypedValue>();

        public ResultBuffer Data
        {
            get => data.Count == 0 ? null : new ResultBuffer(data.ToArray());
            set { BeforeWrite(); data = value == null ? new List<TypedValue>() : value.AsArray().ToList(); }
        }

        protected internal override void ReadJson(JObject j) { base.ReadJson(j); data = DrawingFile.ReadValues(j["data"]); }
        protected internal override void WriteJson(JObject j) { base.WriteJson(j); j["data"] = DrawingFile.WriteValues(data); }
    }

    public enum FindFileHint
    {
        Default = 0,
    }

    /// <summary>The host's services: the working drawing and the search for support files.</summary>
    public abstract partial class HostApplicationServices
    {
        private sealed class Services : HostApplicationServices { }
        private static Database working;

        public static HostApplicationServices Current { get; } = new Services();

        /// <summary>The drawing commands work on: the one set, else the current document's.</summary>
        public static Database WorkingDatabase
        {
            get => working ?? Application.DocumentManager.MdiActiveDocument?.Database;
            set => working = value;
        }

        /// <summary>The full path of the file: the name itself when it exists, else the file name in the drawing's
        /// folder or the current folder; a file found nowhere throws (eFileNotFound).</summary>
        public string FindFile(string fileName, Database database, FindFileHint hint)
        {
            if (File.Exists(fileName)) return Path.GetFullPath(fileName);
            string name = Path.GetFileName(fileName);
            foreach (string dir in new[] { database?.Filename == null ? null : Path.GetDirectoryName(database.Filename), Directory.GetCurrentDirectory() })
                if (!string.IsNullOrEmpty(dir) && File.Exists(Path.Combine(dir, name))) return Path.Combine(dir, name);
            throw new Exception(ErrorStatus.FileNotFound, fileName);
        }
    }
}
