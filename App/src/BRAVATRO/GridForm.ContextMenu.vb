' Routes the grid form's menu commands. ContextMenuItem_Click forwards each context-menu entry to
' its main-menu twin through PerformClick, so both menus run the same handler code.
' AttachContextHandlers walks a menu tree recursively and, by MenuKind, subscribes each leaf item
' to the matching click handler; the Context kind is how ContextMenuItem_Click gets attached.
' FileSubs carries out file commands chosen by a numeric Id. Its loading paths call SaveMaybe
' first and continue only on 0, and its save paths check _isLocked and _isUntitled before
' recording a macro command.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by FileSubs: when True, Ids 11 to 15 record no command with MacroRecorder.
    ''' </summary>
    Friend _isLocked As Boolean
    ''' <summary>
    ''' Read by FileSubs together with _isLocked: when True, Ids 12 to 15 record no macro command,
    ''' while Id 11 does not look at it.
    ''' </summary>
    Friend _isUntitled As Boolean

    ''' <summary>
    ''' Handles Click for the context-menu leaves that AttachContextHandlers wires up. The sender
    ''' must be a ToolStripMenuItem or the CType throws. Its Name picks the case, and a name that
    ''' matches no case does nothing. The Edit, EditVI and Formula variants of an entry share one
    ''' case, so the command logic lives only in the main-menu handlers.
    ''' </summary>
    Private Sub ContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Processes pending window messages before the command runs, so queued input and painting
        ' are handled first.
        Application.DoEvents()

        ' Cases are tested top to bottom by string equality of Name, so if two items shared a Name
        ' only the first matching case would run.
        Select Case (CType(sender, System.Windows.Forms.ToolStripMenuItem).Name)
            Case Context_Edit_Undo.Name, Context_EditVI_Undo.Name, Context_Formula_Undo.Name
                Menu_Edit_Undo.PerformClick()
            Case Context_Edit_Redo.Name, Context_EditVI_Redo.Name, Context_Formula_Redo.Name
                Menu_Edit_Redo.PerformClick()
            Case Context_Edit_Cut.Name, Context_EditVI_Cut.Name, Context_Formula_Cut.Name
                Menu_Edit_Cut.PerformClick()
            Case Context_Edit_Copy.Name, Context_EditVI_Copy.Name, Context_Formula_Copy.Name
                Menu_Edit_Copy.PerformClick()
            Case Context_Edit_CopyWithFilter.Name
                Menu_Edit_CopyWithFilter.PerformClick()
            Case Context_Edit_Paste.Name, Context_EditVI_Paste.Name, Context_Formula_Paste.Name
                Menu_Edit_Paste.PerformClick()
            Case Context_Edit_PasteRotated.Name, Context_EditVI_PasteRotated.Name
                Menu_Edit_PasteRotated.PerformClick()
            Case Context_Edit_PastePointsToVariables.Name, Context_EditVI_PastePointsToVariables.Name
                ' This entry has no main-menu counterpart. It fakes a single left click at 0,0 on
                ' ActiveSpread() through spr_PreviewMouseDown.
                spr_PreviewMouseDown(ActiveSpread(), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Case Context_Edit_Clear.Name, Context_EditVI_Clear.Name
                Menu_Edit_Clear.PerformClick()
            Case Context_Edit_Find.Name
                Menu_Edit_Find.PerformClick()
            Case Context_Edit_Replace.Name
                Menu_Edit_Replace.PerformClick()
            ' The bare VarInfo entries open the same Name page as Context_Edit_VarInfo_Name.
            Case Context_Edit_VarInfo.Name, Context_EditVI_VarInfo.Name
                Menu_Data_VariableInfo_Name.PerformClick()
            Case Context_Edit_VarInfo_Name.Name
                Menu_Data_VariableInfo_Name.PerformClick()
            Case Context_Edit_VarInfo_Label.Name
                Menu_Data_VariableInfo_Label.PerformClick()
            Case Context_Edit_VarInfo_DataType.Name
                Menu_Data_VariableInfo_DataType.PerformClick()
            Case Context_Edit_VarInfo_Format.Name
                Menu_Data_VariableInfo_Format.PerformClick()
            Case Context_Edit_VarInfo_ValueLabels.Name
                Menu_Data_VariableInfo_ValueLabel.PerformClick()
            Case Context_Edit_VarInfo_SummaryStats.Name
                Menu_Data_VariableInfo_SummaryStats.PerformClick()
            Case Context_Edit_VarInfo_Transformation.Name
                Menu_Data_VariableInfo_Transformation.PerformClick()
            Case Context_Edit_VarInfo_Missing.Name
                Menu_Data_VariableInfo_Missing.PerformClick()
            Case Context_Edit_VarInfo_Notes.Name
                Menu_Data_VariableInfo_Notes.PerformClick()
            Case Context_Edit_VarInfo_Misc.Name
                Dim Column As Integer

                ' In Primary view each variable is a row of VarInfoSheetVertical. Otherwise it is a column
                ' of DataSheet, so the active index is read from whichever grid shows
                ' variables.
                If (ViewMode = ImportSettings.ViewMode2.Primary) Then
                    Column = VarInfoSheetVertical.ActiveRowIndex
                Else
                    Column = DataSheet.ActiveColumnIndex
                End If

                ' Maps the active index onto the same VariableInfo commands as the entries above.
                ' For example, index 3 opens Format, and 9 calls FilterSubs(6). Any index outside
                ' 0 to 9 does nothing.
                Select Case (Column)
                    Case 0
                        Menu_Data_VariableInfo_Name.PerformClick()
                    Case 1
                        Menu_Data_VariableInfo_Label.PerformClick()
                    Case 2
                        Menu_Data_VariableInfo_DataType.PerformClick()
                    Case 3
                        Menu_Data_VariableInfo_Format.PerformClick()
                    Case 4
                        Menu_Data_VariableInfo_ValueLabel.PerformClick()
                    Case 5
                        Menu_Data_VariableInfo_SummaryStats.PerformClick()
                    Case 6
                        Menu_Data_VariableInfo_Transformation.PerformClick()
                    Case 7
                        Menu_Data_VariableInfo_Missing.PerformClick()
                    Case 8
                        Menu_Data_VariableInfo_Notes.PerformClick()
                    Case 9
                        FilterSubs(6)
                End Select
            Case Context_Edit_Font.Name
                Menu_Data_Font.PerformClick()
            Case Context_Edit_CharFormat_Bold.Name
                Menu_Data_Char_Bold.PerformClick()
            Case Context_Edit_CharFormat_Italics.Name, Context_EditVI_CharFormat_Italics.Name
                Menu_Data_Char_Italics.PerformClick()
            Case Context_Edit_CharFormat_Underline.Name, Context_EditVI_CharFormat_Underline.Name
                Menu_Data_Char_Underline.PerformClick()
            Case Context_Edit_Transformations_Edit.Name
                Menu_Data_Transformations_Edit.PerformClick()
            Case Context_Edit_Transformations_IfThenEdit.Name
                Menu_Data_Transformations_IfThenEdit.PerformClick()
            Case Context_Edit_Transformations_Convert.Name
                Menu_Data_Transformations_Convert.PerformClick()
            Case Context_Edit_Transformations_Recalc.Name
                Menu_Data_Transformations_Recalc.PerformClick()
            Case Context_Edit_Transformations_RecalcAll.Name
                Menu_Data_Transformations_RecalcAll.PerformClick()
            Case Context_Edit_Transformations_Set_BLANKS_TO_ZERO.Name
                Menu_Data_Transformations_Set_BLANKS_TO_ZERO.PerformClick()
            Case Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE.Name
                Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE.PerformClick()
            Case Context_Edit_Insert.Name
                Menu_Edit_Insert.PerformClick()
            Case Context_Edit_Delete.Name
                Menu_Edit_Delete.PerformClick()
            Case Context_Edit_ResizeRC_Data.Name
                Menu_Edit_ResizeRC_Data.PerformClick()
            Case Context_Edit_ResizeRC_DataTitles.Name
                Menu_Edit_ResizeRC_DataTitles.PerformClick()
            Case Context_Edit_ResizeRC_Defaults.Name
                Menu_Edit_ResizeRC_Defaults.PerformClick()
            Case Context_Edit_Sort.Name
                Menu_Data_Sort.PerformClick()
            Case Context_Edit_Fill.Name
                Menu_Data_Fill.PerformClick()
        End Select
    End Sub
    ''' <summary>
    ''' Recursively subscribes every leaf ToolStripMenuItem under item to the Click handler chosen
    ''' by kind. Items with drop-down children are not subscribed themselves; instead their children
    ''' are visited with the same kind. Items that are not a ToolStripMenuItem, such as separators,
    ''' get nothing. AddHandler adds a new subscription on every call, so running this twice over
    ''' one tree makes each click run its handler twice.
    ''' </summary>
    Private Sub AttachContextHandlers(ByRef item As System.Windows.Forms.ToolStripItem, ByVal kind As MenuHelpers.MenuKind)
        Dim ToolStripFlag As Boolean
        Dim MenuItemFlag As Boolean
        Dim TMenu As ToolStripItem

        If (TypeOf item Is System.Windows.Forms.ToolStripMenuItem) Then
            MenuItemFlag = True
            ' ToolStripFlag marks a leaf, which is a menu item with no drop-down items.
            If (CType(item, System.Windows.Forms.ToolStripMenuItem).DropDownItems.Count = 0) Then
                ToolStripFlag = True
            End If
        End If

        If (ToolStripFlag) Then
            Select Case (kind)
                Case MenuHelpers.MenuKind.File
                    AddHandler item.Click, AddressOf HandleMenuClick
                Case MenuHelpers.MenuKind.Edit
                    AddHandler item.Click, AddressOf OnEditMenuClick
                Case MenuHelpers.MenuKind.Combo
                    AddHandler item.Click, AddressOf OnComboMenuClick
                Case MenuHelpers.MenuKind.Data
                    ' Data items whose first two name characters match this string-table entry are
                    ' attached again as VariableInfo items instead of getting OnDataMenuClick.
                    If (Strings.Left(item.Name, 2) <> StringTable2.GetText(265361)) Then
                        AddHandler item.Click, AddressOf OnDataMenuClick
                    Else
                        ' Recursing with the VariableInfo kind reaches the case below, so such an
                        ' item gets Constants.VariableInfo_Click only, not OnDataMenuClick.
                        AttachContextHandlers(item, MenuHelpers.MenuKind.VariableInfo)
                    End If
                Case MenuHelpers.MenuKind.VariableInfo
                    AddHandler item.Click, AddressOf Constants.VariableInfo_Click
                Case MenuHelpers.MenuKind.Help
                    AddHandler item.Click, AddressOf OnHelpMenuClick
                Case MenuHelpers.MenuKind.Context
                    AddHandler item.Click, AddressOf ContextMenuItem_Click
            End Select
        ElseIf (MenuItemFlag) Then
            ' Every child gets the same kind, so a submenu's items receive the handler of the
            ' top-level menu they sit under.
            For Each TMenu In CType(item, System.Windows.Forms.ToolStripMenuItem).DropDownItems
                AttachContextHandlers(TMenu, kind)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs the file command numbered Id. Id 0 resets file info and workbook, 1 opens and 2
    ''' imports, and 3 to 10 and 22 to 41 load recent and example entries. Ids 11 to 15 save, 16 and
    ''' 17 print, 18 runs print setup, and 19 edits the database description. Id 20 runs
    ''' ExitHelpers.SaveFileOrPrompt, and 21 picks an example from a dialog. Other Ids do nothing.
    ''' </summary>
    Public Sub FileSubs(ByRef Id As Integer)
        Dim iRet As Integer
        Dim fileName As String
        Dim OkFlag As Boolean
        Dim mode As ImportSettings.LoadMode
        Dim Command1() As String
        Dim filterFunc As String

        Select Case Id
            Case 0
                ' The command goes ahead only when SaveMaybe returns 0.
                If (SaveMaybe() = 0) Then
                    ResetFileInfo()
                    ResetWorkbook()
                    tabCtrl.Focus()

                    ' When SaveMaybe returns non-zero, nothing is reset and this command is not
                    ' recorded.
                    MacroRecorder.RecordCommand(5002)
                End If
            Case 1, 2
                ' Ids 1 and 2 share one path and differ only in the LoadMode given to
                ' ChooseExportFile.
                If (Id = 2) Then
                    mode = ImportSettings.LoadMode.Import
                Else
                    mode = ImportSettings.LoadMode.Open
                End If

                If (SaveMaybe() = 0) Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                    ' The chooser is given the first entry of ReportSettings.ReportLayout.Name
                    ' along with mode and _filePath; fileName and OkFlag are used after the call.
                    fileName = ReportSettings.ReportLayout.Name(0)
                    ExportHelpers.ChooseExportFile(fileName, OkFlag, mode, _filePath)
                    ' Loading runs only when OkFlag is False after the call; then fileName becomes
                    ' CurrentFile.Name(0) and LoadFileInfo(False) loads it.
                    If (Not OkFlag) Then
                        CurrentFile.Name(0) = fileName
                        LoadFileInfo(False)
                    End If

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
            Case 3 To 10, 22 To 41
                If (SaveMaybe() = 0) Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ReDim Command1(0)

                    ' The two lists are offset differently. Id 3 reads _recentFileItems(1) and Id
                    ' 10 reads (8), while Id 22 reads _exampleMenuItems(1) and Id 41 reads (20).
                    ' Each item keeps its path in ToolTipText and the filter passed to
                    ' FillFileInfo in Tag.
                    If (Id <= 10) Then
                        fileName = Trim(_recentFileItems(Id - 2).ToolTipText)
                        filterFunc = CStr(_recentFileItems(Id - 2).Tag)
                    Else
                        fileName = Trim(_exampleMenuItems(Id - 21).ToolTipText)
                        filterFunc = CStr(_exampleMenuItems(Id - 21).Tag)
                    End If

                    ' An entry with empty path text shows a message instead of loading, and
                    ' CurrentFile is left unchanged.
                    If (FileHelpers.TextLength(fileName) <> 0) Then
                        ' CurrentFile is rebuilt from DefaultFile.Clone() before FillFileInfo, so
                        ' settings of the previously loaded file are not the starting point.
                        CurrentFile = CType(DefaultFile.Clone(), ImportSettings.FileInfoType)

                        ' The Tag is upper-cased before it is compared with the string-table
                        ' entry, and a match sets IsExample.
                        If (UCase(filterFunc) = StringTable2.GetText(265366)) Then
                            CurrentFile.IsExample = True
                        End If

                        ExportHelpers.FillFileInfo(fileName, CurrentFile, filterFunc)

                        LoadFileInfo(False)
                    Else
                        MessageBox.Show(StringTable2.GetText(265375))
                    End If
                End If
            Case 11
                ' Id 11 records 5006 unless _isLocked is set; unlike Ids 12 to 15, it does not
                ' look at _isUntitled.
                iRet = SaveCurrentFile()

                If (Not _isLocked) Then
                    MacroRecorder.RecordCommand(5006)
                End If
            Case 12
                iRet = SaveFileAs(ImportSettings.DataSection.Standard)
                ' And evaluates both flags, so the command is recorded only when the file is
                ' neither untitled nor locked.
                If (Not _isUntitled And Not _isLocked) Then
                    MacroRecorder.RecordCommand(5007)
                End If
            Case 13
                iRet = SaveFileAs(ImportSettings.DataSection.Menu)
                If (Not _isUntitled And Not _isLocked) Then
                    MacroRecorder.RecordCommand(5007)
                End If
                ' MENU_PARAM_FLAG is cleared after Ids 13 and 15 whatever SaveFileAs returned.
                ReportSettings.SheetState.MENU_PARAM_FLAG = False
            Case 14
                ' Ids 14 and 15 both record 5005, just as Ids 12 and 13 both record 5007; only the
                ' DataSection passed differs.
                iRet = SaveFileAs(ImportSettings.DataSection.Subset)
                If (Not _isUntitled And Not _isLocked) Then
                    MacroRecorder.RecordCommand(5005)
                End If
            Case 15
                iRet = SaveFileAs(ImportSettings.DataSection.SubsetExport)
                If (Not _isUntitled And Not _isLocked) Then
                    MacroRecorder.RecordCommand(5005)
                End If
                ReportSettings.SheetState.MENU_PARAM_FLAG = False
            Case 16
                ' Ids 16 and 17 differ only in the Boolean passed to PrintSheetWithPreview.
                ExportHelpers.PrintSheetWithPreview(_printInfo, False)
            Case 17
                ExportHelpers.PrintSheetWithPreview(_printInfo, True)
            Case 18
                ExportHelpers.DoPrintSetupStuff()
            Case 19
                AppContext.ChartFormFactory.GetDataNoteMeta().EditDatabaseDescription()
            Case 20
                System.Windows.Forms.Application.DoEvents()

                ' IsRefreshing is cleared after pending messages are processed and before
                ' SaveFileOrPrompt runs.
                IsRefreshing = False
                ExitHelpers.SaveFileOrPrompt()
            Case 21
                If (SaveMaybe() = 0) Then
                    Dim DataForm As New ExampleLoadFrm

                    ' Only an OK result loads anything; any other result goes straight to Dispose.
                    If (DataForm.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                        If (FileHelpers.TextLength(DataForm.Selection) <> 0) Then
                            CurrentFile = CType(DefaultFile.Clone(), ImportSettings.FileInfoType)

                            CurrentFile.IsExample = True

                            ' The dialog path passes an empty filter, while the menu example
                            ' entries pass their Tag.
                            ExportHelpers.FillFileInfo(DataForm.Selection, CurrentFile, "")

                            LoadFileInfo(False)
                        Else
                            MessageBox.Show(StringTable2.GetText(265375))
                        End If
                    End If

                    ' Dispose runs whatever the dialog returned, because the form is created for
                    ' this one modal showing.
                    DataForm.Dispose()
                End If
        End Select

    End Sub
End Class
End Namespace
