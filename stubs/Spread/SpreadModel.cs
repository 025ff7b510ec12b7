// Stand-in for the grid control library's model namespace (FarPoint.Win.Spread.Model):
// cell ranges, the selection model and the model enums, written from what the program calls.
using System;
using System.Collections.Generic;

namespace FarPoint.Win.Spread.Model
{
    /// <summary>A block of cells; -1 as row (or column) means whole columns (or rows).</summary>
    [Serializable]
    public class CellRange
    {
        public int Row, Column, RowCount, ColumnCount;
        public CellRange(int row, int column, int rowCount, int columnCount)
        { Row = row; Column = column; RowCount = rowCount; ColumnCount = columnCount; }
        public override string ToString() => $"{Row},{Column},{RowCount},{ColumnCount}";
        /// <summary>True when the range lies inside the sheet (-1 row or column stands for all);
        /// an empty range counts only when allowEmpty.</summary>
        public bool IsValidRange(SheetView sheet, bool allowEmpty)
        {
            if (sheet == null) return false;
            bool rowsOk = Row == -1 ? RowCount == -1 : Row >= 0 && RowCount >= 0 && Row + RowCount <= sheet.RowCount;
            bool colsOk = Column == -1 ? ColumnCount == -1 : Column >= 0 && ColumnCount >= 0 && Column + ColumnCount <= sheet.ColumnCount;
            return rowsOk && colsOk && (allowEmpty || (RowCount != 0 && ColumnCount != 0));
        }
        public bool IntersectColumn(int column) => Column == -1 || (column >= Column && column < Column + ColumnCount);
        public bool Contains(int row, int column) =>
            (Row == -1 || (row >= Row && row < Row + RowCount)) && (Column == -1 || (column >= Column && column < Column + ColumnCount));
    }

    public enum ReferenceStyle { A1, R1C1 }
    public enum SelectionPolicy { Single, Range, MultiRange }
    public enum SelectionUnit { Cell, Row, Column }

    /// <summary>The sheet's selection: a list of ranges plus an anchor for extending.</summary>
    public class DefaultSheetSelectionModel
    {
        internal readonly List<CellRange> ranges = new List<CellRange>();
        internal int anchorRow, anchorColumn;
        public SelectionPolicy SelectionPolicy { get; set; } = SelectionPolicy.MultiRange;
        public SelectionUnit SelectionUnit { get; set; } = SelectionUnit.Cell;
        public event EventHandler Changed;
        void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        public void ClearSelection() { ranges.Clear(); OnChanged(); }
        public void AddSelection(int row, int column, int rowCount, int columnCount)
        {
            if (SelectionPolicy != SelectionPolicy.MultiRange) ranges.Clear();
            ranges.Add(new CellRange(row, column, rowCount, columnCount)); anchorRow = row; anchorColumn = column; OnChanged();
        }
        public void SetSelection(int row, int column, int rowCount, int columnCount)
        { ranges.Clear(); AddSelection(row, column, rowCount, columnCount); }
        /// <summary>Extends the last range (with none, the anchor cell) from its anchor to (row, column).</summary>
        public void ExtendSelection(int row, int column)
        {
            if (ranges.Count == 0) ranges.Add(new CellRange(anchorRow, anchorColumn, 1, 1));
            var last = ranges[ranges.Count - 1];
            int r0 = Math.Min(anchorRow, row), c0 = Math.Min(anchorColumn, column);
            int rc = Math.Abs(row - anchorRow) + 1, cc = Math.Abs(column - anchorColumn) + 1;
            if (last.Row == -1) { r0 = -1; rc = -1; }
            if (last.Column == -1) { c0 = -1; cc = -1; }
            ranges[ranges.Count - 1] = new CellRange(r0, c0, rc, cc); OnChanged();
        }
        public int SelectionCount => ranges.Count;
        public int Count => ranges.Count;
        public CellRange this[int index] => GetSelection(index);
        /// <summary>Takes a block out of the selection: a range equal to it is dropped, a range holding
        /// whole columns (or rows) loses those columns (or rows).</summary>
        public void RemoveSelection(int row, int column, int rowCount, int columnCount)
        {
            var cut = new List<CellRange>();
            foreach (var r in ranges)
            {
                if (r.Row == row && r.Column == column && r.RowCount == rowCount && r.ColumnCount == columnCount) continue;
                if (row == -1 && r.Column != -1 && column < r.Column + r.ColumnCount && column + columnCount > r.Column)
                {
                    if (column > r.Column) cut.Add(new CellRange(r.Row, r.Column, r.RowCount, column - r.Column));
                    if (column + columnCount < r.Column + r.ColumnCount) cut.Add(new CellRange(r.Row, column + columnCount, r.RowCount, r.Column + r.ColumnCount - column - columnCount));
                    continue;
                }
                if (column == -1 && r.Row != -1 && row < r.Row + r.RowCount && row + rowCount > r.Row)
                {
                    if (row > r.Row) cut.Add(new CellRange(r.Row, r.Column, row - r.Row, r.ColumnCount));
                    if (row + rowCount < r.Row + r.RowCount) cut.Add(new CellRange(row + rowCount, r.Column, r.Row + r.RowCount - row - rowCount, r.ColumnCount));
                    continue;
                }
                cut.Add(r);
            }
            ranges.Clear(); ranges.AddRange(cut); OnChanged();
        }
        public CellRange GetSelection(int index) => index >= 0 && index < ranges.Count ? ranges[index] : null;
        public CellRange[] GetSelections() => ranges.ToArray();
        public bool IsSelected(int row, int column) { foreach (var r in ranges) if (r.Contains(row, column)) return true; return false; }
    }

    /// <summary>The models of a sheet, as far as the program reaches them.</summary>
    public class SheetModels
    {
        internal SheetModels(SheetView sheet) { Sheet = sheet; }
        internal readonly SheetView Sheet;
        public DefaultSheetSelectionModel Selection { get; } = new DefaultSheetSelectionModel();
    }
}
