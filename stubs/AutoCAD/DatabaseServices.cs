// Stand-in for the CAD host's drawing database (Autodesk.AutoCAD.DatabaseServices): objects by id and handle,
// transactions that commit or roll back, model space, XData and the database events, as 005, 006 and 007 use
// them. The drawing lives in memory and is read from / written to the JSON drawing file (DrawingFile.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Newtonsoft.Json.Linq;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.GraphicsInterface
{
    /// <summary>What the host can draw (the base of every database object); nothing is drawn here.</summary>
    public abstract partial class Drawable : RXObject
    {
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode
    {
        ForRead = 0,
        ForWrite = 1,
        ForNotify = 2,
    }

    /// <summary>The persistent name of an object in its drawing; written as upper-case hex.</summary>
    public partial struct Handle : IEquatable<Handle>
    {
        public Handle(long value) { Value = value; }
        public long Value { get; }
        public bool Equals(Handle other) => other.Value == Value;
        public override bool Equals(object obj) => obj is Handle h && Equals(h);
        public override int GetHashCode() => Value.GetHashCode();
        public static bool operator ==(Handle a, Handle b) => a.Value == b.Value;
        public static bool operator !=(Handle a, Handle b) => a.Value != b.Value;
        public override string ToString() => Value.ToString("X");
    }

    /// <summary>The session name of an object: its database and handle.</summary>
    public partial struct ObjectId : IEquatable<ObjectId>
    {
        internal ObjectId(Database db, long handle) { this.db = db; this.handle = handle; }
        internal readonly Database db;
        internal readonly long handle;

        public static ObjectId Null => default(ObjectId);
        public bool IsNull => db == null;
        public bool IsValid => db != null && db.Find(handle) != null;
        public bool IsErased => db?.Find(handle)?.IsErased ?? false;
        public bool IsEffectivelyErased => IsErased;
        public Handle Handle => new Handle(db == null ? 0 : handle);
        public Database Database => db;
        internal DBObject Find() => db?.Find(handle);

        public bool Equals(ObjectId other) => other.db == db && other.handle == handle;
        public override bool Equals(object obj) => obj is ObjectId id && Equals(id);
        public override int GetHashCode() => db == null ? 0 : handle.GetHashCode();
        public static bool operator ==(ObjectId a, ObjectId b) => a.Equals(b);
        public static bool operator !=(ObjectId a, ObjectId b) => !a.Equals(b);
        public override string ToString() => "(" + (db == null ? "0" : handle.ToString("X")) + ")";
    }

    public partial class ObjectIdCollection : System.Collections.ObjectModel.Collection<ObjectId>
    {
        public ObjectIdCollection() { }
        public ObjectIdCollection(ObjectId[] ids) { foreach (ObjectId id in ids) Add(id); }
    }

    public partial class ObjectEventArgs : EventArgs
    {
        public ObjectEventArgs(DBObject obj) { DBObject = obj; }
        public DBObject DBObject { get; }
    }
    public partial class ObjectErasedEventArgs : ObjectEventArgs
    {
        public ObjectErasedEventArgs(DBObject obj, bool erased) : base(obj) { Erased = erased; }
        public bool Erased { get; }
    }
    public partial class DatabaseIOEventArgs : EventArgs
    {
        public DatabaseIOEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
    }
    public partial class SystemVariableChangedEventArgs : EventArgs
    {
        public SystemVariableChangedEventArgs(string name, bool changed) { Name = name; Changed = changed; }
        public string Name { get; }
        public bool Changed { get; }
    }
    public delegate void ObjectEventHandler(object sender, ObjectEventArgs e);
    public delegate void ObjectErasedEventHandler(object sender, ObjectErasedEventArgs e);
    public delegate void DatabaseIOEventHandler(object sender, DatabaseIOEventArgs e);
    public delegate void SystemVariableChangedEventHandler(object sender, SystemVariableChangedEventArgs e);

    /// <summary>
    /// A drawing: its objects by handle (in handle order), the block table with model space, and the
    /// transaction manager. Handles 1 and 2 are the block table and model space; drawn objects start at 20 (hex).
    /// </summary>
    public sealed partial class Database : IDisposable
    {
        internal readonly SortedDictionary<long, DBObject> objects = new SortedDictionary<long, DBObject>();
        internal long nextHandle = 0x20;
        private const long BlockTableHandle = 1, ModelSpaceHandle = 2;

        public Database() : this(true, false) { }
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            Register(new BlockTable(), BlockTableHandle, ObjectId.Null);
            Register(new BlockTableRecord { Name = BlockTableRecord.ModelSpace }, ModelSpaceHandle, BlockTableId);
        }

        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId => new ObjectId(this, BlockTableHandle);
        public ObjectId CurrentSpaceId => new ObjectId(this, ModelSpaceHandle);
        internal ObjectId ModelSpaceId => new ObjectId(this, ModelSpaceHandle);
        /// <summary>The drawing file this database was read from and is written back to (may be null).</summary>
        public string Filename { get; internal set; }

        public event ObjectErasedEventHandler ObjectErased;
        public event ObjectEventHandler ObjectModified;
        public event DatabaseIOEventHandler BeginSave;
        public event DatabaseIOEventHandler SaveComplete;
        public event EventHandler AbortSave;
        public event SystemVariableChangedEventHandler SystemVariableChanged;

        /// <summary>The id of the object with the handle; an unknown handle throws (eUnknownHandle).</summary>
        public ObjectId GetObjectId(bool createIfNotFound, Handle objHandle, int identifier)
        {
            if (objects.ContainsKey(objHandle.Value)) return new ObjectId(this, objHandle.Value);
            throw new Exception(ErrorStatus.UnknownHandle);
        }

        public void Dispose() { }

        internal DBObject Find(long handle) => objects.TryGetValue(handle, out DBObject o) ? o : null;

        internal void Register(DBObject obj, long handle, ObjectId owner)
        {
            if (obj.db != null) throw new Exception(ErrorStatus.AlreadyInDb);
            if (objects.ContainsKey(handle)) throw new Exception(ErrorStatus.DuplicateKey, "Handle " + handle.ToString("X") + " is in use.");
            obj.db = this; obj.handle = handle; obj.ownerId = owner;
            objects.Add(handle, obj);
            if (handle >= nextHandle) nextHandle = handle + 1;
        }

        /// <summary>Makes obj database-resident under owner with a new handle and records it in the newest active
        /// transaction, so that an Abort removes it again.</summary>
        internal ObjectId AddObject(DBObject obj, ObjectId owner)
        {
            Register(obj, nextHandle, owner);
            TransactionManager.Newest?.RecordCreated(obj);
            return obj.ObjectId;
        }

        internal void RemoveObject(DBObject obj)
        {
            objects.Remove(obj.handle);
            obj.db = null;
        }

        /// <summary>The one object of type T that has no owner (a table such as a layer or regapp table), made when first asked for.</summary>
        internal ObjectId GetSingleton<T>() where T : DBObject, new()
        {
            DBObject found = objects.Values.FirstOrDefault(o => o.GetType() == typeof(T) && o.ownerId.IsNull);
            if (found == null) { found = new T(); Register(found, nextHandle, ObjectId.Null); }
            return found.ObjectId;
        }

        internal void RaiseObjectErased(DBObject obj, bool erased) => ObjectErased?.Invoke(this, new ObjectErasedEventArgs(obj, erased));
        internal void RaiseObjectModified(DBObject obj) => ObjectModified?.Invoke(this, new ObjectEventArgs(obj));
        internal void RaiseBeginSave(string file) => BeginSave?.Invoke(this, new DatabaseIOEventArgs(file));
        internal void RaiseSaveComplete(string file) => SaveComplete?.Invoke(this, new DatabaseIOEventArgs(file));
        internal void RaiseAbortSave() => AbortSave?.Invoke(this, EventArgs.Empty);
        internal void RaiseSystemVariableChanged(string name) => SystemVariableChanged?.Invoke(this, new SystemVariableChangedEventArgs(name, true));
    }

    /// <summary>
    /// Base of every object of the drawing. A kind keeps its state in fields and lists them in ReadJson/WriteJson,
    /// which serve the drawing file and the transactions' snapshots (Abort restores what WriteJson wrote).
    /// </summary>
    public abstract partial class DBObject : GraphicsInterface.Drawable
    {
        internal Database db;
        internal long handle;
        internal ObjectId ownerId;
        internal bool erased;
        internal Transaction openedIn;
        internal List<TypedValue> xdata = new List<TypedValue>();

        public ObjectId ObjectId => db == null ? ObjectId.Null : new ObjectId(db, handle);
        public ObjectId Id => ObjectId;
        public Handle Handle => new Handle(db == null ? 0 : handle);
        public Database Database => db;
        public ObjectId OwnerId => ownerId;
        public bool IsErased => erased;
        public bool IsUndoing => false;
        public bool IsNewObject => db == null;

        public void Erase() => Erase(true);
        public void Erase(bool erasing)
        {
            if (db == null) throw new Exception(ErrorStatus.NotInDatabase);
            BeforeWrite();
            erased = erasing;
        }

        public void UpgradeOpen() => BeforeWrite();
        public void DowngradeOpen() { }

        /// <summary>Call before changing state: the transaction that opened the object (or the newest one) keeps
        /// a snapshot to restore on Abort. Setters of the stand-in's kinds call it.</summary>
        protected internal void BeforeWrite()
        {
            if (db == null) return;
            Transaction t = openedIn != null && !openedIn.done ? openedIn : db.TransactionManager.Newest;
            t?.Snapshot(this);
        }

        /// <summary>All XData: (1001, app) followed by that application's values, for each application.</summary>
        public ResultBuffer XData
        {
            get => xdata.Count == 0 ? null : new ResultBuffer(xdata.ToArray());
            set
            {
                BeforeWrite();
                if (value == null) return;
                // Each application group in the new buffer replaces that application's data; an empty group removes it.
                foreach (List<TypedValue> group in Groups(value.AsArray()))
                {
                    string app = (string)group[0].Value;
                    RemoveApp(app);
                    if (group.Count > 1) xdata.AddRange(group);
                }
            }
        }

        public ResultBuffer GetXDataForApplication(string applicationName)
        {
            List<TypedValue> g = Groups(xdata).FirstOrDefault(x => string.Equals((string)x[0].Value, applicationName, StringComparison.OrdinalIgnoreCase));
            return g == null ? null : new ResultBuffer(g.ToArray());
        }

        private void RemoveApp(string app)
        {
            var rest = new List<TypedValue>();
            foreach (List<TypedValue> g in Groups(xdata))
                if (!string.Equals((string)g[0].Value, app, StringComparison.OrdinalIgnoreCase)) rest.AddRange(g);
            xdata = rest;
        }

        internal static IEnumerable<List<TypedValue>> Groups(IEnumerable<TypedValue> values)
        {
            List<TypedValue> cur = null;
            foreach (TypedValue v in values)
            {
                if (v.TypeCode == (short)DxfCode.ExtendedDataRegAppName)
                {
                    if (cur != null) yield return cur;
                    cur = new List<TypedValue> { v };
                }
                else if (cur != null) cur.Add(v);
                else throw new Exception(ErrorStatus.InvalidInput, "XData must start with the application name (1001).");
            }
            if (cur != null) yield return cur;
        }

        /// <summary>Reads the state from the drawing file's object (or a snapshot). Overrides call the base first.</summary>
        protected internal virtual void ReadJson(JObject j)
        {
            xdata = DrawingFile.ReadXData(j["xdata"]);
        }

        /// <summary>Writes the whole state into the drawing file's object. Overrides call the base first.</summary>
        protected internal virtual void WriteJson(JObject j)
        {
            if (xdata.Count > 0) j["xdata"] = DrawingFile.WriteXData(xdata);
        }

        /// <summary>False for objects the drawing file does not hold (tables and their records).</summary>
        protected internal virtual bool IsSaved => true;
    }

    /// <summary>A drawn object; on load from the drawing file it goes into model space.</summary>
    public abstract partial class Entity : DBObject
    {
        private string layer = "0";
        private Color color = Color.FromColorIndex(ColorMethod.ByLayer, 256);

        public string Layer { get => layer; set { BeforeWrite(); layer = value; } }
        public Color Color { get => color; set { BeforeWrite(); color = value ?? throw new ArgumentNullException(nameof(value)); } }
        public short ColorIndex { get => color.ColorIndex; set => Color = Color.FromColorIndex(ColorMethod.ByAci, value); }
        public ObjectId BlockId => OwnerId;

        /// <summary>Moves the entity by d (the host's MOVE command); each kind that can be moved overrides it.</summary>
        protected internal virtual void MoveBy(Vector3d d) => throw new Exception(ErrorStatus.NotImplementedYet, GetType().Name + " cannot be moved.");

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            layer = (string)j["layer"] ?? "0";
            JToken c = j["color"];
            color = c == null ? Color.FromColorIndex(ColorMethod.ByLayer, 256)
                : c.Type == JTokenType.Array ? Color.FromRgb((byte)c[0], (byte)c[1], (byte)c[2])
                : Color.FromColorIndex(ColorMethod.ByAci, (short)c);
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["layer"] = layer;
            j["color"] = color.ColorIndex >= 0 ? (JToken)color.ColorIndex : new JArray(color.Red, color.Green, color.Blue);
        }
    }

    public abstract partial class Curve : Entity
    {
    }

    /// <summary>A named table (block table, layer table, ...): its records are the objects it owns.</summary>
    public abstract partial class SymbolTable : DBObject, IEnumerable
    {
        internal IEnumerable<SymbolTableRecord> Records => db == null ? Enumerable.Empty<SymbolTableRecord>()
            : db.objects.Values.OfType<SymbolTableRecord>().Where(r => r.ownerId.handle == handle && !r.erased).ToList();

        public bool Has(string key) => Records.Any(r => string.Equals(r.Name, key, StringComparison.OrdinalIgnoreCase));

        public ObjectId this[string key] =>
            Records.FirstOrDefault(r => string.Equals(r.Name, key, StringComparison.OrdinalIgnoreCase))?.ObjectId
            ?? throw new Exception(ErrorStatus.KeyNotFound, key);

        public ObjectId Add(SymbolTableRecord value)
        {
            if (db == null) throw new Exception(ErrorStatus.NotInDatabase);
            if (Has(value.Name)) throw new Exception(ErrorStatus.DuplicateKey, value.Name);
            return db.AddObject(value, ObjectId);
        }

        public IEnumerator GetEnumerator() => Records.Select(r => r.ObjectId).GetEnumerator();
        protected internal override bool IsSaved => false;
    }

    public abstract partial class SymbolTableRecord : DBObject
    {
        private string name = "";
        public string Name { get => name; set { BeforeWrite(); name = value; } }
        protected internal override bool IsSaved => false;
        protected internal override void ReadJson(JObject j) { base.ReadJson(j); name = (string)j["name"] ?? ""; }
        protected internal override void WriteJson(JObject j) { base.WriteJson(j); j["name"] = name; }
    }

    public partial class BlockTable : SymbolTable
    {
    }

    /// <summary>A block; model space is the one the drawing's entities live in. Enumerating gives its entities' ids.</summary>
    public partial class BlockTableRecord : SymbolTableRecord, IEnumerable<ObjectId>
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";

        public ObjectId AppendEntity(Entity entity)
        {
            if (db == null) throw new Exception(ErrorStatus.NotInDatabase);
            return db.AddObject(entity, ObjectId);
        }

        public IEnumerator<ObjectId> GetEnumerator() =>
            (db == null ? new List<ObjectId>() : db.objects.Values.Where(o => o.ownerId.handle == handle && o.ownerId.db == db && !o.erased).Select(o => o.ObjectId).ToList()).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public partial class TransactionManager : RXObject
    {
        internal TransactionManager(Database db) { this.db = db; }
        internal readonly Database db;
        internal readonly List<Transaction> active = new List<Transaction>();

        public Transaction StartTransaction() { var t = new Transaction(this); active.Add(t); return t; }
        public OpenCloseTransaction StartOpenCloseTransaction() { var t = new OpenCloseTransaction(this); active.Add(t); return t; }
        public Transaction TopTransaction => active.LastOrDefault(t => !(t is OpenCloseTransaction));
        public int NumberOfActiveTransactions => active.Count(t => !(t is OpenCloseTransaction));
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) => (TopTransaction ?? throw new Exception(ErrorStatus.NoActiveTransactions)).AddNewlyCreatedDBObject(obj, add);
        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) =>
            (TopTransaction ?? throw new Exception(ErrorStatus.NoActiveTransactions)).GetObject(id, mode, openErased);

        internal Transaction Newest => active.LastOrDefault();

        /// <summary>Ends t. A committed transaction nested in another hands its changes to it; an outermost or
        /// open-close one raises ObjectErased / ObjectModified for what it changed.</summary>
        internal void End(Transaction t, bool commit)
        {
            active.Remove(t);
            if (!commit) return;
            Transaction parent = t is OpenCloseTransaction ? null : active.LastOrDefault(x => !(x is OpenCloseTransaction));
            if (parent != null) { parent.Take(t); return; }
            foreach (Transaction.Snap s in t.snaps)
            {
                if (s.Object.db == null) continue;
                if (s.Object.erased != s.Erased) db.RaiseObjectErased(s.Object, s.Object.erased);
                else db.RaiseObjectModified(s.Object);
            }
        }
    }

    /// <summary>Opens objects and keeps what is needed to undo: a snapshot of each object opened for write and the
    /// objects added. Commit keeps the changes; Abort, or Dispose without Commit, rolls them back.</summary>
    public partial class Transaction : RXObject
    {
        internal Transaction(TransactionManager tm) { this.tm = tm; }
        internal readonly TransactionManager tm;
        internal readonly List<Snap> snaps = new List<Snap>();
        internal readonly List<DBObject> created = new List<DBObject>();
        internal bool done;

        internal sealed class Snap
        {
            public DBObject Object; public JObject State; public bool Erased; public ObjectId Owner;
        }

        public TransactionManager TransactionManager => tm;

        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => GetObject(id, mode, openErased, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            if (done) throw new Exception(ErrorStatus.NoActiveTransactions);
            if (id.IsNull) throw new Exception(ErrorStatus.NullObjectId);
            DBObject obj = id.Find() ?? throw new Exception(ErrorStatus.UnknownHandle);
            if (obj.erased && !openErased) throw new Exception(ErrorStatus.WasErased);
            obj.openedIn = this;
            if (mode == OpenMode.ForWrite) Snapshot(obj);
            return obj;
        }

        public void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            if (obj.db == null) throw new Exception(ErrorStatus.NotInDatabase);
            if (!add) { obj.db.RemoveObject(obj); return; }
            foreach (Transaction t in tm.active) t.created.Remove(obj);
            created.Add(obj);
            obj.openedIn = this;
        }

        public virtual void Commit()
        {
            if (done) throw new Exception(ErrorStatus.NoActiveTransactions);
            done = true;
            tm.End(this, true);
        }

        public virtual void Abort()
        {
            if (done) return;
            done = true;
            for (int i = created.Count - 1; i >= 0; i--)
                if (created[i].db != null) created[i].db.RemoveObject(created[i]);
            for (int i = snaps.Count - 1; i >= 0; i--)
            {
                Snap s = snaps[i];
                s.Object.ReadJson(s.State);
                s.Object.erased = s.Erased;
                s.Object.ownerId = s.Owner;
            }
            tm.End(this, false);
        }

        public override void Dispose()
        {
            if (!done) Abort();
        }

        internal void RecordCreated(DBObject obj) => created.Add(obj);

        internal void Snapshot(DBObject obj)
        {
            if (obj.db == null || created.Contains(obj) || snaps.Any(s => s.Object == obj)) return;
            var state = new JObject();
            obj.WriteJson(state);
            snaps.Add(new Snap { Object = obj, State = state, Erased = obj.erased, Owner = obj.ownerId });
        }

        /// <summary>A committed inner transaction hands its undo records to this one.</summary>
        internal void Take(Transaction inner)
        {
            foreach (Snap s in inner.snaps)
                if (!created.Contains(s.Object) && !snaps.Any(x => x.Object == s.Object)) snaps.Add(s);
            created.AddRange(inner.created);
        }
    }

    /// <summary>A transaction that stands alone (not nested in the manager's stack); same undo rules.</summary>
    public partial class OpenCloseTransaction : Transaction
    {
        internal OpenCloseTransaction(TransactionManager tm) : base(tm) { }
    }

    public partial struct TypedValue
    {
        public TypedValue(int typeCode) : this(typeCode, null) { }
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
        public short TypeCode { get; }
        public object Value { get; }
        public override string ToString() => "(" + TypeCode + "," + Value + ")";
    }

    public sealed partial class ResultBuffer : RXObject, IEnumerable
    {
        private readonly List<TypedValue> values = new List<TypedValue>();
        public ResultBuffer() { }
        public ResultBuffer(params TypedValue[] values) { this.values.AddRange(values); }
        public void Add(TypedValue value) => values.Add(value);
        public void Add(object value) => values.Add((TypedValue)value);
        public TypedValue[] AsArray() => values.ToArray();
        public IEnumerator GetEnumerator() => values.GetEnumerator();
    }

    /// <summary>Group codes with the host's values (only those the plug-ins use).</summary>
    public enum DxfCode
    {
        Operator = -4,
        Start = 0,
        Text = 1,
        LayerName = 8,
        XCoordinate = 10,
        Real = 40,
        Int16 = 70,
        Int32 = 90,
        Int64 = 160,
        Int8 = 280,
        Bool = 290,
        ExtendedDataAsciiString = 1000,
        ExtendedDataRegAppName = 1001,
        ExtendedDataControlString = 1002,
        ExtendedDataLayerName = 1003,
        ExtendedDataBinaryChunk = 1004,
        ExtendedDataHandle = 1005,
        ExtendedDataXCoordinate = 1010,
        ExtendedDataWorldXCoordinate = 1011,
        ExtendedDataReal = 1040,
        ExtendedDataDist = 1041,
        ExtendedDataScale = 1042,
        ExtendedDataInteger16 = 1070,
        ExtendedDataInteger32 = 1071,
    }
}
