// Stand-in for the grid control library (FarPoint.Win.Spread): Cell, Row and Column views and their
// collections. They hold no data of their own: they read and write the sheet's stores.
using System;
using System.Drawing;

namespace FarPoint.Win.Spread
{
    /// <summary>A cell or a block of cells (setting a property sets it on every cell of the block).</summary>
    public class Cell
    {
        readonly SheetView sheet; readonly CellStore store;
        internal Cell(SheetView sheet, CellStore store, int row, int column) : this(sheet, store, row, column, row, column) { }
        internal Cell(SheetView sheet, CellStore store, int row, int column, int row2, int column2)
        { this.sheet = sheet; this.store = store; r1 = row; c1 = column; r2 = row2; c2 = column2; }
        readonly int r1, c1, r2, c2;
        /// <summary>The (first) row and column of the cell, as the program reads them: Cell.Row.Index.</summary>
        public Row Row => new Row(sheet, r1);
        public Column Column => new Column(sheet, c1);
        CellData Data => store.Get(r1, c1);
        void Each(Action<CellData> set)
        {
            for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) set(store.GetOrAdd(r, c));
            sheet?.owner?.Invalidate();
        }
        public object Value
        {
            get => Data?.Value;
            set { if (store == sheet.store) for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) sheet.Set(r, c, value); else Each(d => d.Value = value); }
        }
        public string Text
        {
            get => store == sheet.store ? sheet.GetText(r1, c1) : SheetView.FormatText(Data?.Value);
            set { if (store == sheet.store) { for (int r = r1; r <= r2; r++) for (int c = c1; c <= c2; c++) sheet.SetText(r, c, value); } else Value = value; }
        }
        public string Formula { get => Data?.Formula ?? ""; set => Each(d => d.Formula = value); }
        public string Note { get => Data?.Note; set => Each(d => d.Note = value); }
        public object Tag { get => Data?.Tag; set => Each(d => d.Tag = value); }
        public Font Font { get => Data?.Font; set => Each(d => d.Font = value); }
        public Color BackColor { get => Data?.BackColor ?? Color.Empty; set => Each(d => d.BackColor = value); }
        public Color ForeColor { get => Data?.ForeColor ?? Color.Empty; set => Each(d => d.ForeColor = value); }
        public bool Locked { get => Data?.Locked ?? false; set => Each(d => d.Locked = value); }
        public CellHorizontalAlignment HorizontalAlignment { get => Data?.HAlign ?? CellHorizontalAlignment.General; set => Each(d => d.HAlign = value); }
        public CellVerticalAlignment VerticalAlignment { get => Data?.VAlign ?? CellVerticalAlignment.General; set => Each(d => d.VAlign = value); }
        public CellType.ICellType CellType { get => Data?.CellType; set => Each(d => d.CellType = value); }
        /// <summary>What draws the cell (header cells: a header renderer).</summary>
        public object Renderer { get => Data?.Renderer; set => Each(d => d.Renderer = value); }
        public object Editor { get => Data?.Editor; set => Each(d => d.Editor = value); }
        public int ColumnSpan { get => Data?.ColumnSpan ?? 1; set => store.GetOrAdd(r1, c1).ColumnSpan = value; }
        public int RowSpan { get => Data?.RowSpan ?? 1; set => store.GetOrAdd(r1, c1).RowSpan = value; }
        public void ResetBackColor() => Each(d => d.BackColor = null);
    }

    /// <summary>sheet.Cells(row, column) and sheet.Cells(row, column, row2, column2).</summary>
    public class Cells
    {
        readonly SheetView sheet; readonly CellStore store;
        internal Cells(SheetView sheet) : this(sheet, sheet.store) { }
        internal Cells(SheetView sheet, CellStore store) { this.sheet = sheet; this.store = store; }
        public Cell this[int row, int column] => new Cell(sheet, store, row, column);
        public Cell this[int row, int column, int row2, int column2] => new Cell(sheet, store, row, column, row2, column2);
        public Cell Get(int row, int column) => this[row, column];
    }

    /// <summary>A Row of a sheet (or of a header), or a run of them (index to index2); index -1 is the default Row.
    /// Setting a property sets it on every Row of the run.</summary>
    public class Row
    {
        readonly SheetView sheet; readonly AxisStore data; readonly AxisData def;
        internal Row(SheetView sheet, int index, AxisStore data = null, AxisData def = null, int index2 = -2)
        { this.sheet = sheet; Index = index; Index2 = index2 == -2 ? index : index2; this.data = data ?? sheet.rowData; this.def = def; }
        public int Index { get; }
        public int Index2 { get; }
        AxisData G => def ?? data.Get(Index);
        void Each(Action<AxisData> set)
        {
            if (def != null) set(def); else for (int i = Index; i <= Index2; i++) set(data.GetOrAdd(i));
            sheet?.owner?.Invalidate();
        }
        public float Height { get => G?.Size ?? (def == null ? sheet.Rows.Default.Height : 20f); set => Each(d => d.Size = value); }
        public void ResetHeight() => Each(d => d.Size = null);
        public string Label { get => sheet.RowHeader.Label(Index, 0); set { for (int i = Index; i <= Index2; i++) sheet.RowHeader.Cells[i, 0].Value = value; } }
        public bool Visible { get => G?.Visible ?? true; set => Each(d => d.Visible = value); }
        public bool Resizable { get => G?.Resizable ?? true; set => Each(d => d.Resizable = value); }
        public bool Locked { get => G?.Locked ?? false; set => Each(d => d.Locked = value); }
        public Font Font { get => G?.Font; set => Each(d => d.Font = value); }
        public Color BackColor { get => G?.BackColor ?? Color.Empty; set => Each(d => d.BackColor = value); }
        public Color ForeColor { get => G?.ForeColor ?? Color.Empty; set => Each(d => d.ForeColor = value); }
        public void ResetBackColor() => Each(d => d.BackColor = null);
        public CellHorizontalAlignment HorizontalAlignment { get => G?.HAlign ?? CellHorizontalAlignment.General; set => Each(d => d.HAlign = value); }
        public CellVerticalAlignment VerticalAlignment { get => G?.VAlign ?? CellVerticalAlignment.General; set => Each(d => d.VAlign = value); }
        public CellType.ICellType CellType { get => G?.CellType; set => Each(d => d.CellType = value); }
        public object Editor { get => G?.Editor; set => Each(d => d.Editor = value); }
        public object Renderer { get => G?.Renderer; set => Each(d => d.Renderer = value); }
        public object Tag { get => G?.Tag; set => Each(d => d.Tag = value); }
        public void Remove() => sheet.RemoveRows(Index, Index2 - Index + 1);
    }

    /// <summary>A Column of a sheet (or of a header), or a run of them (index to index2); index -1 is the default Column.
    /// Setting a property sets it on every Column of the run.</summary>
    public class Column
    {
        readonly SheetView sheet; readonly AxisStore data; readonly AxisData def;
        internal Column(SheetView sheet, int index, AxisStore data = null, AxisData def = null, int index2 = -2)
        { this.sheet = sheet; Index = index; Index2 = index2 == -2 ? index : index2; this.data = data ?? sheet.colData; this.def = def; }
        public int Index { get; }
        public int Index2 { get; }
        AxisData G => def ?? data.Get(Index);
        void Each(Action<AxisData> set)
        {
            if (def != null) set(def); else for (int i = Index; i <= Index2; i++) set(data.GetOrAdd(i));
            sheet?.owner?.Invalidate();
        }
        public float Width { get => G?.Size ?? (def == null ? sheet.Columns.Default.Width : 60f); set => Each(d => d.Size = value); }
        public void ResetWidth() => Each(d => d.Size = null);
        public string Label { get => sheet.ColumnHeader.Label(0, Index); set { for (int i = Index; i <= Index2; i++) sheet.ColumnHeader.Cells[0, i].Value = value; } }
        public bool Visible { get => G?.Visible ?? true; set => Each(d => d.Visible = value); }
        public bool Resizable { get => G?.Resizable ?? true; set => Each(d => d.Resizable = value); }
        public bool Locked { get => G?.Locked ?? false; set => Each(d => d.Locked = value); }
        public Font Font { get => G?.Font; set => Each(d => d.Font = value); }
        public Color BackColor { get => G?.BackColor ?? Color.Empty; set => Each(d => d.BackColor = value); }
        public Color ForeColor { get => G?.ForeColor ?? Color.Empty; set => Each(d => d.ForeColor = value); }
        public void ResetBackColor() => Each(d => d.BackColor = null);
        public CellHorizontalAlignment HorizontalAlignment { get => G?.HAlign ?? CellHorizontalAlignment.General; set => Each(d => d.HAlign = value); }
        public CellVerticalAlignment VerticalAlignment { get => G?.VAlign ?? CellVerticalAlignment.General; set => Each(d => d.VAlign = value); }
        public CellType.ICellType CellType { get => G?.CellType; set => Each(d => d.CellType = value); }
        public object Editor { get => G?.Editor; set => Each(d => d.Editor = value); }
        public object Renderer { get => G?.Renderer; set => Each(d => d.Renderer = value); }
        public object Tag { get => G?.Tag; set => Each(d => d.Tag = value); }
        public void Remove() => sheet.RemoveColumns(Index, Index2 - Index + 1);
    }

    public class Rows
    {
        readonly SheetView sheet; readonly SheetHeader header;
        internal Rows(SheetView sheet, SheetHeader rowHeader = null) { this.sheet = sheet; header = rowHeader; }
        public Row this[int index] => new Row(sheet, index, header?.rowData ?? sheet.rowData);
        public Row this[int index, int index2] => new Row(sheet, index, header?.rowData ?? sheet.rowData, null, index2);
        public Row Get(int index) => this[index];
        public Row Default => new Row(sheet, -1, null, (header?.rowData ?? sheet.rowData).GetOrAdd(-1));
        public int Count { get => header != null ? header.RowCount : sheet.RowCount; set { if (header != null) header.RowCount = value; else sheet.RowCount = value; } }
        public void Add(int row, int count) => sheet.AddRows(row, count);
        public void Remove(int row, int count) => sheet.RemoveRows(row, count);
    }

    public class Columns
    {
        readonly SheetView sheet; readonly SheetHeader header;
        internal Columns(SheetView sheet, SheetHeader header = null) { this.sheet = sheet; this.header = header; }
        public Column this[int index] => new Column(sheet, index, header?.colData ?? sheet.colData);
        public Column this[int index, int index2] => new Column(sheet, index, header?.colData ?? sheet.colData, null, index2);
        public Column Get(int index) => this[index];
        public Column Default => new Column(sheet, -1, null, (header?.colData ?? sheet.colData).GetOrAdd(-1));
        public int Count { get => header != null ? header.ColumnCount : sheet.ColumnCount; set { if (header != null) header.ColumnCount = value; else sheet.ColumnCount = value; } }
        public void Add(int column, int count) => sheet.AddColumns(column, count);
        public void Remove(int column, int count) => sheet.RemoveColumns(column, count);
    }
}
