' Handles the menus of a procedure panel window. InitializeMenus wires the File, Calculate and
' Help items to shared click handlers, and each handler picks its action from the sender's Name.
' The File actions import, export or load example records through ButtonFactory, recalibrate the
' panel and append a note. While broadcasting, they also send a macro command numbered from
' ProcIdNum. SetControlsEnabled switches this form and, optionally, every other loaded procedure
' window on or off together, and RegisterProcId records ProcIdNum in ReportSettings.ProcIdIndex,
' whose slot 0 holds a count.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits Form

    ''' <summary>
    ''' The search starts at index 1 because slot 0 holds the number of registered ids, not an id.
    ''' Example: ProcIdIndex = {2, 5, 9} and ProcIdNum = 12 is not found, so the array grows to
    ''' length 4, slot 3 gets 12 and slot 0 becomes 3.
    ''' </summary>
    Friend Sub RegisterProcId()
        Dim A As Integer
        Dim B As Integer 'whether PROCID is already in the array
        B = 0
        For A = 1 To ReportSettings.ProcIdIndex.Length - 1
            If ProcIdNum = ReportSettings.ProcIdIndex(A) Then
                B = 1
                Exit For
            End If
        Next
        If B = 0 Then
            ' ReDim Preserve with the current Length as the new upper bound adds exactly one slot
            ' at the end and keeps the existing entries.
            ReDim Preserve ReportSettings.ProcIdIndex(ReportSettings.ProcIdIndex.Length)
            ReportSettings.ProcIdIndex(ReportSettings.ProcIdIndex.Length - 1) = ProcIdNum
            ' Keeps the count in slot 0 in step with the appended entries.
            ReportSettings.ProcIdIndex(0) += 1
            ' Favorites are refreshed only when the index actually changes, so registering an id
            ' that is already present does nothing.
            FavoritesModule.RefreshFavorites()
        End If
    End Sub

    ''' <summary>
    ''' A top-level call passes WithSubForms = True. The recursive calls for other panels pass
    ''' False, so the recursion stops after one level.
    ''' </summary>
    Private Sub SetControlsEnabled(ByRef f As PanelFrm, ByVal Enable As Boolean, ByVal WithSubForms As Boolean)
        Dim m As ToolStripMenuItem
        Dim k As Integer
        With f
            For Each m In .MenuBar.Items
                ' MenuPanel is skipped here so it stays usable in the WithSubForms case; in the
                ' other branch it is switched explicitly.
                If m.Name <> MenuPanel.Name Then
                    m.Enabled = Enable
                End If
            Next

            ' For the calling form, the spreadsheet and the text output swap places. Enable =
            ' False hides spread and the Calculate item, and shows and enables
            ' RichTextBox_TextOutput and MnuCalculateTextOut.
            If WithSubForms Then
                .spread.Visible = Enable
                .RichTextBox_TextOutput.Visible = Not Enable
                .spread.Enabled = Enable
                .RichTextBox_TextOutput.Enabled = Not Enable
                .Menu_Panel_Calculate.Visible = Enable
                .MnuCalculateTextOut.Visible = Not Enable
            Else
                ' Other panels keep their layout and are only enabled or disabled.
                .spread.Enabled = Enable
                .RichTextBox_TextOutput.Enabled = Enable
                .MenuPanel.Enabled = Enable
            End If
            .C1TabControl.Enabled = Enable
            .chart.Enabled = Enable
            .wholeoutput.Enabled = Enable
            .btnOutput.Enabled = Enable
            .ButtonBar.Enabled = Enable
            .layout.Enabled = Enable
            .c1ExcelBook1.Enabled = Enable
            .ThreeDChart.Enabled = Enable
            If WithSubForms Then
                ' Walks procedures 1 to ProcCount and touches only those whose entry is loaded,
                ' skipping this form's own ProcIdNum so it is not handled twice.
                For k = 1 To ReportSettings.ProcCount
                    If ReportSettings.Entries(k).Loaded <> 0 Then
                        If k <> ProcIdNum Then
                            ' These procedure numbers are dedicated forms, not entries of
                            ' ReportSettings.Panels: the windows FrameNavigator.ShowProcedure opens.
                            Select Case k
                                Case 72
                                    AppContext.ChartFormFactory.ProbCalcFrm.Enabled = Enable
                                Case 137
                                    AppContext.ChartFormFactory.SigmaFrm.Enabled = Enable
                                Case 138
                                    AppContext.ChartFormFactory.ChiSquareFrm.Enabled = Enable
                                Case 144
                                    AppContext.ChartFormFactory.OddsRatioFrm.Enabled = Enable
                                Case 139
                                    AppContext.ChartFormFactory.SurviveFrm.Enabled = Enable
                                Case 200
                                    AppContext.ChartFormFactory.MacroFrm.Enabled = Enable
                                ' Passing False means the other panel does not loop over the
                                ' procedures again.
                                Case Else
                                    SetControlsEnabled(ReportSettings.Panels(k), Enable, False)
                            End Select
                        End If
                    End If
                Next
            End If
        End With
        ' Only the top-level call pumps messages, so the visibility and enabled changes are
        ' processed once after all windows are updated.
        If WithSubForms Then Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads ReportSettings.Entries(ProcIdNum), so ProcIdNum must already be set to a loaded entry.
    ''' </summary>
    Private Sub InitializeMenus()
        Dim tstring As String
        Dim PId As String
        Dim y As Integer
        MenuBar.ImageScalingSize = New Size(16, 16)
        'For the File menu:
        AddHandler Menu_File_InputData.Click, AddressOf OnMainMenuClick
        AddHandler Menu_File_Open.Click, AddressOf OnMainMenuClick
        AddHandler Menu_File_LoadExample.Click, AddressOf OnMainMenuClick
        AddHandler Menu_File_Exit.Click, AddressOf OnMainMenuClick
        AddHandler Menu_File_ExportData.Click, AddressOf OnMainMenuClick
        AddHandler Menu_File_Options.Click, AddressOf OnMainMenuClick
        AddHandler Menu_File_CopyToClipboard.Click, AddressOf OnMainMenuClick

        AddHandler Menu_Panel_Calculate.Click, AddressOf OnCalculateMenuClick
        AddHandler MnuCalculateTextOut.Click, AddressOf OnCalculateMenuClick
        MnuCalculateTextOut.Visible = False

        ' Sizes MnuWindow to 17 elements, 0 to 16, before InitializeWindowMenu fills it.
        ReDim MnuWindow(16)
        Constants.InitializeWindowMenu(Menu_Window, MnuWindow)

        ' Both help item captions start with the procedure's description, followed by a string
        ' table text.
        PId = ReportSettings.Entries(ProcIdNum).Description
        tstring = PId + StringTable2.GetText(81707)
        Menu_Help_ThisProc.Text = tstring
        tstring = PId + StringTable2.GetText(401345)
        Menu_Help_Videos_ThisProcVideo.Text = tstring
        y = ReportSettings.Entries(ProcIdNum).TutorialId
        AddHandler Menu_Help_GuideMe_Start.Click, AddressOf OnHelpMenuClick
        AddHandler Menu_Help_GuideMe_Forward.Click, AddressOf OnHelpMenuClick
        AddHandler Menu_Help_GuideMe_Backward.Click, AddressOf OnHelpMenuClick
        AddHandler Menu_Help_LoadExample.Click, AddressOf OnHelpMenuClick
        AddHandler Menu_Help_ThisProc.Click, AddressOf OnHelpMenuClick
        AddHandler Menu_Help_Videos_ThisProcVideo.Click, AddressOf OnHelpMenuClick
        AddHandler Menu_Help_ProcWindow.Click, AddressOf OnHelpMenuClick
        ' The purchase and demo items appear only while the license is not purchased.
        Menu_Help_PurchaseInfo.Visible = Not ReportSettings.LicenseInfo.IsPurchased
        Menu_Help_DemoVideo.Visible = Not ReportSettings.LicenseInfo.IsPurchased
        Menu_Help_FeaturesVideo.Visible = Not ReportSettings.LicenseInfo.IsPurchased
        ' The video item for this procedure is hidden when its VideoKind is None.
        Menu_Help_Videos_ThisProcVideo.Visible = Not ReportSettings.Entries(ProcIdNum).VideoKind = Constants.StatusCodes.None
        MnuWindow17.Tag = ReportSettings.Entries(ProcIdNum).VideoKind
        MnuEditProjAddOns_ComputationDemo.Visible = (ReportSettings.LicenseInfo.ServerKind = MessageKinds.MessageKind.ProgramData)
    End Sub

    ''' <summary>
    ''' The cast means the sender must be a ToolStripMenuItem, and the branch is chosen by comparing
    ''' its Name.
    ''' </summary>
    Private Sub OnMainMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileopen As OpenFileDialog
        Dim filesaveas As SaveFileDialog
        Dim exportResult As Integer
        Dim frmExampleLoadFrm As ExampleLoadFrm

        Dim name As String
        name = CType(sender, ToolStripMenuItem).Name
        ' The other program's panels (ReportSettings.Mode 1) open and save their own panel files.
        If ReportSettings.Mode <> 0 AndAlso (name = Menu_File_Open.Name OrElse name = Menu_File_ExportData.Name) Then Exit Sub
        ' In a nonzero mode, Open and Export have already returned above, and Input Data falls
        ' through without doing anything.
        If name = Menu_File_InputData.Name Then
            If ReportSettings.Mode = 0 Then
                ButtonFactory.DesignInputs(Records, NumFields)
                ButtonFactory.CalibratePanels(Records, NumFields, Me)
            End If
        ElseIf name = Menu_File_Open.Name Then
            fileopen = New OpenFileDialog
            With fileopen
                ' The filter is built from string table texts with the procedure number inserted
                ' twice, so the dialogs are tied to this procedure's files.
                .Filter = StringTable2.GetText(401360) + CStr(ProcIdNum) + StringTable2.GetText(401405) + CStr(ProcIdNum)
                .Title = StringTable2.GetText(401416)
                .InitialDirectory = ReportSettings.DataDirectory
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    tfilename = .FileName
                    ' The chosen folder is stored so the next open or export dialog starts there.
                    ReportSettings.DataDirectory = FileHelpers.GetParentPath(tfilename)
                    ' ReadWriteMode is set to 0 before an import, and the export branch sets it to
                    ' 1 before writing.
                    ReportSettings.ReadWriteMode = 0
                    ButtonFactory.ImportRecords(tfilename, NumFields, ProcIdNum, Records)
                    ButtonFactory.CalibratePanels(Records, NumFields, Me)
                    RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(399711) + FormatHelpers.GetFileName(tfilename, False) + StringTable2.GetText(399730))
                    TempID = ""
                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                    If ReportSettings.SelectionCache.IsBroadcasting <> 0 Then
                        ReportSettings.SelectionCache.BroadcastFile = tfilename
                        Dim n As Integer
                        ' The command number encodes both the action and the procedure: opening
                        ' with ProcIdNum 12 sends 8012, and exporting sends 7012.
                        n = ProcIdNum + 8000
                        MacroRecorder.SendCommand(n)
                    End If
                End If
            End With
        ElseIf name = Menu_File_Exit.Name Then
            Me.Close()
        ElseIf name = Menu_File_Options.Name Then
            Windows.Forms.Application.DoEvents()
            AppHelpers.PositionForm(AppHelpers.FormPosition.CenterParent, Me, My.Forms.OptionsFrm)
            My.Forms.OptionsFrm.ShowDialog()
            ' OptionsFrm is the My.Forms default instance, so disposing it here means the next
            ' access creates a fresh form.
            My.Forms.OptionsFrm.Dispose()
        ElseIf name = Menu_File_ExportData.Name Then
            filesaveas = New SaveFileDialog
            With filesaveas
                .Filter = StringTable2.GetText(401360) + CStr(ProcIdNum) + StringTable2.GetText(401405) + CStr(ProcIdNum)
                .Title = StringTable2.GetText(401463)
                ' The suggested file name ends with ExportCount, which is only incremented after
                ' the dialog returns OK.
                .FileName = StringTable2.GetText(401510) + CStr(ReportSettings.ExportCount)
                .InitialDirectory = ReportSettings.DataDirectory
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    tfilename = .FileName
                    ReportSettings.DataDirectory = FileHelpers.GetParentPath(tfilename)
                    ReportSettings.ExportCount = ReportSettings.ExportCount + 1
                    ReportSettings.ReadWriteMode = 1
                    ButtonFactory.ExportRecords(exportResult, 0, tfilename, NumFields, Records, ProcIdNum)
                    ' Only an exportResult of 1 counts as success; any other value writes the
                    ' failure note and skips broadcasting.
                    If exportResult = 1 Then
                        RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(401535))
                        If ReportSettings.SelectionCache.IsBroadcasting <> 0 Then
                            Dim n As Integer
                            ReportSettings.SelectionCache.BroadcastFile = tfilename
                            ' Unlike the open branch, the export broadcast also carries the
                            ' current TempID.
                            ReportSettings.SelectionCache.BroadcastTempId = TempID
                            n = ProcIdNum + 7000
                            MacroRecorder.SendCommand(n)
                        End If
                    Else
                        RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(401608))
                    End If
                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                End If
            End With
        ElseIf name = Menu_File_LoadExample.Name Then
            frmExampleLoadFrm = New ExampleLoadFrm(ProcIdNum)
            If frmExampleLoadFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' tfilename and Exampletitle are read from the dialog before it is disposed below.
                Call ButtonFactory.ImportRecords(frmExampleLoadFrm.tfilename, NumFields, ProcIdNum, Records)
                ButtonFactory.CalibratePanels(Records, NumFields, Me)
                RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(401746) + frmExampleLoadFrm.Exampletitle)
            End If
            ' The example dialog is disposed whether or not the user confirmed.
            frmExampleLoadFrm.Dispose()
        ElseIf name = Menu_File_CopyToClipboard.Name Then
            ClipboardHelpers.CopyOutputToClipboard()
        End If

    End Sub

    Private Sub OnHelpMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim name As String
        Dim y As String

        name = CType(sender, ToolStripMenuItem).Name

        ' Items are matched by Name, and an unmatched name does nothing.
        Select Case name
            Case Menu_Help_GuideMe_Start.Name
                guidemeSwitches(StringTable2.GetText(392499))
            Case Menu_Help_GuideMe_Forward.Name
                guidemeSwitches(StringTable2.GetText(369049))
            Case Menu_Help_GuideMe_Backward.Name
                guidemeSwitches(StringTable2.GetText(401825))
            Case Menu_Help_LoadExample.Name
                ' Reuses the File menu handler, so loading an example from Help follows the same
                ' import, recalibrate and note path.
                Menu_File_LoadExample.PerformClick()
            Case Menu_Help_ThisProc.Name
                Commands.ShowHelp(ProcIdNum, Commands.CommandKind.Procedure)
            Case Menu_Help_Videos_ThisProcVideo.Name
                ' Plays the video of the kind stored for this procedure, which is the same
                ' VideoKind that decides whether this item is visible.
                Constants.PlayVideo(ReportSettings.Entries(ProcIdNum).VideoKind)
            Case Menu_Help_ProcWindow.Name
                y = StringTable2.GetText(401842)
                Commands.ShowHelpTopic(y, 0)
        End Select
    End Sub
End Class
End Namespace
