' Handles the events of a grid form that shows a data sheet and a variable-information sheet,
' which is kept both in a horizontal layout (VarInfoSheet) and in a layout with rows and columns
' swapped (VarInfoSheetVertical). A change in either variable-information layout is written into
' the other with the row and column swapped. GrdFrmLoadedFlag is cleared around these writes so
' the change handlers ignore them. The edit-mode handlers attach a mouse hook to the cell editor
' and set _cellSourceKind; they disable undo and redo while a cell is edited and restore them from
' FpSpread1's undo manager when editing ends. Other handlers keep the column viewports of
' FpSpread1 and FpSpread2 aligned and label context-menu items with the active column number.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.ComponentModel
Imports Charting

Namespace BRAVATRO
    Partial Public NotInheritable Class GridForm
        Inherits System.Windows.Forms.Form

        'These two flags are used to communicate with the SSFunc procedures to properly initialize some functions
        Public UpdateFPSVIShortFlag As Boolean
        ''' <summary>
        ''' Set to True each time HandleCellChanged handles a change after loading; nothing in these
        ''' handlers resets it.
        ''' </summary>
        Public FPSVIEditedFlag As Boolean

        ''' <summary>
        ''' In selection mode, the first sheet to report a change records itself in _editState, and
        ''' HandleActiveCellChanged does not rewrite the active cell.
        ''' </summary>
        Friend IsSelectionMode As Boolean
        ''' <summary>
        ''' When True, HandleActiveCellChanged skips ConditionChecker.TryCommitRow for the new
        ''' selection.
        ''' </summary>
        Friend SkipRangeRefresh As Boolean
        ''' <summary>
        ''' Lets a VarInfoSheet change still reach VarInfoSheetVertical while GrdFrmLoadedFlag is
        ''' False, but only for the top-left cell of the changed range.
        ''' </summary>
        Friend PendingSync As Boolean

        ''' <summary>
        ''' Value the active cell held when its editor opened; it is passed to
        ''' SpreadHelpers.SetActiveCellText.
        ''' </summary>
        Private _savedCellValue As Object
        ''' <summary>
        ''' Zero-based position of the last active data cell, recorded only outside selection mode;
        ''' these handlers only write it.
        ''' </summary>
        Private _lastRow As Integer
        Private _columnIndex As Integer

        ''' <summary>
        ''' Restored into Menu_Edit_Undo.Text when a cell editor closes, undoing the editor text set
        ''' at edit start; nothing here assigns it.
        ''' </summary>
        Private _originalUndoText As String
        ''' <summary>
        ''' Written only while it is None, so in one selection session the first sheet to change
        ''' (PreviewSheet, SecondarySheet or MainSheet) is the one recorded.
        ''' </summary>
        Friend _editState As ImportSettings.FocusTarget

        ''' <summary>
        ''' While grid changes are suppressed, only the pending marker is set and nothing else runs.
        ''' The handler also does nothing before the form is loaded or while FormulaTextBox has
        ''' focus.
        ''' </summary>
        Friend Sub HandleActiveCellChanged(ByVal sender As Object, ByVal e As SheetViewEventArgs) Handles DataSheet.ActiveCellChanged
            If ReportSettings.SuppressGridChanged Then
                ReportSettings.GridChangedPending = 1
                Exit Sub
            End If

            If Me.GrdFrmLoadedFlag = True Then
                If FormulaTextBox.Focused = True Then
                    'If being data entered do nothing
                Else
                    If Not IsSelectionMode Then
                        ' The cell is written back with its own value, moving the zero-based event
                        ' position to one-based coordinates. GrdFrmLoadedFlag is cleared around
                        ' the write so MarkDataEntered does not count it as user entry.
                        _lastRow = e.Row
                        _columnIndex = e.Column
                        GrdFrmLoadedFlag = False
                        Call ExportHelpers.SetCellValueSafe(DataSheet, e.Row + 1, e.Column + 1, ExportHelpers.GetCellValue(DataSheet, e.Row + 1, e.Column + 1))
                        GrdFrmLoadedFlag = True
                    ElseIf (_editState = ImportSettings.FocusTarget.None) Then
                        _editState = ImportSettings.FocusTarget.PreviewSheet
                    End If
                    If SkipRangeRefresh = False Then
                        ' The range passed is one-based and inclusive: e.Row 4 with RowCount 3
                        ' gives rows 5 to 7.
                        ConditionChecker.TryCommitRow(e.Row + 1, e.Row + e.RowCount, e.Column + 1, e.Column + e.ColumnCount, False, False)
                    End If
                End If
            End If
        End Sub

        ' A cell of the data or the variable information changed after loading: the data are marked
        ' as entered, so New, Open and Exit ask to save them (SaveMaybe).
        Private Sub MarkDataEntered(ByVal sender As Object, ByVal e As SheetViewEventArgs) Handles DataSheet.CellChanged, VarInfoSheet.CellChanged
            ' Writes made before loading, or while the flag is cleared around internal writes,
            ' leave DataEntryMode unchanged.
            If GrdFrmLoadedFlag Then ReportSettings.DataEntryMode = 1
        End Sub

        ''' <summary>
        ''' In Primary view, a viewport split added to or removed from FpSpread1 is added to or
        ''' removed from FpSpread2 at the same index. Each viewport's width and leftmost column are
        ''' then copied across so both spreads scroll together. Only one viewport is added or
        ''' removed per event.
        ''' </summary>
        Private Sub SyncPrimaryViewports(ByVal sender As Object, ByVal e As ColumnViewportWidthChangedEventArgs) Handles FpSpread1.ColumnViewportWidthChanged
            If ViewMode = ImportSettings.ViewMode2.Primary Then
                If FpSpread1.GetColumnViewportCount > FpSpread2.GetColumnViewportCount Then
                    FpSpread2.AddViewport(-1, e.ViewportIndex)
                ElseIf FpSpread1.GetColumnViewportCount < FpSpread2.GetColumnViewportCount Then
                    FpSpread2.RemoveViewport(-1, e.ViewportIndex)
                End If

                For I As Integer = 0 To FpSpread1.GetColumnViewportCount - 1
                    FpSpread2.SetViewportPreferredWidth(I, FpSpread1.GetViewportPreferredWidth(I))
                    FpSpread2.ShowColumn(I, FpSpread1.GetViewportLeftColumn(I), HorizontalPosition.Left)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Opening the data cell editor hooks its mouse-down event, disables undo/redo and puts the
        ''' formula context menu on the editor.
        ''' </summary>
        Private Sub HandleEditStartPrimary(ByVal sender As Object, ByVal e As System.EventArgs) Handles FpSpread1.EditModeOn
            ' Removed again in HandleEditEndPrimary, so each edit session adds exactly one
            ' handler.
            AddHandler FpSpread1.EditingControl.MouseDown, AddressOf FpSpread1_EditorMouseDown
            'Disable all the menu items
            mnu_EditUndo_Data.Enabled = False
            mnu_EditRedo_Data.Enabled = False
            'Set the Undo menu text to what the context menu contains
            Menu_Edit_Undo.Text = Context_Formula_Undo.Text

            ' Read before SetActiveCellText receives it, so the original cell value is what gets
            ' passed on.
            _savedCellValue = DataSheet.ActiveCell.Value

            'Add the context menu to the CellEditor
            FpSpread1.EditingControl.ContextMenuStrip = Context_EditSSGrd_Formula
            Context_Formula_Undo.Enabled = False

            _cellSourceKind = ImportSettings.EditMode.DataCell

            Dim RefSpread As FpSpread = FpSpread1
            SpreadHelpers.SetActiveCellText(RefSpread, _savedCellValue)
            SetSpread(RefSpread)
        End Sub

        ''' <summary>
        ''' Restores undo/redo from FpSpread1's undo manager. A null list counts as empty, so the
        ''' item is disabled instead of reading Count.
        ''' </summary>
        Private Sub HandleEditEndPrimary(ByVal sender As Object, ByVal e As System.EventArgs) Handles FpSpread1.EditModeOff
            RemoveHandler FpSpread1.EditingControl.MouseDown, AddressOf FpSpread1_EditorMouseDown

            'If I am not checking the count of the stack and assigning the
            'enabled property directly, it was extra status marks in the
            'Edit->Undo as well as Toolbar undo button when data is changed and then
            'some attempt is made the undo it but it still logs the undo entry.
            If FpSpread1.UndoManager.UndoList IsNot Nothing Then
                'the .count below crashed on people. So this it to prevent that.
                'it reasoning for it isn't a complete solution but something until
                'V6 gets out.
                mnu_EditUndo_Data.Enabled = FpSpread1.UndoManager.UndoList.Count > 0
            Else
                mnu_EditUndo_Data.Enabled = False
            End If

            ' The Edit menu and the toolbar follow the undo state just computed for
            ' mnu_EditUndo_Data.
            Menu_Edit_Undo.Enabled = mnu_EditUndo_Data.Enabled

            If FpSpread1.UndoManager.RedoList IsNot Nothing Then
                mnu_EditRedo_Data.Enabled = FpSpread1.UndoManager.RedoList.Count > 0
            Else
                mnu_EditRedo_Data.Enabled = False
            End If
            Toolbar_Undo.Enabled = mnu_EditUndo_Data.Enabled

            Menu_Edit_Undo.Text = _originalUndoText
            ' The editor is closed: the edit commands act on the sheet's cells again.
            _cellSourceKind = ImportSettings.EditMode.SelectWholeCols

            Dim RefSpread As FpSpread = FpSpread1
            ' Once editing ends, 0 is passed in place of the saved cell value.
            SpreadHelpers.SetActiveCellText(RefSpread, 0)
            SetSpread(RefSpread)
        End Sub

        ''' <summary>
        ''' Sets the item texts each time the menu opens, with the one-based active column number:
        ''' ActiveColumnIndex 2 puts "3" between the two strings.
        ''' </summary>
        Private Sub PopulateContextMenu(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Menu_Edit_Data.Opening
            Context_Edit_Undo.Text = Menu_Edit_Undo.Text
            Toolbar_Edit_Undo.Text = Toolbar_Undo.Text
            Context_Edit_VarInfo.Text = StringTable2.GetText(267722) & CStr(DataSheet.ActiveColumnIndex + 1) & StringTable2.GetText(265254)
            Context_Edit_Font.Text = StringTable2.GetText(267722) & CStr(DataSheet.ActiveColumnIndex + 1) & StringTable2.GetText(265282)
            Context_Edit_ColWidth.Text = StringTable2.GetText(267737) & CStr(DataSheet.ActiveColumnIndex + 1)
            Context_Edit_Copy.Visible = True
            Context_Edit_Paste.Visible = True
            ' Disabled by default; it is enabled only when the context uses a variable and the
            ' edit source is a filter entry.
            Context_Edit_CopyWithFilter.Enabled = False

            If Context.UsesVariable Then
                Context_Edit_Copy.Checked = True
                Context_Edit_Paste.Enabled = True
                If _cellSourceKind = ImportSettings.EditMode.FilterEntry Then
                    Context_Edit_CopyWithFilter.Enabled = True
                End If
            Else
                Context_Edit_Copy.Checked = False
                Context_Edit_Paste.Enabled = False
            End If

            ' The Paste check mark follows Context.VariableFormat, whichever branch above was
            ' taken.
            If Context.VariableFormat Then
                Context_Edit_Paste.Checked = True
            Else
                Context_Edit_Paste.Checked = False
            End If
        End Sub

        ''' <summary>
        ''' Each changed cell is visited with one-based Row and Col, and Row - 1 picks the variable
        ''' field to update. Row 1 checks the column type and marks variables edited; row 3 applies
        ''' the column span, row 4 the cell type and row 7 Header2. Rows 9 and 10 reload filter
        ''' conditions. Example: e.Row 2 with e.Column 0 gives Row 3, so the span of column 1 is
        ''' applied. Every visited cell, whatever its row, is then copied into VarInfoSheetVertical
        ''' with row and column swapped.
        ''' </summary>
        Private Sub HandleCellChanged(ByVal sender As Object, ByVal e As SheetViewEventArgs) Handles VarInfoSheet.CellChanged
            If GrdFrmLoadedFlag Then
                Dim Col As Integer
                Dim SavedShortFlag As Boolean = UpdateFPSVIShortFlag
                ' The caller's value is kept and restored at the end, so the flag is False only
                ' while this handler runs.
                UpdateFPSVIShortFlag = False
                If Not FormulaTextBox.Focused Then
                    If IsSelectionMode AndAlso _editState = ImportSettings.FocusTarget.None Then
                        _editState = ImportSettings.FocusTarget.SecondarySheet
                    End If
                    Dim Row As Integer
                    Dim SpanValue As Object
                    Dim HeaderValue As Object
                    For ColOffset As Integer = 1 To e.ColumnCount
                        Col = e.Column + ColOffset
                        For RowOffset As Integer = 1 To e.RowCount
                            Row = e.Row + RowOffset
                            Select Case Row - 1
                                Case 0
                                    If Not ReportSettings.SuppressColumnTypeCheck Then
                                        Dim TargetColumn As Integer = e.Column + ColOffset
                                        Dim TypeChanged As Boolean = False
                                        Dim HasError As Boolean = False
                                        Dim ErrorText As String = ""
                                        ExportHelpers.CheckColumnType(TargetColumn, TypeChanged, HasError, ErrorText, True)
                                    End If
                                    ReportSettings.VariablesEdited = True
                                Case 2
                                    ' The flag is cleared so that applying the span does not
                                    ' re-enter the cell-change handlers as a user edit.
                                    GrdFrmLoadedFlag = False
                                    SpanValue = ExportHelpers.GetFieldValue(ImportSettings.VariableField.ColumnSpan, Col)
                                    ExportHelpers.ApplyCellChange(SpanValue, ImportSettings.VariableField.ColumnSpan, Col)
                                    GrdFrmLoadedFlag = True
                                Case 3
                                    ExportHelpers.ApplyColumnCellType(Col)
                                Case 6
                                    GrdFrmLoadedFlag = False
                                    HeaderValue = ExportHelpers.GetFieldValue(ImportSettings.VariableField.Header2, Col)
                                    ExportHelpers.ApplyCellChange(HeaderValue, ImportSettings.VariableField.Header2, Col)
                                    GrdFrmLoadedFlag = True
                                Case 8, 9
                                    ' The last argument is True only for row 10 (Row - 1 = 9) and
                                    ' False for row 9.
                                    ConditionChecker.LoadFilterConditions(Col, Context.FilterConditions, Row - 1 = 9)
                                    If Context.FilterActive Then
                                        ' FilterChanged is set only when a filter is already
                                        ' active.
                                        Context.FilterChanged = True
                                    End If
                            End Select
                            GrdFrmLoadedFlag = False
                            ' Arguments are swapped: VarInfoSheet row 3, column 5 becomes
                            ' VarInfoSheetVertical row 5, column 3.
                            ExportHelpers.SetCellValueSafe(VarInfoSheetVertical, Col, Row, ExportHelpers.GetCellValue(VarInfoSheet, Row, Col))
                            GrdFrmLoadedFlag = True
                        Next
                    Next
                End If
                UpdateFPSVIShortFlag = SavedShortFlag
                FPSVIEditedFlag = True
            ElseIf PendingSync Then
                ExportHelpers.SetCellValueSafe(VarInfoSheetVertical, e.Column + 1, e.Row + 1, ExportHelpers.GetCellValue(VarInfoSheet, e.Row + 1, e.Column + 1))
            End If
        End Sub

        ''' <summary>
        ''' Copies changes in VarInfoSheetVertical back into VarInfoSheet, swapping row and column.
        ''' This happens only after loading and only when UpdateFPSVIShortFlag or selection mode is
        ''' set. Nothing is copied while FormulaTextBox has focus.
        ''' </summary>
        Private Sub FillRangeValues(ByVal sender As Object, ByVal e As SheetViewEventArgs) Handles VarInfoSheetVertical.CellChanged
            If GrdFrmLoadedFlag Then
                If UpdateFPSVIShortFlag Or IsSelectionMode Then
                    If IsSelectionMode AndAlso _editState = ImportSettings.FocusTarget.None Then
                        _editState = ImportSettings.FocusTarget.MainSheet
                    End If
                    If Not FormulaTextBox.Focused Then
                        ' The event range is zero-based; each cell is moved to one-based
                        ' coordinates before the swapped write.
                        For RowIndex As Integer = e.Row To e.Row + e.RowCount - 1
                            For ColIndex As Integer = e.Column To e.Column + e.ColumnCount - 1
                                ExportHelpers.SetCellValueSafe(VarInfoSheet, ColIndex + 1, RowIndex + 1, ExportHelpers.GetCellValue(VarInfoSheetVertical, RowIndex + 1, ColIndex + 1))
                            Next
                        Next
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same alignment as SyncPrimaryViewports, running from FpSpread2 to FpSpread1.
        ''' </summary>
        Private Sub SyncSecondaryViewports(ByVal sender As Object, ByVal e As ColumnViewportWidthChangedEventArgs) Handles FpSpread2.ColumnViewportWidthChanged
            If ViewMode = ImportSettings.ViewMode2.Primary Then
                If FpSpread2.GetColumnViewportCount > FpSpread1.GetColumnViewportCount Then
                    FpSpread1.AddViewport(-1, e.ViewportIndex)
                ElseIf FpSpread2.GetColumnViewportCount < FpSpread1.GetColumnViewportCount Then
                    FpSpread1.RemoveViewport(-1, e.ViewportIndex)
                End If

                For I As Integer = 0 To FpSpread2.GetColumnViewportCount - 1
                    FpSpread1.SetViewportPreferredWidth(I, FpSpread2.GetViewportPreferredWidth(I))
                    FpSpread1.ShowColumn(I, FpSpread2.GetViewportLeftColumn(I), HorizontalPosition.Left)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same sequence as HandleEditStartPrimary for FpSpread2, except that the formula bar panel
        ''' is hidden, the source is VarInfoCell and SetVarInfoSpread receives the spread.
        ''' </summary>
        Private Sub HandleEditStartSecondary(ByVal sender As Object, ByVal e As EventArgs) Handles FpSpread2.EditModeOn
            AddHandler FpSpread2.EditingControl.MouseDown, AddressOf FpSpread2_EditorMouseDown

            'Disable all the menu items
            mnu_EditUndo_Data.Enabled = False
            mnu_EditRedo_Data.Enabled = False
            'Set the Undo menu text to what the context menu contains
            Menu_Edit_Undo.Text = Context_Formula_Undo.Text
            _savedCellValue = FpSpread2.ActiveSheet.ActiveCell.Value

            DirectCast(FormulaBarPanel, Control).Visible = False

            'Add the context menu to the CellEditor
            FpSpread2.EditingControl.ContextMenuStrip = Context_EditSSGrd_Formula
            Context_Formula_Undo.Enabled = False

            _cellSourceKind = ImportSettings.EditMode.VarInfoCell

            Dim RefSpread As FpSpread = FpSpread2
            SpreadHelpers.SetActiveCellText(RefSpread, _savedCellValue)
            SetVarInfoSpread(RefSpread)
        End Sub

        ' A click in a cell editor makes the editor's text the source of cut, copy and paste.
        Private Sub FpSpread1_EditorMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            ActivePane = ImportSettings.EditTarget.Grid
            _cellSourceKind = ImportSettings.EditMode.TextBox
        End Sub

        ''' <summary>
        ''' Same as the FpSpread1 hook, but the active pane becomes VarInfo.
        ''' </summary>
        Private Sub FpSpread2_EditorMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            ActivePane = ImportSettings.EditTarget.VarInfo
            _cellSourceKind = ImportSettings.EditMode.TextBox
        End Sub

        ''' <summary>
        ''' Restores the menus as HandleEditEndPrimary does, reading the undo and redo lists of
        ''' FpSpread1's undo manager.
        ''' </summary>
        Private Sub HandleEditEndSecondary(ByVal sender As Object, ByVal e As EventArgs) Handles FpSpread2.EditModeOff
            RemoveHandler FpSpread2.EditingControl.MouseDown, AddressOf FpSpread2_EditorMouseDown

            If FpSpread1.UndoManager.UndoList IsNot Nothing Then
                mnu_EditUndo_Data.Enabled = FpSpread1.UndoManager.UndoList.Count > 0
            Else
                mnu_EditUndo_Data.Enabled = False
            End If

            Menu_Edit_Undo.Enabled = mnu_EditUndo_Data.Enabled

            If FpSpread1.UndoManager.RedoList IsNot Nothing Then
                mnu_EditRedo_Data.Enabled = FpSpread1.UndoManager.RedoList.Count > 0
            Else
                mnu_EditRedo_Data.Enabled = False
            End If
            Toolbar_Undo.Enabled = mnu_EditUndo_Data.Enabled

            Menu_Edit_Undo.Text = _originalUndoText
            ' The editor is closed: the edit commands act on the sheet's cells again.
            _cellSourceKind = ImportSettings.EditMode.SelectWholeCols

            ' In Hidden view with active column index 10 on the vertical sheet, the handler
            ' returns before SetActiveCellText and SetVarInfoSpread run.
            If ViewMode = ImportSettings.ViewMode2.Hidden Then
                If VarInfoSheetVertical.ActiveColumnIndex = 10 Then
                    Exit Sub
                End If
            End If
            Dim RefSpread As FpSpread = FpSpread2
            SpreadHelpers.SetActiveCellText(RefSpread, 0)
            SetVarInfoSpread(RefSpread)
        End Sub

        ''' <summary>
        ''' When e.Row is -1 the tip is a column label; otherwise it is the label at index e.Row - 1
        ''' (e.Row 5 gives index 4). In Primary view the row labels come from VarInfoSheet's rows.
        ''' In the other view they come from DataSheet's column labels, and the column labels come
        ''' from VarInfoSheetVertical.
        ''' </summary>
        Private Sub FetchScrollTip(ByVal sender As Object, ByVal e As ScrollTipFetchEventArgs) Handles FpSpread1.ScrollTipFetch
            If ViewMode = ImportSettings.ViewMode2.Primary Then
                If e.Row = -1 Then
                    e.TipText = DataSheet.Columns(e.Column).Label
                Else
                    e.TipText = VarInfoSheet.Rows(e.Row - 1).Label
                End If
            Else
                If e.Row = -1 Then
                    e.TipText = VarInfoSheetVertical.Columns(e.Column).Label
                Else
                    e.TipText = DataSheet.Columns(e.Row - 1).Label
                End If
            End If
        End Sub

        ''' <summary>
        ''' Finds the field index and one-based column number of the active cell for either layout,
        ''' then shows the menu items suited to that field.
        ''' </summary>
        Private Sub PopulateViewInfoMenu(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Menu_Edit_Orig.Opening
            Context_EditVI_Undo.Text = Menu_Edit_Undo.Text
            Toolbar_EditVI_Undo.Text = Toolbar_Undo.Text

            ' All items are reset to their defaults on each opening, because only some cases below
            ' change them.
            ContextEditVI_Reload.Visible = False
            ContextEditVI_Copy.Visible = False
            ContextEditVI_Paste.Visible = False
            ContextEditVI_CellFmla.Visible = True
            ContextEditVI_Font.Visible = True

            Dim RowIndex As Integer
            Dim IsCol As Integer

            If ViewMode = ImportSettings.ViewMode2.Primary Then
                IsCol = VarInfoSheet.ActiveColumnIndex + 1
                RowIndex = VarInfoSheet.ActiveRowIndex
            Else
                ' In the swapped layout a variable is a row and a field is a column:
                ' ActiveRowIndex 2 with ActiveColumnIndex 4 gives IsCol 3 and RowIndex 4, so
                ' Reload becomes visible.
                IsCol = VarInfoSheetVertical.ActiveRowIndex + 1
                RowIndex = VarInfoSheetVertical.ActiveColumnIndex
            End If

            ContextEditVI_ColWidth.Text = StringTable2.GetText(267737) & CStr(IsCol)

            Select Case RowIndex
                Case 0
                    ContextEditVI_CellFmla.Visible = False
                Case 1
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(267766) & CStr(IsCol)
                Case 2
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(267819) & CStr(IsCol)
                Case 3
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(267880) & CStr(IsCol)
                Case 4
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(267949) & CStr(IsCol)
                    ContextEditVI_Reload.Visible = True
                Case 5
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(268016) & CStr(IsCol)
                Case 6
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(268081) & CStr(IsCol)
                Case 7
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(268150) & CStr(IsCol)
                Case 8
                    ' Only this field shows the Copy and Paste items; their checks follow the same
                    ' Context flags used in PopulateContextMenu.
                    ContextEditVI_CellFmla.Text = StringTable2.GetText(268201)
                    ContextEditVI_Copy.Visible = True
                    ContextEditVI_Paste.Visible = True
                    If Context.UsesVariable Then
                        ContextEditVI_Copy.Checked = True
                        ContextEditVI_Paste.Enabled = True
                    Else
                        ContextEditVI_Copy.Checked = False
                        ContextEditVI_Paste.Enabled = False
                    End If
                    If Context.VariableFormat Then
                        ContextEditVI_Paste.Checked = True
                    Else
                        ContextEditVI_Paste.Checked = False
                    End If
                ' For any field index above 8, both the cell-formula item and the font item are
                ' hidden.
                Case Else
                    ' invisible
                    ContextEditVI_CellFmla.Visible = False
                    ContextEditVI_Font.Visible = False
            End Select
        End Sub

    End Class
End Namespace
