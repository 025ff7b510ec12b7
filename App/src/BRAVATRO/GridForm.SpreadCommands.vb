' Dispatches numbered edit commands for the grid form: clipboard work, row and column insertion
' and deletion, clearing, undo and redo, formula recalculation, column font formatting, and
' opening helper dialogs. Each command works on either the data spread or the variable-info
' spread, chosen by ActivePane and by _cellSourceKind. Edits inside a cell go to the edit text box
' or to the cell helpers. Other changes run as undo actions through the spread's UndoManager, so
' they can be undone and redone. Shared form state (IsSelectionMode, _editState,
' _activeCellSynced, SkipRangeRefresh) is set around undo and redo, and the wait cursor is cleared
' when the command ends.
Imports System.Math
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports RENLEVO1
Imports TXTextControl.Windows.Forms
Imports TXTextControl.Windows.Forms.Options
Imports Charting

Namespace BRAVATRO

   Partial Public NotInheritable Class GridForm
      Inherits System.Windows.Forms.Form

      ''' <summary>
      ''' Action selects the command, and any value with no matching Case does nothing beyond the
      ''' cursor reset at the end. Most commands use a Get/Set pair on the form. They read a spread
      ''' or sheet into a local, pass it to a helper, and then store it back through the setter.
      ''' </summary>
      Friend Sub RunSpreadCommand(ByRef Action As Integer)

         'This subroutine translates menu events into subroutine calls

         Dim VarInfo As ImportSettings.VarInfoType
         Dim NumberDependent As Integer
         Dim NumberIndependent As Integer
         Dim EmptyColor As Color
         Dim CellArray As CellRange
         Dim OriginalCellArray As CellRange
         Dim X As SingleRangeUndoAction
         Dim PasteAction As PasteUndoAction
         Dim InsertRowAction As InsertRowsUndoAction
         Dim InsertColAction As InsertColumnsUndoAction
         Dim ChoiceFrmObject As ChoiceFrm
         Dim ChosenInsertColAction As InsertColumnsUndoAction
         Dim ChosenInsertRowAction As InsertRowsUndoAction
         Dim DeleteRowAction As DeleteRowsUndoAction
         Dim DeleteColAction As DeleteColumnsUndoAction
         Dim DeleteChoiceFrm As ChoiceFrm
         Dim ChosenDeleteColAction As DeleteColumnsUndoAction
         Dim ChosenDeleteRowAction As DeleteRowsUndoAction
         Dim ClearAction As SelectionUndoAction
         Dim SpecialPasteAction As PasteUndoAction
         Dim Answer As System.Windows.Forms.DialogResult
         Dim SelectedVariables() As Integer
         Dim TransformNumber As Integer
         Dim ColumnName As String
         Dim ParseChangedVariable As MultiRangeUndoAction
         Dim IsIndependent() As Integer
         Dim IsDependent() As Integer
         Dim i As Integer
         Dim RecalcAction As MultiRangeUndoAction
         Dim Warning As String
         Dim ActiveColSpread As Integer
         Dim NewForeColor As Color
         Dim NewFont As Font
         Dim Selections() As CellRange
         Dim FormatAction As SelectionFormatUndoAction
         Dim NewFontStyle As FontStyle
         Dim AddDataFrmObject As AddRowsColsFrm
         Dim Ytotal As Integer
         Dim ColumnTotal As Integer

         ' Every command runs inside this Try so that a failure in any helper or dialog is
         ' reported to the user instead of leaving the handler.
         Try

            ' The wait cursor stays on until the reset after End Try. Paths that leave with Exit
            ' Sub reset it themselves before showing their message.
            Cursor.Current = Cursors.WaitCursor

            Dim SpreadTemp As FpSpread
            Dim SheetTemp As SheetView
            Dim FormHost As AppContext.GrdSheetHost
            Dim HostedForm As Form

            Select Case Action

               ' Cut. When the text box is the edit source, the cut happens in the text box and
               ' the spreads are not touched.
               Case 0
                  If _cellSourceKind = ImportSettings.EditMode.TextBox Then
                     GetEditTextBox().Cut()
                     Exit Select
                  End If

                  ' One SingleRangeUndoAction is built up front and used in whichever pane is
                  ' active. Running it through the UndoManager records it, so Undo can reverse the
                  ' cut.
                  X = New SingleRangeUndoAction
                  If ActivePane = ImportSettings.EditTarget.Grid Then
                     ' While a data cell is being edited, the cut goes through CutCells instead of
                     ' an undo action. The spread is then written back through SetSpread.
                     If _cellSourceKind = ImportSettings.EditMode.DataCell Then
                        SpreadTemp = GetSpread()
                        CutCells(SpreadTemp)
                        SetSpread(SpreadTemp)
                     Else
                        GetSpread().UndoManager.PerformUndoAction(X)
                     End If

                  ElseIf ActivePane = ImportSettings.EditTarget.VarInfo Then
                     ' This mirrors the grid branch for the variable-info spread, where
                     ' VarInfoCell marks an in-cell edit.
                     If _cellSourceKind = ImportSettings.EditMode.VarInfoCell Then
                        SpreadTemp = GetVarInfoSpread()
                        CutCells(SpreadTemp)
                        SetVarInfoSpread(SpreadTemp)
                     Else
                        GetVarInfoSpread().UndoManager.PerformUndoAction(X)
                     End If

                  End If


               ' Copy. It follows the same routing as cut. The range copy puts the selection on
               ' the clipboard directly and adds nothing to the undo history.
               Case 1
                  If _cellSourceKind = ImportSettings.EditMode.TextBox Then
                     GetEditTextBox().Copy()
                     Exit Select
                  End If

                  If ActivePane = ImportSettings.EditTarget.Grid Then
                     If _cellSourceKind = ImportSettings.EditMode.DataCell Then
                        SpreadTemp = GetSpread()
                        CopyCells(SpreadTemp)
                        SetSpread(SpreadTemp)
                     Else
                        ' Only a single selection block can be copied. With more than one, the
                        ' user is told and the handler returns at once. The cursor is reset first
                        ' because Exit Sub skips the reset after the Try block.
                        If GetDataSheet().SelectionCount > 1 Then
                           Cursor.Current = Cursors.Default
                           MessageBox.Show(StringTable2.GetText(265490), StringTable2.GetText(265644), MessageBoxButtons.OK)
                           Exit Sub
                        End If

                        ' The first selection is kept in OriginalCellArray. NormalizeRange then
                        ' adjusts CellArray for copying.
                        CellArray = SpreadHelpers.FirstCellOf(GetDataSheet(), 0)
                        OriginalCellArray = CellArray
                        SheetTemp = GetDataSheet()
                        ExportHelpers.NormalizeRange(SheetTemp, CellArray)
                        SetDataSheet(SheetTemp)
                        ' The normalized range is briefly made the selection so the clipboard copy
                        ' sees it. Afterwards the user's original selection is restored.
                        GetDataSheet().Models.Selection.SetSelection(CellArray.Row, CellArray.Column, CellArray.RowCount, CellArray.ColumnCount)
                        SheetTemp = GetDataSheet()
                        ExportHelpers.CopyRangeToClipboard(SheetTemp, CellArray)
                        SetDataSheet(SheetTemp)
                        GetDataSheet().Models.Selection.SetSelection(OriginalCellArray.Row, OriginalCellArray.Column, OriginalCellArray.RowCount, OriginalCellArray.ColumnCount)
                     End If

                  ElseIf ActivePane = ImportSettings.EditTarget.VarInfo Then
                     If _cellSourceKind = ImportSettings.EditMode.VarInfoCell Then
                        CellArray = SpreadHelpers.FirstCellOf(GetVarInfoSpread().ActiveSheet, 0)
                        SpreadTemp = GetVarInfoSpread()
                        CopyCells(SpreadTemp)
                        SetVarInfoSpread(SpreadTemp)
                     Else
                        If GetVarInfoSpread().ActiveSheet.SelectionCount > 1 Then
                           Cursor.Current = Cursors.Default
                           MessageBox.Show(StringTable2.GetText(265490), StringTable2.GetText(265644), MessageBoxButtons.OK)
                           Exit Sub
                        End If

                        ' This does the same normalize, select, copy and restore sequence as the
                        ' grid branch, working directly on the variable-info spread's active
                        ' sheet.
                        CellArray = SpreadHelpers.FirstCellOf(GetVarInfoSpread().ActiveSheet, 0)
                        OriginalCellArray = CellArray
                        ExportHelpers.NormalizeRange(GetVarInfoSpread().ActiveSheet, CellArray)
                        GetVarInfoSpread().ActiveSheet.Models.Selection.SetSelection(CellArray.Row, CellArray.Column, CellArray.RowCount, CellArray.ColumnCount)
                        ExportHelpers.CopyRangeToClipboard(GetVarInfoSpread().ActiveSheet, CellArray)
                        GetVarInfoSpread().ActiveSheet.Models.Selection.SetSelection(OriginalCellArray.Row, OriginalCellArray.Column, OriginalCellArray.RowCount, OriginalCellArray.ColumnCount)
                     End If

                  End If


               ' Paste. PasteUndoAction(False) is the plain paste. Case 7 builds the same action
               ' with True.
               Case 2
                  If _cellSourceKind = ImportSettings.EditMode.TextBox Then
                     GetEditTextBox().Paste()
                     Exit Select
                  End If

                  PasteAction = New PasteUndoAction(False)

                  ' Routing matches cut and copy: PasteCells during an in-cell edit, otherwise the
                  ' undo action in the active pane.
                  If ActivePane = ImportSettings.EditTarget.Grid Then
                     If _cellSourceKind = ImportSettings.EditMode.DataCell Then
                        SpreadTemp = GetSpread()
                        PasteCells(SpreadTemp)
                        SetSpread(SpreadTemp)
                     Else
                        GetSpread().UndoManager.PerformUndoAction(PasteAction)
                     End If

                  ElseIf ActivePane = ImportSettings.EditTarget.VarInfo Then
                     If _cellSourceKind = ImportSettings.EditMode.VarInfoCell Then
                        SpreadTemp = GetVarInfoSpread()
                        PasteCells(SpreadTemp)
                        SetVarInfoSpread(SpreadTemp)
                     Else
                        GetVarInfoSpread().UndoManager.PerformUndoAction(PasteAction)
                     End If

                  End If

               ' Insert. The command works only on the data sheet and accepts a single selection
               ' block.
               Case 3

                  If GetDataSheet().SelectionCount > 1 Then
                     Cursor.Current = Cursors.Default
                     MessageBox.Show(StringTable2.GetText(265673), StringTable2.GetText(265811), MessageBoxButtons.OK)

                     Exit Sub
                  End If

                  ' In the CellRange, -1 in Row or Column marks whole columns or whole rows. This
                  ' decides the branch below without asking the user.
                  CellArray = SpreadHelpers.FirstCellOf(GetDataSheet(), 0)

                  ' Row insertion builds InsertRowsUndoAction with no range arguments. Column
                  ' insertion passes the first column and the count.
                  If (CellArray.Column = -1 And Not CellArray.Row = -1) Then
                     'rows are selected, insert rows
                     InsertRowAction = New InsertRowsUndoAction
                     GetSpread().UndoManager.PerformUndoAction(InsertRowAction)
                     Exit Select
                  End If
                  If (CellArray.Row = -1 And Not CellArray.Column = -1) Then
                     'columns are selected, insert columns
                     InsertColAction = New InsertColumnsUndoAction(CellArray.Column, CellArray.ColumnCount)
                     GetSpread().UndoManager.PerformUndoAction(InsertColAction)
                     Exit Select
                  End If
                  If (CellArray.Row = -1 And CellArray.Column = -1) Then
                     Exit Select 'nothing is selected, so do nothing
                  End If

                  ' A plain cell block could mean either rows or columns, so a ChoiceFrm asks. The
                  ' first radio button means columns and any other choice means rows.
                  ChoiceFrmObject = New ChoiceFrm(StringTable2.GetText(265824), StringTable2.GetText(265845), _
                                         StringTable2.GetText(265860), StringTable2.GetText(265811))

                  If ChoiceFrmObject.ShowDialog() = Windows.Forms.DialogResult.OK Then
                     Cursor.Current = Cursors.WaitCursor
                     If CType(ChoiceFrmObject.GetRadButton1(), RadioButton).Checked Then
                        ChosenInsertColAction = New InsertColumnsUndoAction(CellArray.Column, CellArray.ColumnCount)
                        GetSpread().UndoManager.PerformUndoAction(ChosenInsertColAction)
                     Else
                        ChosenInsertRowAction = New InsertRowsUndoAction
                        GetSpread().UndoManager.PerformUndoAction(ChosenInsertRowAction)
                     End If
                  End If

                  ' The dialog is disposed on both OK and cancel. When the user cancels, nothing
                  ' is inserted.
                  ChoiceFrmObject.Dispose()

               ' Delete. It has the same structure as insert: a single selection block, a direct
               ' action for whole rows or whole columns, and a ChoiceFrm for a cell block.
               Case 4

                  If GetDataSheet().SelectionCount > 1 Then
                     Cursor.Current = Cursors.Default
                     MessageBox.Show(StringTable2.GetText(265915), StringTable2.GetText(266053), MessageBoxButtons.OK)

                     Exit Sub
                  End If

                  CellArray = SpreadHelpers.FirstCellOf(GetDataSheet(), 0)

                  If (CellArray.Column = -1 And Not CellArray.Row = -1) Then
                     'row(s) are selected, delete them
                     DeleteRowAction = New DeleteRowsUndoAction
                     GetSpread().UndoManager.PerformUndoAction(DeleteRowAction)
                     Exit Select
                  End If
                  If (CellArray.Row = -1 And Not CellArray.Column = -1) Then
                     'column(s) are selected, delete them
                     DeleteColAction = New DeleteColumnsUndoAction(CellArray.Column, CellArray.ColumnCount)
                     GetSpread().UndoManager.PerformUndoAction(DeleteColAction)
                     Exit Select
                  End If
                  ' Both Row and Column at -1 mean there is no usable selection, so the command
                  ' ends without a dialog.
                  If (CellArray.Row = -1 And CellArray.Column = -1) Then
                     Exit Select 'nothing is selected, so do nothing
                  End If

                  ' The choice dialog shares its first two texts with insert and has its own
                  ' prompt and title.
                  DeleteChoiceFrm = New ChoiceFrm(StringTable2.GetText(265824), StringTable2.GetText(265845), _
                                         StringTable2.GetText(266066), StringTable2.GetText(266053))

                  If DeleteChoiceFrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                     Cursor.Current = Cursors.WaitCursor
                     If CType(DeleteChoiceFrm.GetRadButton1(), RadioButton).Checked Then
                        ChosenDeleteColAction = New DeleteColumnsUndoAction(CellArray.Column, CellArray.ColumnCount)
                        GetSpread().UndoManager.PerformUndoAction(ChosenDeleteColAction)
                     Else
                        ChosenDeleteRowAction = New DeleteRowsUndoAction
                        GetSpread().UndoManager.PerformUndoAction(ChosenDeleteRowAction)
                     End If
                  End If

                  DeleteChoiceFrm.Dispose()

               ' Clear. The action runs in the spread that contains keyboard focus, with the data
               ' spread checked first. If neither has focus, nothing is cleared.
               Case 5

                  ClearAction = New SelectionUndoAction

                  If CType(GetSpread(), Control).ContainsFocus Then
                     GetSpread().UndoManager.PerformUndoAction(ClearAction)
                  ElseIf CType(GetVarInfoSpread(), Control).ContainsFocus Then
                     GetVarInfoSpread().UndoManager.PerformUndoAction(ClearAction)
                  End If

               ' Opens the variable-info edit form without blocking, with EditKind 0. Case 8 does
               ' the same with EditKind 1.
               Case 6

                  Preferences.EditKind = 0
                  ' OriginalText is only replaced when the active cell has a value. For an empty
                  ' cell it keeps whatever it held before.
                  If GetDataSheet().ActiveCell.Value IsNot Nothing Then
                     Preferences.OriginalText = CStr(GetDataSheet().ActiveCell.Value)
                  End If
                  AppContext.ChartFormFactory.GetVarInfoEditForm().Show()

               Case 7

                  ' Special paste uses PasteUndoAction(True) and, like clear, runs in whichever
                  ' spread holds focus.
                  SpecialPasteAction = New PasteUndoAction(True)

                  If CType(GetSpread(), Control).ContainsFocus Then
                     GetSpread().UndoManager.PerformUndoAction(SpecialPasteAction)
                  ElseIf CType(GetVarInfoSpread(), Control).ContainsFocus Then
                     GetVarInfoSpread().UndoManager.PerformUndoAction(SpecialPasteAction)
                  End If

               Case 8

                  Preferences.EditKind = 1
                  If GetDataSheet().ActiveCell.Value IsNot Nothing Then
                     Preferences.OriginalText = CStr(GetDataSheet().ActiveCell.Value)
                  End If
                  AppContext.ChartFormFactory.GetVarInfoEditForm().Show()

               ' Undo. IsSelectionMode is True for the whole step and is cleared afterwards,
               ' including on the text box path.
               Case 9

                  IsSelectionMode = True
                  ' While the edit text box has focus, only its own text edit is undone.
                  If GetEditTextBox().Focused Then
                     GetEditTextBox().Undo()
                  Else
                     ' The active cell is marked as out of sync and the edit target is set to the
                     ' active cell. FocusActiveCell below then puts focus back on the cell once
                     ' the undo has run.
                     _activeCellSynced = False
                     _editState = ImportSettings.FocusTarget.ActiveCell
                     If ActivePane = ImportSettings.EditTarget.Grid Then
                        ' During an in-cell edit, UndoCells handles the undo. Otherwise the
                        ' spread's undo history steps back once.
                        If _cellSourceKind = ImportSettings.EditMode.DataCell Then
                           SpreadTemp = GetSpread()
                           UndoCells(SpreadTemp)
                           SetSpread(SpreadTemp)
                        Else
                           GetSpread().UndoManager.Undo()
                        End If
                     ElseIf ActivePane = ImportSettings.EditTarget.VarInfo Then
                        If _cellSourceKind = ImportSettings.EditMode.VarInfoCell Then
                           SpreadTemp = GetVarInfoSpread()
                           UndoCells(SpreadTemp)
                           SetVarInfoSpread(SpreadTemp)
                        Else
                           GetSpread().UndoManager.Undo()
                        End If
                     End If
                     FocusActiveCell(_editState)
                  End If
                  IsSelectionMode = False

               ' Copies only the visible cells of the single selected block, using the same
               ' normalize, select and restore steps as copy. It works only when the grid pane is
               ' active.
               Case 10

                  If ActivePane = ImportSettings.EditTarget.Grid Then
                     If GetDataSheet().SelectionCount > 1 Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(StringTable2.GetText(265490), StringTable2.GetText(265644), MessageBoxButtons.OK)
                        Exit Sub
                     End If

                     CellArray = SpreadHelpers.FirstCellOf(GetDataSheet(), 0)
                     OriginalCellArray = CellArray
                     SheetTemp = GetDataSheet()
                     ExportHelpers.NormalizeRange(SheetTemp, CellArray)
                     SetDataSheet(SheetTemp)
                     GetDataSheet().Models.Selection.SetSelection(CellArray.Row, CellArray.Column, CellArray.RowCount, CellArray.ColumnCount)
                     SheetTemp = GetDataSheet()
                     ExportHelpers.CopyVisibleRangeToClipboard(SheetTemp, CellArray)
                     SetDataSheet(SheetTemp)
                     GetDataSheet().Models.Selection.SetSelection(OriginalCellArray.Row, OriginalCellArray.Column, OriginalCellArray.RowCount, OriginalCellArray.ColumnCount)
                  End If

               ' Clears the undo history through ResetUndo.
               Case 12

                  ResetUndo()

               ' Checks one variable's definition. SelectedVariables is sized (1) so that the
               ' 1-based slot 1 can be used. The preselected variable is the active column plus
               ' one.
               Case 14

                  ReDim SelectedVariables(1)

                  If ActivePane = ImportSettings.EditTarget.Grid Then
                     SelectedVariables(1) = GetDataSheet().ActiveColumnIndex + 1
                  ElseIf ViewMode = ImportSettings.ViewMode2.Primary Then
                     SelectedVariables(1) = VarInfoSheet.ActiveColumnIndex + 1
                  Else
                     SelectedVariables(1) = VarInfoSheetVertical.ActiveRowIndex + 1
                  End If

                  ' The prompt gets SelectedVariables(1) as its starting choice, and the code
                  ' below works from that slot. Nothing else happens unless the dialog returns OK.
                  Answer = VarSelFrm.PromptForVariable( _
                              SelectedVariables(1), _
                              ImportSettings.VariableField.Header2, _
                              True, _
                              StringTable2.GetText(266121), _
                              Me)

                  If Answer = Windows.Forms.DialogResult.OK Then
                     ' FindRowIndex locates the variable in TransformTable. A result above zero
                     ' means it has an entry, and the entry's Format picks the branch.
                     TransformNumber = FormulaHelpers.FindRowIndex(SelectedVariables(1))
                     ColumnName = ""
                     If TransformNumber > 0 Then
                        Select Case TransformTable.Items(TransformNumber).Format
                           Case ImportSettings.ValueFormat.Formula
                              ' For a formula variable with a non-empty Transform, a
                              ' MultiRangeUndoAction recomputes just that one variable (count 1,
                              ' flag False). ColumnName stays empty, so no message follows.
                              ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Header2, SelectedVariables(1), VarInfo)
                              If Len(VarInfo.Transform) > 0 Then
                                 ParseChangedVariable = New MultiRangeUndoAction(SelectedVariables, 1, False)
                                 GetSpread().UndoManager.PerformUndoAction(ParseChangedVariable)
                              End If
                           Case ImportSettings.ValueFormat.Text
                              ' Text, date-time and numeric variables each get an error message.
                              ' It is assembled from string-table pieces around the variable
                              ' label, which FixedLength cuts to 20 characters.
                              ColumnName = StringTable2.GetText(266178) + FormatHelpers.AdjustVarNames(AppHelpers.FixedLength(ReportSettings.VariableLabels(SelectedVariables(1)), 20), False)
                              ColumnName = ColumnName + StringTable2.GetText(266223)
                              ColumnName = ColumnName + StringTable2.GetText(266409)
                              ColumnName = ColumnName + StringTable2.GetText(266512)
                           Case ImportSettings.ValueFormat.DateTime
                              ColumnName = StringTable2.GetText(266178) + FormatHelpers.AdjustVarNames(AppHelpers.FixedLength(ReportSettings.VariableLabels(SelectedVariables(1)), 20), False)
                              ColumnName = ColumnName + StringTable2.GetText(266619)
                              ColumnName = ColumnName + StringTable2.GetText(266738)
                           Case ImportSettings.ValueFormat.Numeric
                              ColumnName = StringTable2.GetText(266178) + FormatHelpers.AdjustVarNames(AppHelpers.FixedLength(ReportSettings.VariableLabels(SelectedVariables(1)), 20), False)
                              ColumnName = ColumnName + StringTable2.GetText(266807)
                              ColumnName = ColumnName + StringTable2.GetText(266409)
                              ColumnName = ColumnName + StringTable2.GetText(266512)
                           Case Else
                        End Select
                     Else
                        ' A variable with no TransformTable entry gets its own message, built the
                        ' same way.
                        ColumnName = StringTable2.GetText(266969) + FormatHelpers.AdjustVarNames(AppHelpers.FixedLength(ReportSettings.VariableLabels(SelectedVariables(1)), 20), False)
                        ColumnName = ColumnName + StringTable2.GetText(267030)
                     End If

                     ' An empty ColumnName means there is nothing to report. This covers the
                     ' formula case and any other format.
                     If Not ColumnName = "" Then
                        MessageBox.Show(ColumnName, StringTable2.GetText(263920), MessageBoxButtons.OK, MessageBoxIcon.Error)
                     End If

                  End If


               ' Recalculates all formula variables. TransformTable items are split by Format into
               ' dependent (formula) and independent lists of their VarCount values.
               Case 15

                  ' Both arrays are sized to the table count and filled from index 1.
                  ' NumberDependent and NumberIndependent start at 0 as fresh locals. With 3
                  ' formula and 2 other items, each array first holds 4 slots, and IsDependent is
                  ' then trimmed to 3.
                  ReDim IsDependent(TransformTable.Count)
                  ReDim IsIndependent(TransformTable.Count)

                  For i = 1 To TransformTable.Count
                     If TransformTable.Items(i).Format = ImportSettings.ValueFormat.Formula Then
                        NumberDependent = NumberDependent + 1
                        IsDependent(NumberDependent) = TransformTable.Items(i).VarCount
                     Else
                        NumberIndependent = NumberIndependent + 1
                        IsIndependent(NumberIndependent) = TransformTable.Items(i).VarCount
                     End If
                  Next i

                  ReDim Preserve IsDependent(NumberDependent)

                  If NumberDependent > 0 Then
                     ' The recalculation runs only if the action ends up with at least one range.
                     ' The toolbar is disabled before it starts.
                     RecalcAction = New MultiRangeUndoAction(IsDependent, NumberDependent, True)
                     If RecalcAction._rangeCount > 0 Then
                        FormulaHelpers.SetToolbarState(False)
                        GetSpread().UndoManager.PerformUndoAction(RecalcAction)
                     End If
                  Else
                     If NumberIndependent > 0 Then
                        ' With no formula variables but other variables present, the list is
                        ' sorted and its first entry is converted to a 0-based column by
                        ' subtracting one. An entry of 5 gives column 4.
                        ReDim Preserve IsIndependent(NumberIndependent)
                        RankUtilities.SortArray(NumberIndependent, IsIndependent)
                        ActiveColSpread = IsIndependent(1) - 1
                        Warning = StringTable2.GetText(267063)
                        Warning = Warning + StringTable2.GetText(267178)
                        Warning = Warning + StringTable2.GetText(267277)
                        Warning = Warning + StringTable2.GetText(267372)
                     Else
                        ' With no variables at all, column 0 is used and a different warning is
                        ' shown.
                        ActiveColSpread = 0
                        Warning = StringTable2.GetText(267510)
                     End If

                     MessageBox.Show(Warning, StringTable2.GetText(263920), MessageBoxButtons.OK, MessageBoxIcon.Error)
                     ' The variable-info pane is shown if it is hidden and then focused, so the
                     ' user lands on the variable named in the warning.
                     If Not VarInfoShowingFlag Then
                        ShowVarInfo()
                     End If
                     CType(GetVarInfoSpread(), Control).Focus()
                     ' Both layouts get the same cell with row and column swapped, so the primary
                     ' and vertical sheets stay in step.
                     VarInfoSheet.SetActiveCell(6, ActiveColSpread)
                     VarInfoSheetVertical.SetActiveCell(ActiveColSpread, 6)
                  End If

               Case 17

                  AppContext.ChartFormFactory.GetFillDataForm().FillData()

               ' Column font dialog. It is filled from the column of the first selection block.
               Case 19

                  Selections = GetDataSheet().GetSelections()
                  AppContext.ChartFormFactory.GetFontForm().Title = StringTable2.GetText(267611)
                  AppContext.ChartFormFactory.GetFontForm().Mode = 0
                  ' EmptyColor is never assigned, so it holds the default empty Color. A column
                  ' without its own fore color falls back to the sheet's default style color. The
                  ' color is passed as an ARGB integer.
                  If Not (GetDataSheet().Columns(Selections(0).Column).ForeColor = EmptyColor) Then
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Color = GetDataSheet().Columns(Selections(0).Column).ForeColor.ToArgb()
                  Else
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Color = GetDataSheet().DefaultStyle.ForeColor.ToArgb()
                  End If

                  ' A column without its own Font falls back to the spread's font.
                  If GetDataSheet().Columns(Selections(0).Column).Font IsNot Nothing Then
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.FontName = GetDataSheet().Columns(Selections(0).Column).Font.FontFamily.Name
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Size = CInt(GetDataSheet().Columns(Selections(0).Column).Font.Size)
                     ' CInt of a Boolean gives -1 for True and 0 for False, and Abs turns these
                     ' into the 1 and 0 flags the dialog expects.
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Bold = Abs(CInt(GetDataSheet().Columns(Selections(0).Column).Font.Bold))
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Underline = Abs(CInt(GetDataSheet().Columns(Selections(0).Column).Font.Underline))
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Italics = Abs(CInt(GetDataSheet().Columns(Selections(0).Column).Font.Italic))
                  Else
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.FontName = GetSpread().Font.FontFamily.Name
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Size = CInt(GetSpread().Font.Size)
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Bold = Abs(CInt(GetSpread().Font.Bold))
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Underline = Abs(CInt(GetSpread().Font.Underline))
                     AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Italics = Abs(CInt(GetSpread().Font.Italic))
                  End If

                  AppContext.ChartFormFactory.GetFontForm().ShowDialog()
                  ' The new style is applied only when the dialog was not cancelled. Layout is
                  ' suspended while the font and color are built and applied.
                  If Not AppContext.ChartFormFactory.GetFontForm().Cancelled Then
                     Cursor.Current = Cursors.WaitCursor
                     GetSpread().SuspendLayout()
                     ' The three 0/1 flags are turned back into a FontStyle. The color is rebuilt
                     ' from the ARGB integer the dialog holds.
                     NewFontStyle = ChartHelpers.ToFontStyle(AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Bold, AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Italics, AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Underline)
                     NewFont = New Font(AppContext.ChartFormFactory.GetFontForm().TextLine.Font.FontName, AppContext.ChartFormFactory.GetFontForm().TextLine.Font.Size, NewFontStyle)
                     NewForeColor = Color.FromArgb(AppContext.ChartFormFactory.GetFontForm().TextLine.Color)
                     FormatAction = New SelectionFormatUndoAction(NewFont, NewForeColor)
                     ' The formatting runs as an undo action, and only when the data spread
                     ' contains focus. Otherwise the chosen font is built but not applied.
                     If CType(GetSpread(), Control).ContainsFocus Then
                        GetSpread().UndoManager.PerformUndoAction(FormatAction)
                     End If
                     GetSpread().ResumeLayout()
                  End If
                  ' The font form is disposed whether or not the user cancelled.
                  AppContext.ChartFormFactory.GetFontForm().Dispose()

               ' Cases 20 to 22 take a form from the factory and show it. The form is then stored
               ' back through the matching setter, cast to its concrete form type.
               Case 20
                  FormHost = AppContext.ChartFormFactory
                  HostedForm = FormHost.GetSpreadStackForm()
                  AppHelpers.ShowForm(HostedForm)
                  FormHost.SetSpreadStackForm(CType(HostedForm, SpreadStackDataFrm))

               Case 21
                  FormHost = AppContext.ChartFormFactory
                  HostedForm = FormHost.GetSpreadUnStackForm()
                  AppHelpers.ShowForm(HostedForm)
                  FormHost.SetSpreadUnStackForm(CType(HostedForm, SpreadUnStackDataFrm))

               Case 22
                  FormHost = AppContext.ChartFormFactory
                  HostedForm = FormHost.GetCreateContrastForm()
                  AppHelpers.ShowForm(HostedForm)
                  FormHost.SetCreateContrastForm(CType(HostedForm, SpreadCreateContrastFrm))

               ' DoEvents lets pending window messages run before the options form is centered
               ' over this form. The form is then shown modally and disposed once it closes.
               Case 30
                  Application.DoEvents()
                  FormHost = AppContext.ChartFormFactory
                  HostedForm = FormHost.GetOptionsForm()
                  AppHelpers.PositionForm(AppHelpers.FormPosition.CenterParent, Me, HostedForm)
                  FormHost.SetOptionsForm(CType(HostedForm, OptionsFrm))
                  AppContext.ChartFormFactory.GetOptionsForm().ShowDialog()
                  AppContext.ChartFormFactory.GetOptionsForm().Dispose()

               ' Action 32 has a Case of its own but does nothing.
               Case 32

               ' Redo. It uses the same selection-mode and focus handling as undo, but always
               ' steps the data spread's undo history forward.
               Case 33
                  IsSelectionMode = True
                  _editState = ImportSettings.FocusTarget.ActiveCell
                  _activeCellSynced = False
                  GetSpread().UndoManager.Redo()
                  FocusActiveCell(_editState)
                  IsSelectionMode = False

               ' Adds rows and columns at the end of the data sheet. ColumnTotal holds the count
               ' from the rows combo and Ytotal the count from the columns combo.
               Case 34
                  AddDataFrmObject = New AddRowsColsFrm

                  If AddDataFrmObject.ShowDialog() = Windows.Forms.DialogResult.OK Then
                     Cursor.Current = Cursors.WaitCursor

                     ' CInt rounds half to even, so an entry of 2.5 adds 2 and 3.5 adds 4.
                     ColumnTotal = CInt(MathHelper.ReadDouble(CType(AddDataFrmObject.GetRowsCombo(), ComboBox).Text))
                     Ytotal = CInt(MathHelper.ReadDouble(CType(AddDataFrmObject.GetColumnsCombo(), ComboBox).Text))

                     ' The start position is the current count plus one, which appends after the
                     ' last row or column. A count of zero or below adds nothing.
                     If ColumnTotal > 0 Then AddSpreadRows(GetDataSheet().RowCount + 1, ColumnTotal)
                     If Ytotal > 0 Then AddSpreadColumns(GetDataSheet().ColumnCount + 1, Ytotal)

                  End If

                  AddDataFrmObject.Dispose()

            End Select

         Catch Ex As System.Exception
            ' Inside Catch, the Err object carries the exception. Numbers below 32000 are shown
            ' with their number and description, and higher numbers are passed to
            ' ReportProgramError.
            If Err.Number < 32000 Then
               MessageBox.Show(ReportSettings.Messages(565) + CStr(Err.Number) + StringTable2.GetText(175687) + Err.Description, StringTable2.GetText(267634), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
               LineParser.ReportProgramError()
            End If
         End Try

         ' This reset runs after normal completion and after a caught error. It does not run on
         ' the paths that leave through Exit Sub.
         Cursor.Current = Cursors.Default
         SkipRangeRefresh = False

      End Sub

   End Class

End Namespace
