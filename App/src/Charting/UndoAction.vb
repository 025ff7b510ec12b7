' Records and reverses three kinds of change to the data sheet of the active chart form: column
' font and fore color formatting, column insertion and column deletion. Each action captures what
' it needs in SaveUndoState and puts it back in Undo. Every action reaches the sheet through
' AppContext.ChartFormFactory.ActiveForm at call time, so it acts on whichever form is active
' then. The formatting action fills its ranges in SaveUndoState, which must therefore run before
' PerformAction. The delete action keeps the removed data as CSV text, plus per-column font,
' color, width and variable-info type, and can ask the user to confirm when criteria sit in the
' deleted columns.
Option Explicit On

Imports FarPoint.Win.Spread.UndoRedo
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread

Namespace Charting
    '*****************************************************************************************
    '* Supports undoing or redoing a clear
    '*****************************************************************************************
    Friend NotInheritable Class SelectionFormatUndoAction
        Inherits UndoAction

        ''' <summary>
        ''' Index of the last captured selection range (selection count minus one), so loops run 0
        ''' To m_noOfRanges; it is -1 when nothing is selected.
        ''' </summary>
        Private m_noOfRanges As Integer = 0
        ''' <summary>
        ''' Set by PerformAction so that later SaveUndoState calls keep the first snapshot instead
        ''' of capturing formatting that has already been changed.
        ''' </summary>
        Private m_bSaveStyle As Boolean = False
        Private m_cellRange() As CellRange
        ''' <summary>
        ''' Previous fonts and colors per column, stored 1-based: slot 0 is never used, and slots
        ''' fill in range order, then column order within each range.
        ''' </summary>
        Private m_Font() As Font
        Private m_ForeColor() As Color
        ''' <summary>
        ''' Total column count over all ranges, used only to size the arrays; m_nOldFontCount is the
        ''' running cursor into them and is reset before each walk.
        ''' </summary>
        Private m_nFontCount As Integer
        Private m_nOldFontCount As Integer
        ''' <summary>
        ''' The font and color applied to every selected column by PerformAction.
        ''' </summary>
        Private m_font0 As Font
        Private m_foreColor0 As Color

        ''' <summary>Gives the columns of the selection font and foreColor.</summary>
        Friend Sub New(ByVal font As Font, ByVal foreColor As Color)
            m_font0 = font
            m_foreColor0 = foreColor
        End Sub

        ''' <summary>
        ''' Reads m_cellRange and m_noOfRanges, which only SaveUndoState fills, so the snapshot must
        ''' already exist when this runs.
        ''' </summary>
        Public Overrides Sub PerformAction(ByVal sender As Object)
            m_bSaveStyle = True
            For delta As Integer = 0 To m_noOfRanges
                For delta3 As Integer = 0 To m_cellRange(delta).ColumnCount - 1
                    AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).Font = m_font0
                    AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).ForeColor = m_foreColor0
                Next
            Next
        End Sub

        Protected Overrides Function SaveUndoState() As Boolean

            If Not m_bSaveStyle Then

                If (AppContext.ChartFormFactory.ActiveForm.DataSheet IsNot Nothing) Then

                    ' With zero selections this is -1, the ReDim yields an empty array and none of
                    ' the loops below run.
                    m_noOfRanges = AppContext.ChartFormFactory.ActiveForm.DataSheet.SelectionCount - 1
                    ReDim m_cellRange(m_noOfRanges)

                    m_nFontCount = 0

                    For delta = 0 To m_noOfRanges
                        m_cellRange(delta) = SpreadHelpers.GetSelection(AppContext.ChartFormFactory.ActiveForm.DataSheet, delta)
                        SpreadHelpers.NormalizeCellRange(AppContext.ChartFormFactory.ActiveForm.DataSheet, m_cellRange(delta), False)
                        ' For example, two ranges of 3 and 2 columns give m_nFontCount = 5.
                        m_nFontCount = m_nFontCount + m_cellRange(delta).ColumnCount
                    Next

                    ' The upper bound is the count, so 5 columns give slots 0..5, of which 1..5
                    ' are used by the 1-based cursor.
                    ReDim m_Font(m_nFontCount)
                    ReDim m_ForeColor(m_nFontCount)

                    m_nOldFontCount = 0

                    For delta = 0 To m_noOfRanges
                        If Not m_cellRange(delta) Is Nothing Then
                            For delta3 As Integer = 0 To m_cellRange(delta).ColumnCount - 1
                                ' Incremented before use, so the first column goes into slot 1;
                                ' Undo must walk the ranges and columns in this same order for the
                                ' slots to line up.
                                m_nOldFontCount = m_nOldFontCount + 1

                                ' A column with no font of its own falls back to the sheet's
                                ' default style, so undo restores the value the user actually saw.
                                If (AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).Font IsNot Nothing) Then
                                    m_Font(m_nOldFontCount) = AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).Font
                                    m_ForeColor(m_nOldFontCount) = AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).ForeColor
                                Else
                                    m_Font(m_nOldFontCount) = AppContext.ChartFormFactory.ActiveForm.DataSheet.DefaultStyle.Font
                                    m_ForeColor(m_nOldFontCount) = AppContext.ChartFormFactory.ActiveForm.DataSheet.DefaultStyle.ForeColor
                                End If

                                ' If even the default style has no font, the method returns False
                                ' and no undo state is kept.
                                If (m_Font(m_nOldFontCount) Is Nothing) Then
                                    Return False
                                End If

                            Next
                        End If
                    Next
                End If

            End If

            Return True

        End Function

        Public Overrides Function Undo(ByVal sender As Object) As Boolean

            ' Moves the active cell to row 0 of the first saved range and scrolls that row into
            ' view before the formatting is restored.
            AppContext.ChartFormFactory.ActiveForm.DataSheet.SetActiveCell(0, m_cellRange(0).Column)
            ConditionChecker.EnsureActiveRowVisible()

            AppContext.ChartFormFactory.ActiveForm.DataSheet.Models.Selection.ClearSelection()
            For delta3 As Integer = 0 To m_noOfRanges
                ' The -1 row and row-count arguments select whole columns, not just the saved cell
                ' rows.
                AppContext.ChartFormFactory.ActiveForm.DataSheet.Models.Selection.AddSelection(-1, m_cellRange(delta3).Column, -1, m_cellRange(delta3).ColumnCount)
            Next

            ' Reset so the slot numbers match the order used in SaveUndoState.
            m_nOldFontCount = 0

            For delta As Integer = 0 To m_noOfRanges

                ' An invalid range stops the restore with False; columns of earlier ranges that
                ' were already restored keep their old formatting.
                If m_cellRange(delta).IsValidRange(AppContext.ChartFormFactory.ActiveForm.DataSheet, False) Then
                    For delta3 As Integer = 0 To m_cellRange(delta).ColumnCount - 1
                        m_nOldFontCount = m_nOldFontCount + 1
                        If (Not m_Font(m_nOldFontCount) Is Nothing) Then
                            AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).Font = m_Font(m_nOldFontCount)
                            AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).ForeColor = m_ForeColor(m_nOldFontCount)
                        Else
                            AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).Font = AppContext.ChartFormFactory.ActiveForm.DataSheet.DefaultStyle.Font
                            AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_cellRange(delta).Column + delta3).ForeColor = AppContext.ChartFormFactory.ActiveForm.DataSheet.DefaultStyle.ForeColor
                        End If
                    Next
                Else
                    Return False
                End If
            Next

            Return True

        End Function

    End Class '*** end SelectionFormatUndoAction

    Partial Friend NotInheritable Class InsertColumnsUndoAction
        Inherits UndoAction

        ''' <summary>
        ''' Never set True within this class, so each SaveUndoState call captures the active cell
        ''' again.
        ''' </summary>
        Dim m_bSaveStyle As Boolean = False
        Private m_deletedRange As CellRange
        Private m_activeCell As Cell
        Private m_sheetView As SheetView

        Private m_bIsCurrentStep As Boolean

        Friend Sub New(m_startColumn As Integer, m_ColumnCount As Integer)
            ' Only the column part matters here; row and row count are 0.
            m_deletedRange = New CellRange(0, m_startColumn, 0, m_ColumnCount)
        End Sub

        Protected Overrides Function SaveUndoState() As Boolean

            If Not m_bSaveStyle Then

                ' Kept so Undo can return the cursor to where it was when the state was saved.
                m_activeCell = AppContext.ChartFormFactory.ActiveForm.DataSheet.ActiveCell
                m_sheetView = AppContext.ChartFormFactory.ActiveForm.DataSheet

            End If

            Return True

        End Function

        ''' <summary>
        ''' Reverses an insertion by selecting the inserted columns and deleting them.
        ''' </summary>
        Public Overrides Function Undo(ByVal sender As Object) As Boolean

            'set active
            AppContext.ChartFormFactory.ActiveForm.DataSheet.SetActiveCell(m_activeCell.Row.Index, m_activeCell.Column.Index)
            AppContext.ChartFormFactory.ActiveForm.DataSheet.Models.Selection.ClearSelection()
            AppContext.ChartFormFactory.ActiveForm.DataSheet.Models.Selection.AddSelection(m_deletedRange.Row, m_deletedRange.Column, m_deletedRange.RowCount, m_deletedRange.ColumnCount)

            'delete got to delete
            If (m_deletedRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm.DataSheet, False)) Then
                ' Passes the start column plus one, the same offset DeleteColumnsUndoAction.Undo
                ' uses with AddSpreadColumns, so the two operations stay symmetric.
                AppContext.ChartFormFactory.ActiveForm.DeleteSpreadColumns(m_deletedRange.Column + 1, m_deletedRange.ColumnCount)
            Else
                Return False
            End If

            Return True

        End Function

    End Class 'end InsertColumnsUndoAction

    Partial Friend NotInheritable Class DeleteColumnsUndoAction
        Inherits UndoAction

        Dim m_bSaveStyle As Boolean = False
        Private m_deletedRange As CellRange
        ''' <summary>
        ''' Covers the deleted columns from row 0 down to NonEmptyRowCount rows; this is the block
        ''' exported to CSV and imported back on undo.
        ''' </summary>
        Private m_rangeTobeDeleted As CellRange
        ''' <summary>
        ''' CSV text of the deleted cells; an empty string is treated as a failed export.
        ''' </summary>
        Private m_DataBase As String
        ''' <summary>
        ''' Per-column font, color, width and variable type, stored 1-based, with slot 0 left
        ''' unused.
        ''' </summary>
        Private m_font0() As Font
        Private m_foreColor0() As Color
        Private m_width() As Integer
        Private m_type() As ImportSettings.VarInfoType
        Private m_activeCell As Cell
        ''' <summary>
        ''' Set by MoveCriteria when criteria lie in the deleted columns, and copied to bOKtoCompute
        ''' after undo.
        ''' </summary>
        Private m_bIsCurrentStep As Boolean

        Friend Sub New(m_startColumn As Integer, m_ColumnCount As Integer)
            ' The range built here is replaced by the current selection in SaveUndoState.
            m_deletedRange = New CellRange(0, m_startColumn, 0, m_ColumnCount)
        End Sub

        Protected Overrides Function SaveUndoState() As Boolean

            If Not m_bSaveStyle Then

                m_activeCell = AppContext.ChartFormFactory.ActiveForm.DataSheet.ActiveCell
                Dim delta As Integer
                ' Only the first selection range is captured; any further ranges are ignored.
                m_deletedRange = SpreadHelpers.GetSelection(AppContext.ChartFormFactory.ActiveForm.DataSheet, 0)
                SpreadHelpers.NormalizeCellRange(AppContext.ChartFormFactory.ActiveForm.DataSheet, m_deletedRange, False)

                m_rangeTobeDeleted = New CellRange(0, m_deletedRange.Column, AppContext.ChartFormFactory.ActiveForm.DataSheet.NonEmptyRowCount, m_deletedRange.ColumnCount)

                ' If the user declines the prompt, SaveUndoState returns False and nothing is
                ' recorded.
                If Not MoveCriteria(True) Then
                    Return False
                End If

                If ((Not m_rangeTobeDeleted Is Nothing)) Then

                    If (m_rangeTobeDeleted.IsValidRange(AppContext.ChartFormFactory.ActiveForm.DataSheet, False)) Then

                        ' Exports the cell values as text, using a StringTable2 entry as the third
                        ' argument.
                        m_DataBase = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm.DataSheet, m_rangeTobeDeleted, StringTable2.GetText(1235159))
                        If m_DataBase = "" Then
                            Return False
                        End If

                        '** save fonts columns to be deleted
                        ReDim m_font0(m_rangeTobeDeleted.ColumnCount)
                        ReDim m_foreColor0(m_rangeTobeDeleted.ColumnCount)
                        ReDim m_width(m_rangeTobeDeleted.ColumnCount)
                        ReDim m_type(m_rangeTobeDeleted.ColumnCount)
                        ' For example, Column 3 and ColumnCount 2 read sheet columns 3 and 4 into
                        ' slots 1 and 2.
                        For delta = 1 To m_rangeTobeDeleted.ColumnCount '** ColumnCount = 0 is a spacer col
                            m_font0(delta) = AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_rangeTobeDeleted.Column + delta - 1).Font
                            m_foreColor0(delta) = AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_rangeTobeDeleted.Column + delta - 1).ForeColor
                            m_width(delta) = AppContext.ChartFormFactory.ActiveForm.DataSheet.GetColumnWidth(m_rangeTobeDeleted.Column + delta - 1)
                            ' Variable info is addressed one higher than the sheet column, so the
                            ' same example reads fields 4 and 5.
                            ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, m_deletedRange.Column + delta, m_type(delta))

                        Next
                    End If
                Else
                    Dim result As Boolean
                    result = MoveCriteria(False)
                End If

            End If

            Return True

        End Function

        Public Overrides Function Undo(ByVal sender As Object) As Boolean

            ' Held True while the columns are rebuilt and set back to False once the restore
            ' finishes.
            AppContext.ChartFormFactory.ActiveForm.SkipRangeRefresh = True
            AppContext.ChartFormFactory.ActiveForm.DataSheet.SetActiveCell(m_activeCell.Row.Index, m_activeCell.Column.Index)
            AppContext.ChartFormFactory.ActiveForm.DataSheet.Models.Selection.ClearSelection()
            AppContext.ChartFormFactory.ActiveForm.DataSheet.Models.Selection.AddSelection(m_deletedRange.Row, m_deletedRange.Column, m_deletedRange.RowCount, m_deletedRange.ColumnCount)

            ' Blank columns are inserted first so that their formatting and types can be set
            ' before the data returns.
            AppContext.ChartFormFactory.ActiveForm.AddSpreadColumns(m_rangeTobeDeleted.Column + 1, m_rangeTobeDeleted.ColumnCount)

            'set fonts on newly added columns
            For delta = 1 To m_rangeTobeDeleted.ColumnCount

                ' The saved type is written to both the All and Filter2 fields of the restored
                ' variable.
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.All, m_rangeTobeDeleted.Column + delta, m_type(delta))
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.Filter2, m_rangeTobeDeleted.Column + delta, m_type(delta))
                AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_rangeTobeDeleted.Column + delta - 1).Font = m_font0(delta)
                AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns(m_rangeTobeDeleted.Column + delta - 1).ForeColor = m_foreColor0(delta)
                AppContext.ChartFormFactory.ActiveForm.DataSheet.SetColumnWidth(m_rangeTobeDeleted.Column + delta - 1, m_width(delta))
                ' The width is applied to VarInfoSheet as well, keeping its columns aligned with
                ' the data sheet.
                AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.SetColumnWidth(m_rangeTobeDeleted.Column + delta - 1, m_width(delta))
                ExportHelpers.ApplyColumnCellType(m_rangeTobeDeleted.Column + delta)

            Next

            ' Data is imported last, so the values land in columns that already carry their
            ' restored cell types.
            If (m_rangeTobeDeleted.IsValidRange(AppContext.ChartFormFactory.ActiveForm.DataSheet, False)) Then
                If m_DataBase <> "" Then
                    SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm.DataSheet, m_rangeTobeDeleted, m_DataBase, False)
                End If
            Else
                Return False
            End If

            ' Enables computation again only if the deletion had touched criteria columns.
            AppContext.ChartFormFactory.ActiveForm.Context.bOKtoCompute = m_bIsCurrentStep
            AppContext.ChartFormFactory.ActiveForm.SkipRangeRefresh = False
            Return True

        End Function

        ''' <summary>
        ''' Checks whether criteria fall inside the deleted columns and, when bClearCriteria is
        ''' True, asks the user to confirm with a Yes/No box; it returns False only if the user
        ''' answers No.
        ''' </summary>
        Private Function MoveCriteria(Optional ByVal bClearCriteria As Boolean = True) As Boolean

            ' Defaults to Yes, so the path without a prompt always returns True.
            Dim result As MsgBoxResult = MsgBoxResult.Yes

            ' The check uses 1-based inclusive bounds: Column 3 and ColumnCount 2 test columns 4
            ' through 5.
            If ConditionChecker.IsCriteriaInDeleteRange(m_deletedRange.Column + 1, m_deletedRange.Column + m_deletedRange.ColumnCount) Then

                If bClearCriteria = True Then

                    Dim msg As String

                    ' The warning text is built from seven StringTable2 entries joined in order.
                    msg = StringTable2.GetText(1235266)
                    msg = msg + StringTable2.GetText(1235377)
                    msg = msg + StringTable2.GetText(1235476)
                    msg = msg + StringTable2.GetText(1235612)
                    msg = msg + StringTable2.GetText(1235750)
                    msg = msg + StringTable2.GetText(1235904)
                    msg = msg + StringTable2.GetText(1235989)

                    result = MessageBox.Show(msg, StringTable2.GetText(1236112), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                End If

                ' Set whenever criteria are found, whether or not a prompt was shown.
                m_bIsCurrentStep = True

                If result = MsgBoxResult.No Then
                    Return False
                Else
                    Return True
                End If

            End If

            Return True

        End Function

    End Class 'end DeleteColumnsUndoAction

End Namespace
