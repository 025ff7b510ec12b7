Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting

''' <summary>
''' Undo action for the text of a cell range: it saves the range as text once, writes it back on
''' undo, then rechecks the affected rows and refocuses the grid.
''' </summary>
Friend NotInheritable Class CellTextUndoAction2
    Inherits UndoAction

    ''' <summary>
    ''' Set once the text is captured, so later SaveUndoState calls return True without exporting
    ''' again.
    ''' </summary>
    Private mStateSaved As Boolean
    Private mRange As CellRange
    Private mSavedText As String

    ''' <summary>
    ''' The PerformUndoAction method performs the action that was added to 
    ''' the undo stack.
    ''' </summary>
    ''' <param name="sender">The sender of the undo action.</param>
    ''' <returns>true if the action was performed; false if not.</returns>
    ''' <remarks>
    '''  This method must be implemented by the class that inherits from the
    ''' UndoAction class.
    ''' </remarks>
    Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean

        ' ReSharper disable ConvertToConstant.Local
        ' ReSharper disable JoinDeclarationAndInitializer
        Dim range As CellRange = mRange
        ' ReSharper restore JoinDeclarationAndInitializer
        ' ReSharper restore ConvertToConstant.Local

        AppContext.ChartFormFactory.ActiveForm.SkipRangeRefresh = True

        AppContext.ChartFormFactory.ActiveForm.PreviewSheetView.SetActiveCell(range.Row, range.Column)
        ' The active cell is set first, and then the selection is reduced to exactly the saved
        ' range.
        AppContext.ChartFormFactory.ActiveForm.PreviewSheetView.Models.Selection.ClearSelection()

        ' A range with no rows adds no selection and leaves only the active cell.
        If (range.RowCount > 0) Then
            AppContext.ChartFormFactory.ActiveForm.PreviewSheetView.Models.Selection.AddSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
        End If

        ' Helper column arguments are one-based, so range.Column 0 becomes column 1.
        Call ExportHelpers.ApplyColumnCellType(range.Column + 1)

        ' Bounds are one-based and inclusive. For example, Row 2 with RowCount 3 checks rows 3 to
        ' 5.
        Dim lRetVal As Boolean = ConditionChecker.TryCommitRow(range.Row + 1, range.Row + range.RowCount, range.Column + 1, range.Column + range.ColumnCount, False, True)

        ' Cleared only after the recheck, so the selection and format steps above run with
        ' SkipRangeRefresh set.
        AppContext.ChartFormFactory.ActiveForm.SkipRangeRefresh = False

        Call AppContext.ChartFormFactory.ActiveForm.FpSpread1.Focus()

        Return True
    End Function

    ''' <summary>
    ''' SaveUndoState method saves the undo state.
    ''' </summary>
    ''' <returns>true if the undo state was saved; false if not.</returns>
    ''' <remarks>
    ''' This method must be implemented by the class that inherits from the
    ''' <see cref="UndoAction"/> class.
    ''' </remarks>
    Protected Overrides Function SaveUndoState() As Boolean

        If Not mStateSaved Then
            Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm
            Dim sheet As SheetView = form.PreviewSheetView
            ' The range is normalized before it is checked and exported.
            Call SpreadHelpers.NormalizeCellRange(sheet, mRange, False)
            form.PrepareSheet(sheet)

            If (Not (mRange Is Nothing)) Then
                If (mRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm.PreviewSheetView, False)) Then
                    mSavedText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm.PreviewSheetView, mRange, StringTable2.GetText(1239888) + CStr(mRange.Column))
                    ' An empty export leaves nothing to restore, so False is returned and
                    ' mStateSaved stays False.
                    If mSavedText = "" Then
                        Return False
                    End If
                    mStateSaved = True
                End If
            End If
        End If

        ' Also reached when the range is Nothing or invalid, with no text saved.
        Return True
    End Function


    ''' <summary>
    ''' Undo method reverses the undo action.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <returns>true if the undo action has been done; false if not.</returns>
    Public Overrides Function Undo(ByVal sender As Object) As Boolean

        Dim range As CellRange = mRange

        ' Nothing is changed unless the range is still valid on the current preview sheet.
        If (range.IsValidRange(AppContext.ChartFormFactory.ActiveForm.PreviewSheetView, False)) Then

            AppContext.ChartFormFactory.ActiveForm.SkipRangeRefresh = True

            AppContext.ChartFormFactory.ActiveForm.PreviewSheetView.SetActiveCell(range.Row, range.Column)

            AppContext.ChartFormFactory.ActiveForm.PreviewSheetView.Models.Selection.ClearSelection()
            If (range.RowCount > 0) Then
                AppContext.ChartFormFactory.ActiveForm.PreviewSheetView.Models.Selection.AddSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
            End If

            ' The text is written back before the recheck, so TryCommitRow sees the restored
            ' values.
            SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm.PreviewSheetView, mRange, mSavedText, False)

            Dim lRetVal As Boolean = ConditionChecker.TryCommitRow(range.Row + 1, range.Row + range.RowCount, range.Column + 1, range.Column + range.ColumnCount, False, True)

            AppContext.ChartFormFactory.ActiveForm.SkipRangeRefresh = False

            Call AppContext.ChartFormFactory.ActiveForm.FpSpread1.Focus()

            Return True
        End If

        Return False
    End Function

End Class
End Namespace
