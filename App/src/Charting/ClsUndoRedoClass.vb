' Undo actions for the data grid cover a clipboard paste (plain or transposed), a single-cell
' edit, and a batch of cell replacements. Each class captures the target in its constructor,
' snapshots the current contents in SaveUndoState, writes new values in PerformAction, and
' restores the snapshot in Undo after reselecting the affected cells. SaveUndoState returns False
' when there is nothing to save or the edit is refused. Cell writes go through
' ExportHelpers.SetCellValueSafe with 1-based row and column, while active-cell and selection
' calls take the sheet's 0-based indices.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
''' <summary>
''' Undo action that restores a cell range replaced by a paste
''' </summary>
Friend NotInheritable Class PasteUndoAction : Inherits UndoAction
    ''' <summary>
    ''' CSV text of the paste range taken before the paste; Undo imports it back, and an empty value
    ''' makes SaveUndoState return False.
    ''' </summary>
    Dim mstrData As String
    Dim NumSelected As Integer
    Dim sel_SheetView As SheetView
    Friend PasteRange As CellRange
    Friend SourceRange As CellRange
    Dim SubStringText As String
    Dim HasClipboardData As Boolean
    ''' <summary>
    ''' Set True through the ByRef argument of Get_Paste_Ranges whenever the paste is refused, after
    ''' which SaveUndoState and PerformAction do nothing.
    ''' </summary>
    Dim SuspendSetActiveCell As Boolean
    Dim ClipText As String
    Dim ClipRows As Boolean
    Dim ClipRowCount As Integer
    Dim TotalClipRows As Integer
    Dim SelectedRows As Integer
    Dim ClipColumnCount As Integer
    Dim TotalClipColumns As Integer
    Dim SelectedColumns As Integer
    Dim clipLine() As String
    Dim clipCell() As String
    Dim ClipTextLength As Integer
    Dim TotalColumns As Integer
    Dim TotalRows As Integer
    Dim CellValue As Object
    Dim TotalPasteColumns As Integer
    Dim TotalPasteRows As Integer
    Dim actcell As Cell
    Dim pastetransposed As Boolean

    ''' <summary>A paste; transposed for the special paste.</summary>
    Friend Sub New(ByVal transposed As Boolean)
        pastetransposed = transposed
        ' The paste goes to the sheet of the data window's active pane, over its selection.
        sel_SheetView = AppContext.ChartFormFactory.ActiveForm().ActiveSpread().ActiveSheet
        ' Clipboard and selection are read here, when the action is built, so the sizes and ranges
        ' used later are fixed at construction time.
        Get_Paste_Ranges(SuspendSetActiveCell)
    End Sub

    ''' <summary>Writes the clipboard cells over the paste range worked out by Get_Paste_Ranges.</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        ' True suspends the grid's layout for the duration of the cell writes.
        If Not SuspendSetActiveCell Then Get_ClipRefData(True)
    End Sub
    Protected Overrides Function SaveUndoState() As Boolean

        If SuspendSetActiveCell = False Then
            If Not sel_SheetView Is Nothing Then
                ' The range is normalized before the validity check so the export covers exactly
                ' the block that Undo reselects and imports into.
                Call SpreadHelpers.NormalizeCellRange(sel_SheetView, PasteRange, False)

                ' Saved so Undo can put the active cell back where it was before the paste.
                actcell = sel_SheetView.ActiveCell

                If Not PasteRange Is Nothing Then
                    'copy selection
                    If PasteRange.IsValidRange(sel_SheetView, False) Then

                        mstrData = SheetExportHelpers.ExportRangeToCsv(sel_SheetView, PasteRange, StringTable2.GetText(1236583))
                    End If
                End If
            End If
        End If

        ' mstrData is only filled when the paste was accepted and its range is valid, so a refused
        ' paste reaches this test empty and returns False.
        If mstrData = "" Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        Dim savesel_celLRange As CellRange

        savesel_celLRange = PasteRange

        'unselect the cells and reset selection
        My.Forms.GridForm.IsUndoing = True

        ' actcell holds sheet indices already, so no 1-based adjustment is needed here.
        sel_SheetView.SetActiveCell(actcell.Row.Index, actcell.Column.Index)
        sel_SheetView.Models.Selection.ClearSelection()
        ' The sizes come from Get_Paste_Ranges, so the selection matches the full tiled block that
        ' was written.
        sel_SheetView.Models.Selection.SetSelection(savesel_celLRange.Row, savesel_celLRange.Column, TotalPasteRows, TotalPasteColumns)

        'paste selection cliptext
        If savesel_celLRange.IsValidRange(sel_SheetView, False) Then

            If mstrData <> "" Then
                SheetExportHelpers.ImportRangeFromCsv(sel_SheetView, PasteRange, mstrData, False)
            End If
        Else
            ' The undo flag is cleared on this early exit too, so the grid is not left in undo
            ' mode.
            My.Forms.GridForm.IsUndoing = False
            Return False
        End If

        If pastetransposed Then
            ' Only transposed pastes get this call; the bounds are 1-based, e.g. a block at row 4
            ' with 3 rows passes rows 5 to 7.
            Dim cellEnd As Boolean = ConditionChecker.TryCommitRow(savesel_celLRange.Row + 1, savesel_celLRange.Row + savesel_celLRange.RowCount, savesel_celLRange.Column + 1, savesel_celLRange.Column + savesel_celLRange.ColumnCount, False, True)
        End If

        My.Forms.GridForm.IsUndoing = False
        Return True
    End Function
    ''' <summary>
    ''' Writes the parsed clipboard into the sheet, repeating the block TotalRows by TotalColumns
    ''' times.
    ''' </summary>
    Private Sub Get_ClipRefData(ByVal Suspend_SetActiveCell As Boolean)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        If Suspend_SetActiveCell = True Then
            My.Forms.GridForm.FpSpread1().SuspendLayout()
        End If

        Dim co As Integer
        Dim li As Integer
        Dim LineOffset As Integer
        Dim ci As Integer
        Dim CellOffset As Integer
        Dim ro As Integer

        Try
            If Not pastetransposed Then
                For ro = 1 To TotalRows
                    For li = 1 To ClipRowCount
                        ' LineOffset keeps counting across repeats and starts at 1, so writes
                        ' begin at PasteRange.Row + 1, the 1-based form of the 0-based row; with
                        ' row 4, two clip lines and TotalRows 2, rows 5 to 8 are written.
                        LineOffset += 1

                        ' A status update every 1000 written rows keeps large pastes from flooding
                        ' the status bar.
                        If LineOffset Mod 1000 = 0 Then
                            Call ExportHelpers.ShowStatus(StringTable2.GetText(1236621) & CStr(PasteRange.Row + LineOffset), True, True)
                        End If

                        ' The line is split again on every repeat; clipCell is filled from index
                        ' 1.
                        ClipColumnCount = LineParser.GetColumnCount(clipLine(li), StringTable2.GetText(171779), clipCell)
                        ' Reset per line so every line starts again at PasteRange.Column + 1.
                        CellOffset = 0
                        For co = 1 To TotalColumns
                            For ci = 1 To ClipColumnCount
                                CellOffset += 1
                                Call ExportHelpers.SetCellValueSafe(sel_SheetView, PasteRange.Row + LineOffset, PasteRange.Column + CellOffset, clipCell(ci))
                            Next
                        Next
                    Next
                Next
            Else
                ' In transposed mode each clipboard line becomes one sheet column, and its cells
                ' run down the rows.
                For co = 1 To TotalColumns
                    For li = 1 To ClipColumnCount
                        LineOffset += 1

                        ' li restarts with every outer pass, so this fires every 100 lines within
                        ' one repeat.
                        If li Mod 100 = 0 Then
                            Call ExportHelpers.ShowStatus(StringTable2.GetText(1236646) & CStr(PasteRange.Column + LineOffset), True, True)
                        End If
                        'get columns
                        ClipRowCount = LineParser.GetColumnCount(clipLine(li), StringTable2.GetText(171779), clipCell)
                        ' Here ClipRowCount is reused as the number of cells in the current line,
                        ' which sets how far down the column the writes reach.
                        CellOffset = 0

                        For ro = 1 To TotalRows
                            For ci = 1 To ClipRowCount
                                CellOffset += 1
                                ' Numeric text is stored as a Double in the transposed path, while
                                ' the plain path writes the cell text as it comes.
                                If IsNumeric(clipCell(ci)) Then
                                    Call ExportHelpers.SetCellValueSafe(sel_SheetView, PasteRange.Row + CellOffset, PasteRange.Column + LineOffset, CDbl(clipCell(ci)))
                                Else
                                    Call ExportHelpers.SetCellValueSafe(sel_SheetView, PasteRange.Row + CellOffset, PasteRange.Column + LineOffset, clipCell(ci))
                                End If
                            Next
                        Next
                    Next
                Next

            End If

            Call ExportHelpers.ShowStatus("", False, False)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
        End Try

        If Suspend_SetActiveCell = True Then
            ' Matches the SuspendLayout above, under the same condition.
            My.Forms.GridForm.FpSpread1().ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Works out the paste block from the clipboard text and the selection, growing the sheet as
    ''' needed. It sets Suspend_SetActiveCell after showing a message whenever the paste cannot go
    ''' ahead.
    ''' </summary>
    Private Sub Get_Paste_Ranges(ByRef Suspend_SetActiveCell As Boolean)
        ' SelectionCount minus one above zero means more than one selected block, which this paste
        ' does not handle.
        NumSelected = sel_SheetView.SelectionCount - 1
        If NumSelected > 0 Then
            MessageBox.Show(StringTable2.GetText(1236677), StringTable2.GetText(1236833), MessageBoxButtons.OK)
            Suspend_SetActiveCell = True
            Exit Sub
        End If


        SourceRange = SpreadHelpers.GetSelectionRange(sel_SheetView, 0)

        Call SpreadHelpers.NormalizeCellRange(sel_SheetView, SourceRange, False)
        If My.Computer.Clipboard.ContainsText Then
            ClipText = My.Computer.Clipboard.GetText()

            ClipTextLength = Len(ClipText)

            If ClipTextLength <= 0 Then
                'display a attention message
                MessageBox.Show(StringTable2.GetText(1237360), StringTable2.GetText(1236833), MessageBoxButtons.OK)
                Suspend_SetActiveCell = True
                Exit Sub
            End If

            ' Converts one line-break form into the separator that the line split below uses.
            SubStringText = Replace(ClipText, StringTable2.GetText(175687), StringTable2.GetText(175692))

            'Make sure the text ends with a line separator
            If Right(SubStringText, 1) <> StringTable2.GetText(175692) Then
                SubStringText = SubStringText & StringTable2.GetText(175692)
            End If

            'get rows
            TotalClipRows = MathHelper.Max(LineParser.GetColumnCount(SubStringText, StringTable2.GetText(175692), clipLine) - 1, 1)

            'get 1st column
            TotalClipColumns = LineParser.GetColumnCount(clipLine(1), StringTable2.GetText(171779), clipCell)

            If Not pastetransposed Then
                ClipRowCount = TotalClipRows
                ClipColumnCount = TotalClipColumns
            Else
                ' For a transposed paste the clip's rows and columns swap roles.
                ClipRowCount = TotalClipColumns
                ClipColumnCount = TotalClipRows
            End If
            If sel_SheetView Is My.Forms.GridForm.DataSheet Then
                My.Forms.GridForm.EnsureRowCount(SourceRange.Row + ClipRowCount, 100)
                My.Forms.GridForm.EnsureColumnCount(SourceRange.Column + ClipColumnCount, 10)
            ElseIf sel_SheetView Is My.Forms.GridForm.VarInfoSheet Then
                ' The VarInfoSheet accepts at most 10 rows counting from row 0 of the selection,
                ' so a larger paste is refused.
                If SourceRange.Row + ClipRowCount > 10 Then
                    MessageBox.Show(StringTable2.GetText(1236864), StringTable2.GetText(1236833), MessageBoxButtons.OK)
                    Suspend_SetActiveCell = True
                    Exit Sub
                Else
                    My.Forms.GridForm.EnsureColumnCount(SourceRange.Column + ClipColumnCount, 10)
                End If
            ElseIf sel_SheetView Is My.Forms.GridForm.VarInfoSheetVertical Then
                If SourceRange.Column + ClipColumnCount > 10 Then
                    MessageBox.Show(StringTable2.GetText(1236864), StringTable2.GetText(1236833), MessageBoxButtons.OK)
                    Suspend_SetActiveCell = True
                    Exit Sub
                Else
                    My.Forms.GridForm.EnsureColumnCount(SourceRange.Row + ClipRowCount, 10)
                End If
            End If

            SelectedRows = SourceRange.RowCount
            SelectedColumns = SourceRange.ColumnCount

            If (SelectedRows Mod ClipRowCount = 0) And (SelectedColumns Mod ClipColumnCount = 0) Then   'if the selection is a multiple of the clip data then repeat
                ' Tiling example: a 2 by 3 clip over a 4 by 6 selection gives TotalRows 2 and
                ' TotalColumns 2, a 4 by 6 paste; over a 3 by 6 selection, 3 Mod 2 is not 0, so
                ' one 2 by 3 copy is written.
                TotalRows = CInt(SelectedRows / ClipRowCount)
                TotalColumns = CInt(SelectedColumns / ClipColumnCount)
            Else
                TotalRows = 1
                TotalColumns = 1
            End If

            TotalPasteColumns = ClipColumnCount * TotalColumns
            TotalPasteRows = ClipRowCount * TotalRows

            ' Anchored at the selection's top-left; it can be smaller or larger than the selection
            ' itself.
            PasteRange = New CellRange(SourceRange.Row, SourceRange.Column, TotalPasteRows, TotalPasteColumns)

            If sel_SheetView Is My.Forms.GridForm.DataSheet Then
                ' The column is made 1-based for the check, and any computed column inside the
                ' block refuses the paste.
                If FormulaHelpers.HasComputedColumn(PasteRange.Column + 1, PasteRange.ColumnCount) = True Then
                    MessageBox.Show(StringTable2.GetText(1237030), StringTable2.GetText(1236833), MessageBoxButtons.OK)
                    Suspend_SetActiveCell = True
                    Exit Sub
                End If
            End If
        Else
            'display a attention message
            MessageBox.Show(StringTable2.GetText(1237360), StringTable2.GetText(1236833), MessageBoxButtons.OK)
            Suspend_SetActiveCell = True
            Exit Sub
        End If
    End Sub
