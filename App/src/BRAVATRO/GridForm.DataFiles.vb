' Handles a grid form's data-file work: collapsing and expanding the variable panel, locking
' recalculation at opening, routing transformation and filter edits to their editors, and opening
' and saving data files. LoadFileInfo drives an open. It calls OpenDataFile, which reports back
' through ErrorOccurred, _openCancelled and a replaced CurrentFile. It then copies CurrentFile
' into ReportSettings.ReportLayout, validates filter conditions, recalculates transformations and
' sizes the row header. SetRecalcLocked and LoadFileInfo clear GrdFrmLoadedFlag while they change
' controls and restore the saved value afterwards; OnSplitterMoved does nothing while that flag is
' False. SaveDataFile writes according to _previousFileInfo and reports its outcome in _isLocked
' and _isUntitled.
Imports Charting

Namespace BRAVATRO
    Partial Public NotInheritable Class GridForm
        Inherits Form

        ''' <summary>
        ''' Raised to True around condition validation and around transformation recalculation in
        ''' LoadFileInfo, and lowered again after each; it is not read in this code.
        ''' </summary>
        Friend _isApplyingFilter As Boolean
        ''' <summary>
        ''' Describes the file SaveDataFile writes; its Type picks the writer, and the non-library
        ''' path replaces it with the save class's ImportInfo.
        ''' </summary>
        Friend _previousFileInfo As ImportSettings.FileInfoType
        ''' <summary>
        ''' Set by OpenDataFile when the import dialog returns anything but OK; LoadFileInfo checks
        ''' it to stop before copying the layout or setting the status.
        ''' </summary>
        Friend _openCancelled As Boolean

        ''' <summary>
        ''' Treats the panel as collapsed only when the splitter sits exactly at Panel1MinSize, and
        ''' as expanded at any other distance. Each branch sets the button image, tooltip,
        ''' formula-view button, short-collapse state and menu text.
        ''' </summary>
        Private Sub OnSplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
            If Not GrdFrmLoadedFlag Then
                Exit Sub
            End If
            Dim btt As ToolTip
            Dim ctl As Control
            If SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize Then
                btt_VV_Expand.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1.0#, True)
                btt = ToolTipMain
                ctl = btt_VV_Expand
                ToolTipHelper.SetButtonToolTip(btt, ctl, ReportSettings.ToolTipTexts(34))
                SetFormulaViewButton(CType(ctl, RENLEVO1.ButtonNC))
                cmd_VV_Toggle_CollapseShort(btt)
                Menu_View_VarInfo_Expanded.Text = StringTable2.GetText(193474)
            Else
                ' Only recorded on the expanded branch, so the stored distance is never the
                ' collapsed minimum.
                _lastSplitterDistance = SplitContainer1.SplitterDistance
                btt_VV_Expand.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1.0#, True)
                btt = ToolTipMain
                ctl = btt_VV_Expand
                ToolTipHelper.SetButtonToolTip(btt, ctl, ReportSettings.ToolTipTexts(35))
                SetFormulaViewButton(CType(ctl, RENLEVO1.ButtonNC))
                cmd_VV_Toggle_CollapseShort(btt)
                Menu_View_VarInfo_Expanded.Text = StringTable2.GetText(268932)
            End If
            ' The menu item copies whichever image the branch above set, so menu and button always
            ' match.
            Menu_View_VarInfo_Expanded.Image = btt_VV_Expand.Image
            AvailableVars.Refresh()
        End Sub

        ''' <summary>
        ''' State True marks calculation at opening in all three check controls and in
        ''' TransformTable, and disables the top command and both recalc-all entries; False reverses
        ''' each of these.
        ''' </summary>
        Friend Sub SetRecalcLocked(ByVal State As Boolean, ByVal TurnOff As Boolean)
            Dim SavedLoadedFlag As Boolean
            SavedLoadedFlag = GrdFrmLoadedFlag
            ' Checked changes made here happen with the loaded flag cleared, and the saved value
            ' is put back before the undo step.
            GrdFrmLoadedFlag = False
            Option_CalcAtOpening.Checked = State
            TransformTable.CalcAtOpening = State
            cmd_FO_Top.Enabled = Not State
            MenuContextCalcAtOpening.Checked = State
            Menu_Data_Variables_CalcAtOpening.Checked = State
            Menu_Data_Transformations_RecalcAll.Enabled = Not State
            Context_Edit_Transformations_RecalcAll.Enabled = Not State
            GrdFrmLoadedFlag = SavedLoadedFlag
            ' Only when TurnOff is set is the new state passed to the spread's UndoManager as a
            ' SetCalcAtOpeningAreaType action.
            If TurnOff Then
                Dim SLI As New SetCalcAtOpeningAreaType(State)
                FpSpread1.UndoManager.PerformUndoAction(SLI)
            End If
        End Sub


        ''' <summary>
        ''' TransColumn 0 means no variable was given, so one is prompted for through VarSelFrm; any
        ''' result but OK ends without an editor.
        ''' </summary>
        Public Sub EditTransform(ByVal TransColumn As Integer, ByVal [Type] As Integer)
            Dim a As String
            Dim vInfo As ImportSettings.VarInfoType
            If TransColumn = 0 Then
                Dim dr As DialogResult = VarSelFrm.PromptForVariable(TransColumn, ImportSettings.VariableField.Header2, True, StringTable2.GetText(266121), Me)
                If dr <> DialogResult.OK Then
                    Exit Sub
                End If
            End If
            ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Header2, TransColumn, vInfo)
            Dim S2 As String = vInfo.Transform
            ' A single leading character matching that table string is stripped before the prefix
            ' test.
            If Strings.Left(S2, 1) = StringTable2.GetText(175867) Then S2 = S2.Remove(0, 1)
            ' Compares at most seven upper-cased characters of the trimmed formula, after two
            ' replacements map variant spellings to one common string. The prefix test comes
            ' first, so Type = 2 with a formula matching the first prefix still opens
            ' ShowForTransform.
            a = UCase(Strings.Left(Trim(S2), 7))
            a = Replace(a, StringTable2.GetText(268981), StringTable2.GetText(37187))
            a = Replace(a, StringTable2.GetText(268984), StringTable2.GetText(37187))
            If a = StringTable2.GetText(268987) Or [Type] = 1 Then
                AppContext.ChartFormFactory.LogTrans.ShowForTransform(Me, vInfo.Transform, TransColumn)
            ElseIf a = StringTable2.GetText(269002) Or [Type] = 2 Then
                AppContext.ChartFormFactory.LogTrans.ShowForVariable(Me, vInfo.Transform, TransColumn)
            Else
                ' With no recognised prefix and no forced Type, the formula editor opens; its If-Then
                ' and Recode buttons hand the formula on to that editor; OK or Cancel opens nothing more.
                Dim EditResult As ImportSettings.VarInfoResult = AppContext.ChartFormFactory.TransInfo.EditTransform(TransColumn)
                ' The follow-up editor receives EditResult.Transform, the formula returned by the
                ' editor, not the vInfo.Transform read above.
                If EditResult.VarInfoModificationCode = ImportSettings.VarTypeEnum.NewIfThenTransformation Then
                    AppContext.ChartFormFactory.LogTrans.ShowForTransform(Me, EditResult.Transform, TransColumn)
                ElseIf EditResult.VarInfoModificationCode = ImportSettings.VarTypeEnum.NewRecodeTransformation Then
                    AppContext.ChartFormFactory.LogTrans.ShowForVariable(Me, EditResult.Transform, TransColumn)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Positive VarToStart makes sure the filter has a condition on that variable before the
        ''' editor opens. -1 makes sure a None2 condition exists. 0 and other values open the editor
        ''' unchanged.
        ''' </summary>
        Public Sub EditFilter(ByVal VarToStart As Integer)
            Dim Found As Boolean
            Dim I1 As Integer
            If VarToStart > 0 Then
                ' Conditions are 1-based; with NumConditions 0 the loop is skipped and Found stays
                ' False.
                For I1 = 1 To Context.Filter.NumConditions
                    ' Matching is case-insensitive: the condition name is upper-cased and compared
                    ' with the pre-upper-cased name list.
                    If UCase(Context.Filter.Conditions(I1).VarName) = ReportSettings.UpperVarNames(VarToStart) Then
                        Found = True
                        Exit For
                    End If
                Next I1
                If Not Found Then
                    ' The name is cut to 20 characters for the ChoiceFrm texts; the condition
                    ' itself gets the full name.
                    Dim VarString As String = AppHelpers.TruncateString(ReportSettings.VarNames(VarToStart), 20)
                    Dim Cfrm As New ChoiceFrm(StringTable2.GetText(269017) & VarString & StringTable2.GetText(269068), StringTable2.GetText(269099) & VarString & StringTable2.GetText(269152), StringTable2.GetText(269175) & VarString & StringTable2.GetText(269294), StringTable2.GetText(269297))
                    ' Cancelling the choice leaves the filter as it was and returns without
                    ' opening the filter editor.
                    If Cfrm.ShowDialog() <> DialogResult.OK Then
                        Exit Sub
                    End If
                    If Cfrm.RadioButtonEqual.Checked Then
                        ConditionChecker.AddCondition(Context.Filter, ImportSettings.ConditionKind.Equal, ReportSettings.VarNames(VarToStart))
                    Else
                        ConditionChecker.AddCondition(Context.Filter, ImportSettings.ConditionKind.NotEqual, ReportSettings.VarNames(VarToStart))
                    End If
                End If
            ElseIf VarToStart = -1 Then
                For I1 = 1 To Context.Filter.NumConditions
                    If Context.Filter.Conditions(I1).ConditionType = ImportSettings.ConditionKind.None2 Then
                        Found = True
                        Exit For
                    End If
                Next I1
                If Not Found Then
                    ConditionChecker.AddCondition(Context.Filter, ImportSettings.ConditionKind.None2, "")
                End If
            End If
            AppContext.ChartFormFactory.FilterOpt.EditFilter(Context.Filter, VarToStart)
        End Sub

        ''' <summary>
        ''' Maps menu numbers onto filter actions: 2 and 4 clear filters or conditions and set a
        ''' status message, 3 opens the editor with no variable, 5 uses the active variable, 6 uses
        ''' -1. Case 1 and unknown numbers do nothing.
        ''' </summary>
        Public Sub FilterSubs(ByVal SubNo As Integer)
            Try
                Select Case SubNo
                    Case 1
                    Case 2
                        ConditionChecker.DeleteAllFilters()
                        MacroRecorder.SetStatusLabel((5021))
                    Case 3
                        EditFilter(0)
                    Case 4
                        ConditionChecker.DeleteAllConditions()
                        MacroRecorder.SetStatusLabel((5022))
                    Case 5
                        EditFilter(ExportHelpers.GetActiveIndex())
                    Case 6
                        EditFilter(-1)
                End Select
            Catch ex As Exception
                FpSpread1.ResumeLayout()
                Cursor.Current = Cursors.Default
            End Try
        End Sub


        Friend Sub LoadFileInfo(Optional ByVal InBackground As Boolean = False)
            Dim a As String
            Dim I1 As Integer
            Dim SavedLoadedFlag As Boolean
            Dim SavedUpdateShortFlag As Boolean
            ' Both flags are saved and cleared before the Try and restored after it, so they
            ' return to their prior values after success, cancellation or a caught error.
            SavedLoadedFlag = GrdFrmLoadedFlag
            SavedUpdateShortFlag = UpdateFPSVIShortFlag
            GrdFrmLoadedFlag = False
            UpdateFPSVIShortFlag = False
            Cursor.Current = Cursors.WaitCursor
            ErrorOccurred = False
            Try
                ' Work is done only when the first name is non-empty and LenTrim of it is
                ' non-zero; otherwise only the visibility and status steps after this block run.
                If CurrentFile.Name(0) > "" Then
                    If FileHelpers.LenTrim(CurrentFile.Name(0)) <> 0 Then
                        OpenDataFile(InBackground)
                        ' A failed open resets both file info and workbook and skips every later
                        ' step inside the Try.
                        If ErrorOccurred Then
                            ResetFileInfo()
                            ResetWorkbook()
                            Exit Try
                        End If
                        ' A cancelled open skips the rest without resetting, although OpenDataFile
                        ' has already replaced CurrentFile with the import form's info.
                        If _openCancelled Then
                            Exit Try
                        End If
                        ReportSettings.ReportLayout = CType(CurrentFile.Clone(), ImportSettings.FileInfoType)
                        If Not InBackground Then
                            ' Only RENLEVO_8 files go through SaveFileMenu; the two types get
                            ' different status messages, and background loads set neither.
                            If CurrentFile.Type = ValueModule._FileList.RENLEVO_8 Then
                                SaveFileMenu(ReportSettings.ReportLayout.Name(0))
                                MacroRecorder.SetStatusLabel((5003))
                            Else
                                MacroRecorder.SetStatusLabel((5004))
                            End If
                        End If
                        ExportHelpers.SetDataFound(True)
                        _isApplyingFilter = True
                        ' Edit mode depends on validation and RecalcOnOpen: success with
                        ' RecalcOnOpen True gives (True, False); any other combination passes True
                        ' as the second argument. For example, RecalcOnOpen False with failed
                        ' validation gives (False, True), the same as success.
                        If ConditionChecker.ValidateConditions(InBackground, True) Then
                            If Context.RecalcOnOpen Then
                                ConditionChecker.SetEditMode(True, False)
                            Else
                                ConditionChecker.SetEditMode(False, True)
                            End If
                        Else
                            ConditionChecker.SetEditMode(Context.RecalcOnOpen, True)
                        End If
                        ConditionChecker.SetFilterMode(Context.FilterOn, False)
                        Context.DataChanged = False
                        _isApplyingFilter = False
                        ' Transformation work runs only when some exist. With CalcAtOpening set,
                        ' every item from 1 to Count is recalculated in order.
                        If TransformTable.Count > 0 Then
                            _isApplyingFilter = True
                            FormulaHelpers.RefreshSelectionState()
                            If TransformTable.CalcAtOpening Then
                                For I1 = 1 To TransformTable.Count
                                    FormulaHelpers.RecalcTransform(False, TransformTable.Items(I1), False)
                                Next I1
                            End If
                            ' The message box and the forced variable panel appear only in
                            ' foreground loads, when UseVarNames or VariableRowsChanged is set.
                            If Not InBackground AndAlso (TransformTable.UseVarNames Or TransformTable.VariableRowsChanged) Then
                                a = StringTable2.GetText(269340)
                                a = a & StringTable2.GetText(269413)
                                a = a & StringTable2.GetText(269510)
                                a = a & StringTable2.GetText(269601)
                                a = a & StringTable2.GetText(269700)
                                a = a & StringTable2.GetText(269767)
                                MessageBox.Show(a, StringTable2.GetText(269882), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                If VarInfoShowingFlag = False Then
                                    SetVarInfoShowing(True)
                                End If
                            End If
                            _isApplyingFilter = False
                        End If
                        UpdateTitle()
                        FormatRowsAndSingleCol()
                        ' In Primary view with variable info showing, the data sheet copies the
                        ' row-header width from FpSpread2; otherwise it uses the computed label
                        ' width.
                        If VarInfoShowingFlag And ViewMode = ImportSettings.ViewMode2.Primary Then
                            DataSheet.RowHeader.Columns(0).Width = FpSpread2.ActiveSheet.RowHeader.Columns(0).Width
                        Else
                            DataSheet.RowHeader.Columns(0).Width = CSng(FindRowLabelWidth())
                        End If
                    End If
                End If
                ConditionChecker.EnsureActiveRowVisible()
                UpdateStatusLine(DataSheet.ActiveCell.Value)
                Application.DoEvents()
            Catch ex As Exception
                Dim ErrMess As String
                ' Error 57 selects one message and all other errors another; either way, file info
                ' and workbook are reset.
                Select Case Err.Number
                    Case 57
                        ErrMess = StringTable2.GetText(269925) & CurrentFile.Name(0) & StringTable2.GetText(269976)
                    Case Else
                        ErrMess = StringTable2.GetText(270069) & CurrentFile.Name(0) & StringTable2.GetText(270164)
                End Select
                If ErrMess > "" Then
                    MessageBox.Show(ErrMess, StringTable2.GetText(265176), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ResetFileInfo()
                ResetWorkbook()
            End Try
            ' These steps run after every path through the Try, including a missing file name, a
            ' cancel or a caught error.
            ExportHelpers.UndoRedoDemand()
            GrdFrmLoadedFlag = SavedLoadedFlag
            UpdateFPSVIShortFlag = SavedUpdateShortFlag
            Me.Refresh()
            FpSpread1.Focus()
            SetSheetTop(True)
            Cursor.Current = Cursors.Default
        End Sub

        Public Sub OpenDataFile(ByVal InBackground As Boolean)
            ' A background import never shows the dialog, so DR is set to OK after it.
            FileMenuBuilt = True
            ErrorOccurred = False
            _openCancelled = False
            Application.DoEvents()
            Dim LClass As ImportForm
            Dim LCFlag As Boolean
            Dim DR As DialogResult
            Select Case CurrentFile.Type
                Case ValueModule._FileList.RENLEVO_8
                    ExportHelpers.LoadLibrary(CurrentFile.Name(0), ErrorOccurred)
                    If ErrorOccurred Then
                        Exit Sub
                    End If
                Case Else
                    FrameNavigator.PrepareForNewMessages()
                    LClass = New ImportForm(CurrentFile)
                    If Not LClass.HasError Then
                        If Not InBackground Then
                            DR = LClass.ShowDialog()
                        Else
                            LClass.RunImport(True)
                            DR = DialogResult.OK
                        End If
                        If DR <> DialogResult.OK Then
                            _openCancelled = True
                        End If
                    End If
                    ' HasError is read again after the dialog or background run, so errors raised
                    ' during the import also count. CurrentFile is replaced with the import form's
                    ' info before disposal, even on error or cancel.
                    LCFlag = LClass.HasError
                    CurrentFile = CType(LClass.ImportInfo.Clone(), ImportSettings.FileInfoType)
                    LClass.Dispose()
                    If LCFlag Then
                        ErrorOccurred = True
                        Exit Sub
                    End If
                    If _openCancelled Then
                        Exit Sub
                    End If
            End Select
            Application.DoEvents()
            ' Row count, change flag and truncation state are reset only after a successful
            ' library load or a completed import.
            ReportSettings.HighestRow = 0
            Context.DataChanged = False
            WorkbookState.IsTruncated = False
        End Sub


        ''' <summary>
        ''' F is used only for RENLEVO_8 library writes; every other type is saved by
        ''' SaveDataFileClass from _previousFileInfo. _isLocked and _isUntitled are cleared first
        ''' and then carry the result: GetOutOfSub sets _isLocked, HasProblem sets _isUntitled.
        ''' </summary>
        Public Sub SaveDataFile(ByVal F As String)
            _isLocked = False
            _isUntitled = False
            Application.DoEvents()
            Dim LClass As SaveDataFileClass
            Dim LCFlag As Boolean
            Dim SaveProblem As Boolean
            Select Case _previousFileInfo.Type
                Case ValueModule._FileList.RENLEVO_8
                    ' _isLocked is passed to WriteLibrary, and a True value afterwards stops
                    ' before any state is reset.
                    ExportHelpers.WriteLibrary(F, _isLocked, False)
                    If _isLocked Then
                        Exit Sub
                    End If
                    ' A quick write leaves HighestRow, DataChanged and IsTruncated unchanged; a
                    ' full write resets all three.
                    If Not ReportSettings.SheetState.QuickWrite Then
                        ReportSettings.HighestRow = 0
                        Context.DataChanged = False
                        WorkbookState.IsTruncated = False
                    End If
                Case Else
                    LClass = New SaveDataFileClass()
                    LClass.InitializeSaveDataFile(_previousFileInfo, False)
                    LCFlag = LClass.GetOutOfSub
                    SaveProblem = LClass.HasProblem
                    ' _previousFileInfo is replaced before the outcome checks, so it changes even
                    ' when the save stops early.
                    _previousFileInfo = CType(LClass.ImportInfo.Clone(), ImportSettings.FileInfoType)
                    LClass.Dispose()
                    If LCFlag Then
                        _isLocked = True
                        Exit Sub
                    End If
                    If SaveProblem Then
                        _isUntitled = True
                        Exit Sub
                    End If
            End Select
            Application.DoEvents()
        End Sub

    End Class
End Namespace
