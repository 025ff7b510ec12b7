// Stand-in for the grid control library (FarPoint.Win.Spread): FpSpread, a working grid on a WinForms
// control (draws the active sheet, selects with the mouse and keys, edits cells in a text box), and
// SpreadView, the view of it that actions receive.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread.Model;
using FarPoint.Win.Spread.UndoRedo;

namespace FarPoint.Win.Spread
{
    /// <summary>The sheets of a grid.</summary>
    public class SheetViewCollection : System.Collections.ObjectModel.Collection<SheetView>
    {
        readonly FpSpread owner;
        internal SheetViewCollection(FpSpread owner) { this.owner = owner; }
        protected override void InsertItem(int index, SheetView item) { item.owner = owner; base.InsertItem(index, item); owner.Invalidate(); }
        public void AddRange(SheetView[] sheets) { foreach (var s in sheets) Add(s); }
    }

    /// <summary>A view of a grid as actions and event handlers see it.</summary>
    public class SpreadView
    {
        internal readonly FpSpread owner;
        internal SpreadView(FpSpread owner) { this.owner = owner; }
        public SheetView GetSheetView() => owner.ActiveSheet;
        public int GetActiveRowViewportIndex() => 0;
        public int GetActiveColumnViewportIndex() => 0;
        public int GetViewportTopRow(int rowViewportIndex) => owner.TopRow;
        public int GetViewportLeftColumn(int columnViewportIndex) => owner.LeftColumn;
        public int GetViewportBottomRow(int rowViewportIndex) => owner.TopRow + owner.VisibleRowCount() - 1;
        public int GetViewportRightColumn(int columnViewportIndex) => owner.LeftColumn + owner.VisibleColumnCount() - 1;
        public void SetViewportTopRow(int rowViewportIndex, int row) => owner.SetViewportTopRow(rowViewportIndex, row);
        public void SetViewportLeftColumn(int columnViewportIndex, int column) => owner.SetViewportLeftColumn(columnViewportIndex, column);
        public void ShowActiveCell(VerticalPosition v, HorizontalPosition h) => owner.ShowActiveCell(v, h);
        public void ShowRow(int rowViewportIndex, int row, VerticalPosition v) => owner.ShowRow(rowViewportIndex, row, v);
        public void ShowColumn(int columnViewportIndex, int column, HorizontalPosition h) => owner.ShowColumn(columnViewportIndex, column, h);
        public UndoManager UndoManager => owner.UndoManager;
        public bool EditMode { get => owner.EditMode; set => owner.EditMode = value; }
    }

    /// <summary>The grid control.</summary>
    public partial class FpSpread : Control, ISupportInitialize
    {
        internal int TopRow, LeftColumn;
        int activeSheetIndex;
        CellType.GeneralEditor editor;
        readonly SpreadView view;
        const int RowHeaderWidth = 40;

