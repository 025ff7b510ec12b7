// Stand-in for the grid control library (FarPoint.Win.Spread): actions, the keystroke to action-name map
// (InputMap), the action-name to action map (ActionMap) and the event-argument types.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    /// <summary>Something the grid does on a key; sender is the SpreadView.</summary>
    public abstract class Action
    {
        public abstract void PerformAction(object sender);
    }

    /// <summary>A key with its modifiers.</summary>
    public class Keystroke
    {
        public Keystroke(Keys keyCode, Keys modifiers) { KeyCode = keyCode; Modifiers = modifiers; }
        public Keystroke(Keys keyCode, Keys modifiers, bool onKeyRelease) : this(keyCode, modifiers) { }
        /// <summary>A typed character.</summary>
        public Keystroke(char keyChar) { keyChar_ = keyChar; }
        readonly char keyChar_;
        public Keys KeyCode { get; }
        internal Keys Modifiers { get; }
        public override bool Equals(object obj) => obj is Keystroke k && k.KeyCode == KeyCode && k.Modifiers == Modifiers && k.keyChar_ == keyChar_;
        public override int GetHashCode() => (int)KeyCode ^ ((int)Modifiers << 1) ^ keyChar_;
    }

    public class InputMap
    {
        readonly Dictionary<Keystroke, object> map = new Dictionary<Keystroke, object>();
        public InputMap Parent { get; set; }
        public void Put(Keystroke key, object actionName) { if (actionName == null) map.Remove(key); else map[key] = actionName; }
        public object Get(Keystroke key) => map.TryGetValue(key, out var v) ? v : Parent?.Get(key);
        public void Remove(Keystroke key) => map.Remove(key);
        public void Clear() => map.Clear();
    }

    public class ActionMap
    {
        readonly Dictionary<object, Action> map = new Dictionary<object, Action>();
        public ActionMap Parent { get; set; }
        public void Put(object actionName, Action action) { if (action == null) map.Remove(actionName); else map[actionName] = action; }
        public Action Get(object actionName) => actionName != null && map.TryGetValue(actionName, out var a) ? a : Parent?.Get(actionName);
        public void Remove(object actionName) => map.Remove(actionName);
        public void Clear() => map.Clear();
    }

    /// <summary>Names of the grid's built-in actions, used as keys of the maps.</summary>
    public static class SpreadActions
    {
        public static readonly object None = "None";
        public static readonly object ClearCell = "ClearCell";
        public static readonly object MoveToNextRow = "MoveToNextRow";
        public static readonly object MoveToPreviousRow = "MoveToPreviousRow";
        public static readonly object MoveToLastCellWithData = "MoveToLastCellWithData";
        public static readonly object MoveToLastColumnWithData = "MoveToLastColumnWithData";
        public static readonly object ExtendToLastCellWithData = "ExtendToLastCellWithData";
        public static readonly object ExtendToLastColumnWithData = "ExtendToLastColumnWithData";
    }

    // ---- event arguments
    public class SpreadViewEventArgs : EventArgs
    {
        public SpreadViewEventArgs(SpreadView view) { View = view; }
        public SpreadView View { get; }
    }
    public class EnterCellEventArgs : SpreadViewEventArgs
    {
        public EnterCellEventArgs(SpreadView view, int row, int column) : base(view) { Row = row; Column = column; }
        public int Row { get; }
        public int Column { get; }
    }
    public class EditorNotifyEventArgs : SpreadViewEventArgs
    {
        public EditorNotifyEventArgs(SpreadView view, Control editingControl, int row, int column) : base(view) { EditingControl = editingControl; Row = row; Column = column; }
        public Control EditingControl { get; }
        public int Row { get; }
        public int Column { get; }
    }
    /// <summary>A block of a sheet that changed.</summary>
    public class SheetViewEventArgs : EventArgs
    {
        public SheetViewEventArgs(int row, int column, int rowCount, int columnCount) { Row = row; Column = column; RowCount = rowCount; ColumnCount = columnCount; }
        public int Row { get; }
        public int Column { get; }
        public int RowCount { get; }
        public int ColumnCount { get; }
    }
    /// <summary>A run of columns whose width changed, first to last.</summary>
    public class ColumnWidthChangeExtents
    {
        public ColumnWidthChangeExtents(int firstColumn, int lastColumn) { FirstColumn = firstColumn; LastColumn = lastColumn; }
        public int FirstColumn { get; }
        public int LastColumn { get; }
    }
    public class ColumnWidthChangedEventArgs : SpreadViewEventArgs
    {
        public ColumnWidthChangedEventArgs(SpreadView view, List<ColumnWidthChangeExtents> columnList) : base(view) { ColumnList = columnList; }
        public List<ColumnWidthChangeExtents> ColumnList { get; }
    }
    public class ColumnWidthChangingEventArgs : SpreadViewEventArgs
    {
        public ColumnWidthChangingEventArgs(SpreadView view, List<ColumnWidthChangeExtents> columnList, int width) : base(view) { ColumnList = columnList; Width = width; }
        /// <summary>The new width.</summary>
        public int Width { get; set; }
        public List<ColumnWidthChangeExtents> ColumnList { get; }
        public bool Cancel { get; set; }
    }
    public class ColumnViewportWidthChangedEventArgs : EventArgs
    {
        public ColumnViewportWidthChangedEventArgs(int viewportIndex, int width) { ViewportIndex = viewportIndex; Width = width; }
        public int ViewportIndex { get; }
        public int Index => ViewportIndex;
        public int Width { get; }
    }
    public class ScrollTipFetchEventArgs : EventArgs
    {
        public ScrollTipFetchEventArgs(SpreadView view, int row, int column) { View = view; Row = row; Column = column; }
        public SpreadView View { get; }
        /// <summary>The row scrolled to (-1 when scrolling sideways).</summary>
        public int Row { get; }
        /// <summary>The column scrolled to (-1 when scrolling up or down).</summary>
        public int Column { get; }
        public string TipText { get; set; }
    }
}
