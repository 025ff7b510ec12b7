' Saves the text of several single-column blocks on the active chart form's data sheet so that a
' change to them can be undone, and writes that text back on undo. SaveUndoState builds one range
' per snapshot column and exports each range to CSV text. Undo then reads those two arrays, so it
' depends on a save that has already filled them.
Imports FarPoint.Win.Spread.UndoRedo
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Namespace Charting
Friend NotInheritable Class CellTextUndoAction
    Inherits UndoAction

    Private savedTexts() As String
    Private ranges() As CellRange
    Private snapshot As ImportSettings.ColumnBlockSnapshot

    Private alreadySaved As Boolean = False

    Protected Overrides Function SaveUndoState() As Boolean
        If alreadySaved Then Return True
        ' This runs before any range is built or validated, so the IsValidRange checks below see
        ' the sheet as EnsureRowCount leaves it.
        AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(snapshot.RequiredRows, 1000)

        ' Both arrays are used 1-based. ReDim to ColumnCount gives ColumnCount + 1 slots, and slot
        ' 0 is never filled.
        ReDim savedTexts(snapshot.ColumnCount)
        ReDim ranges(snapshot.ColumnCount)

        For index As Integer = 1 To snapshot.ColumnCount
            If ranges(index) Is Nothing Then
                ' Snapshot rows and columns are 1-based, while CellRange is 0-based. For example,
                ' FirstRow 3, Columns(2) = 5 and RowCount 10 give CellRange(2, 4, 10, 1), which is
                ' rows 2 to 11 of column 4.
                ranges(index) = New CellRange(snapshot.FirstRow - 1, snapshot.Columns(index) - 1, snapshot.RowCount, 1)
            End If
            If Not ranges(index) Is Nothing Then
                If ranges(index).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) Then
                    savedTexts(index) = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, ranges(index), StringTable2.GetText(1237902) & index)
                    ' If any column exports to an empty string or has an invalid range, the whole
                    ' save returns False.
                    If savedTexts(index) = "" Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True
        ' The active cell goes to the top-left of the first block and is scrolled into view. The
        ' old selection is then replaced by all saved blocks.
        AppContext.ChartFormFactory.ActiveForm().DataSheet.SetActiveCell(ranges(1).Row, ranges(1).Column)
        ConditionChecker.EnsureActiveRowVisible()
        AppContext.ChartFormFactory.ActiveForm().DataSheet.Models.Selection.ClearSelection()

        For index As Integer = 1 To snapshot.ColumnCount
            With ranges(index)
                If .RowCount > 0 And .ColumnCount > 0 Then AppContext.ChartFormFactory.ActiveForm().DataSheet.Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
            End With
        Next

        For index As Integer = 1 To snapshot.ColumnCount
            If ranges(index).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) Then
                If savedTexts(index) <> "" Then
                    ' Columns restored before an invalid range is reached keep their restored
                    ' text, because the False return does not roll them back.
                    SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, ranges(index), savedTexts(index), True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If
        Next
        For index As Integer = 1 To snapshot.ColumnCount
            With ranges(index)
                ' TryCommitRow takes 1-based inclusive bounds. A range at row 2 with 10 rows in
                ' column 4 becomes rows 3 to 12 and column 5 to 5. The loop stops at the first
                ' column for which the call returns True.
                If ConditionChecker.TryCommitRow(.Row + 1, .Row + .RowCount, .Column + 1, .Column + .ColumnCount, False, True) = True Then Exit For
            End With
        Next

        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True
    End Function
End Class
End Namespace
