// Stand-in for the grid control library's undo namespace (FarPoint.Win.Spread.UndoRedo): UndoAction, the
// UndoManager with its undo and redo lists, and the built-in undo actions the program names.
using System;
using System.Collections;
using System.Collections.Generic;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread.UndoRedo
{
    /// <summary>An action that can be undone. The manager calls SaveUndoState, then PerformUndoAction;
    /// Undo puts back what SaveUndoState kept.</summary>
    public abstract class UndoAction : Action
    {
        /// <summary>Keeps what Undo needs; false stops the action.</summary>
        protected virtual bool SaveUndoState() => true;
        internal bool SaveState() => SaveUndoState();
        /// <summary>Does the action; true when done (and so undoable).</summary>
        public virtual bool PerformUndoAction(object sender) { PerformAction(sender); return true; }
        public override void PerformAction(object sender) { }
        public abstract bool Undo(object sender);
        /// <summary>What the undo list shows for the action (the Undo menu item adds it to its caption):
        /// the built-in actions name what they do, others name nothing unless they say.</summary>
        public override string ToString() => "";
    }

    /// <summary>Keeps the actions done through it, undoes and redoes them.</summary>
    public class UndoManager
    {
        readonly FpSpread owner;
        public UndoManager() { }
        internal UndoManager(FpSpread owner) { this.owner = owner; }
        public ArrayList UndoList { get; } = new ArrayList();
        public ArrayList RedoList { get; } = new ArrayList();
        public bool CanUndo => UndoList.Count > 0;
        public bool CanRedo => RedoList.Count > 0;
        public event EventHandler ActionComplete;
        public event EventHandler UndoComplete;
        public event EventHandler RedoComplete;
        object Sender => (object)owner?.View ?? this;

        /// <summary>Saves the action's undo state, performs it and, when it succeeds, keeps it for Undo.</summary>
        public bool PerformUndoAction(UndoAction action)
        {
            if (action == null || !action.SaveState()) return false;
            if (!action.PerformUndoAction(Sender)) return false;
            UndoList.Add(action); RedoList.Clear();
            ActionComplete?.Invoke(this, EventArgs.Empty); owner?.Invalidate();
            return true;
        }
        /// <summary>Undoes the last action and moves it to the redo list.</summary>
        public bool Undo()
        {
            if (UndoList.Count == 0) return false;
            var a = (UndoAction)UndoList[UndoList.Count - 1]; UndoList.RemoveAt(UndoList.Count - 1);
            bool ok = a.Undo(Sender);
            if (ok) RedoList.Add(a);
            UndoComplete?.Invoke(this, EventArgs.Empty); owner?.Invalidate();
            return ok;
        }
        /// <summary>Performs again the last undone action.</summary>
        public bool Redo()
        {
            if (RedoList.Count == 0) return false;
            var a = (UndoAction)RedoList[RedoList.Count - 1]; RedoList.RemoveAt(RedoList.Count - 1);
            bool ok = a.SaveState() && a.PerformUndoAction(Sender);
            if (ok) UndoList.Add(a);
            RedoComplete?.Invoke(this, EventArgs.Empty); owner?.Invalidate();
            return ok;
        }
        public void Clear() { UndoList.Clear(); RedoList.Clear(); }
    }

    /// <summary>Sets the text of one cell; Undo puts the old value back.</summary>
    public class CellEditUndoAction : UndoAction
    {
        readonly SheetView sheet; readonly int row, column; readonly object newValue; object oldValue;
        public CellEditUndoAction(SheetView sheet, int row, int column, object newValue) { this.sheet = sheet; this.row = row; this.column = column; this.newValue = newValue; }
        protected override bool SaveUndoState() { oldValue = sheet.GetValue(row, column); return true; }
        public override bool PerformUndoAction(object sender) { if (newValue is string s) sheet.SetText(row, column, s); else sheet.SetValue(row, column, newValue); return true; }
        public override bool Undo(object sender) { sheet.SetValue(row, column, oldValue); sheet.SetActiveCell(row, column); return true; }
        public override string ToString() => "Cell edit";
    }

    /// <summary>Keeps the values of a block of cells so that a change to them can be undone.</summary>
    public abstract class BlockUndoAction : UndoAction
    {
        protected SheetView sheet; protected CellRange range; object[,] saved;
        private protected static SheetView SheetOf(object sender) => (sender as SpreadView)?.GetSheetView();
        protected void Keep(SheetView s, CellRange r) { sheet = s; range = r; saved = s.GetValues(r.Row, r.Column, r.RowCount, r.ColumnCount); }
        public override bool Undo(object sender)
        {
            if (saved == null) return false;
            for (int i = 0; i < range.RowCount; i++) for (int j = 0; j < range.ColumnCount; j++) sheet.SetValue(range.Row + i, range.Column + j, saved[i, j]);
            return true;
        }
    }

    /// <summary>Cuts the selected block to the clipboard; Undo puts the values back, a redo clears the same block again.</summary>
    public class ClipboardCutUndoAction : BlockUndoAction
    {
        public override bool PerformUndoAction(object sender)
        {
            var s = sheet;
            if (s == null) { s = SheetOf(sender); if (s == null) return false; range = FpSpread.SelectedBlock(s); FpSpread.CopyBlock(s, range); }
            Keep(s, range); s.ClearRange(range.Row, range.Column, range.RowCount, range.ColumnCount, true); return true;
        }
        public override string ToString() => "Cut";
    }

    /// <summary>Pastes the clipboard at the active cell; Undo puts the old values back, a redo pastes the same text at the same cell.</summary>
    public class ClipboardPasteUndoAction : BlockUndoAction
    {
        string text;
        public override bool PerformUndoAction(object sender)
        {
            var s = sheet;
            if (s == null)
            {
                s = SheetOf(sender); if (s == null) return false;
                try { text = System.Windows.Forms.Clipboard.GetText(); } catch (Exception) { text = ""; }
                var lines = (text ?? "").Replace("\r\n", "\n").TrimEnd('\n').Split('\n'); int cols = 1;
                foreach (var l in lines) cols = Math.Max(cols, l.Split('\t').Length);
                range = new CellRange(s.ActiveRowIndex, s.ActiveColumnIndex, lines.Length, cols);
            }
            else s.SetActiveCell(range.Row, range.Column);
            Keep(s, range); FpSpread.PasteText(s, text); return true;
        }
        public override string ToString() => "Paste";
    }

    /// <summary>Changes the zoom; Undo puts the old zoom back.</summary>
    public class ZoomUndoAction : UndoAction
    {
        readonly FpSpread spread; readonly float newZoom; float oldZoom;
        public ZoomUndoAction(FpSpread spread, float zoomFactor) { this.spread = spread; newZoom = zoomFactor; }
        protected override bool SaveUndoState() { oldZoom = spread.ZoomFactor; return true; }
        public override bool PerformUndoAction(object sender) { spread.ZoomFactor = newZoom; return true; }
        public override bool Undo(object sender) { spread.ZoomFactor = oldZoom; return true; }
        public override string ToString() => "Zoom";
    }

    /// <summary>Sets the width of columns; Undo puts the old widths back.</summary>
    public class ColumnResizeUndoAction : UndoAction
    {
        readonly SheetView sheet; readonly int first, count; readonly float width; float[] old;
        public ColumnResizeUndoAction(SheetView sheet, int column, int count, float width) { this.sheet = sheet; first = column; this.count = count; this.width = width; }
        protected override bool SaveUndoState() { old = new float[count]; for (int i = 0; i < count; i++) old[i] = sheet.GetColumnWidth(first + i); return true; }
        public override bool PerformUndoAction(object sender) { for (int i = 0; i < count; i++) sheet.SetColumnWidth(first + i, width); return true; }
        public override bool Undo(object sender) { for (int i = 0; i < count; i++) sheet.SetColumnWidth(first + i, old[i]); return true; }
        public override string ToString() => "Column width";
    }
}
