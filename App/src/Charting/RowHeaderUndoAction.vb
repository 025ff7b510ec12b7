' Saves the result-column block of the data sheet that PerformAction fills through the stack form,
' and optionally the header and note rows of the variable-info sheet, so that they can be restored
' on undo. SaveUndoState builds the ranges and exports each area to CSV text. Undo clears the
' result columns, imports the saved text and commits the rows. Undo reads newRange, oldRange and,
' when the flags are set, headerRange and labelRange, so it needs SaveUndoState to have returned
' True first. The RenameStackedColumns and WriteNotes flags decide, in both methods, which
' variable-info areas are handled.
Imports FarPoint.Win.Spread.UndoRedo
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Namespace Charting
Friend NotInheritable Class RowHeaderUndoAction
    Inherits UndoAction

    Private dataText As String
    Private headerText As String
    Private labelText As String
    Private newRange As CellRange
    Private oldRange As CellRange
    Private headerRange As CellRange
    Private labelRange As CellRange
    Private snapshot As ImportSettings.HeaderBlockSnapshot
    Private alreadySaved As Boolean = False

    ''' <summary>
    ''' Only the snapshot is stored here. PerformAction and both undo methods read it, and nothing
    ''' is written to the sheets.
    ''' </summary>
    Friend Sub New(ByVal stack As ImportSettings.HeaderBlockSnapshot)
        snapshot = stack
    End Sub

    ''' <summary>Writes the stacked block (the stack-data window's FillSpreadRows).</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ChartFormFactory.GetSpreadStackForm().FillSpreadRows(snapshot)
    End Sub

    Protected Overrides Function SaveUndoState() As Boolean
        If alreadySaved Then Return True

        ' TotalNumColumns is passed as the row count, and the same figure is used below as the new
        ' block's height. The column count reaches the last result column: FirstResultColIndex 4
        ' with ReplicateColumn 3 asks for 6 columns, which is 1-based columns 4 to 6.
        AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(snapshot.TotalNumColumns, 1000)
        AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(snapshot.FirstResultColIndex + snapshot.ReplicateColumn - 1, 10)

        If newRange Is Nothing Then
            ' This is the 0-based form of that area, starting at row 0. With the numbers above it
            ' is CellRange(0, 3, TotalNumColumns, 3). Undo uses its row count and its bounds when
            ' committing rows.
            newRange = New CellRange(0, snapshot.FirstResultColIndex - 1, snapshot.TotalNumColumns, snapshot.ReplicateColumn)
            If newRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) = False Then
                Return False
            End If
        End If


        If oldRange Is Nothing Then
            ' This is the block before the change. Its OriginalRowCount rows are what Undo writes
            ' back.
            ' It covers the rows the new block writes too, so an empty old block is not a range
            ' of no rows.
            oldRange = New CellRange(0, snapshot.FirstResultColIndex - 1, MathHelper.Max(snapshot.MaxNumStackBlankCells, snapshot.TotalNumColumns), snapshot.ReplicateColumn)

        End If
        If Not oldRange Is Nothing Then
            If oldRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) Then
                ' dataText holds the old block as CSV. An empty export or an invalid range makes
                ' the save return False, and the header and note captures below follow the same
                ' rule.
                dataText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, oldRange, StringTable2.GetText(1238399))
                If dataText = "" Then
                    Return False
                End If
            Else
                Return False
            End If
        End If

        If snapshot.RenameStackedColumns Then
            If headerRange Is Nothing Then
                ' Row 0 of VarInfoSheet across the result columns is saved only when
                ' RenameStackedColumns is set, and Undo restores it only under the same flag.
                headerRange = New CellRange(0, snapshot.FirstResultColIndex - 1, 1, snapshot.ReplicateColumn)
            End If
            If Not headerRange Is Nothing Then
                If headerRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False) Then
                    headerText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, headerRange, StringTable2.GetText(1238410))
                    If headerText = "" Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        End If

        If snapshot.WriteNotes Then
            If labelRange Is Nothing Then
                ' Row 7 of VarInfoSheet across the same result columns is saved only when
                ' WriteNotes is set.
                labelRange = New CellRange(7, snapshot.FirstResultColIndex - 1, 1, snapshot.ReplicateColumn)
            End If
            If Not labelRange Is Nothing Then
                If labelRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False) Then
                    labelText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, labelRange, StringTable2.GetText(1238429))
                    If labelText = "" Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True
        ' Both selections are cleared first. Then the old block is selected on the data sheet, and
        ' the header and note rows are selected on VarInfoSheet when their flags are set.
        AppContext.ChartFormFactory.ActiveForm().DataSheet.SetActiveCell(oldRange.Row, oldRange.Column)
        ConditionChecker.EnsureActiveRowVisible()
        AppContext.ChartFormFactory.ActiveForm().DataSheet.Models.Selection.ClearSelection()
        AppContext.ChartFormFactory.ActiveForm().VarInfoSheet.Models.Selection.ClearSelection()


        With oldRange
            If .RowCount > 0 And .ColumnCount > 0 Then AppContext.ChartFormFactory.ActiveForm().DataSheet.Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
        End With
        If snapshot.RenameStackedColumns Then
            With headerRange
                If .RowCount > 0 And .ColumnCount > 0 Then AppContext.ChartFormFactory.ActiveForm().VarInfoSheet.Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
            End With
        End If

        If snapshot.WriteNotes Then
            With labelRange
                If .RowCount > 0 And .ColumnCount > 0 Then AppContext.ChartFormFactory.ActiveForm().VarInfoSheet.Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
            End With
        End If


        ' The clear covers the taller of the two blocks, so rows the new block wrote below the old
        ' data are blanked. Because oldRange is built with at least TotalNumColumns rows, this is
        ' normally its own height. For example, a new block of 12 rows and an old block of 15 rows
        ' clears 15 rows.
        Dim clearRowCount As Integer = MathHelper.Max(newRange.RowCount, oldRange.RowCount)
        AppContext.ChartFormFactory.ActiveForm().DataSheet.ClearRange(0, snapshot.FirstResultColIndex - 1, clearRowCount, snapshot.ReplicateColumn, True)

        ' Each failure exit resets IsUndoing before it returns False. By that point the result
        ' columns have already been cleared.
        If Not oldRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) Then AppContext.ChartFormFactory.ActiveForm().IsUndoing = False : Return False
        If dataText <> "" Then
            SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, oldRange, dataText, True)
        End If

        With newRange
            ' The commit covers every cleared row, using 1-based bounds. newRange at column 3 with
            ' 3 columns and clearRowCount 15 gives rows 1 to 15 and columns 4 to 6. The return
            ' value is ignored here.
            ConditionChecker.TryCommitRow(.Row + 1, .Row + clearRowCount, .Column + 1, .Column + .ColumnCount, False, True)
        End With
        If snapshot.RenameStackedColumns Then
            ' The header and note rows are restored after the data block and only under the flags
            ' that saved them, so a range left unset when its flag is off is never read.
            If Not headerRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False) Then AppContext.ChartFormFactory.ActiveForm().IsUndoing = False : Return False
            If headerText <> "" Then
                SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, headerRange, headerText, True)
            End If
        End If

        If snapshot.WriteNotes Then
            If Not labelRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False) Then AppContext.ChartFormFactory.ActiveForm().IsUndoing = False : Return False
            If labelText <> "" Then
                SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, labelRange, labelText, True)
            End If
        End If

        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True
    End Function
End Class
End Namespace
