// Stand-in for the document control library (TXTextControl): tables. A table is kept as rows of cells
// and shown in the text as tab-separated lines; setting a cell's text rewrites the table's lines.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace TXTextControl
{
    /// <summary>Format of a cell; the format of a row or column passes each setting on to its cells.</summary>
    public class TableCellFormat
    {
        readonly IList<TableCellFormat> cells;
        public TableCellFormat() { }
        internal TableCellFormat(IList<TableCellFormat> cells) { this.cells = cells; }
        readonly Dictionary<string, object> values = new Dictionary<string, object>();
        T Get<T>(string name, T def) => cells != null && cells.Count > 0 ? cells[0].Get(name, def) : values.TryGetValue(name, out var v) ? (T)v : def;
        void Set(string name, object value) { if (cells != null) foreach (var c in cells) c.Set(name, value); else values[name] = value; }
        public VerticalAlignment VerticalAlignment { get => Get("va", VerticalAlignment.Top); set => Set("va", value); }
        public int LeftBorderWidth { get => Get("lw", 0); set => Set("lw", value); }
        public int RightBorderWidth { get => Get("rw", 0); set => Set("rw", value); }
        public int TopBorderWidth { get => Get("tw", 0); set => Set("tw", value); }
        public int BottomBorderWidth { get => Get("bw", 0); set => Set("bw", value); }
        public System.Drawing.Color LeftBorderColor { get => Get("lc", System.Drawing.Color.Black); set => Set("lc", value); }
        public System.Drawing.Color RightBorderColor { get => Get("rc", System.Drawing.Color.Black); set => Set("rc", value); }
        public System.Drawing.Color TopBorderColor { get => Get("tc", System.Drawing.Color.Black); set => Set("tc", value); }
        public System.Drawing.Color BottomBorderColor { get => Get("bc", System.Drawing.Color.Black); set => Set("bc", value); }
        public System.Drawing.Color BackColor { get => Get("back", System.Drawing.Color.White); set => Set("back", value); }
    }

    /// <summary>A cell of a table; Start is the 1-based text position of its first character.</summary>
    public class TableCell
    {
        readonly Table table;
        internal TableCell(Table table, int row, int column) { this.table = table; Row = row; Column = column; }
        public int Row { get; }
        public int Column { get; }
        public string Text { get => table.cells[Row - 1][Column - 1]; set => table.SetCell(Row, Column, value); }
        public int Start => table.CellStart(Row, Column) + 1;
        public int Length => Text.Length;
        public TableCellFormat CellFormat => table.format[Row - 1][Column - 1];
        public int Width { get => table.widths[Column - 1]; set => table.widths[Column - 1] = value; }
    }
    public class TableCellCollection : IEnumerable
    {
        readonly Table table;
        internal TableCellCollection(Table table) { this.table = table; }
        public TableCell GetItem(int row, int column) => row >= 1 && row <= table.RowCount && column >= 1 && column <= table.ColumnCount ? new TableCell(table, row, column) : null;
        public int Count => table.RowCount * table.ColumnCount;
        public IEnumerator GetEnumerator() { for (int r = 1; r <= table.RowCount; r++) for (int c = 1; c <= table.ColumnCount; c++) yield return new TableCell(table, r, c); }
    }
    /// <summary>A row; setting its CellFormat sets it on every cell of the row.</summary>
    public class TableRow
    {
        readonly Table table;
        internal TableRow(Table table, int row) { this.table = table; Row = row; CellFormat = new TableCellFormat(table.format[row - 1]); }
        public int Row { get; }
        public TableCellFormat CellFormat { get; }
        public bool IsHeader { get => table.headerRows.Contains(Row); set { if (value) table.headerRows.Add(Row); else table.headerRows.Remove(Row); } }
        /// <summary>Minimum height in twips.</summary>
        public int MinimumHeight { get => table.minHeights.TryGetValue(Row, out var h) ? h : 0; set => table.minHeights[Row] = value; }
        /// <summary>Selects the row's text.</summary>
        public void Select() { int s = table.CellStart(Row, 1), e = table.CellStart(Row, table.ColumnCount) + table.cells[Row - 1][table.ColumnCount - 1].Length; table.owner.Select(s, e - s); }
    }
    public class TableRowCollection
    {
        readonly Table table;
        internal TableRowCollection(Table table) { this.table = table; }
        public TableRow GetItem(int row) => row >= 1 && row <= table.RowCount ? new TableRow(table, row) : null;
        public int Count => table.RowCount;
    }
    public class TableColumn
    {
        readonly Table table;
        internal TableColumn(Table table, int column) { this.table = table; Column = column; CellFormat = new TableCellFormat(table.format.ConvertAll(r => r[column - 1])); }
        public int Column { get; }
        public TableCellFormat CellFormat { get; }
        /// <summary>Selects from the column's top cell to its bottom cell.</summary>
        public void Select() { int s = table.CellStart(1, Column), e = table.CellStart(table.RowCount, Column) + table.cells[table.RowCount - 1][Column - 1].Length; table.owner.Select(s, e - s); }
        public int Width { get => table.widths[Column - 1]; set => table.widths[Column - 1] = value; }
    }
    public class TableColumnCollection
    {
        readonly Table table;
        internal TableColumnCollection(Table table) { this.table = table; }
        public TableColumn GetItem(int column) => column >= 1 && column <= table.ColumnCount ? new TableColumn(table, column) : null;
        public int Count => table.ColumnCount;
    }

    public class Table
    {
        internal readonly TextControl owner;
        internal List<string[]> cells; internal List<TableCellFormat[]> format; internal int[] widths;
        internal int start;
        internal readonly HashSet<int> headerRows = new HashSet<int>();
        internal readonly Dictionary<int, int> minHeights = new Dictionary<int, int>();
        /// <summary>Selects the whole table's text.</summary>
        public void Select() => owner.Select(start, Length);
        /// <summary>Joins the selected cells of each row into the row's first selected cell.</summary>
        public bool MergeCells()
        {
            int s = owner.Selection.Start, e = s + owner.Selection.Length; bool merged = false;
            for (int r = 1; r <= RowCount; r++)
            {
                var sel = new List<int>();
                for (int c = 1; c <= ColumnCount; c++) { int cs = CellStart(r, c); if (cs + cells[r - 1][c - 1].Length >= s && cs <= e) sel.Add(c); }
                if (sel.Count < 2) continue;
                string text = string.Join(" ", sel.ConvertAll(c => cells[r - 1][c - 1]).FindAll(x => x.Length > 0));
                foreach (var c in sel) cells[r - 1][c - 1] = "";
                cells[r - 1][sel[0] - 1] = text; merged = true;
            }
            if (merged) { int before = owner.TextLengthOf(this); owner.ReplaceRange(start, before, Render(), this); }
            return merged;
        }
        internal Table(TextControl owner, int rows, int columns, int id, int start)
        {
            this.owner = owner; ID = id; this.start = start;
            cells = Enumerable.Range(0, rows).Select(_ => Enumerable.Repeat("", columns).ToArray()).ToList();
            format = Enumerable.Range(0, rows).Select(_ => Enumerable.Range(0, columns).Select(__ => new TableCellFormat()).ToArray()).ToList();
            widths = Enumerable.Repeat(1440, columns).ToArray();
        }
        public int ID { get; internal set; }
        public int RowCount => cells.Count;
        public int ColumnCount => widths.Length;
        public TableCellCollection Cells => new TableCellCollection(this);
        public TableRowCollection Rows => new TableRowCollection(this);
        public TableColumnCollection Columns => new TableColumnCollection(this);
        /// <summary>The table's text: cells separated by tabs, each row ending in a line break.</summary>
        internal string Render() { var sb = new StringBuilder(); foreach (var r in cells) sb.Append(string.Join("\t", r)).Append('\n'); return sb.ToString(); }
        internal int Length => Render().Length;
        internal int CellStart(int row, int column)
        {
            int p = start;
            for (int r = 0; r < row - 1; r++) p += string.Join("\t", cells[r]).Length + 1;
            for (int c = 0; c < column - 1; c++) p += cells[row - 1][c].Length + 1;
            return p;
        }
        internal bool Holds(int position) => position >= start && position < start + Length;
        internal int RowAt(int position) { int p = start; for (int r = 0; r < cells.Count; r++) { p += string.Join("\t", cells[r]).Length + 1; if (position < p) return r + 1; } return cells.Count; }
        internal void SetCell(int row, int column, string text)
        {
            int before = Length; cells[row - 1][column - 1] = (text ?? "").Replace("\t", " ").Replace("\r", "").Replace("\n", " ");
            owner.ReplaceRange(start, before, Render(), this);
        }
        /// <summary>Splits the table after (or before) the row that holds the input position: the other rows
        /// become a new table, with an empty line between. Splitting after the last row leaves an empty
        /// line after the table with the input position on it.</summary>
        public bool Split(TableAddPosition position)
        {
            int row = RowAt(owner.InputPosition.TextPosition), at = position == TableAddPosition.After ? row : row - 1;
            if (at <= 0 || at > RowCount) return false;
            if (at == RowCount)
            {
                int end = start + Length; owner.ReplaceRange(end, 0, "\n", this); owner.InputPosition = new InputPosition(end); return true;
            }
            int oldLen = Length;
            var rest = new Table(owner, 0, ColumnCount, 0, 0) { cells = cells.Skip(at).ToList(), format = format.Skip(at).ToList(), widths = (int[])widths.Clone() };
            cells = cells.Take(at).ToList(); format = format.Take(at).ToList();
            string text = Render() + "\n"; rest.start = start + text.Length;
            owner.ReplaceRange(start, oldLen, text + rest.Render(), this);
            owner.Tables.Insert(rest);
            return true;
        }
    }

    public class TableCollection
    {
        readonly TextControl owner; readonly List<Table> tables = new List<Table>();
        internal TableCollection(TextControl owner) { this.owner = owner; }
        public bool GridLines { get; set; } = true;
        public int Count => tables.Count;
        internal void Insert(Table t) => tables.Add(t);
        internal IEnumerable<Table> All => tables;
        /// <summary>Adds an empty table at the input position.</summary>
        public bool Add(int rows, int columns) => Add(rows, columns, 0);
        public bool Add(int rows, int columns, int id)
        {
            if (rows <= 0 || columns <= 0) return false;
            int pos = owner.InputPosition.TextPosition;
            var t = new Table(owner, rows, columns, id, pos);
            owner.ReplaceRange(pos, 0, t.Render(), null);
            tables.Add(t);
            owner.InputPosition = new InputPosition(pos);
            return true;
        }
        /// <summary>The table that holds the input position.</summary>
        public Table GetItem() { int p = owner.InputPosition.TextPosition; return tables.LastOrDefault(t => t.Holds(p)) ?? tables.LastOrDefault(t => t.start + t.Length == p); }
        public Table GetItem(int id) => tables.LastOrDefault(t => t.ID == id);
        public bool Remove(int id) => tables.RemoveAll(t => t.ID == id) > 0;
        internal void Clear() => tables.Clear();
        /// <summary>Keeps each table's start right after text before it changed length by delta.</summary>
        internal void Shift(int position, int delta, Table except) { foreach (var t in tables) if (t != except && t.start >= position) t.start += delta; }
    }
}
