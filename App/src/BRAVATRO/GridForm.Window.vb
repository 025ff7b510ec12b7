' Opens the startup file named in ReportSettings.LibraryName when the grid window is first shown,
' and keeps the window's keyboard, activation, resize and close behaviour in step with the rest of
' the application. A matching startup file is handed to MacroRecorder.OpenFile. Any other file is
' described into CurrentFile and loaded through LoadFileInfo. WorkBooks_Init and ReloadWorkbook
' rebuild the workbook and share ErrorOccurred as their failure signal. UpdateTitle builds the
' caption from ReportSettings, and ConfirmClose routes closing through an exit dialog unless
' ReportSettings.ShutDownFlag is set, in which case it saves the view settings.
Imports FarPoint.Win.Spread
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decides which spreadsheet gets focus and the navigation step when Enter or Tab leaves
    ''' cmbFormula.
    ''' </summary>
    Friend ActivePane As ImportSettings.EditTarget
    ''' <summary>
    ''' ReloadWorkbook calls FileMenuUpdate whenever this is False.
    ''' </summary>
    Private FileMenuBuilt As Boolean
    Friend CurrentFile As ImportSettings.FileInfoType
    ''' <summary>
    ''' Template that is cloned into CurrentFile before FillFileInfo describes a startup file.
    ''' </summary>
    Friend DefaultFile As ImportSettings.FileInfoType
    ''' <summary>
    ''' Set by the Catch in WorkBooks_Init; ReloadWorkbook checks it after LoadFileInfo to reach its
    ''' own error handling.
    ''' </summary>
    Friend ErrorOccurred As Boolean
    Friend Context As ImportSettings.SavData
    Friend WorkbookState As ImportSettings.ValueLabelSet
    Friend Preferences As ImportSettings.PreferenceSet
    ''' <summary>
    ''' These three flags are persisted per form in ConfirmClose on shutdown.
    ''' </summary>
    Private ShowToolbar As Boolean
    Private ShowStatusBar As Boolean
    Private ShowRuler As Boolean

    ''' <summary>
    ''' Runs on the Shown event, so the startup file is opened only after the window is on screen.
    ''' </summary>
    Private Sub OpenFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim Fn, FnEndText, Msg As String

        ' Names shorter than four characters skip straight to the focus steps, which keeps the
        ' four-character Right() test below meaningful.
        If ReportSettings.LibraryName.Length >= 4 Then
            FormatHelpers.TrimString(ReportSettings.LibraryName, StringTable2.GetText(175864))

            Fn = ReportSettings.LibraryName
            ' Upper-casing only the name side makes the suffix test ignore the case of the typed
            ' name.
            FnEndText = Microsoft.VisualBasic.Right(UCase(Fn), 4)
            Msg = ""
            If FnEndText = StringTable2.GetText(264736) Then

                ' A name that lacks the table text is prefixed with the startup path plus that
                ' text.
                If InStr(Fn, StringTable2.GetText(148695)) = 0 Then
                    Fn = ReportSettings.SelectionCache.StartupPath & StringTable2.GetText(148695) & Fn
                End If

            End If
            If FileHelpers.FileExists(Fn) <> 0 Then

                ' For this suffix the grid is prepared here, the file goes to
                ' MacroRecorder.OpenFile, and Exit Sub skips the shared focus steps below.
                If FnEndText = StringTable2.GetText(264736) Then
                    Me.Refresh()
                    FpSpread1.Focus()
                    SetDialogActive(True)

                    cmbCellValue.SelectionLength = 0

                    FrameNavigator.VarInfoShiftCntrl()

                    MacroRecorder.OpenFile(Fn)
                    Exit Sub
                Else
                    Me.CurrentFile = CType(DefaultFile.Clone(), ImportSettings.FileInfoType)
                    ExportHelpers.FillFileInfo(ReportSettings.LibraryName, CurrentFile, "")

                    ' Untitled after FillFileInfo means no type was recognised, so the file info
                    ' is reset and an error box is shown instead of loading.
                    If CurrentFile.Type <> ValueModule._FileList.Untitled Then
                        LoadFileInfo(False)
                    Else
                        ResetFileInfo()
                        Msg = StringTable2.GetText(264745) & FormatHelpers.GetFnPath(Fn, False) & StringTable2.GetText(264764)
                        MessageBox.Show(Msg, StringTable2.GetText(264819), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End If
                End If
            Else
                Msg = StringTable2.GetText(264745) & FormatHelpers.GetFnPath(Fn, False) & StringTable2.GetText(264858)
                MessageBox.Show(Msg, StringTable2.GetText(264891), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
        End If

        ' Reached on every path except the MacroRecorder exit, including short names and missing
        ' files.
        Me.Refresh()
        FpSpread1.Focus()

        SetDialogActive(True)

        cmbCellValue.SelectionLength = 0
        FrameNavigator.VarInfoShiftCntrl()
        ' Only a value of 1 shows the getting-started form, owned by this window.
        If ReportSettings.GettingStartedFlag = 1 Then
            AppContext.ChartFormFactory.GettingStartedFrm._ownerForm = Me
            AppHelpers.UpdateForm(AppContext.ChartFormFactory.GettingStartedFrm)
        End If

    End Sub


    ''' <summary>
    ''' Returning True consumes the key, so the focused control never sees it. Keys not listed fall
    ''' through to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As Keys) As Boolean
        ' Add your own keyboard handling in this method if you like.
        If Me.cmbFormula.Focused Then
            Select Case keyData
                ' Enter or Tab, with or without Shift, first sends focus back to the active pane.
                ' HandleNavigationKey then moves its active cell, and ShowActiveCell scrolls that
                ' cell into view.
                Case Keys.Enter, Keys.Tab, Keys.Enter Or Keys.Shift, Keys.Tab Or Keys.Shift
                    If ActivePane = ImportSettings.EditTarget.Grid Then
                        Me.FpSpread1.Focus()
                    Else
                        Me.FpSpread2.Focus()
                    End If
                    If ActivePane = ImportSettings.EditTarget.Grid Then
                        Me.HandleNavigationKey(keyData, Me.DataSheet)
                        Me.FpSpread1.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    Else
                        Me.HandleNavigationKey(keyData, Me.FpSpread2.ActiveSheet)
                        Me.FpSpread2.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    End If

                    Return True
            End Select

        ElseIf Me.FpSpread2.Focused Then
            Select Case keyData
                ' FpSpread2 also routes Up and Down through HandleNavigationKey. FpSpread1 keeps
                ' its default key handling.
                Case Keys.Up, Keys.Down, Keys.Enter, Keys.Tab, Keys.Enter Or Keys.Shift, Keys.Tab Or Keys.Shift
                    Me.HandleNavigationKey(keyData, Me.FpSpread2.ActiveSheet)
                    Me.FpSpread2.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    Return True
            End Select
        End If
        ' If you did not handle this key, call the base class
        ' implementation of this method.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Windows sends this message when the application gains or loses activation.
        Const WM_ACTIVATEAPP As Integer = 28

        If m.Msg = WM_ACTIVATEAPP Then
            ' A nonzero WParam means the application is being activated. The floating forms are
            ' topmost only while it is active, so they do not cover other programs.
            If Not (m.WParam.ToInt32 = 0) Then
                If Preferences.FloatFlag Then
                    AppContext.ChartFormFactory.ToolBarsFrm.TopMost = True
                End If
                If ReportSettings.SelectFormState = 1 Then
                    AppContext.ChartFormFactory.SelectRENLEVOFrm.TopMost = True
                End If
            Else
                If Preferences.FloatFlag Then
                    AppContext.ChartFormFactory.ToolBarsFrm.TopMost = False
                End If
                If ReportSettings.SelectFormState = 1 Then
                    AppContext.ChartFormFactory.SelectRENLEVOFrm.TopMost = False
                End If
            End If
        End If
        ' Every message, handled or not, still reaches the base window procedure.
        MyBase.WndProc(m)

    End Sub

    Public Sub WorkBooks_Init()

        ' The saved flag is restored after the Try, so a failed rebuild still leaves it as the
        ' caller had it.
        Dim Cur_UFG_LockedFlag As Boolean = GrdFrmLoadedFlag

        Try

            FpSpread1.SuspendLayout()

            GrdFrmLoadedFlag = False

            ' ReDim without Preserve clears these arrays and sizes them to SortColumnIndex as the
            ' upper bound. For example, 9 gives ten elements, 0 to 9.
            ReDim ReportSettings.FormulaAreaString(ReportSettings.SortColumnIndex)
            ReDim ReportSettings.IndexName(ReportSettings.SortColumnIndex)
            ReDim ReportSettings.GridType(ReportSettings.SortColumnIndex)
            ReDim ReportSettings.ColumnKinds(ReportSettings.SortColumnIndex)

            InitializeSheets()

            SpreadSheetInit()

            SetWorkBook_SerialNumLabel()

            ' One VarInfoSheet column per data column, and one vertical row per such column. For
            ' example, 12 data columns give 12 rows.
            VarInfoSheet.ColumnCount = DataSheet.ColumnCount
            VarInfoSheetVertical.RowCount = VarInfoSheet.ColumnCount
            ' The name lists the dialogs read, one per (empty) variable.
            ExportHelpers.SaveVariableInfo(True)

            UpdateStatusLabels()

            ResetUndo()

            Menu_Edit_Insert.Enabled = True
            Menu_Edit_Delete.Enabled = True
            Menu_Data_Fill.Enabled = True
            Menu_Data_Font.Enabled = True

            FpSpread1.ResumeLayout()

        Catch ex As Exception 'Open workbooks problems
            Cursor.Current = Cursors.Default
            ' The exception is swallowed here; callers learn of the failure only through
            ' ErrorOccurred.
            ErrorOccurred = True
            FpSpread1.ResumeLayout() 'must unlock form, so I can exit
        End Try
        '------------------------------------------------------------------------
        GrdFrmLoadedFlag = Cur_UFG_LockedFlag
        'if the global variable was active before entering this code, let it stay active
        '------------------------------------------------------------------------------

    End Sub

    Friend Sub UpdateTitle()
        Dim WardTitle As String

        ' Trim drops surrounding spaces, for example when SheetName or TitlePrefix is empty.
        If ReportSettings.SheetInfo.IsStandalone Then
            WardTitle = Trim(StringTable2.GetText(264961) + ReportSettings.SheetInfo.SheetName)
        Else
            WardTitle = Trim(ReportSettings.TitlePrefix + StringTable2.GetText(264982) + ReportSettings.SheetInfo.SheetName)
        End If

        If ReportSettings.ReportLayout.Type = ValueModule._FileList.RENLEVO_8 Then
            ' RENLEVO_8 layouts show Name(7) for examples and Name(3) otherwise. Untitled layouts
            ' get a fixed suffix, and all other types use Name(3).
            If ReportSettings.ReportLayout.IsExample Then
                Me.Text = WardTitle + StringTable2.GetText(264995) + ReportSettings.ReportLayout.Name(7) + StringTable2.GetText(177008)
            Else
                Me.Text = WardTitle + StringTable2.GetText(265032) + ReportSettings.ReportLayout.Name(3) + StringTable2.GetText(177008)
            End If
        ElseIf ReportSettings.ReportLayout.Type = ValueModule._FileList.Untitled Then
            Me.Text = WardTitle + StringTable2.GetText(265041)
        Else
            Me.Text = WardTitle + StringTable2.GetText(265068) + ReportSettings.ReportLayout.Name(3) + StringTable2.GetText(177008)
        End If

    End Sub

    Friend Sub ReloadWorkbook()

        Try
            Cursor.Current = Cursors.WaitCursor

            If Not FileMenuBuilt Then
                FileMenuUpdate()
            End If

            ' ResetWorkbook runs before LoadFileInfo so the file loads into an emptied workbook.
            ResetWorkbook()
            LoadFileInfo(False)

            If ErrorOccurred Then
                ' Raising here jumps into the Catch, so a load failure is reported the same way as
                ' a thrown exception.
                Err.Raise(Err.Number)
            End If 'this is a quick way out of sub

        Catch Ex As Exception
            ' After a failure the workbook is reset again, so no partly loaded data stays on
            ' screen.
            ResetWorkbook()

            MessageBox.Show(StringTable2.GetText(265105) + ErrorToString(Err.Number), StringTable2.GetText(265176), MessageBoxButtons.OK, MessageBoxIcon.Hand)

        End Try

        ' Runs after success and failure alike, leaving the workbook at project 0 and marked
        ' unmodified and not truncated.
        ReportSettings.CurrentProjectIndex = 0

        Context.IsModified = False
        WorkbookState.IsTruncated = False

    End Sub

    Private Sub ResizeControls(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The floating toolbar is hidden while this window is minimized and shown again on
        ' restore.
        If Preferences.FloatFlag Then
            If Me.WindowState = FormWindowState.Minimized Then
                AppContext.ChartFormFactory.ToolBarsFrm.Visible = False
            Else
                AppContext.ChartFormFactory.ToolBarsFrm.Visible = True
            End If
        End If

        If Not (Me.WindowState = FormWindowState.Minimized) Then
            Dim ctrl As Control
            For Each ctrl In Me.TabPanel.Controls
                ' Top-right anchored controls are hidden once TabLabel's right edge comes within
                ' ten DPI-scaled pixels of their left edge. This keeps them from overlapping the
                ' label; all other controls stay visible.
                If ctrl.Anchor = (AnchorStyles.Top Or AnchorStyles.Right) Then
                    If TabLabel.Right > (ctrl.Left - DpiScaler.ScaleByDpi(10)) Then
                        ctrl.Visible = False
                    Else
                        ctrl.Visible = True
                    End If
                Else
                    ctrl.Visible = True
                End If
            Next
            DpiScaler.SetTab_ImageButtonPos(TabPanel)
            Me.TabPanel.Refresh()
        End If
    End Sub

    Private Sub ConfirmClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Unless shutdown is under way, the close is always cancelled below. Leaving goes through
        ' FormManager.ExitFrms instead.
        If Not (ReportSettings.ShutDownFlag) Then
            ' The exit dialog appears only while refreshing with no dialog open. Result 0
            ' minimizes, 1 clears IsRefreshing and exits, and any other value leaves the window as
            ' it is.
            If IsRefreshing And ReportSettings.DialogCnt = 0 Then
                Dim GoBack As Integer, ExitWindowFrmObj As New ExitWindowFrm
                ExitWindowFrmObj.ShowDialog()
                GoBack = ExitWindowFrmObj.ExitMessageButtonResult
                ExitWindowFrmObj.Dispose()
                Application.DoEvents()
                Select Case GoBack
                    Case 0 'Minimize
                        WindowState = FormWindowState.Minimized

                    Case 1
                        IsRefreshing = False
                        FormManager.ExitFrms()
                    Case 2

                    Case Else

                End Select

            Else
                FormManager.ExitFrms()

            End If
            e.Cancel = True

        Else
            ' On shutdown the view flags, view mode (as its integer value) and scale are saved
            ' under this form's name. The viewport is saved at application level.
            DpiScaler.UnloadForm(Me)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.FormLevel, Me.Name, StringTable2.GetText(264632), ShowToolbar.ToString, True)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.FormLevel, Me.Name, StringTable2.GetText(264647), ShowStatusBar.ToString, True)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.FormLevel, Me.Name, StringTable2.GetText(264666), ShowRuler.ToString, True)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.FormLevel, Me.Name, StringTable2.GetText(264689), VarInfoShowingFlag.ToString, True)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.FormLevel, Me.Name, StringTable2.GetText(264704), CInt(ViewMode).ToString, True)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.FormLevel, Me.Name, StringTable2.GetText(264727), DefaultScale.ToString, True)
            DpiScaler.SaveRENLEVO_FormSize(DpiScaler.ConfigScope.AppLevel, StringTable2.GetText(46964), StringTable2.GetText(264920), ReportSettings.ViewPort.ToString, True)
            Application.DoEvents()
        End If

    End Sub


End Class
End Namespace