End Class

''' <summary>
''' Undo action for writing one value into the DataSheet at a 1-based row and column.
''' </summary>
Friend NotInheritable Class CellValueUndoAction : Inherits UndoAction
    ''' <summary>
    ''' Never assigned in this class, so it stays False and the checks in SaveUndoState always run.
    ''' </summary>
    Private SuspendSetActiveCell As Boolean
    Private cellContents As Object
    Private newCellContents As Object
    Private obsIndex As Integer
    Private ColIndex As Integer

    ''' <summary>Puts value into the cell at 1-based row and column.</summary>
    Friend Sub New(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
        obsIndex = row
        ColIndex = column
        newCellContents = value
    End Sub

    Public Overrides Sub PerformAction(ByVal sender As Object)
        ExportHelpers.SetCellValueSafe(My.Forms.GridForm.DataSheet, obsIndex, ColIndex, newCellContents)
    End Sub
    Protected Overrides Function SaveUndoState() As Boolean
        Try
            If SuspendSetActiveCell = False Then
                ' A computed column cannot be edited; the message is assembled from four table
                ' entries and the edit is refused.
                If FormulaHelpers.HasComputedColumn(ColIndex, 1) Then
                    Dim msgText As String = StringTable2.GetText(1237431)
                    msgText &= StringTable2.GetText(1237548)
                    msgText &= StringTable2.GetText(1237671)
                    msgText &= StringTable2.GetText(1237768)
                    MessageBox.Show(msgText, StringTable2.GetText(299358), MessageBoxButtons.OK)
                    Return False
                End If
                ' The old value is captured before PerformAction overwrites it.
                cellContents = ExportHelpers.GetCellValue(My.Forms.GridForm.DataSheet, obsIndex, ColIndex)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        Try
            ' SetActiveCell uses 0-based indices, hence the minus one; the value write below stays
            ' 1-based.
            My.Forms.GridForm.DataSheet.SetActiveCell(obsIndex - 1, ColIndex - 1)
            My.Forms.GridForm.DataSheet.Models.Selection.ClearSelection()
            ExportHelpers.SetCellValueSafe(My.Forms.GridForm.DataSheet, obsIndex, ColIndex, cellContents)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

''' <summary>
''' Undo action for a batch of cell replacements in the DataSheet, restored from exported text.
''' </summary>
Friend NotInheritable Class SelectionUndoAction2 : Inherits UndoAction
    Private SuspendSetActiveCell As Boolean
    Private selCellRange As CellRange
    Private cellSnapshots() As ImportSettings.CellSnapshot
    Private snapshotCount As Integer
    Private clipText As String

    ''' <summary>The count cells of cells (1 to count), each replaced by its Rep, within range.</summary>
    Friend Sub New(ByVal count As Integer, ByVal cells() As ImportSettings.CellSnapshot, ByVal range As CellRange)
        snapshotCount = count
        cellSnapshots = cells
        selCellRange = range
    End Sub

    ''' <summary>Writes the cells' old values to a file that Undo reads back.</summary>
    Protected Overrides Function SaveUndoState() As Boolean
        ' Exported only once, so a second call keeps the first snapshot rather than capturing
        ' values that were already replaced.
        If clipText = "" Then clipText = SheetExportHelpers.ExportFilterRows(snapshotCount, cellSnapshots)
        Return clipText <> ""
    End Function

    Public Overrides Sub PerformAction(ByVal sender As Object)
        ' The cell array is read from index 1 up to snapshotCount; any entries beyond that count
        ' are ignored.
        For i As Integer = 1 To snapshotCount
            ExportHelpers.SetCellValueSafe(My.Forms.GridForm.DataSheet, cellSnapshots(i).erow, cellSnapshots(i).ecol, cellSnapshots(i).Rep)
        Next
    End Sub

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        Try
            ' The stored range holds sheet indices and is used as it is for the active cell and
            ' the reselection.
            My.Forms.GridForm.DataSheet.SetActiveCell(selCellRange.Row, selCellRange.Column)
            My.Forms.GridForm.DataSheet.Models.Selection.ClearSelection()
            My.Forms.GridForm.DataSheet.AddSelection(selCellRange.Row, selCellRange.Column, selCellRange.RowCount, selCellRange.ColumnCount)
            ' The import runs after the range is reselected.
            Call SheetExportHelpers.ImportSheetFile(clipText)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
