' Handles column and row insertion and deletion for the main data grid and its variable-info
' views, automatic column and row sizing, and committing edits typed into the formula text box.
' Adding or removing columns changes the spread sheets first, then resizes the parallel per-column
' arrays in ReportSettings, whose SortColumnIndex acts as the column count. After that it updates
' names, conditions and formula indices. The variable-info sheet is kept horizontal, with one
' column per data column, and the vertical sheet transposed, with one row per data column. Every
' column change is therefore mirrored as rows in the vertical sheet, and ConfigureSpanCells is
' re-run so the spanned cells match the new size.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports Charting


Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Text of the formula box when editing began; ApplyTextEdit compares against it to skip
    ''' unchanged edits and passes it to the undo action as the prior value.
    ''' </summary>
    Private _previousEditText As Object
    ''' <summary>
    ''' True only while ApplyTextEdit commits an edit, so other handlers can tell a formula-box
    ''' commit from a direct cell edit.
    ''' </summary>
    Private _isApplyingEdit As Boolean


    ''' <summary>
    ''' A ResizeType of 0 resets sizes, 1 fits each column to its longest content, and any other
    ''' value passes UseShortest=True to the auto-fit helper.
    ''' </summary>
    Sub ResizeRowsColsAuto(ByRef ResizeType As Integer, Optional ByVal AllowMacroRecord As Boolean = False)

        'Allows resizing of all spreadsheet columns.
        'ResizeType: 0 = reset widths and heights, 1 or other = fit widths to contents
        'AllowMacroRecord: If True, then the macro is recorded automatically. Set to False when using this subroutine
        '  from with another subroutine.

        Application.DoEvents()
        FpSpread1.SuspendLayout()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        Select Case ResizeType
            Case 0
                If AllowMacroRecord Then MacroRecorder.RecordCommand(5017)
                DataSheet.Columns(0, DataSheet.ColumnCount - 1).ResetWidth()
                DataSheet.Rows(0, DataSheet.RowCount - 1).ResetHeight()
                VarInfoSheet.Columns(0, VarInfoSheet.ColumnCount - 1).ResetWidth()
            Case Else
                Dim UseShortest As Boolean
                If ResizeType = 1 Then
                    If AllowMacroRecord Then MacroRecorder.RecordCommand(5018)
                    UseShortest = False
                Else
                    If AllowMacroRecord Then MacroRecorder.RecordCommand(5019)
                    UseShortest = True
                End If

                DataSheet.Columns(0, DataSheet.ColumnCount - 1).ResetWidth()
                VarInfoSheet.Columns(0, VarInfoSheet.ColumnCount - 1).ResetWidth()
                ' Only the first SortColumnIndex columns are fitted; AutoFitColumnWidth takes a
                ' 1-based column, hence i + 1.
                For i As Integer = 0 To ReportSettings.SortColumnIndex - 1
                    ExportHelpers.ShowStatus("Resizing column " & CStr(i + 1) & " of " & CStr(ReportSettings.SortColumnIndex), False, True)
                    DataSheet.Columns(i).Width = ExportHelpers.AutoFitColumnWidth(DataSheet, i + 1, UseShortest, True, 0)
                    ' The variable-info sheet copies each data column width so both sheets stay
                    ' lined up column for column.
                    VarInfoSheet.Columns(i).Width = DataSheet.Columns(i).Width
                Next i
                ExportHelpers.ShowStatus("Resizing rows", False, True)


                ' A single height, the larger of the default and row 0's preferred height, is
                ' applied to every non-empty row; the Max with 0 keeps the range valid on an empty
                ' sheet, where it covers row 0 only.
                Dim defaultRowHeight As Integer = DataSheet.Rows.Default.Height
                Dim rowHeight As Integer = MathHelper.Max(defaultRowHeight, DataSheet.GetPreferredRowHeight(0, True))
                DataSheet.Rows(0, MathHelper.Max(DataSheet.NonEmptyRowCount - 1, 0)).Height = rowHeight

        End Select

        ' An empty message clears the progress status shown during the loop.
        ExportHelpers.ShowStatus("", False, True)

        FpSpread1.ResumeLayout()

    End Sub

    ''' <summary>
    ''' FirstCol is 1-based; for example, FirstCol=3 and NumCols=2 give LastCol=4 and FirstIndex=2,
    ''' so sheet columns 2 and 3 get combo cells built with column numbers 3 and 4.
    ''' </summary>
    Overloads Sub AddSpreadColumns(ByVal FirstCol As Integer, ByVal NumCols As Integer)

        ' Adds columns to the current spreadsheet.


        Dim LastCol As Integer = FirstCol + NumCols - 1
        Dim FirstIndex As Integer = FirstCol - 1

        Try
            DataSheet.AddColumns(FirstIndex, NumCols)
            For I As Integer = FirstIndex To LastCol - 1
                Dim cell As ValueModule.ComboCellType
                cell = New ValueModule.ComboCellType("", I + 1)
                DataSheet.Columns(I).CellType = cell
                DataSheet.Columns(I).Editor = ColumnEditor
            Next I


            ' The vertical info sheet lists one row per data column, so the same insertion is made
            ' as rows.
            VarInfoSheet.AddColumns(FirstIndex, NumCols)
            VarInfoSheetVertical.AddRows(FirstIndex, NumCols)

        Catch eOutOfMemory As System.OutOfMemoryException
            MessageBox.Show(StringTable2.GetText(268580))
        Catch eException As System.Exception
            MessageBox.Show(eException.Message)
        End Try


        ConfigureSpanCells()


        ' The count grows first so the ReDim Preserve calls give the arrays room for the new
        ' columns at indices up to the new upper bound.
        ReportSettings.SortColumnIndex = ReportSettings.SortColumnIndex + NumCols
        ReDim Preserve ReportSettings.CurrVarName(ReportSettings.SortColumnIndex)
        ReDim Preserve ReportSettings.CurrOneVar(ReportSettings.SortColumnIndex)
        ReDim Preserve ReportSettings.CurrCol(ReportSettings.SortColumnIndex)
        ReDim Preserve ReportSettings.ColumnKinds(ReportSettings.SortColumnIndex)
        ' The name lists follow the grown count before the new columns are named and checked.
        ExportHelpers.SaveVariableInfo(False)
        ' The copy walks downward so each source entry is read before it can be overwritten; for
        ' example, from 5 columns, adding 2 at column 3 gives a count of 7 and the loop runs from
        ' 7 down to 4, copying from I - 2.
        For I As Integer = ReportSettings.SortColumnIndex To LastCol Step -1
            ReportSettings.CurrCol(I) = ReportSettings.CurrCol(I - NumCols)
        Next I

        Dim TempName As String
        For I As Integer = FirstCol To LastCol
            ' When FirstCol is past the old column count the columns are appended and simply named
            ' by number, so old count 5 with FirstCol=6 names them "6" and "7"; inserts in the
            ' middle get a "zzzz" name passed through CheckTempName.
            If FirstCol > ReportSettings.SortColumnIndex - NumCols Then
                TempName = "" & CStr(I)
            Else
                TempName = "zzzz" & CStr(I)
                CheckTempName(TempName)
            End If

            ExportHelpers.SetVariableName(I, True, False, TempName, False)
            ExportHelpers.ApplyCellChange("", ImportSettings.VariableField.ColumnSpan, I)
        Next I

        ExportHelpers.SaveVariableInfo(True)

        ' Conditions are revalidated only once the form has finished loading.
        If GrdFrmLoadedFlag Then ConditionChecker.ValidateConditions(False, True)

        ' Formula references to column positions at or after FirstCol are shifted by NumCols.
        FormulaHelpers.ShiftRowIndices(FirstCol, NumCols)

        ' The row header is resized when the info panel is hidden or the view mode is Hidden, and
        ' the vertical sheet's header copies the new width.
        If Not VarInfoShowingFlag Or ViewMode = ImportSettings.ViewMode2.Hidden Then
            DataSheet.RowHeader.Columns(0).Width = FindRowLabelWidth()
            VarInfoSheetVertical.RowHeader.Columns(0).Width = DataSheet.RowHeader.Columns(0).Width
        End If

    End Sub

    Overloads Sub AddSpreadRows(ByVal FirstRow As Integer, ByVal NumRows As Integer)

        ' Converts the 1-based row number to the sheet's 0-based index.
        FirstRow = FirstRow - 1

        Try
            DataSheet.AddRows(FirstRow, NumRows)

        Catch eOutOfMemory As System.OutOfMemoryException
            MessageBox.Show(StringTable2.GetText(268753))
        Catch eException As System.Exception
            MessageBox.Show(eException.Message)
        End Try

        ' The row count grows by NumRows even when the insertion above reported an error.
        ReportSettings.CurrNRow = ReportSettings.CurrNRow + NumRows
        If Not VarInfoShowingFlag And ViewMode = ImportSettings.ViewMode2.Hidden Then DataSheet.RowHeader.Columns(0).Width = FindRowLabelWidth()

        ' The vertical sheet's header width always follows the data sheet's, whether or not the
        ' width was just recalculated.
        VarInfoSheetVertical.RowHeader.Columns(0).Width = DataSheet.RowHeader.Columns(0).Width

    End Sub

    Overloads Sub DeleteSpreadColumns(ByVal FirstCol As Integer, ByVal NumCols As Integer) 'handles multiple column deletes

        ' The loaded flag is cleared for the whole deletion so code that checks it stays idle
        ' while arrays are inconsistent, and is restored at the end.
        Dim FormerVal As Boolean = GrdFrmLoadedFlag
        GrdFrmLoadedFlag = False

        DataSheet.RemoveColumns(FirstCol - 1, NumCols)
        VarInfoSheet.RemoveColumns(FirstCol - 1, NumCols)
        VarInfoSheetVertical.RemoveRows(FirstCol - 1, NumCols)

        ConfigureSpanCells()

        ReportSettings.SortColumnIndex = ReportSettings.SortColumnIndex - NumCols
        ' Entries after the deleted block move up before the ReDim truncates the array; for
        ' example, with 7 columns, deleting 2 at column 3 leaves a count of 5 and copies entries 5
        ' to 7 into 3 to 5.
        For I As Integer = FirstCol To ReportSettings.SortColumnIndex
            ReportSettings.CurrCol(I) = ReportSettings.CurrCol(I + NumCols)
        Next I
        ReDim Preserve ReportSettings.CurrVarName(ReportSettings.SortColumnIndex)
        ReDim Preserve ReportSettings.CurrOneVar(ReportSettings.SortColumnIndex)
        ReDim Preserve ReportSettings.CurrCol(ReportSettings.SortColumnIndex)
        ReDim Preserve ReportSettings.ColumnKinds(ReportSettings.SortColumnIndex)

        ExportHelpers.SaveVariableInfo(True)

        If FormerVal Then ConditionChecker.ValidateConditions(False, False)

        FormulaHelpers.RemoveRowIndices(FirstCol, NumCols)
        GrdFrmLoadedFlag = FormerVal

    End Sub

    Private Sub SyncColumnView(ByVal fromMainSpread As Boolean, ByVal column As Integer)

        ' Keeps the variable info spread and the main spread scrolled to the same column.

        If VarInfoShowingFlag Then

            ' _scrollSyncActive blocks re-entry, because scrolling one spread here can trigger the
            ' sync again from the other spread; it runs only in the Primary view mode.
            If ViewMode = ImportSettings.ViewMode2.Primary And Not _scrollSyncActive Then
                _scrollSyncActive = True
                If fromMainSpread Then
                    ' The target spread shows the column at the viewport left column the source
                    ' spread reports, so both scroll positions match.
                    FpSpread2.ShowColumn(column, FpSpread1.GetViewportLeftColumn(column), HorizontalPosition.Left)
                Else
                    FpSpread1.ShowColumn(column, FpSpread2.GetViewportLeftColumn(column), HorizontalPosition.Left)
                End If
                FpSpread2.Refresh()
                FpSpread1.Refresh()
                _scrollSyncActive = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Row 9 of the info sheet is one cell spanning all columns, and column 9 of the vertical sheet
    ''' is its transposed counterpart spanning all rows; it must be re-run after every column change
    ''' so the span covers the new count.
    ''' </summary>
    Private Sub ConfigureSpanCells()

        Dim flagCell As ImportSettings.FlagCellType
        Dim notesCell As ImportSettings.FlagCellType

        With VarInfoSheet
            .Cells(9, 0).ColumnSpan = .ColumnCount
            flagCell = New ImportSettings.FlagCellType(True)
            .Cells(9, 0).CellType = flagCell
        End With

        With VarInfoSheetVertical
            .Cells(0, 9).RowSpan = .RowCount
            .Cells(0, 9).VerticalAlignment = CellVerticalAlignment.Top
            notesCell = New ImportSettings.FlagCellType(False)
            notesCell.WordWrap = True
            .Cells(0, 9).CellType = notesCell
        End With

    End Sub

    Private Sub CreateGoToColButton(ByVal ButtonSize As Double)

        ' The scale is clamped to at least 1 before the image is resized.
        Dim Scale As Double = MathHelper.Max(ButtonSize, 1)
        If Scale < 1 Then Scale = Scale * 0.9
        Dim GoToButton As New CellType.ButtonCellType
        With GoToButton
            .ShadowSize = 0
            .TextOrientation = TextOrientation.TextHorizontal
            .Picture = DpiScaler.ResizeImage(ImageResources.Data_GoToCol, Scale, True)
        End With
        With VarInfoSheetVertical
            ' Column 10 of the vertical info sheet becomes the go-to-column button for each data
            ' column row.
            .Columns(10).CellType = GoToButton
            .Columns(10).Font = New System.Drawing.Font("Arial", 7)
            .Columns(10).VerticalAlignment = CellVerticalAlignment.Center
        End With
    End Sub

    ''' <summary>
    ''' Runs when the formula box loses focus and turns a changed text into an undoable cell edit on
    ''' whichever spread is the active pane.
    ''' </summary>
    Private Sub ApplyTextEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormulaTextBox.Leave

        ' Called when the formula combobox is changed.

        If Not CStr(_previousEditText) = FormulaTextBox.Text Then
            Dim Sh As SheetView
            Dim InSpread As FpSpread
            If ActivePane = ImportSettings.EditTarget.Grid Then
                InSpread = FpSpread1
            Else
                InSpread = FpSpread2
            End If
            Sh = InSpread.ActiveSheet
            _isApplyingEdit = True
            Dim cBefore As Object
            If ActivePane = ImportSettings.EditTarget.Grid Then
                ' Grid values are converted to the variable type of the active column, which is
                ' 1-based, hence the + 1; variable-info cells keep the raw text.
                cBefore = SpreadHelpers.ConvertValueByKind(FormulaTextBox.Text, ExportHelpers.GetVarType(Sh.ActiveColumnIndex + 1))
            Else
                cBefore = FormulaTextBox.Text
            End If

            Dim Ac As New CellEditUndoAction2(InSpread.ActiveSheet, Sh.ActiveRowIndex, Sh.ActiveColumnIndex, cBefore, _previousEditText, ("Formula " & FormatHelpers.EllipsisEval(FormulaTextBox.Text, True)))

            ' Edits to either spread go through FpSpread1's undo manager, so one undo history
            ' covers both.
            If FpSpread1.UndoManager.PerformUndoAction(Ac) Then
                If InSpread Is FpSpread2 Then
                    If InSpread.ActiveSheet Is VarInfoSheet Then
                        ' For the second spread, the follow-up processing is run for a 1-by-1
                        ' range at the active cell: HandleCellChanged for the info sheet and
                        ' FillRangeValues for the other sheet.
                        Dim args As New SheetViewEventArgs(Sh.ActiveRowIndex, Sh.ActiveColumnIndex, 1, 1)
                        HandleCellChanged(FpSpread2, args)
                    Else
                        Dim e1 As New SheetViewEventArgs(Sh.ActiveRowIndex, Sh.ActiveColumnIndex, 1, 1)
                        FillRangeValues(FpSpread2, e1)
                    End If
                End If

                RefreshIfLoaded()

            End If

            ' Grid cells are reset to General alignment after the commit.
            If ActivePane = ImportSettings.EditTarget.Grid Then Sh.ActiveCell.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General

            _isApplyingEdit = False
            Sh = Nothing

        End If
        ' The source mode is reset to EnableActiveEvent on every exit, including when the text was
        ' unchanged.
        _cellSourceKind = ImportSettings.EditMode.EnableActiveEvent
    End Sub

    Private Sub ToggleSplitterPanel()

        ' The panel counts as collapsed when the splitter sits at Panel1MinSize; expanding
        ' restores the distance saved just before the last collapse.
        If SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize Then
            SplitContainer1.SplitterDistance = _lastSplitterDistance
            FormulaViewButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1, True)

            ToolTipHelper.MakeToolTip(RightFormulaPanelToolTip, FormulaViewButton, ReportSettings.ToolTipTexts(35))
            ShowLeftFormulaPanelMenu.Text = "Show Parent Node"
        Else
            _lastSplitterDistance = SplitContainer1.SplitterDistance
            SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize
            FormulaViewButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1, True)

            ToolTipHelper.MakeToolTip(RightFormulaPanelToolTip, FormulaViewButton, ReportSettings.ToolTipTexts(34))
            ShowLeftFormulaPanelMenu.Text = "Hide Parent Node"
        End If

        ' The menu item reuses the button's new image so both show the same expand or collapse
        ' icon.
        ShowLeftFormulaPanelMenu.Image = FormulaViewButton.Image

    End Sub

    Private Sub OnMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Context_EditSSGrd_Formula.Opening

        ' For EnableActiveEvent, only one of Show and Hide panel is shown, depending on whether
        ' the splitter is collapsed, and undo/redo follow the text box; the two disabled modes
        ' hide the panel and redo items. Other modes leave the menu unchanged.
        Select Case _cellSourceKind
            Case ImportSettings.EditMode.EnableActiveEvent
                If SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize Then
                    Context_Formula_ShowPanel.Visible = True
                    Context_Formula_HidePanel.Visible = False
                    Context_Formula_Separator.Visible = True
                    Context_Formula_Redo.Visible = True
                Else
                    Context_Formula_ShowPanel.Visible = False
                    Context_Formula_HidePanel.Visible = True
                    Context_Formula_Separator.Visible = True
                    Context_Formula_Redo.Visible = True
                End If
                Context_Formula_Undo.Enabled = FormulaTextBox.CanUndo
                Context_Formula_Redo.Enabled = FormulaTextBox.CanRedo
            Case ImportSettings.EditMode.DisableEvent, ImportSettings.EditMode.IgnoreEvent
                Context_Formula_ShowPanel.Visible = False
                Context_Formula_HidePanel.Visible = False
                Context_Formula_Separator.Visible = False
                Context_Formula_Redo.Visible = False
        End Select

    End Sub

End Class


End Namespace