        public FpSpread()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.Selectable | ControlStyles.UserPaint, true);
            Sheets = new SheetViewCollection(this);
            UndoManager = new UndoManager(this);
            view = new SpreadView(this);
            editor = new CellType.GeneralEditor { Visible = false, BorderStyle = BorderStyle.FixedSingle };
            editor.KeyDown += EditorKeyDown;
            // Tab ends the edit and moves to the next cell (EditorKeyDown), not the focus out of the grid.
            editor.PreviewKeyDown += (o, a) => { if (a.KeyCode == Keys.Tab) a.IsInputKey = true; };
            Controls.Add(editor);
        }

        public void BeginInit() { }
        public void EndInit() { }

        public SheetViewCollection Sheets { get; }
        public SheetView ActiveSheet
        {
            get => Sheets.Count == 0 ? null : Sheets[Math.Min(activeSheetIndex, Sheets.Count - 1)];
            set { int i = Sheets.IndexOf(value); if (i < 0 && value != null) { Sheets.Add(value); i = Sheets.Count - 1; } if (i >= 0) ActiveSheetIndex = i; }
        }
        int ActiveSheetIndex { get => activeSheetIndex; set { activeSheetIndex = value; TopRow = LeftColumn = 0; Invalidate(); } }
        public UndoManager UndoManager { get; set; }
        public bool AllowUndo { get; set; } = true;
        public bool AllowUserZoom { get; set; } = true;
        public bool AllowDragDrop { get; set; }
        public bool AllowDragFill { get; set; }
        public bool AllowCellOverflow { get; set; }
        public bool AutoClipboard { get; set; } = true;
        public bool EditModeReplace { get; set; }
        public BorderStyle BorderStyle { get; set; } = BorderStyle.Fixed3D;
        public ClipboardOptions ClipboardOptions { get; set; }
        public SplitBoxPolicy ColumnSplitBoxPolicy { get; set; }
        public SplitBoxPolicy RowSplitBoxPolicy { get; set; }
        public ScrollBarPolicy HorizontalScrollBarPolicy { get; set; }
        public ScrollBarPolicy VerticalScrollBarPolicy { get; set; }
        public ScrollBarTrackPolicy ScrollBarTrackPolicy { get; set; }
        public ScrollTipPolicy ScrollTipPolicy { get; set; }
        public object FocusRenderer { get; set; }
        public object InterfaceRenderer { get; set; }
        public object Skin { get; set; }

        float zoom => ActiveSheet?.ZoomFactor ?? 1f;
        /// <summary>Zoom of the active sheet's cells (1 = 100 %).</summary>
        public float ZoomFactor { get => zoom; set { if (ActiveSheet != null) ActiveSheet.ZoomFactor = value; } }
        public bool AllowEditOverflow { get; set; }
        public bool AllowUserFormulas { get; set; }
        public bool ClipboardPasteToFill { get; set; }
        public bool EnableCrossSheetReference { get; set; }
        public bool CellNoteIndicatorVisible { get; set; } = true;
        public bool ScrollBarMaxAlign { get; set; }
        public bool ScrollBarShowMax { get; set; } = true;
        public bool SuspendAnimations { get; set; }
        public BorderCollapse BorderCollapse { get; set; }
        public SelectionBlockOptions SelectionBlockOptions { get => ActiveSheet?.SelectionBlockOptions ?? SelectionBlockOptions.Cells; set { foreach (var s in Sheets) s.SelectionBlockOptions = value; } }
        readonly Dictionary<CursorType, Cursor> cursors = new Dictionary<CursorType, Cursor>();
        public void SetCursor(CursorType type, Cursor cursor) { cursors[type] = cursor; if (type == CursorType.Normal) Cursor = cursor ?? Cursors.Default; }
        Cursor GetCursor(CursorType type) => cursors.TryGetValue(type, out var c) ? c : Cursors.Default;
        /// <summary>Prints the sheet's cells that hold data, row by row, on the default printer.</summary>
        public void PrintSheet(SheetView sheet)
        {
            if (sheet == null) return;
            using (var doc = new System.Drawing.Printing.PrintDocument())
            {
                int row = 0;
                doc.PrintPage += (o, e) =>
                {
                    var f = Font; float y = e.MarginBounds.Top; int rows = sheet.NonEmptyRowCount, cols = sheet.NonEmptyColumnCount;
                    for (; row < rows && y < e.MarginBounds.Bottom; row++, y += f.GetHeight(e.Graphics) + 2)
                    {
                        float x = e.MarginBounds.Left;
                        for (int c = 0; c < cols; c++) { e.Graphics.DrawString(sheet.GetText(row, c), f, Brushes.Black, new RectangleF(x, y, sheet.GetColumnWidth(c), f.GetHeight(e.Graphics) + 2)); x += sheet.GetColumnWidth(c); }
                    }
                    e.HasMorePages = row < rows;
                };
                doc.Print();
            }
        }

        // ---- events the program handles
        public event EventHandler<EnterCellEventArgs> EnterCell;
        public event EventHandler<ColumnWidthChangedEventArgs> ColumnWidthChanged;
        public event EventHandler<ColumnWidthChangingEventArgs> ColumnWidthChanging;
        public event EventHandler<ColumnViewportWidthChangedEventArgs> ColumnViewportWidthChanged;
        public event EventHandler<ScrollTipFetchEventArgs> ScrollTipFetch;
        /// <summary>A button or check-box cell was clicked.</summary>
        public event EventHandler<EditorNotifyEventArgs> ButtonClicked;
        /// <summary>An item was picked in a combo-box cell.</summary>
        public event EventHandler<EditorNotifyEventArgs> ComboSelChange;

        public Control EditingControl => editor;
        public bool EditMode
        {
            get => editor.Visible;
            set { if (value) StartEdit(null); else EndEdit(true); }
        }

        // ---- viewports
        public int GetViewportTopRow(int rowViewportIndex) => TopRow;
        public int GetViewportLeftColumn(int columnViewportIndex) => LeftColumn;
        public int GetViewportTopRow(int rowViewportIndex, int columnViewportIndex) => TopRow;
        public int GetViewportLeftColumn(int rowViewportIndex, int columnViewportIndex) => LeftColumn;
        public void SetViewportTopRow(int rowViewportIndex, int row) { TopRow = Math.Max(0, row); Invalidate(); }
        public void SetViewportLeftColumn(int columnViewportIndex, int column) { LeftColumn = Math.Max(0, column); Invalidate(); }
        public int GetViewportBottomRow(int rowViewportIndex) => TopRow + VisibleRowCount() - 1;
        public int GetViewportRightColumn(int columnViewportIndex) => LeftColumn + VisibleColumnCount() - 1;
        /// <summary>The area of the cells (without headers) of a viewport.</summary>
        public Rectangle GetViewportRectangle(int rowViewportIndex, int columnViewportIndex)
        {
            var s = ActiveSheet; if (s == null) return ClientRectangle;
            int hw = HeaderW(s), hh = HeaderH(s); return new Rectangle(hw, hh, Math.Max(0, ClientSize.Width - hw), Math.Max(0, ClientSize.Height - hh));
        }
        /// <summary>The grid shows one viewport; extra viewports are counted but share it.</summary>
        int extraColumnViewports;
        public void AddViewport(int rowViewportIndex, int columnViewportIndex) { if (rowViewportIndex == -1) extraColumnViewports++; }
        public void RemoveViewport(int rowViewportIndex, int columnViewportIndex) { if (rowViewportIndex == -1) extraColumnViewports = Math.Max(0, extraColumnViewports - 1); }
        readonly Dictionary<int, int> preferredWidths = new Dictionary<int, int>();
        public void SetViewportPreferredWidth(int columnViewportIndex, int width) => preferredWidths[columnViewportIndex] = width;
        public int GetColumnViewportCount() => 1 + extraColumnViewports;
        public int GetActiveRowViewportIndex() => 0;
        public int GetActiveColumnViewportIndex() => 0;
        public int GetViewportPreferredWidth(int columnViewportIndex) => preferredWidths.TryGetValue(columnViewportIndex, out var w) ? w : Width;
        public void ShowActiveCell(VerticalPosition v, HorizontalPosition h)
        {
            var s = ActiveSheet; if (s == null) return;
            int rows = VisibleRowCount(), cols = VisibleColumnCount();
            if (s.ActiveRowIndex < TopRow || s.ActiveRowIndex >= TopRow + rows || v != VerticalPosition.Nearest)
                TopRow = v == VerticalPosition.Center ? s.ActiveRowIndex - rows / 2 : v == VerticalPosition.Bottom ? s.ActiveRowIndex - rows + 1 : s.ActiveRowIndex < TopRow || v == VerticalPosition.Top ? s.ActiveRowIndex : s.ActiveRowIndex - rows + 1;
            if (s.ActiveColumnIndex < LeftColumn || s.ActiveColumnIndex >= LeftColumn + cols || h != HorizontalPosition.Nearest)
                LeftColumn = h == HorizontalPosition.Center ? s.ActiveColumnIndex - cols / 2 : h == HorizontalPosition.Right ? s.ActiveColumnIndex - cols + 1 : s.ActiveColumnIndex < LeftColumn || h == HorizontalPosition.Left ? s.ActiveColumnIndex : s.ActiveColumnIndex - cols + 1;
            TopRow = Math.Max(0, TopRow); LeftColumn = Math.Max(0, LeftColumn); Invalidate();
        }
        /// <summary>Scrolls so that the row is at the top, centre or bottom (Nearest: only if it is out of view).</summary>
        public void ShowRow(int rowViewportIndex, int row, VerticalPosition v)
        {
            int rows = VisibleRowCount();
            if (v == VerticalPosition.Top) TopRow = row;
            else if (v == VerticalPosition.Center) TopRow = row - rows / 2;
            else if (v == VerticalPosition.Bottom) TopRow = row - rows + 1;
            else if (row < TopRow) TopRow = row; else if (row >= TopRow + rows) TopRow = row - rows + 1;
            TopRow = Math.Max(0, TopRow); Invalidate();
        }
        /// <summary>Scrolls so that the column is at the left, centre or right (Nearest: only if it is out of view).</summary>
        public void ShowColumn(int columnViewportIndex, int column, HorizontalPosition h)
        {
            int cols = VisibleColumnCount();
            if (h == HorizontalPosition.Left) LeftColumn = column;
            else if (h == HorizontalPosition.Center) LeftColumn = column - cols / 2;
            else if (h == HorizontalPosition.Right) LeftColumn = column - cols + 1;
            else if (column < LeftColumn) LeftColumn = column; else if (column >= LeftColumn + cols) LeftColumn = column - cols + 1;
            LeftColumn = Math.Max(0, LeftColumn); Invalidate();
        }

        // ---- input and action maps
        readonly Dictionary<InputMapMode, InputMap> inputMaps = new Dictionary<InputMapMode, InputMap>();
        ActionMap actionMap = new ActionMap();
        public InputMap GetInputMap(InputMapMode mode) { if (!inputMaps.TryGetValue(mode, out var m)) inputMaps[mode] = m = new InputMap(); return m; }
        public ActionMap GetActionMap() => actionMap;

        // ---- clipboard (tab separated text, as other programs use it)
        public void ClipboardCopy() { var s = ActiveSheet; if (s != null) CopyBlock(s, SelectedBlock(s)); }
        internal static void CopyBlock(SheetView s, CellRange r)
        {
            var sb = new System.Text.StringBuilder();
            for (int i = 0; i < r.RowCount; i++) { for (int j = 0; j < r.ColumnCount; j++) { if (j > 0) sb.Append('\t'); sb.Append(SheetView.FormatText(s.GetValue(r.Row + i, r.Column + j))); } sb.Append("\r\n"); }
            try { if (sb.Length > 0) Clipboard.SetText(sb.ToString()); } catch (Exception) { }
        }
        public void ClipboardPaste() => ClipboardPaste(ClipboardPasteOptions.All);
        public void ClipboardPaste(ClipboardPasteOptions options)
        {
            var s = ActiveSheet; if (s == null) return; string text;
            try { text = Clipboard.GetText(); } catch (Exception) { return; }
            PasteText(s, text);
        }
        /// <summary>Puts tab-separated text into the sheet from its active cell.</summary>
        internal static void PasteText(SheetView s, string text)
        {
            if (string.IsNullOrEmpty(text)) return;
            var lines = text.Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
            for (int i = 0; i < lines.Length; i++) { var f = lines[i].Split('\t'); for (int j = 0; j < f.Length; j++) s.SetText(s.ActiveRowIndex + i, s.ActiveColumnIndex + j, f[j]); }
        }
        internal static CellRange SelectedBlock(SheetView s)
        {
            var r = s.SelectionCount > 0 ? s.GetSelection(s.SelectionCount - 1) : new CellRange(s.ActiveRowIndex, s.ActiveColumnIndex, 1, 1);
            int row = r.Row < 0 ? 0 : r.Row, col = r.Column < 0 ? 0 : r.Column;
            return new CellRange(row, col, r.Row < 0 ? s.NonEmptyRowCount : r.RowCount, r.Column < 0 ? s.NonEmptyColumnCount : r.ColumnCount);
        }

        // ---- hit testing and cell rectangles
        internal int RowH(SheetView s, int r) => (int)(s.GetRowHeight(r) * zoom);
        internal int ColW(SheetView s, int c) => (int)(s.GetColumnWidth(c) * zoom);
        int HeaderH(SheetView s) => s.ColumnHeader.Visible ? (int)(20 * zoom) * Math.Max(1, s.ColumnHeader.RowCount) : 0;
        int HeaderW(SheetView s) => s.RowHeader.Visible ? (int)(RowHeaderWidth * zoom) * Math.Max(1, s.RowHeader.ColumnCount) : 0;
        internal int VisibleRowCount() { var s = ActiveSheet; if (s == null) return 0; int y = HeaderH(s), n = 0; for (int r = TopRow; r < s.RowCount && y < Height; r++, n++) y += RowH(s, r); return Math.Max(1, n); }
        internal int VisibleColumnCount() { var s = ActiveSheet; if (s == null) return 0; int x = HeaderW(s), n = 0; for (int c = LeftColumn; c < s.ColumnCount && x < Width; c++, n++) x += ColW(s, c); return Math.Max(1, n); }
        public Rectangle GetCellRectangle(int rowViewportIndex, int columnViewportIndex, int row, int column)
        {
            var s = ActiveSheet; if (s == null) return Rectangle.Empty;
            int x = HeaderW(s), y = HeaderH(s);
            for (int c = LeftColumn; c < column; c++) x += ColW(s, c);
            for (int r = TopRow; r < row; r++) y += RowH(s, r);
            return new Rectangle(x, y, ColW(s, column), RowH(s, row));
        }
        public HitTestInformation HitTest(int x, int y)
        {
            var s = ActiveSheet; var h = new HitTestInformation(); if (s == null) return h;
            int hw = HeaderW(s), hh = HeaderH(s), row = -1, col = -1;
            for (int c = LeftColumn, cx = hw; c < s.ColumnCount && cx <= x; c++) { if (x < cx + ColW(s, c)) col = c; cx += ColW(s, c); }
            for (int r = TopRow, ry = hh; r < s.RowCount && ry <= y; r++) { if (y < ry + RowH(s, r)) row = r; ry += RowH(s, r); }
            if (x < hw && y < hh) h.Type = HitTestType.Corner;
            else if (y < hh)
            {
                int edge = -1;
                for (int c = LeftColumn, cx = hw; c < s.ColumnCount && cx <= x + 3; c++) { cx += ColW(s, c); if (Math.Abs(x - cx) <= 3) edge = c; }
                h.Type = HitTestType.ColumnHeader; h.HeaderInfo = new HeaderHitTestInformation(-1, col, edge);
            }
            else if (x < hw) { h.Type = HitTestType.RowHeader; h.HeaderInfo = new HeaderHitTestInformation(row, -1); }
            else if (row >= 0 && col >= 0) { h.Type = HitTestType.Viewport; h.ViewportInfo = new ViewportHitTestInformation(row, col); }
            return h;
        }

        // ---- drawing
        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics; var s = ActiveSheet;
            g.Clear(s?.GrayAreaBackColor ?? SystemColors.ControlDark);
            if (s == null) return;
            using (var font = new Font(Font.FontFamily, Math.Max(4f, Font.Size * zoom)))
            using (var grid = new Pen(Color.LightGray))
            {
                int hw = HeaderW(s), hh = HeaderH(s);
                var sf = new StringFormat { LineAlignment = StringAlignment.Center, Trimming = StringTrimming.Character, FormatFlags = StringFormatFlags.NoWrap };
                int y = hh;
                for (int r = TopRow; r < s.RowCount && y < Height; r++)
                {
                    int h = RowH(s, r); if (!s.GetRowVisible(r)) continue;
                    int x = hw;
                    for (int c = LeftColumn; c < s.ColumnCount && x < Width; c++)
                    {
                        int w = ColW(s, c); if (!s.GetColumnVisible(c)) continue;
                        var rc = new Rectangle(x, y, w, h); var cell = s.store.Get(r, c);
                        var back = cell?.BackColor ?? s.rowData.Get(r)?.BackColor ?? s.colData.Get(c)?.BackColor ?? s.DefaultStyle.BackColor;
                        if (s.IsSelected(r, c) && !(r == s.ActiveRowIndex && c == s.ActiveColumnIndex)) back = Color.FromArgb((back.R + 2 * 200) / 3, (back.G + 2 * 220) / 3, (back.B + 2 * 245) / 3);
                        using (var b = new SolidBrush(back)) g.FillRectangle(b, rc);
                        g.DrawRectangle(grid, rc);
                        var ct = s.CellTypeAt(r, c);
                        if (ct is CellType.CheckBoxCellType)
                        {
                            var box = new Rectangle(x + 3, y + (h - 12) / 2, 12, 12);
                            ControlPaint.DrawCheckBox(g, box, cell?.Value is bool on && on ? ButtonState.Checked : ButtonState.Normal);
                        }
                        else if (ct is CellType.ButtonCellType bt) { var bx = rc; bx.Inflate(-1, -1); ControlPaint.DrawButton(g, bx, ButtonState.Normal); }
                        var text = ct is CellType.ButtonCellType btn ? btn.Text ?? "" : ct is CellType.CheckBoxCellType ? "" : ct != null ? ct.Format(cell?.Value) : SheetView.FormatText(cell?.Value);
                        if (text.Length > 0)
                        {
                            var al = cell?.HAlign ?? s.colData.Get(c)?.HAlign ?? CellHorizontalAlignment.General;
                            sf.Alignment = al == CellHorizontalAlignment.Center ? StringAlignment.Center : al == CellHorizontalAlignment.Right || (al == CellHorizontalAlignment.General && cell?.Value is double) ? StringAlignment.Far : StringAlignment.Near;
                            using (var b = new SolidBrush(cell?.ForeColor ?? s.colData.Get(c)?.ForeColor ?? s.DefaultStyle.ForeColor))
                                g.DrawString(text, cell?.Font ?? font, b, rc, sf);
                        }
                        if (r == s.ActiveRowIndex && c == s.ActiveColumnIndex) { var f = rc; f.Inflate(-1, -1); using (var p = new Pen(Color.Black, 2)) g.DrawRectangle(p, f); }
                        x += w;
                    }
                    y += h;
                }
                sf.Alignment = StringAlignment.Center;
                if (hh > 0)
                {
                    int x = hw;
                    for (int c = LeftColumn; c < s.ColumnCount && x < Width; c++)
                    {
                        int w = ColW(s, c); if (!s.GetColumnVisible(c)) continue;
                        var rc = new Rectangle(x, 0, w, hh); g.FillRectangle(SystemBrushes.Control, rc); g.DrawRectangle(SystemPens.ControlDark, rc);
                        g.DrawString(s.ColumnHeader.Label(0, c), font, SystemBrushes.ControlText, rc, sf); x += w;
                    }
                }
                if (hw > 0)
                {
                    y = hh;
                    for (int r = TopRow; r < s.RowCount && y < Height; r++)
                    {
                        int h = RowH(s, r); if (!s.GetRowVisible(r)) continue;
                        var rc = new Rectangle(0, y, hw, h); g.FillRectangle(SystemBrushes.Control, rc); g.DrawRectangle(SystemPens.ControlDark, rc);
                        g.DrawString(s.RowHeader.Label(r, 0), font, SystemBrushes.ControlText, rc, sf); y += h;
                    }
                }
            }
        }

        // ---- mouse and keys
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e); Focus(); EndEdit(true);
            var s = ActiveSheet; if (s == null) return;
            var h = HitTest(e.X, e.Y);
            if (h.Type == HitTestType.ColumnHeader && h.HeaderInfo.InColumnResize && e.Button == MouseButtons.Left) { resizing = h.HeaderInfo.ResizingColumn; resizeFrom = e.X; resizeWidth = s.GetColumnWidth(resizing); return; }
            if (h.Type == HitTestType.Viewport) MoveTo(h.ViewportInfo.Row, h.ViewportInfo.Column, (ModifierKeys & Keys.Shift) != 0);
            dragging = e.Button == MouseButtons.Left && e.Clicks == 1 && h.Type != HitTestType.Corner;
            if (h.Type == HitTestType.Viewport && e.Button == MouseButtons.Left && (ModifierKeys & Keys.Shift) == 0) ClickCellType(s, h.ViewportInfo.Row, h.ViewportInfo.Column);
            else if (h.Type == HitTestType.ColumnHeader && h.HeaderInfo.Column >= 0) { s.SetActiveCell(0, h.HeaderInfo.Column); s.AddSelection(-1, h.HeaderInfo.Column, -1, 1); OnSelectionChanged(s); }
            else if (h.Type == HitTestType.RowHeader && h.HeaderInfo.Row >= 0) { s.SetActiveCell(h.HeaderInfo.Row, 0); s.AddSelection(h.HeaderInfo.Row, -1, 1, -1); OnSelectionChanged(s); }
            if (e.Clicks > 1 && h.Type == HitTestType.Viewport) StartEdit(null);
        }
        // ---- column resizing by dragging a header edge; a drag elsewhere extends the selection to the cell under the mouse
        int resizing = -1, resizeFrom; float resizeWidth; bool dragging;
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e); var s = ActiveSheet; if (s == null) return;
            if (resizing >= 0) { s.SetColumnWidth(resizing, Math.Max(4f, resizeWidth + (e.X - resizeFrom) / zoom)); return; }
            var h = HitTest(e.X, e.Y); Cursor = h.Type == HitTestType.ColumnHeader && h.HeaderInfo.InColumnResize ? Cursors.VSplit : GetCursor(CursorType.Normal);
            if (dragging && e.Button == MouseButtons.Left) { if (h.ViewportInfo != null) MoveTo(h.ViewportInfo.Row, h.ViewportInfo.Column, true); else if (h.HeaderInfo != null) MoveTo(Math.Max(0, h.HeaderInfo.Row), Math.Max(0, h.HeaderInfo.Column), true); }
        }
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e); dragging = false; var s = ActiveSheet; if (resizing < 0 || s == null) return;
            int col = resizing; resizing = -1; float width = s.GetColumnWidth(col);
            var list = new List<ColumnWidthChangeExtents> { new ColumnWidthChangeExtents(col, col) };
            s.SetColumnWidth(col, resizeWidth);
            var changing = new ColumnWidthChangingEventArgs(view, list, (int)width); ColumnWidthChanging?.Invoke(this, changing);
            if (changing.Cancel) return;
            var resize = new ColumnResizeUndoAction(s, col, 1, changing.Width);
            if (AllowUndo) UndoManager.PerformUndoAction(resize); else resize.PerformUndoAction(view);
            ColumnWidthChanged?.Invoke(this, new ColumnWidthChangedEventArgs(view, list));
        }

        /// <summary>A click on a check-box cell toggles it, on a button cell presses it; both raise ButtonClicked.</summary>
        void ClickCellType(SheetView s, int row, int column)
        {
            var ct = s.CellTypeAt(row, column);
            if (ct is CellType.CheckBoxCellType && !s.LockedAt(row, column))
            {
                bool on = !(s.GetValue(row, column) is bool b && b); s.SetValue(row, column, on);
                ButtonClicked?.Invoke(this, new EditorNotifyEventArgs(view, new FpCheckBox { Checked = on }, row, column));
            }
            else if (ct is CellType.ButtonCellType) ButtonClicked?.Invoke(this, new EditorNotifyEventArgs(view, new FpButton(), row, column));
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if ((ModifierKeys & Keys.Control) != 0 && AllowUserZoom)
            {
                var zoomTo = new ZoomUndoAction(this, ZoomFactor + (e.Delta > 0 ? 0.1f : -0.1f));
                if (AllowUndo) UndoManager.PerformUndoAction(zoomTo); else zoomTo.PerformUndoAction(view);
            }
            else { TopRow = Math.Max(0, TopRow - Math.Sign(e.Delta) * 3); Invalidate(); }
        }
        protected override bool IsInputKey(Keys keyData) => true;
        /// <summary>A typed character goes to the grid (it starts the cell's edit), not to a menu as a mnemonic.</summary>
        protected override bool IsInputChar(char charCode) => true;
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e); if (e.Handled) return;
            var s = ActiveSheet; if (s == null) return;
            if (RunMappedAction(new Keystroke(e.KeyCode, e.Modifiers))) { e.Handled = true; return; }
            bool shift = e.Shift; int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            // Shift moves the corner of the selection that is not its anchor; the anchor stays (the active cell).
            var sel = s.Models.Selection; var last = shift ? s.GetSelection(s.SelectionCount - 1) : null;
            if (last != null && last.Row >= 0) r = last.Row < sel.anchorRow ? last.Row : last.Row + last.RowCount - 1;
            if (last != null && last.Column >= 0) c = last.Column < sel.anchorColumn ? last.Column : last.Column + last.ColumnCount - 1;
            switch (e.KeyCode)
            {
                case Keys.Up: MoveTo(r - 1, c, shift); break;
                case Keys.Down: case Keys.Enter: MoveTo(r + 1, c, shift); break;
                case Keys.Left: MoveTo(r, c - 1, shift); break;
                case Keys.Right: case Keys.Tab: MoveTo(r, c + 1, shift); break;
                case Keys.PageDown: MoveTo(r + VisibleRowCount(), c, shift); break;
                case Keys.PageUp: MoveTo(r - VisibleRowCount(), c, shift); break;
                case Keys.F2: StartEdit(null); break;
                case Keys.Delete: { var b = SelectedBlock(s); s.ClearRange(b.Row, b.Column, b.RowCount, b.ColumnCount, true); break; }
                default: return;
            }
            e.Handled = true;
        }
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (!e.Handled && !char.IsControl(e.KeyChar) && ActiveSheet != null) { StartEdit(e.KeyChar.ToString()); e.Handled = true; }
        }
        internal bool RunMappedAction(Keystroke key)
        {
            foreach (var mode in new[] { InputMapMode.WhenFocused, InputMapMode.WhenAncestorOfFocused })
                if (inputMaps.TryGetValue(mode, out var m))
                {
                    var name = m.Get(key); if (name == null) continue;
                    var a = actionMap.Get(name); if (a == null) return RunBuiltIn(name);
                    a.PerformAction(view); return true;
                }
            return false;
        }
        /// <summary>The grid's own actions, by name; false for a name it does not know.</summary>
        bool RunBuiltIn(object name)
        {
            var s = ActiveSheet; if (s == null) return false;
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            int lastRow = Math.Max(0, s.NonEmptyRowCount - 1), lastCol = Math.Max(0, s.NonEmptyColumnCount - 1);
            int lastColInRow = 0; for (int j = s.ColumnCount - 1; j >= 0; j--) if (s.GetValue(r, j) != null) { lastColInRow = j; break; }
            if (SpreadActions.None.Equals(name)) return true;
            if (SpreadActions.ClearCell.Equals(name)) { if (!s.LockedAt(r, c)) s.SetValue(r, c, null); return true; }
            if (SpreadActions.MoveToNextRow.Equals(name)) { MoveTo(r + 1, c, false); return true; }
            if (SpreadActions.MoveToPreviousRow.Equals(name)) { MoveTo(r - 1, c, false); return true; }
            if (SpreadActions.MoveToLastCellWithData.Equals(name)) { MoveTo(lastRow, lastCol, false); return true; }
            if (SpreadActions.ExtendToLastCellWithData.Equals(name)) { MoveTo(lastRow, lastCol, true); return true; }
            if (SpreadActions.MoveToLastColumnWithData.Equals(name)) { MoveTo(r, lastColInRow, false); return true; }
            if (SpreadActions.ExtendToLastColumnWithData.Equals(name)) { MoveTo(r, lastColInRow, true); return true; }
            return false;
        }
        void MoveTo(int row, int column, bool extend)
        {
            var s = ActiveSheet; if (s == null || s.RowCount == 0 || s.ColumnCount == 0) return;
            row = Math.Max(0, Math.Min(s.RowCount - 1, row)); column = Math.Max(0, Math.Min(s.ColumnCount - 1, column));
            if (extend) s.Models.Selection.ExtendSelection(row, column);
            else
            {
                s.SetActiveCell(row, column); s.Models.Selection.AddSelection(row, column, 1, 1);
                EnterCell?.Invoke(this, new EnterCellEventArgs(view, row, column));
            }
            ShowRow(0, row, VerticalPosition.Nearest); ShowColumn(0, column, HorizontalPosition.Nearest);
            OnSelectionChanged(s);
        }
        void OnSelectionChanged(SheetView s)
        {
            Invalidate();
        }

        // ---- editing: a text box over the active cell; on commit the text goes through the undo manager
        void StartEdit(string first)
        {
            var s = ActiveSheet; if (s == null || editor.Visible) return;
            var cell = s.ActiveCell; if (cell == null || s.LockedAt(s.ActiveRowIndex, s.ActiveColumnIndex) || s.OperationMode == OperationMode.ReadOnly) return;
            var rc = GetCellRectangle(0, 0, s.ActiveRowIndex, s.ActiveColumnIndex);
            var ct = s.CellTypeAt(s.ActiveRowIndex, s.ActiveColumnIndex);
            if (ct is CellType.CheckBoxCellType || ct is CellType.ButtonCellType) return;
            if (ct is CellType.ComboBoxCellType combo) { ShowCombo(s, combo, rc); return; }
            editor.Bounds = rc; editor.Text = first ?? SheetView.FormatText(cell.Value); editor.Visible = true; editor.Focus();
            editor.SelectionStart = editor.Text.Length;
            OnEditModeOn();
        }
        /// <summary>A drop-down list over a combo-box cell; picking an item stores it and raises ComboSelChange.</summary>
        void ShowCombo(SheetView s, CellType.ComboBoxCellType type, Rectangle rc)
        {
            int row = s.ActiveRowIndex, column = s.ActiveColumnIndex;
            var cb = new FpCombo { DropDownStyle = ComboBoxStyle.DropDownList, Bounds = rc };
            cb.Items.AddRange(type.Items ?? new string[0]);
            var cur = s.GetValue(row, column);
            cb.SelectedIndex = type.EditorValue == CellType.EditorValue.Index && cur != null ? Math.Min(cb.Items.Count - 1, Convert.ToInt32(cur)) : cb.Items.IndexOf(SheetView.FormatText(cur));
            cb.SelectedIndexChanged += (o, a) =>
            {
                if (cb.SelectedIndex < 0) return;
                s.SetValue(row, column, type.Parse((string)cb.SelectedItem));
                ComboSelChange?.Invoke(this, new EditorNotifyEventArgs(view, cb, row, column));
            };
            cb.Leave += (o, a) => { Controls.Remove(cb); cb.Dispose(); };
            Controls.Add(cb); cb.BringToFront(); cb.Focus(); cb.DroppedDown = true;
        }

        void EndEdit(bool commit)
        {
            if (!editor.Visible) return;
            var s = ActiveSheet; editor.Visible = false;
            if (commit && s != null)
            {
                var action = new CellEditUndoAction(s, s.ActiveRowIndex, s.ActiveColumnIndex, editor.Text);
                if (AllowUndo) UndoManager.PerformUndoAction(action); else action.PerformUndoAction(view);
            }
            OnEditModeOff();
            Focus();
        }
        void EditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) { EndEdit(false); e.Handled = true; }
            else if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) { EndEdit(true); MoveTo(ActiveSheet.ActiveRowIndex + (e.KeyCode == Keys.Enter ? 1 : 0), ActiveSheet.ActiveColumnIndex + (e.KeyCode == Keys.Tab ? 1 : 0), false); e.Handled = e.SuppressKeyPress = true; }
        }
        internal SpreadView View => view;
    }

    public enum CursorType { Normal, ColumnHeader, RowHeader, ColumnResize, RowResize, Corner, DragDrop, LockedCell }

    public class HitTestInformation
    {
        public HitTestType Type { get; set; }
        internal ViewportHitTestInformation ViewportInfo { get; set; }
        public HeaderHitTestInformation HeaderInfo { get; set; }
    }
    internal class ViewportHitTestInformation { public ViewportHitTestInformation(int row, int column) { Row = row; Column = column; } public int Row { get; } public int Column { get; } }
    public class HeaderHitTestInformation
    {
        public HeaderHitTestInformation(int row, int column, int resizingColumn = -1) { Row = row; Column = column; ResizingColumn = resizingColumn; }
        public int Row { get; }
        public int Column { get; }
        /// <summary>The column whose right edge is under the point, or -1.</summary>
        public int ResizingColumn { get; }
        public bool InColumnResize => ResizingColumn >= 0;
    }
}
