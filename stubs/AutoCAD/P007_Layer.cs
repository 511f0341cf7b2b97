// Stand-in for the CAD host's current layer (Database.Clayer) and an entity's layer by id (Entity.LayerId), as
// 007 uses them, over 005's layer table: a layer named by the drawing gets its record when first asked for.
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        /// <summary>The current layer: the one the system variable CLAYER names, else "0".</summary>
        public ObjectId Clayer
        {
            get
            {
                string name = "0";
                try { name = (string)ApplicationServices.Core.Application.GetSystemVariable("CLAYER"); } catch (Exception) { }
                return LayerRecordId(name);
            }
        }

        internal ObjectId LayerRecordId(string name)
        {
            var table = (LayerTable)LayerTableId.Find();
            if (table.Has(name)) return table[name];
            var record = new LayerTableRecord { Name = name };
            Register(record, nextHandle, LayerTableId);
            return record.ObjectId;
        }
    }

    public abstract partial class Entity
    {
        /// <summary>The layer as the id of its record in the layer table; setting it takes the record's name.</summary>
        public ObjectId LayerId
        {
            get => Database == null ? ObjectId.Null : Database.LayerRecordId(Layer);
            set => Layer = ((SymbolTableRecord)(value.Find() ?? throw new Exception(ErrorStatus.NullObjectId))).Name;
        }
    }
}
