' Auto-fits column widths on a spreadsheet view as an undoable action. SaveUndoState records each
' column's current width and its fitted width, either for every selected range (when any of them
' includes the clicked column) or for that column alone, and declines when no width would change.
' PerformAction applies the fitted widths and Undo restores the recorded ones, both walking the
' same entry table from index 1. Every width set on the data sheet or the variable-info sheet is
' copied to the other. SelectAffectedColumn moves the selection and focus to the first recorded
' column.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.UndoRedo
Imports FarPoint.Win.Spread.Model
Imports System.Math

Namespace Charting

Partial Friend NotInheritable Class ColumnWidthUndoAction2
    Inherits UndoAction

    ''' <summary>
    ''' Set by PerformAction; once true, SaveUndoState keeps the widths it first captured instead of
    ''' re-measuring.
    ''' </summary>
    Friend StateSaved As Boolean
    Friend ColumnIndex As Integer
    Friend Sheet As SheetView
    Private mState As ValueModule.ColumnWidthState

    ''' <summary>Fits the column whose edge was double-clicked (or the selected columns holding it) on the data sheet.</summary>
    Friend Sub New(ByVal column As Integer)
        ColumnIndex = column
        ' Defaults to the data sheet; the field is Friend, so callers may point it at another
        ' sheet before the state is saved.
        Sheet = AppContext.ChartFormFactory.ActiveForm.DataSheet
    End Sub

    ''' <summary>Gives the saved columns their fitted widths.</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        StateSaved = True
        ' Entries start at index 1; slot 0 is never filled.
        For R As Integer = 1 To mState.RangeCount
            Dim C1 As Integer = 0
            ' C1 is the 0-based offset into FitWidths that steps with C; for columns 3 to 5, C1
            ' takes the values 0, 1 and 2.
            For C As Integer = mState.Entries(R).FirstColumn To mState.Entries(R).LastColumn
                Sheet.SetColumnWidth(C, mState.Entries(R).FitWidths(C1))
                ApplyColumnWidth(C, mState.Entries(R).FitWidths(C1))
                C1 = C1 + 1
            Next
        Next
    End Sub

    ''' <summary>The data sheet and its mirror (the variable sheet above it) keep the same column widths.</summary>
    Private Sub ApplyColumnWidth(ByVal column As Integer, ByVal width As Integer)
        ' Sheets are compared by reference; any other sheet, such as the preview, gets no mirrored
        ' width.
        If Sheet Is AppContext.ChartFormFactory.ActiveForm.DataSheet Then
            AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.SetColumnWidth(column, width)
        ElseIf Sheet Is AppContext.ChartFormFactory.ActiveForm.VarInfoSheet Then
            AppContext.ChartFormFactory.ActiveForm.DataSheet.SetColumnWidth(column, width)
        End If
    End Sub

    Protected Overrides Function SaveUndoState() As Boolean

        Dim lRowCount As Integer
        Dim range As CellRange
        Dim c As Integer
        Dim lColWidthsSame As Boolean
        Dim lUsesColumn As Boolean


        If StateSaved = False Then

            ' Selection indexes are 0-based, hence R - 1 below.
            mState.RangeCount = Sheet.SelectionCount

            For R = 1 To mState.RangeCount
                range = SpreadHelpers.GetSelectionRange(Sheet, R - 1)
                Call SpreadHelpers.NormalizeCellRange(Sheet, range, False)
                ' One selected range touching the clicked column is enough to fit every selected
                ' range.
                If (range.IntersectColumn(ColumnIndex)) Then
                    lUsesColumn = True
                End If

            Next

            If lUsesColumn Then

                ' ReDim to RangeCount gives slots 0..RangeCount so entries can be addressed
                ' 1..RangeCount.
                ReDim mState.Entries(mState.RangeCount)

                For R = 1 To mState.RangeCount
                    range = SpreadHelpers.GetSelectionRange(Sheet, R - 1)
                    Call SpreadHelpers.NormalizeCellRange(Sheet, range, False)

                    mState.Entries(R).FirstColumn = range.Column
                    ' Inclusive end column: Column 2 with ColumnCount 3 gives LastColumn 4.
                    mState.Entries(R).LastColumn = range.Column + range.ColumnCount - 1

                    ReDim mState.Entries(R).Widths(range.ColumnCount - 1)
                    ReDim mState.Entries(R).FitWidths(range.ColumnCount - 1)

                    ' Despite its name, this counts columns within the current range and is reset
                    ' for each range.
                    lRowCount = 0

                    If (Not (range Is Nothing)) Then

                        If (range.IsValidRange(Sheet, False)) Then
                            For C = mState.Entries(R).FirstColumn To mState.Entries(R).LastColumn

                                ' Rounded so that the comparison with the fitted width below is
                                ' made on whole numbers.
                                mState.Entries(R).Widths(lRowCount) = Round(Sheet.Columns(C).Width)

                                ' The helper is given the column index plus one.
                                mState.Entries(R).FitWidths(lRowCount) = ExportHelpers.AutoFitColumnWidth(Sheet, C + 1, False, True, 0)

                                'set bool to true if current column width in sheet differs from the column width calculated using the current data in the column
                                If mState.Entries(R).Widths(lRowCount) <> mState.Entries(R).FitWidths(lRowCount) Then
                                    lColWidthsSame = True
                                End If

                                lRowCount += 1

                            Next
                        End If
                    End If
                Next

            Else
                ' No selected range includes the clicked column, so only that column is recorded.
                mState.RangeCount = 1

                ReDim mState.Entries(mState.RangeCount)

                mState.Entries(1).FirstColumn = ColumnIndex
                mState.Entries(1).LastColumn = ColumnIndex

                ReDim mState.Entries(1).Widths(0)
                ReDim mState.Entries(1).FitWidths(0)

                mState.Entries(1).Widths(0) = Round(Sheet.Columns(ColumnIndex).Width)

                mState.Entries(1).FitWidths(0) = ExportHelpers.AutoFitColumnWidth(Sheet, ColumnIndex + 1, False, True, 0)

                'set bool to true if current column width in sheet differs from the column width calculated using the current data in the column
                If mState.Entries(1).Widths(0) <> mState.Entries(1).FitWidths(0) Then
                    lColWidthsSame = True
                End If
            End If

            'if lColWidthsSame is true, that means at least one column had a width that was off in the sheet - we must therefore add the undo action as something needs to be undone
            If lColWidthsSame = False Then
                Return False
            End If
        End If

        ' Also reached when the state was already saved, so a repeated call succeeds without
        ' re-measuring.
        Return True
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean

        For R As Integer = 1 To mState.RangeCount

            Dim C1 As Integer = 0
            ' Same column order and offset as PerformAction, restoring the widths captured before
            ' fitting.
            For C As Integer = mState.Entries(R).FirstColumn To mState.Entries(R).LastColumn
                Sheet.SetColumnWidth(C, mState.Entries(R).Widths(C1))
                ApplyColumnWidth(C, mState.Entries(R).Widths(C1))
                C1 = C1 + 1
            Next

        Next

        Return True
    End Function

    Private Sub SelectAffectedColumn()

        Dim lMsgId As ImportSettings.FocusTarget

        ' On the data sheet, the variable-info pane is shown and the Primary view is switched to
        ' Hidden before focus is moved.
        If Sheet Is (AppContext.ChartFormFactory.ActiveForm.DataSheet) Then

            If AppContext.ChartFormFactory.ActiveForm.VarInfoShowingFlag = False Then
                AppContext.ChartFormFactory.ActiveForm.ShowVarInfo()
            End If

            If AppContext.ChartFormFactory.ActiveForm.ViewMode = ImportSettings.ViewMode2.Primary Then
                AppContext.ChartFormFactory.ActiveForm.SwitchSheet(ImportSettings.ViewMode2.Hidden)
            End If

            lMsgId = ImportSettings.FocusTarget.MainSheet
        ElseIf Sheet Is (AppContext.ChartFormFactory.ActiveForm.VarInfoSheet) Then
            lMsgId = ImportSettings.FocusTarget.SecondarySheet
        ElseIf Sheet Is (AppContext.ChartFormFactory.ActiveForm.PreviewSheetView) Then
            lMsgId = ImportSettings.FocusTarget.PreviewSheet
        End If

        ' Only the first recorded range is used: the active cell and a one-cell selection go to
        ' row 0 of its first column.
        Sheet.SetActiveCell(0, mState.Entries(1).FirstColumn)
        Sheet.Models.Selection.ClearSelection()
        Sheet.Models.Selection.SetSelection(0, mState.Entries(1).FirstColumn, 1, 1)

        AppContext.ChartFormFactory.ActiveForm.FocusActiveCell(lMsgId)

    End Sub

End Class
End Namespace
