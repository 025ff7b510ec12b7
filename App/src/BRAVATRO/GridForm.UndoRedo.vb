' Keeps the grid form's File and Edit menus in step with the document and the spreadsheet's undo
' history. FileMenuUpdate rebuilds the recent-file and example menu entries from a list file in
' the last-used directory, and ResetFileInfo gives the layout, previous and current file records
' separate clones of one default. UpdateUndoRedo rewrites the undo and redo stacks before
' labelling the menus: it replays some action types automatically and swaps others for local
' subclasses. RefreshIfLoaded and the OnUndoRedoComplete handler call it, and ResetUndo returns
' both stacks and their captions to the empty state.
Imports FarPoint.Win
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Caption for the Redo menu item; UpdateUndoRedo and ResetUndo write it, then copy it to
    ''' Menu_Edit_Redo().Text.
    ''' </summary>
    Dim _redoMenuText As String

    Public Sub FileMenuUpdate()
        Dim I As Integer
        Dim strScratchPath As String
        Dim MruFile As DataFile
        Dim strLine As String = ""
        strScratchPath = "" : MruFile = New DataFile
        Dim RecentIndex As Integer
        Dim ExampleIndex As Integer
        Dim strReturn() As String, strValue() As String
        Dim SpaceLoc As Integer, IntVal As Integer
        Try

            ' Hide all 8 recent-file slots and all 20 example slots first, so entries from an
            ' earlier, longer list do not stay visible.
            For RecentIndex = 1 To 8
                _recentFileItems(RecentIndex).Visible = False
            Next
            For ExampleIndex = 1 To 20
                _exampleMenuItems(ExampleIndex).Visible = False
            Next
            ' The list file is read from ReportSettings.LastDirectory, so changing that directory
            ' changes which list is shown.
            strScratchPath = ReportSettings.LastDirectory & StringTable2.GetText(271913)

            If FileHelpers.FileExists(strScratchPath) Then
                ' Open text file.
                MruFile.Open(FileHelpers.StorageFormat.Sequential, strScratchPath, False)
                I = 0
                Do While ((Not MruFile.EndOfFile()) And (I <= 20))
                    MruFile.ReadLine(strLine)
                    strLine = Trim(strLine)
                    FormatHelpers.TrimAtSeparator(strLine, StringTable2.GetText(175864))
                    ReDim strReturn(0), strValue(0)
                    ' GetColumnCount fills strReturn with the line's fields from index 1 and
                    ' returns a count; SpaceLoc is used as the index of the last field.
                    SpaceLoc = LineParser.GetColumnCount(strLine, StringTable2.GetText(76844), strReturn)
                    If FileHelpers.TextLength(strReturn(1)) <> 0 Then
                        I = I + 1
                        ' The first field is split again on a second separator. Its last piece,
                        ' without its final five characters, becomes the visible label, while the
                        ' whole first field becomes the tooltip.
                        IntVal = LineParser.GetColumnCount(strReturn(1), StringTable2.GetText(148695), strValue)

                        ' Only the first 8 accepted entries go to the recent-file menu; every
                        ' accepted entry also fills the example slot with the same number below.
                        If I <= 8 Then
                            _recentFileItems(I).Text = StringTable2.GetText(271946) & I & StringTable2.GetText(271949) & Strings.Left(strValue(IntVal), strValue(IntVal).Length - 5)
                            _recentFileItems(I).Visible = True
                            ' The Tag holds the last field of the line. When that field,
                            ' upper-cased, matches the compared string, a suffix is added to the
                            ' caption. For example, a return value of 3 stores strReturn(3).
                            _recentFileItems(I).Tag = strReturn(SpaceLoc)
                            _recentFileItems(I).ToolTipText = strReturn(1)
                            Menu_File_Separator.Visible = True
                            If UCase(strReturn(SpaceLoc)) = StringTable2.GetText(265366) Then
                                _recentFileItems(I).Text &= StringTable2.GetText(271956)
                            End If
                        End If
                        Menu_File_Examples.Visible = True
                        _exampleMenuItems(I).Text = StringTable2.GetText(271946) & I & StringTable2.GetText(271949) & Strings.Left(strValue(IntVal), strValue(IntVal).Length - 5)
                        _exampleMenuItems(I).Visible = True
                        _exampleMenuItems(I).Tag = strReturn(SpaceLoc)
                        _exampleMenuItems(I).ToolTipText = strReturn(1)
                        If UCase(strReturn(SpaceLoc)) = StringTable2.GetText(265366) Then
                            _exampleMenuItems(I).Text &= StringTable2.GetText(271956)
                        End If
                    End If
                Loop
            End If


        Catch Myerror As Exception

            ' Any failure while opening, reading or parsing ends the rebuild, and the message
            ' names the formatted list path. Slots already filled stay visible.
            MessageBox.Show(StringTable2.GetText(271977) _
                        & FormatHelpers.FormatPath(strScratchPath, False) & StringTable2.GetText(272123), StringTable2.GetText(272188), _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        ' Close runs after the Try block, so it also runs when the read failed or the file did not
        ' exist.
        MruFile.Close()
    End Sub

    Public Sub ResetFileInfo()
        Dim NameIndex As Integer

        ' DefaultFile.Name is resized to indices 0 through 10, and all 11 entries are set to the
        ' same table string.
        ReDim DefaultFile.Name(10)
        For NameIndex = 0 To 10
            DefaultFile.Name(NameIndex) = StringTable2.GetText(272235)
        Next
        ' Each of the three records receives the result of its own Clone call instead of a shared
        ' reference to DefaultFile.
        ReportSettings.ReportLayout = CType(DefaultFile.Clone(), ImportSettings.FileInfoType)
        Me._previousFileInfo = CType(DefaultFile.Clone(), ImportSettings.FileInfoType)
        Me.CurrentFile = CType(DefaultFile.Clone(), ImportSettings.FileInfoType)
    End Sub


    Private Sub ApplySelectionDialog()

        'Lets check for a sort
        Dim ColumnRENLEVO(3) As Integer, SortDirection(3) As Boolean

        ' Sorting is refused, with an error box, when no column is reported as sorted.
        If ExportHelpers.SortedColumnCount() <= 0 Then
            MessageBox.Show(StringTable2.GetText(272252), StringTable2.GetText(272347), _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' SortDialog() is called again for each access below, and the instance is disposed at the
        ' end whether or not the user pressed OK.
        If Charting.AppContext.ChartFormFactory.SortDialog().ShowDialog() = DialogResult.OK Then
            ' DoEvents lets pending window messages run before the sort starts.
            System.Windows.Forms.Application.DoEvents()
            Dim I As Integer

            ' Index 0 of both arrays stays unused. Slots 1 to 3 read dialog controls 0 to 2. A
            ' direction stays False unless its check box is checked.
            For I = 1 To 3
                ColumnRENLEVO(I) = Charting.AppContext.ChartFormFactory.SortDialog().SortColumns(I - 1).SelectedIndex
                If Charting.AppContext.ChartFormFactory.SortDialog().CheckAsc(I - 1).Checked Then SortDirection(I) = True
            Next

            ' Running the sort through the spread's UndoManager places it on the undo list, so
            ' UpdateUndoRedo can label it.
            Dim sort As New ClearSheetUndoAction(ColumnRENLEVO, SortDirection, False)


            ' The cached sort settings and the recorded macro command change only when
            ' PerformUndoAction reports success. Clones keep the cache apart from these local
            ' arrays.
            If FpSpread1.UndoManager.PerformUndoAction(sort) Then
                ReportSettings.SelectionCache.LastSortColumns = CType(ColumnRENLEVO.Clone, Integer())
                ReportSettings.SelectionCache.LastSortAscending = CType(SortDirection.Clone, Boolean())
                Call MacroRecorder.RecordCommand(5008)

            End If
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Charting.AppContext.ChartFormFactory.SortDialog().Dispose()
    End Sub

    Friend Sub RefreshIfLoaded()
        ' The whole refresh is skipped until GrdFrmLoadedFlag is set.
        If GrdFrmLoadedFlag Then
            Call UpdateStatusLabels()

            Call UpdateUndoRedo()

            ' Validation runs once per pending request, and clearing ValidationPending and
            ' EditPending stops later refreshes from running it again.
            If Context.ValidationPending Then
                Call ConditionChecker.RunValidationAndReport()
                Context.ValidationPending = False : Context.EditPending = False
            End If


            Call FormulaHelpers.UpdateRecalcItems()

            ' GrdFrmLoadedFlag is cleared while CollectSelectedRows runs, so any nested call to
            ' RefreshIfLoaded during that work returns at once.
            If TransformTable.CommandLinePending Then
                GrdFrmLoadedFlag = False
                Call FormulaHelpers.CollectSelectedRows()
                GrdFrmLoadedFlag = True
            End If
            TransformTable.DataEdited = False

            If ReportSettings.DataUnloaded Then
                Call ExportHelpers.ReloadDataSheet()
            End If

            ' A repaint happens only when the edited flag is set and WhichSpread is 1. The flag is
            ' then cleared, so one edit causes one repaint.
            If FPSVIEditedFlag And ReportSettings.WhichSpread = 1 Then
                FpSpread1.Refresh()
                FPSVIEditedFlag = False
            End If
        End If
    End Sub

    Private Sub OnUndoRedoComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateUndoRedo()
    End Sub

    Public Sub UpdateUndoRedo()
        Try
' Target of the GoTo statements below: after an action is replayed or moved, the whole method
' starts again from the new top of each list.
CheckUndoList:
            If FpSpread1.UndoManager.UndoList.Count > 0 Then
                Dim UndoListSize As Integer = FpSpread1.UndoManager.UndoList.Count
                Dim UndoCommand As FarPoint.Win.Spread.UndoRedo.UndoAction = CType(FpSpread1.UndoManager.UndoList.Item(UndoListSize - 1), FarPoint.Win.Spread.UndoRedo.UndoAction)

                ' CellTextUndoAction2 entries on top of the undo list are undone at once and moved
                ' to the redo list. They never appear as the undo caption.
                While UndoCommand.GetType Is GetType(CellTextUndoAction2)
                    UndoCommand.Undo(UndoCommand)
                    FpSpread1.UndoManager.UndoList.Remove(UndoCommand)
                    ' Insert at RedoList.Count - 1 puts the entry just below the current last one.
                    ' For example, [A, B] becomes [A, X, B], so B stays on top.
                    FpSpread1.UndoManager.RedoList.Insert(FpSpread1.UndoManager.RedoList.Count - 1, UndoCommand)
                    If FpSpread1.UndoManager.UndoList.Count > 0 Then
                        UndoCommand = CType(FpSpread1.UndoManager.UndoList.Item(FpSpread1.UndoManager.UndoList.Count - 1), FarPoint.Win.Spread.UndoRedo.UndoAction)
                    Else
                        GoTo CheckUndoList
                    End If
                End While

                ' MultiRangeTransformUndoAction and ReplaceUndoAction on top are also undone and
                ' moved to the redo list, and the check then starts again.
                If UndoCommand.GetType Is GetType(MultiRangeTransformUndoAction) Then
                    UndoCommand.Undo(UndoCommand)
                    FpSpread1.UndoManager.UndoList.Remove(UndoCommand)
                    FpSpread1.UndoManager.RedoList.Insert(FpSpread1.UndoManager.RedoList.Count - 1, UndoCommand)
                    GoTo CheckUndoList
                ElseIf UndoCommand.GetType Is GetType(ReplaceUndoAction) Then
                    UndoCommand.Undo(UndoCommand)
                    FpSpread1.UndoManager.UndoList.Remove(UndoCommand)
                    FpSpread1.UndoManager.RedoList.Insert(FpSpread1.UndoManager.RedoList.Count - 1, UndoCommand)
                    GoTo CheckUndoList
                ElseIf UndoCommand.GetType Is GetType(FarPoint.Win.Spread.UndoRedo.ZoomUndoAction) Then
                    ' A zoom step is dropped from the history. The method returns before the Undo
                    ' and Redo captions are updated.
                    FpSpread1.UndoManager.UndoList.Remove(UndoCommand)
                    Exit Sub
                ElseIf UndoCommand.GetType Is GetType(FarPoint.Win.Spread.UndoRedo.ColumnResizeUndoAction) Then
                    Dim NewUndoCommand As ColumnWidthUndoAction
                    Try
                        ' A column resize is replaced by a ColumnWidthUndoAction for the sheet
                        ' that matches ActivePane and ViewMode. If building it fails, the original
                        ' action stays.
                        If ActivePane = ImportSettings.EditTarget.Grid Then
                            NewUndoCommand = New ColumnWidthUndoAction(DataSheet, _otherSheetColumnWidths)
                        ElseIf ViewMode = ImportSettings.ViewMode2.Primary Then
                            NewUndoCommand = New ColumnWidthUndoAction(VarInfoSheet, _otherSheetColumnWidths)
                        Else
                            NewUndoCommand = New ColumnWidthUndoAction(VarInfoSheetVertical, _columnState)
                        End If
                        FpSpread1.UndoManager.UndoList.Remove(UndoCommand)
                        UndoCommand = NewUndoCommand
                        FpSpread1.UndoManager.UndoList.Add(UndoCommand)
                    Catch Myerror As Exception
                    End Try
                End If
                If UndoCommand.GetType Is GetType(FarPoint.Win.Spread.UndoRedo.CellEditUndoAction) Then
                    Dim SpotText As String
                    Try
                        ' The caption of the original edit is kept for the replacement. If
                        ' ToString throws, a table string is used.
                        SpotText = UndoCommand.ToString
                    Catch Myerror As Exception
                        SpotText = StringTable2.GetText(272378)
                    End Try
                    Try
                        Dim NewCellEdit As CellEditUndoAction2
                        Dim CellItem As Object
                        If ActivePane = ImportSettings.EditTarget.Grid Then
                            ' GetCellValue is given row and column indices one higher than those
                            ' passed to the CellEditUndoAction2 constructor. The new action pairs
                            ' the current value with _savedCellValue.
                            CellItem = ExportHelpers.GetCellValue(DataSheet, _lastRow + 1, _columnIndex + 1)
                            NewCellEdit = New CellEditUndoAction2(DataSheet, _lastRow, _columnIndex, CellItem, _savedCellValue, SpotText)
                        Else
                            CellItem = ExportHelpers.GetCellValue(ActiveSpread().ActiveSheet, ActiveSpread().ActiveSheet.ActiveRowIndex + 1, ActiveSpread().ActiveSheet.ActiveColumnIndex + 1)
                            NewCellEdit = New CellEditUndoAction2(ActiveSpread().ActiveSheet, ActiveSpread().ActiveSheet.ActiveRowIndex, ActiveSpread().ActiveSheet.ActiveColumnIndex, CellItem, _savedCellValue, SpotText)
                        End If
                        FpSpread1.UndoManager.UndoList.Remove(UndoCommand)
                        UndoCommand = NewCellEdit
                        FpSpread1.UndoManager.UndoList.Add(UndoCommand)
                    Catch Myerror As Exception
                    End Try
                End If
                If Not UndoCommand Is Nothing Then
                    Dim UndoText As String
                    Try
                        UndoText = UndoCommand.ToString
                    Catch Myerror As Exception

                    End Try
                    ' Two specific action captions are replaced with other table strings before
                    ' they are shown.
                    If UndoText = StringTable2.GetText(272397) Then
                        UndoText = StringTable2.GetText(272422)
                    ElseIf UndoText = StringTable2.GetText(272449) Then
                        UndoText = StringTable2.GetText(272470)
                    End If
                    _originalUndoText = StringTable2.GetText(272491) & UndoText
                    Menu_Edit_Undo.Enabled = True
                    Button_Edit_Undo().Enabled = True
                    ' The tooltip is the menu caption with every occurrence of string 271946
                    ' removed, using a case-sensitive comparison.
                    Button_Edit_Undo().ToolTipText = Replace(_originalUndoText, StringTable2.GetText(271946), "", 1, , CompareMethod.Binary)
                End If
                ' CurrentTabState is set to 1 when undo history exists and to 0 when it does not.
                ReportSettings.CurrentTabState = 1
            Else
                _originalUndoText = StringTable2.GetText(120213)
                Menu_Edit_Undo.Enabled = False
                Button_Edit_Undo().Enabled = False
                Button_Edit_Undo().ToolTipText = ""
                ReportSettings.CurrentTabState = 0
            End If

            Menu_Edit_Undo.Text = _originalUndoText

            If Not FpSpread1.UndoManager.RedoList Is Nothing Then
                If FpSpread1.UndoManager.RedoList.Count > 0 Then
                    Dim RedoListSize As Integer = FpSpread1.UndoManager.RedoList.Count
                    Dim RedoCommand As FarPoint.Win.Spread.UndoRedo.UndoAction = CType(FpSpread1.UndoManager.RedoList.Item(RedoListSize - 1), FarPoint.Win.Spread.UndoRedo.UndoAction)
                    ' The redo side mirrors the undo side. Matching entries are redone with
                    ' PerformUndoAction and moved back to the undo list, then control jumps to
                    ' CheckUndoList, so the undo stack is checked again.
                    Do While RedoCommand.GetType Is GetType(CellTextUndoAction2)
                        RedoCommand.PerformUndoAction(RedoCommand)
                        FpSpread1.UndoManager.RedoList.Remove(RedoCommand)
                        FpSpread1.UndoManager.UndoList.Insert(FpSpread1.UndoManager.UndoList.Count - 1, RedoCommand)
                        If FpSpread1.UndoManager.RedoList.Count > 0 Then
                            RedoCommand = CType(FpSpread1.UndoManager.RedoList.Item(FpSpread1.UndoManager.RedoList.Count - 1), FarPoint.Win.Spread.UndoRedo.UndoAction)
                        Else
                            GoTo CheckUndoList
                        End If
                    Loop
                    If RedoCommand.GetType Is GetType(MultiRangeTransformUndoAction) Then
                        RedoCommand.PerformUndoAction(RedoCommand)
                        FpSpread1.UndoManager.RedoList.Remove(RedoCommand)
                        FpSpread1.UndoManager.UndoList.Insert(FpSpread1.UndoManager.UndoList.Count - 1, RedoCommand)
                        GoTo CheckUndoList
                    ElseIf RedoCommand.GetType Is GetType(ReplaceUndoAction) Then
                        RedoCommand.PerformUndoAction(RedoCommand)
                        FpSpread1.UndoManager.RedoList.Remove(RedoCommand)
                        FpSpread1.UndoManager.UndoList.Insert(FpSpread1.UndoManager.UndoList.Count - 1, RedoCommand)
                        GoTo CheckUndoList
                    End If
                    If Not RedoCommand Is Nothing Then
                        Dim UndoText As String
                        Try
                            UndoText = RedoCommand.ToString
                        Catch Myerror As Exception

                        End Try
                        If UndoText = StringTable2.GetText(272397) Then
                            UndoText = StringTable2.GetText(272422)
                        ElseIf UndoText = StringTable2.GetText(272449) Then
                            UndoText = StringTable2.GetText(272470)
                        End If
                        _redoMenuText = StringTable2.GetText(272504) & UndoText
                        Menu_Edit_Redo().Enabled = True
                        Button_Edit_Redo().Enabled = True
                        Button_Edit_Redo().ToolTipText = Replace(_redoMenuText, StringTable2.GetText(271946), "", 1, , CompareMethod.Binary)
                    End If
                Else
                    ' The default caption and disabled controls are used both when the redo list
                    ' is empty and when it is Nothing.
                    _redoMenuText = StringTable2.GetText(191705)
                    Menu_Edit_Redo().Enabled = False
                    Button_Edit_Redo().Enabled = False
                    Button_Edit_Redo().ToolTipText = ""
                End If
            Else
                _redoMenuText = StringTable2.GetText(191705)
                Menu_Edit_Redo().Enabled = False
                Button_Edit_Redo().Enabled = False
                Button_Edit_Redo().ToolTipText = ""
            End If
            Menu_Edit_Redo().Text = _redoMenuText
        Catch Myerror As Exception
        End Try
    End Sub

    Public Sub ResetUndo()
        ' Each list is cleared only if the UndoManager provides it.
        If FpSpread1.UndoManager.UndoList IsNot Nothing Then
            FpSpread1.UndoManager.UndoList.Clear()
        End If

        If FpSpread1.UndoManager.RedoList IsNot Nothing Then
            FpSpread1.UndoManager.RedoList.Clear()
        End If
        _originalUndoText = StringTable2.GetText(120213)
        _redoMenuText = StringTable2.GetText(191705)
        Menu_Edit_Undo.Text = _originalUndoText
        Menu_Edit_Undo.Enabled = False
        Menu_Edit_Redo().Text = _redoMenuText
        Menu_Edit_Redo().Enabled = False
        Button_Edit_Undo().Enabled = False
        Button_Edit_Redo().Enabled = False
        Button_Edit_Undo().ToolTipText = ""
        Button_Edit_Redo().ToolTipText = ""

        ' Clearing the history also deletes the sheet-export CSV files, called with False.
        SheetExportHelpers.DeleteCsvFiles(False)
    End Sub

End Class
End Namespace
