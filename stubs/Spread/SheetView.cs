// Stand-in for the grid control library (FarPoint.Win.Spread): one sheet of the grid: cells, rows, columns,
// headers, the active cell and the selection. Values typed into a cell are stored here and read back.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    /// <summary>What a cell, row, column or header keeps besides its value.</summary>
    [Serializable]
    internal class CellData
    {
        public object Value; public string Formula; public string Note; public object Tag;
        public Font Font; public Color? BackColor, ForeColor; public bool? Locked;
        public CellHorizontalAlignment? HAlign; public CellVerticalAlignment? VAlign;
        public CellType.ICellType CellType; public int ColumnSpan = 1, RowSpan = 1;
        public CellData Copy() => (CellData)MemberwiseClone();
        public void CopyFrom(CellData d) { Value = d.Value; Formula = d.Formula; Note = d.Note; Tag = d.Tag; Font = d.Font; BackColor = d.BackColor; ForeColor = d.ForeColor; Locked = d.Locked; HAlign = d.HAlign; VAlign = d.VAlign; CellType = d.CellType; Renderer = d.Renderer; Editor = d.Editor; ColumnSpan = d.ColumnSpan; RowSpan = d.RowSpan; }
        public object Renderer; public object Editor;
    }

    /// <summary>A grid of CellData that can grow and shift rows/columns.</summary>
    internal class CellStore
    {
        Dictionary<long, CellData> cells = new Dictionary<long, CellData>();
        /// <summary>Goes up whenever a cell may change (handed out for writing, removed or moved).</summary>
        public int Version;
        static long Key(int r, int c) => ((long)r << 32) | (uint)c;
        public CellData Get(int r, int c) { cells.TryGetValue(Key(r, c), out var d); return d; }
        public CellData GetOrAdd(int r, int c) { Version++; long k = Key(r, c); if (!cells.TryGetValue(k, out var d)) cells[k] = d = new CellData(); return d; }
        public void Remove(int r, int c) { Version++; cells.Remove(Key(r, c)); }
        public IEnumerable<KeyValuePair<(int r, int c), CellData>> All()
        { foreach (var kv in cells) yield return new KeyValuePair<(int, int), CellData>(((int)(kv.Key >> 32), (int)(uint)kv.Key), kv.Value); }
        public void Clear() { Version++; cells.Clear(); }
        /// <summary>Moves every cell through map (r,c) -> (r,c) or null to drop it.</summary>
        public void Remap(Func<int, int, (int, int)?> map)
        {
            var n = new Dictionary<long, CellData>();
            foreach (var kv in All()) { var t = map(kv.Key.r, kv.Key.c); if (t.HasValue) n[Key(t.Value.Item1, t.Value.Item2)] = kv.Value; }
            cells = n; Version++;
        }
        int countedAt = -1, rows, columns;
        /// <summary>One past the last row and column that hold a value or formula.</summary>
        public (int rows, int columns) NonEmpty()
        {
            if (countedAt != Version)
            {
                rows = columns = 0;
                foreach (var kv in cells) if (kv.Value.Value != null || kv.Value.Formula != null) { rows = Math.Max(rows, (int)(kv.Key >> 32) + 1); columns = Math.Max(columns, (int)(uint)kv.Key + 1); }
                countedAt = Version;
            }
            return (rows, columns);
        }
    }

    /// <summary>Per-row or per-column settings kept by index.</summary>
    internal class AxisStore
    {
        public Dictionary<int, AxisData> items = new Dictionary<int, AxisData>();
        public AxisData Get(int i) { items.TryGetValue(i, out var d); return d; }
        public AxisData GetOrAdd(int i) { if (!items.TryGetValue(i, out var d)) items[i] = d = new AxisData(); return d; }
        /// <summary>count &gt; 0 inserts count items at at; count &lt; 0 removes -count items from at (index -1, the default, stays).</summary>
        public void Shift(int at, int count)
        {
            var n = new Dictionary<int, AxisData>();
            foreach (var kv in items)
            {
                if (kv.Key < at) n[kv.Key] = kv.Value;
                else if (count > 0) n[kv.Key + count] = kv.Value;
                else if (kv.Key >= at - count) n[kv.Key + count] = kv.Value;
            }
            items = n;
        }
    }
    [Serializable]
    internal class AxisData : CellData { public float? Size; public bool? Visible; public bool? Resizable; }

    /// <summary>One sheet of a grid.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public partial class SheetView : Component, ISupportInitialize
    {
        internal readonly CellStore store = new CellStore();
        internal readonly AxisStore rowData = new AxisStore(), colData = new AxisStore();
        int rowCount = 500, columnCount = 26;
        internal FpSpread owner;

        public SheetView() { Models = new SheetModels(this); Models.Selection.Changed += (o, e) => owner?.Invalidate(); ColumnHeader = new SheetHeader(this, true); RowHeader = new SheetHeader(this, false); ColumnFooter = new SheetHeader(this, true); ColumnHeader.RowCount = 1; RowHeader.ColumnCount = 1; ColumnFooter.RowCount = 0; }
        public SheetView(string name) : this() { SheetName = name; }

        public void BeginInit() { }
        public void EndInit() { }
        public void Reset() { store.Clear(); rowData.items.Clear(); colData.items.Clear(); Models.Selection.ranges.Clear(); ActiveRowIndex = 0; ActiveColumnIndex = 0; }

        public string SheetName { get; set; } = "Sheet1";
        public int FrozenRowCount { get; set; }
        public int FrozenColumnCount { get; set; }
        public PrintInfo PrintInfo { get; set; } = new PrintInfo();
        public HeaderAutoText ColumnHeaderAutoText { get => ColumnHeader.AutoText; set => ColumnHeader.AutoText = value; }
        public HeaderAutoText RowHeaderAutoText { get => RowHeader.AutoText; set => RowHeader.AutoText = value; }
        float zoom = 1f;
        /// <summary>Zoom of this sheet's cells (1 = 100 %).</summary>
        public float ZoomFactor { get => zoom; set { zoom = Math.Max(0.1f, Math.Min(4f, value)); owner?.Invalidate(); } }
        /// <summary>The undo manager of the grid that holds this sheet.</summary>
        public UndoRedo.UndoManager UndoManager => owner?.UndoManager;
        public void ShowActiveCell(VerticalPosition v, HorizontalPosition h) => owner?.ShowActiveCell(v, h);
        /// <summary>Joins a block of cells into one shown cell.</summary>
        public void AddSpanCell(int row, int column, int rowCount, int columnCount) { var d = store.GetOrAdd(row, column); d.RowSpan = rowCount; d.ColumnSpan = columnCount; }
        /// <summary>Copies the selected block to the clipboard as tab-separated text.</summary>
        public void ClipboardCopy() => FpSpread.CopyBlock(this, FpSpread.SelectedBlock(this));
        /// <summary>Pastes at the active cell: a CellInfoRange (with its row/column settings) from data, else its text.</summary>
        public void ClipboardPaste(ClipboardPasteOptions options, System.Windows.Forms.IDataObject data)
        {
            if (data == null) return;
            if (data.GetData(typeof(CellInfoRange)) is CellInfoRange cells)
            {
                cells.PasteTo(this, ActiveRowIndex, ActiveColumnIndex, options);
                (data.GetData(typeof(RowClipInfoRange)) as RowClipInfoRange)?.PasteTo(this, ActiveRowIndex);
                (data.GetData(typeof(ColumnClipInfoRange)) as ColumnClipInfoRange)?.PasteTo(this, ActiveColumnIndex);
            }
            else if (data.GetData(System.Windows.Forms.DataFormats.UnicodeText) is string text) FpSpread.PasteText(this, text);
            owner?.Invalidate();
        }
        public ReferenceStyle ReferenceStyle { get; set; }
        public Color GrayAreaBackColor { get; set; } = SystemColors.ControlDark;
        public SheetModels Models { get; }
        public SheetHeader ColumnHeader { get; }
        public SheetHeader RowHeader { get; }
        public SheetHeader ColumnFooter { get; }
        public StyleInfo DefaultStyle { get; set; } = new StyleInfo();
        public SelectionBlockOptions SelectionBlockOptions { get; set; } = SelectionBlockOptions.Cells | SelectionBlockOptions.Rows | SelectionBlockOptions.Columns | SelectionBlockOptions.Sheet;
        public SelectionPolicy SelectionPolicy { get => Models.Selection.SelectionPolicy; set => Models.Selection.SelectionPolicy = value; }
        public SelectionUnit SelectionUnit { get => Models.Selection.SelectionUnit; set => Models.Selection.SelectionUnit = value; }
        public OperationMode OperationMode { get; set; }
        public bool AutoCalculation { get; set; } = true;
        public bool AutoUpdateNotes { get; set; }
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        public bool IsActive => owner != null && owner.ActiveSheet == this;

        public int RowCount { get => rowCount; set { rowCount = Math.Max(0, value); Clamp(); owner?.Invalidate(); } }
        public int ColumnCount { get => columnCount; set { columnCount = Math.Max(0, value); Clamp(); owner?.Invalidate(); } }
        void Clamp()
        {
            store.Remap((r, c) => r < rowCount && c < columnCount ? (r, c) : ((int, int)?)null);
            if (ActiveRowIndex >= rowCount) ActiveRowIndex = Math.Max(0, rowCount - 1);
            if (ActiveColumnIndex >= columnCount) ActiveColumnIndex = Math.Max(0, columnCount - 1);
        }

        // ---- cells
        public Cells Cells => new Cells(this);
        public Rows Rows => new Rows(this);
        public Columns Columns => new Columns(this);

        public object GetValue(int row, int column) => store.Get(row, column)?.Value;
        public void SetValue(int row, int column, object value) { Set(row, column, value); }
        public void SetValue(int row, int column, object value, bool ignoreFormula) { Set(row, column, value); }
        /// <summary>The shown text of a cell (through its cell type, if any).</summary>
        public string GetText(int row, int column) { var ct = CellTypeAt(row, column); var v = store.Get(row, column)?.Value; return ct != null ? ct.Format(v) : FormatText(v); }
        /// <summary>Stores typed text: through the cell type, else a number as a number and other text as text.</summary>
        public void SetText(int row, int column, string text) { var ct = CellTypeAt(row, column); Set(row, column, ct != null ? ct.Parse(text) : ParseText(text)); }
        public void SetNote(int row, int column, string note) { store.GetOrAdd(row, column).Note = note; }

        internal void Set(int row, int column, object value)
        {
            if (row < 0 || column < 0) return;
            if (row >= rowCount) RowCount = row + 1;
            if (column >= columnCount) ColumnCount = column + 1;
            var d = store.GetOrAdd(row, column); var old = d.Value; d.Value = value is string s && s.Length == 0 ? null : value;
            owner?.Invalidate();
            if (!Equals(old, d.Value)) CellChanged?.Invoke(this, new SheetViewEventArgs(row, column, 1, 1));
        }
        /// <summary>The cell type that applies to a cell: its own, else its row's, its column's or the sheet default.</summary>
        internal CellType.ICellType CellTypeAt(int row, int column) => store.Get(row, column)?.CellType ?? rowData.Get(row)?.CellType ?? colData.Get(column)?.CellType ?? DefaultStyle.CellType;
        internal bool LockedAt(int row, int column) => store.Get(row, column)?.Locked ?? rowData.Get(row)?.Locked ?? colData.Get(column)?.Locked ?? DefaultStyle.Locked;
        internal static string FormatText(object v) => v == null ? "" : v is double d ? d.ToString(System.Globalization.CultureInfo.CurrentCulture) : Convert.ToString(v);
        /// <summary>Text typed into a general cell: a number is kept as a number, other text as text.</summary>
        internal static object ParseText(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            if (double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, out double d)) return d;
            return text;
        }

        public void ClearRange(int row, int column, int rowCount, int columnCount, bool dataOnly)
        {
            int r1 = row < 0 ? 0 : row, c1 = column < 0 ? 0 : column;
            int r2 = row < 0 ? this.rowCount : row + rowCount, c2 = column < 0 ? this.columnCount : column + columnCount;
            foreach (var kv in new List<KeyValuePair<(int r, int c), CellData>>(store.All()))
                if (kv.Key.r >= r1 && kv.Key.r < r2 && kv.Key.c >= c1 && kv.Key.c < c2)
                { if (dataOnly) { kv.Value.Formula = null; Set(kv.Key.r, kv.Key.c, null); } else store.Remove(kv.Key.r, kv.Key.c); }
            owner?.Invalidate();
        }
        public void ClearRange(int row, int column, int rowCount, int columnCount) => ClearRange(row, column, rowCount, columnCount, false);

        /// <summary>Values of a block, [row, column] from (row, column).</summary>
        internal object[,] GetValues(int row, int column, int rowCount, int columnCount)
        {
            var a = new object[rowCount, columnCount];
            for (int r = 0; r < rowCount; r++) for (int c = 0; c < columnCount; c++) a[r, c] = GetValue(row + r, column + c);
            return a;
        }

        public int NonEmptyRowCount => store.NonEmpty().rows;
        public int NonEmptyColumnCount => store.NonEmpty().columns;

        // ---- rows and columns
        public void AddRows(int row, int count)
        {
            if (count <= 0) return;
            store.Remap((r, c) => r >= row ? (r + count, c) : (r, c)); rowData.Shift(row, count); rowCount += count; owner?.Invalidate();
        }
        public void RemoveRows(int row, int count)
        {
            if (count <= 0) return;
            store.Remap((r, c) => r < row ? (r, c) : r >= row + count ? (r - count, c) : ((int, int)?)null); rowData.Shift(row, -count);
            rowCount = Math.Max(0, rowCount - count); Clamp(); owner?.Invalidate();
        }
        public void AddColumns(int column, int count)
        {
            if (count <= 0) return;
            store.Remap((r, c) => c >= column ? (r, c + count) : (r, c)); colData.Shift(column, count); columnCount += count;
            ColumnHeader.store.Remap((r, c) => c >= column ? (r, c + count) : (r, c)); owner?.Invalidate();
        }
        public void RemoveColumns(int column, int count)
        {
            if (count <= 0) return;
            store.Remap((r, c) => c < column ? (r, c) : c >= column + count ? (r, c - count) : ((int, int)?)null); colData.Shift(column, -count);
            ColumnHeader.store.Remap((r, c) => c < column ? (r, c) : c >= column + count ? (r, c - count) : ((int, int)?)null);
            columnCount = Math.Max(0, columnCount - count); Clamp(); owner?.Invalidate();
        }
        public float GetColumnWidth(int column) => colData.Get(column)?.Size ?? Columns.Default.Width;
        public void SetColumnWidth(int column, float width) { colData.GetOrAdd(column).Size = width; owner?.Invalidate(); }
        internal float GetRowHeight(int row) => rowData.Get(row)?.Size ?? Rows.Default.Height;
        public void SetRowHeight(int row, float height) { rowData.GetOrAdd(row).Size = height; owner?.Invalidate(); }
        public void SetColumnLabel(int row, int column, string label) => ColumnHeader.Cells[row, column].Text = label;
        public void SetRowLabel(int row, int column, string label) => RowHeader.Cells[row, column].Text = label;
        internal bool GetColumnVisible(int column) => colData.Get(column)?.Visible ?? true;
        internal bool GetRowVisible(int row) => rowData.Get(row)?.Visible ?? true;
        public float GetPreferredRowHeight(int row) => Rows.Default.Height;

        // ---- active cell and selection
        public int ActiveRowIndex { get; set; }
        public int ActiveColumnIndex { get; set; }
        public Cell ActiveCell => RowCount > 0 && ColumnCount > 0 ? new Cell(this, store, ActiveRowIndex, ActiveColumnIndex) : null;
        public Row ActiveRow => new Row(this, ActiveRowIndex);
        public Column ActiveColumn => new Column(this, ActiveColumnIndex);
        public void SetActiveCell(int row, int column) { SetActiveCell(row, column, true); }
        public void SetActiveCell(int row, int column, bool clearSelection)
        {
            bool moved = ActiveRowIndex != Math.Max(0, row) || ActiveColumnIndex != Math.Max(0, column);
            ActiveRowIndex = Math.Max(0, row); ActiveColumnIndex = Math.Max(0, column);
            if (clearSelection) Models.Selection.ClearSelection();
            if (moved) ActiveCellChanged?.Invoke(this, new SheetViewEventArgs(ActiveRowIndex, ActiveColumnIndex, 1, 1));
            Models.Selection.anchorRow = ActiveRowIndex; Models.Selection.anchorColumn = ActiveColumnIndex;
            owner?.Invalidate();
        }
        public int SelectionCount => Models.Selection.SelectionCount;
        public CellRange GetSelection(int index) => Models.Selection.GetSelection(index);
        public CellRange[] GetSelections() => Models.Selection.GetSelections();
        public void AddSelection(int row, int column, int rowCount, int columnCount) { Models.Selection.AddSelection(row, column, rowCount, columnCount); owner?.Invalidate(); }
        public void ClearSelection() { Models.Selection.ClearSelection(); owner?.Invalidate(); }
        public bool IsSelected(int row, int column) => Models.Selection.IsSelected(row, column);

        public override string ToString() => SheetName;

        // ---- events (raised by the control)
        /// <summary>A cell's value changed.</summary>
        public event EventHandler<SheetViewEventArgs> CellChanged;
        /// <summary>The active cell moved.</summary>
        public event EventHandler<SheetViewEventArgs> ActiveCellChanged;
    }


    /// <summary>A copy of a block of cells (values and formats), to put back with ClipboardPaste.</summary>
    [Serializable]
    public class CellInfoRange
    {
        internal CellData[,] cells;
        public int RowCount => cells.GetLength(0);
        public int ColumnCount => cells.GetLength(1);
        /// <summary>Copies the block; for whole rows (or columns) also their row (or column) settings.</summary>
        public static CellInfoRange FromCellRange(SheetView sheet, CellRange range, out RowClipInfoRange rowInfo, out ColumnClipInfoRange columnInfo)
        {
            int r0 = Math.Max(0, range.Row), c0 = Math.Max(0, range.Column);
            int rc = range.Row < 0 ? sheet.RowCount : range.RowCount, cc = range.Column < 0 ? sheet.ColumnCount : range.ColumnCount;
            var ci = new CellInfoRange { cells = new CellData[Math.Max(0, rc), Math.Max(0, cc)] };
            for (int r = 0; r < rc; r++) for (int c = 0; c < cc; c++) ci.cells[r, c] = sheet.store.Get(r0 + r, c0 + c)?.Copy();
            rowInfo = range.Column < 0 ? new RowClipInfoRange(sheet.rowData, r0, rc) : null;
            columnInfo = range.Row < 0 ? new ColumnClipInfoRange(sheet.colData, c0, cc) : null;
            return ci;
        }
        internal void PasteTo(SheetView sheet, int row, int column, ClipboardPasteOptions options)
        {
            if (row + RowCount > sheet.RowCount) sheet.RowCount = row + RowCount;
            if (column + ColumnCount > sheet.ColumnCount) sheet.ColumnCount = column + ColumnCount;
            for (int r = 0; r < RowCount; r++) for (int c = 0; c < ColumnCount; c++)
            {
                var d = cells[r, c];
                if (options == ClipboardPasteOptions.Values) sheet.SetValue(row + r, column + c, d?.Value);
                else if (d == null) sheet.store.Remove(row + r, column + c);
                else sheet.store.GetOrAdd(row + r, column + c).CopyFrom(d);
            }
        }
    }
    /// <summary>Settings (height, label ...) of copied rows.</summary>
    [Serializable]
    public class RowClipInfoRange
    {
        readonly AxisData[] items;
        internal RowClipInfoRange(AxisStore store, int first, int count) { items = new AxisData[Math.Max(0, count)]; for (int i = 0; i < items.Length; i++) items[i] = (AxisData)store.Get(first + i)?.Copy(); }
        internal void PasteTo(SheetView sheet, int first) { for (int i = 0; i < items.Length; i++) if (items[i] == null) sheet.rowData.items.Remove(first + i); else sheet.rowData.items[first + i] = (AxisData)items[i].Copy(); }
    }
    /// <summary>Settings (width ...) of copied columns.</summary>
    [Serializable]
    public class ColumnClipInfoRange
    {
        readonly AxisData[] items;
        internal ColumnClipInfoRange(AxisStore store, int first, int count) { items = new AxisData[Math.Max(0, count)]; for (int i = 0; i < items.Length; i++) items[i] = (AxisData)store.Get(first + i)?.Copy(); }
        internal void PasteTo(SheetView sheet, int first) { for (int i = 0; i < items.Length; i++) if (items[i] == null) sheet.colData.items.Remove(first + i); else sheet.colData.items[first + i] = (AxisData)items[i].Copy(); }
    }

    /// <summary>Style defaults of a sheet.</summary>
    public class StyleInfo
    {
        public Font Font { get; set; } = SystemFonts.DefaultFont;
        public Color ForeColor { get; set; } = SystemColors.WindowText;
        public Color BackColor { get; set; } = SystemColors.Window;
        public bool Locked { get; set; }
        public CellHorizontalAlignment HorizontalAlignment { get; set; }
        public CellVerticalAlignment VerticalAlignment { get; set; }
        public CellType.ICellType CellType { get; set; }
        public object Renderer { get; set; }
        public object Editor { get; set; }
        public string Name { get; set; }
        public string Parent { get; set; }
        public Color NoteIndicatorColor { get; set; } = Color.Red;
    }

    /// <summary>Column header, row header or column footer of a sheet: its own cells and sizes.</summary>
    public class SheetHeader
    {
        internal readonly SheetView sheet; readonly bool columnSide;
        internal readonly CellStore store = new CellStore();
        internal SheetHeader(SheetView sheet, bool columnSide) { this.sheet = sheet; this.columnSide = columnSide; }
        public int RowCount { get; set; }
        public int ColumnCount { get; set; }
        public bool Visible { get; set; } = true;
        public HeaderAutoText AutoText { get; set; } = HeaderAutoText.Letters;
        public StyleInfo DefaultStyle { get; set; } = new StyleInfo();
        public Cells Cells => new Cells(sheet, store);
        public Rows Rows => new Rows(sheet, rowHeader: this);
        public Columns Columns => new Columns(sheet, header: this);
        internal readonly AxisStore rowData = new AxisStore(), colData = new AxisStore();
        /// <summary>The text shown for the header cell at (row, column): its own text, else the automatic
        /// label (letters or numbers) of the sheet's column (column header) or row (row header).</summary>
        internal string Label(int row, int column)
        {
            var t = SheetView.FormatText(store.Get(row, column)?.Value);
            int index = columnSide ? column : row;
            if (t.Length > 0 || AutoText == HeaderAutoText.Blank) return t;
            if (columnSide && AutoText == HeaderAutoText.Letters) { string s = ""; int n = index + 1; while (n > 0) { n--; s = (char)('A' + n % 26) + s; n /= 26; } return s; }
            return (index + 1).ToString();
        }
    }
}
