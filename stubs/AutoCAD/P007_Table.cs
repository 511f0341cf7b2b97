// Stand-in for the CAD host's table entity (Autodesk.AutoCAD.DatabaseServices.Table) as 007 uses it: rows and
// columns with their heights and widths, cells with a value, text height, alignment and auto-scaled contents,
// the insertion point (top left corner). Nothing is drawn; the drawing file keeps the whole table.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Newtonsoft.Json.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum CellAlignment
    {
        TopLeft = 1, TopCenter = 2, TopRight = 3,
        MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6,
        BottomLeft = 7, BottomCenter = 8, BottomRight = 9,
    }

    /// <summary>A new table has one row and one column.</summary>
    public partial class Table : Entity
    {
        internal sealed class CellData
        {
            public object Value;
            public double TextHeight = 0.18;
            public CellAlignment Alignment = CellAlignment.TopLeft;
            public bool AutoScale;
        }

        internal List<double> rowHeights = new List<double> { 0.25 };
        internal List<double> columnWidths = new List<double> { 2.5 };
        internal List<List<CellData>> cells = new List<List<CellData>> { new List<CellData> { new CellData() } };
        private Point3d position;

        public Table() { }

        /// <summary>
        /// In this stub Position is a field of the table itself, shifted by MoveBy, whereas in the
        /// host's API Table derives from BlockReference, which supplies Position.
        /// </summary>
        public Point3d Position { get => position; set { BeforeWrite(); position = value; } }
        public CellRange Cells => new CellRange(this);
        public RowsCollection Rows => new RowsCollection(this);
        public ColumnsCollection Columns => new ColumnsCollection(this);

        /// <summary>Sets the height of every row.</summary>
        public void SetRowHeight(double height)
        {
            BeforeWrite();
            for (int i = 0; i < rowHeights.Count; i++) rowHeights[i] = height;
        }

        public void InsertRows(int row, double height, int rows)
        {
            if (row < 0 || row > rowHeights.Count || rows < 1) throw new Exception(ErrorStatus.InvalidIndex);
            BeforeWrite();
            for (int i = 0; i < rows; i++)
            {
                rowHeights.Insert(row, height);
                cells.Insert(row, columnWidths.Select(w => new CellData()).ToList());
            }
        }

        public void InsertColumns(int col, double width, int columns)
        {
            if (col < 0 || col > columnWidths.Count || columns < 1) throw new Exception(ErrorStatus.InvalidIndex);
            BeforeWrite();
            for (int i = 0; i < columns; i++)
            {
                columnWidths.Insert(col, width);
                foreach (List<CellData> r in cells) r.Insert(col, new CellData());
            }
        }

        public void DeleteColumns(int col, int columns)
        {
            if (col < 0 || columns < 1 || col + columns > columnWidths.Count || columns == columnWidths.Count) throw new Exception(ErrorStatus.InvalidIndex);
            BeforeWrite();
            columnWidths.RemoveRange(col, columns);
            foreach (List<CellData> r in cells) r.RemoveRange(col, columns);
        }

        /// <summary>The host lays the table out for drawing; with no renderer the row heights and column widths
        /// are the layout.</summary>
        public void GenerateLayout() { }

        protected internal override void MoveBy(Vector3d d) { BeforeWrite(); position += d; }

        internal CellData At(int row, int col)
        {
            if (row < 0 || row >= rowHeights.Count || col < 0 || col >= columnWidths.Count) throw new Exception(ErrorStatus.InvalidIndex);
            return cells[row][col];
        }

        /// <summary>Width and height of the table (it extends right and down from Position).</summary>
        internal double Width => columnWidths.Sum();
        /// <summary>
        /// Here Width and Height are internal, read-only sums of the column widths and row heights,
        /// while the host's Table offers them as public properties.
        /// </summary>
        internal double Height => rowHeights.Sum();

        protected internal override void ReadJson(JObject j)
        {
            base.ReadJson(j);
            position = DrawingFile.ToPoint3d(j["position"]);
            rowHeights = j["rows"]?.Select(t => (double)t).ToList() ?? new List<double> { 0.25 };
            columnWidths = j["columns"]?.Select(t => (double)t).ToList() ?? new List<double> { 2.5 };
            JArray c = (JArray)j["cells"];
            cells = rowHeights.Select((h, r) => columnWidths.Select((w, k) =>
            {
                JObject o = c?[r]?[k] as JObject;
                return o == null ? new CellData() : new CellData
                {
                    Value = o["value"]?.ToObject<object>(),
                    TextHeight = (double?)o["textHeight"] ?? 0.18,
                    Alignment = (CellAlignment)((int?)o["alignment"] ?? 1),
                    AutoScale = (bool?)o["autoScale"] ?? false,
                };
            }).ToList()).ToList();
        }

        protected internal override void WriteJson(JObject j)
        {
            base.WriteJson(j);
            j["position"] = DrawingFile.ToJson(position);
            j["rows"] = new JArray(rowHeights);
            j["columns"] = new JArray(columnWidths);
            j["cells"] = new JArray(cells.Select(r => new JArray(r.Select(d => new JObject
            {
                ["value"] = d.Value == null ? JValue.CreateNull() : JToken.FromObject(d.Value),
                ["textHeight"] = d.TextHeight,
                ["alignment"] = (int)d.Alignment,
                ["autoScale"] = d.AutoScale,
            }))));
        }
    }

    public partial class CellRange
    {
        private readonly Table table;
        internal CellRange(Table table) { this.table = table; }
        public Cell this[int row, int column] { get { table.At(row, column); return new Cell(table, row, column); } }
    }

    public partial class Cell
    {
        private readonly Table table;
        private readonly int row, column;
        internal Cell(Table table, int row, int column) { this.table = table; this.row = row; this.column = column; }
        private Table.CellData Data => table.At(row, column);

        public object Value { get => Data.Value; set { table.BeforeWrite(); Data.Value = value; } }
        public double? TextHeight { get => Data.TextHeight; set { table.BeforeWrite(); Data.TextHeight = value ?? 0.18; } }
        public CellAlignment? Alignment { get => Data.Alignment; set { table.BeforeWrite(); Data.Alignment = value ?? CellAlignment.TopLeft; } }
        /// <summary>A cell with a value has one content, an empty cell none.</summary>
        public CellContentsCollection Contents => new CellContentsCollection(table, Data);
    }

    public partial class CellContentsCollection
    {
        private readonly Table table;
        private readonly Table.CellData data;
        internal CellContentsCollection(Table table, Table.CellData data) { this.table = table; this.data = data; }
        public int Count => data.Value == null ? 0 : 1;
        public CellContent this[int index]
        {
            get
            {
                if (index < 0 || index >= Count) throw new Exception(ErrorStatus.InvalidIndex);
                return new CellContent(table, data);
            }
        }
    }

    public partial class CellContent
    {
        private readonly Table table;
        private readonly Table.CellData data;
        internal CellContent(Table table, Table.CellData data) { this.table = table; this.data = data; }
        public bool IsAutoScale { get => data.AutoScale; set { table.BeforeWrite(); data.AutoScale = value; } }
    }

    public partial class RowsCollection
    {
        private readonly Table table;
        internal RowsCollection(Table table) { this.table = table; }
        public int Count => table.rowHeights.Count;
    }

    public partial class ColumnsCollection
    {
        private readonly Table table;
        internal ColumnsCollection(Table table) { this.table = table; }
        public int Count => table.columnWidths.Count;
    }
}
