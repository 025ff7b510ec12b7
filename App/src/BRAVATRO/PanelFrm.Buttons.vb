' Wires the side-panel and help-panel buttons to shared click handlers, which map a button's Name
' to a menu item's PerformClick or a direct command. It also scales button images and switches the
' collapsible options area, the side panel and the header theme. SetPanelCollapsed stores the
' expanded state in ModeFlagD and reads Panel32.BackColor, while ApplyPanelTheme sets that color
' and reads ModeFlagD, so whichever runs last picks a pin image that fits both states.
' ToggleRunState flips ReportSettings.IsSelect, relabels the buttons that belong to the current
' ProcIdNum and persists the new value.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    Private Sub ToggleRunState()
        'Relabels the panel button and saves the new state

        Select Case ProcIdNum
            ' Each Case group owns different Button1 indexes. Only a value of exactly 1 becomes 0,
            ' and any other value, such as 0 or 2, becomes 1, so the stored flag stays 0 or 1
            ' after a toggle.
            Case 157, 158, 159, 373
                If ReportSettings.IsSelect = 1 Then
                    ReportSettings.IsSelect = 0
                    Button1(33).Text = StringTable2.GetText(132502)
                Else
                    ReportSettings.IsSelect = 1
                    Button1(33).Text = StringTable2.GetText(28138)
                End If
            Case 160, 383, 384, 161, 162, 381, 390
                If ReportSettings.IsSelect = 1 Then
                    ReportSettings.IsSelect = 0
                    Button1(66).Text = StringTable2.GetText(132502)
                Else
                    ReportSettings.IsSelect = 1
                    Button1(66).Text = StringTable2.GetText(28138)
                End If
            ' These two procedures show the state on two buttons, so both labels are changed
            ' together.
            Case 386, 389
                If ReportSettings.IsSelect = 1 Then
                    ReportSettings.IsSelect = 0
                    Button1(66).Text = StringTable2.GetText(132502)
                    Button1(163).Text = StringTable2.GetText(132502)
                Else
                    ReportSettings.IsSelect = 1
                    Button1(66).Text = StringTable2.GetText(28138)
                    Button1(163).Text = StringTable2.GetText(28138)
                End If
            Case 201, 202, 203
                If ReportSettings.IsSelect = 1 Then
                    ReportSettings.IsSelect = 0
                    Button1(170).Text = StringTable2.GetText(132502)
                Else
                    ReportSettings.IsSelect = 1
                    Button1(170).Text = StringTable2.GetText(28138)
                End If
        End Select
        ' This runs for every ProcIdNum. For one that matches no Case, IsSelect is saved unchanged
        ' and no label is touched.
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, StringTable2.GetText(149432), StringTable2.GetText(382404), ReportSettings.IsSelect.ToString, True)
    End Sub

    Private Sub InitializeButtons()
        'Set initial values

        Dim Btn As Button
        ' Only direct children of SidePanel are visited, so a button nested inside a child
        ' container is neither wired nor resized here.
        For Each Ctrl As Control In Me.SidePanel.Controls
            If TypeOf Ctrl Is Button Then

                AddHandler Ctrl.Click, AddressOf OnToolbarButtonClick

                Btn = CType(Ctrl, Button)
                ' Buttons without an image are skipped, which avoids passing Nothing to
                ' ResizeImage.
                If Btn.Image IsNot Nothing Then Btn.Image = DpiScaler.ResizeImage(Btn.Image, 1.0, True)
            End If
        Next

        Me.RecentButton.Image = DpiScaler.ResizeImage(RecentButton.Image, 1.0, True)
        Me.FavoritesButton.Image = DpiScaler.ResizeImage(FavoritesButton.Image, 1.0, True)
        Me.CurrentButton.Image = DpiScaler.ResizeImage(CurrentButton.Image, 1.0, True)

        SidePanelPinButton.Image = DpiScaler.ResizeImage(SidePanelPinButton.Image, 1.0, True)
        ProcHelpButton.Image = DpiScaler.ResizeImage(ProcHelpButton.Image, 1.0, True)
        HelpCenterButton.Image = DpiScaler.ResizeImage(HelpCenterButton.Image, 1.0, True)
        RegisterProcButton.Image = DpiScaler.ResizeImage(RegisterProcButton.Image, 1.0, True)

        ' The purchase button is shown only when the program is not a trial.
        PurchaseButton.Visible = Not ReportSettings.ProgramInfo.IsTrial
        PurchaseButton.Image = DpiScaler.ResizeImage(PurchaseButton.Image, 1.0, True)
        Me.HelpCenterButton.Image = DpiScaler.ResizeImage(Me.HelpCenterButton.Image, 1.0, True)

        ' Controls are scaled only after their images have been replaced.
        DpiScaler.ScaleControls(SidePanel)

        AddHandler Me.EditButton.Click, AddressOf OnToolbarButtonClick
        AddHandler Me.FileButton.Click, AddressOf OnToolbarButtonClick
        AddHandler Me.RegisterProcButton.Click, AddressOf OnToolbarButtonClick
        AddHandler Me.PurchaseButton.Click, AddressOf OnToolbarButtonClick
        AddHandler Me.HelpCenterButton.Click, AddressOf OnToolbarButtonClick

        ' Outside the Help category, the help-center button borrows the video button's tooltip
        ' text.
        If ReportSettings.Entries(ProcIdNum).ProcPanelCategory <> Charting.Constants.StatusCodes.Help Then
            MainToolTip.SetToolTip(HelpCenterButton, MainToolTip.GetToolTip(VideoButton))
        End If

        AddHandler ProcHelpButton.Click, AddressOf OnToolbarButtonClick
        AddHandler SidePanelPinButton.Click, AddressOf OnToolbarButtonClick

    End Sub

    Private Sub OnToolbarButtonClick(ByVal Sender As Object, ByVal e As EventArgs)
        'if one of the calling buttons is clicked, invoke the corresponding menu button

        If Not EventsEnabled Then Exit Sub

        Dim SenderName As String

        ' CType throws InvalidCastException if a handler ever receives a sender that is not a
        ' Button.
        SenderName = CType(Sender, Button).Name

        ' Matching is by Name, so each button needs a distinct Name. A name that matches no branch
        ' does nothing.
        If SenderName = Me.EditButton.Name Then
            Menu_Edit.PerformClick()
        ElseIf SenderName = Me.FileButton.Name Then
            Menu_File.PerformClick()
        ElseIf SenderName = Me.ViewButton.Name Then
            Menu_View.PerformClick()
        ElseIf SenderName = Me.TracingButton.Name Then
            Menu_Tracing.PerformClick()
        ElseIf SenderName = Me.WindowButton.Name Then
            Menu_Window_PASSHome.PerformClick()
        ElseIf SenderName = Me.OutputButton.Name Then
            Menu_Window_Output.PerformClick()
        ElseIf SenderName = Me.ProcHelpButton.Name Then
            Menu_Help_ThisProc.PerformClick()
        ElseIf SenderName = Me.HelpCenterButton.Name Then
            Menu_Help_HelpCenter.PerformClick()
        ElseIf SenderName = Me.SidePanelPinButton.Name Then
            Menu_View_SidePanel.PerformClick()
        ElseIf SenderName = Me.SpreadsheetButton.Name Then
            Menu_Window_Spreadsheet.PerformClick()
        ElseIf SenderName = Me.OutputGalleryButton.Name Then
            Menu_Window_OutputGallery.PerformClick()
        ElseIf SenderName = Me.UtilitiesButton.Name Then
            Menu_Window_SpreadsheetTools.PerformClick()
        ElseIf SenderName = Me.RegisterProcButton.Name Then
            ' The register button calls RegisterProcId directly instead of going through a menu
            ' item.
            RegisterProcId()
        ElseIf SenderName = Me.PurchaseButton.Name Then
            Menu_Help_PurchaseInfo.PerformClick()
        End If
    End Sub

    Private Sub InitializeHelpButtons()
        'Wires the help panel buttons and scales their images

        Dim Btn As Button
        ' Buttons are found at the top level and one Panel level deep. Deeper nesting is not
        ' walked.
        For Each Ctrl As Control In Me.HelpPanel.Controls
            If TypeOf Ctrl Is Button Then

                AddHandler Ctrl.Click, AddressOf OnHelpButtonClick
                AddHandler Ctrl.MouseEnter, AddressOf OnHelpButtonMouseEnter

                Btn = CType(Ctrl, Button)
                If Btn.Image IsNot Nothing Then Btn.Image = DpiScaler.ResizeImage(Btn.Image, 1.0, True)
            ElseIf TypeOf Ctrl Is Panel Then
                For Each InnerCtrl As Control In Ctrl.Controls
                    If TypeOf InnerCtrl Is Button Then
                        AddHandler InnerCtrl.Click, AddressOf OnHelpButtonClick
                        AddHandler InnerCtrl.MouseEnter, AddressOf OnHelpButtonMouseEnter

                        Btn = CType(InnerCtrl, Button)
                        If Btn.Image IsNot Nothing Then Btn.Image = DpiScaler.ResizeImage(Btn.Image, 1.0, True)
                    End If
                Next
            End If
        Next

        ' A page number of 0 means there is no chapter or document page, so the button is hidden.
        ChapterButton.Visible = Not (ReportSettings.Entries(ProcIdNum).ChapterPage = 0)
        DocumentButton.Visible = Not (ReportSettings.Entries(ProcIdNum).DocumentPage = 0)
        ' The video button is hidden for the Help category, which matches the tooltip swap in
        ' InitializeButtons.
        VideoButton.Visible = Not (ReportSettings.Entries(ProcIdNum).ProcPanelCategory = Charting.Constants.StatusCodes.Help)
    End Sub

    Private Sub OnHelpButtonClick(ByVal Sender As Object, ByVal e As EventArgs)
        'if one of the help buttons is clicked, invoke the corresponding menu button

        If Not EventsEnabled Then Exit Sub

        Dim SenderName As String

        SenderName = CType(Sender, Button).Name

        If SenderName = Me.HelpThisProcButton.Name Then
            Menu_Help_ThisProc.PerformClick()
        ElseIf SenderName = Me.GuideMeButton.Name OrElse SenderName = Me.GuideMeStartButton.Name Then
            Menu_Help_GuideMe_Start.PerformClick()
        ElseIf SenderName = Me.GuideMeForwardButton.Name Then
            Menu_Help_GuideMe_Forward.PerformClick()
        ElseIf SenderName = Me.GuideMeBackButton.Name Then
            Menu_Help_GuideMe_Backward.PerformClick()
        ElseIf SenderName = Me.DocumentButton.Name Then
            Commands.OpenHelpTopic(ProcIdNum, Commands.CommandKind.Document)
        ElseIf SenderName = Me.ChapterButton.Name Then
            Commands.OpenHelpTopic(ProcIdNum, Commands.CommandKind.Chapter)
        ElseIf SenderName = Me.LoadExampleButton.Name Then
            Menu_Help_LoadExample.PerformClick()
        ElseIf SenderName = Me.OpenExampleButton.Name Then
            ' Open Example belongs to the main form obtained from the factory, not to this form's
            ' menu.
            Charting.AppContext.ChartFormFactory.GetMainForm().Menu_File_OpenExample.PerformClick()
        ElseIf SenderName = Me.VideoButton.Name Then
            Menu_Help_Videos_ThisProcVideo.PerformClick()
        ElseIf SenderName = Me.ManualButton.Name Then
            Menu_Help_Manual.PerformClick()
        ElseIf SenderName = Me.IndexButton.Name Then
            Menu_Help_Index.PerformClick()
        ElseIf SenderName = Me.SearchButton.Name Then
            Menu_Help_Search.PerformClick()
        ElseIf SenderName = Me.QuickStartButton.Name Then
            Menu_Help_MoreHelp_QuickStart.PerformClick()
        End If
        ' Focus returns to the help panel after any handled click, including one whose name
        ' matched nothing, but not when events are disabled.
        HelpPanel.Focus()
    End Sub

    Private Sub SetPanelCollapsed(ByVal PanelExpand As Boolean)
        'hides the options part of the panel

        Me.SplitContainer1.Panel1Collapsed = CBool(Not PanelExpand)
        ' The collapsed options area is removed from tab order so keyboard focus cannot land on
        ' hidden controls.
        Me.SplitContainer1.TabStop = PanelExpand
        ' ApplyPanelTheme reads ModeFlagD to choose between the collapse and expand images.
        ModeFlagD = PanelExpand

        PanelOptionsPinButton.Checked = PanelExpand

        ' The header color set by ApplyPanelTheme picks the Light or Dark pin image here.
        ' ApplyPanelTheme later replaces it with the themed image.
        If PanelExpand = True Then
            If Panel32.BackColor = Drawing.Color.DarkGray Then
                PanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Light, 1.0, True)
            Else
                PanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1.0, True)
            End If

            ' The expanded header gets a taller bar, and Panel37 is kept 6 scaled units shorter.
            ' If ScaleHeight returns its input unchanged, this gives 37 and 31.
            Panel32.Height = DpiScaler.ScaleHeight(37)

            Panel37.Height = Panel32.Height - DpiScaler.ScaleHeight(6)
        Else
            If Panel32.BackColor = Drawing.Color.DarkGray Then
                PanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Light, 1.0, True)
            Else
                PanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1.0, True)
            End If
            Panel32.Height = DpiScaler.ScaleHeight(32)

            ' When collapsed, Panel37 is instead 5 units taller than the header, for example 32
            ' and 37 if ScaleHeight returns its input unchanged.
            Panel37.Height = Panel32.Height + DpiScaler.ScaleHeight(5)
        End If

        ' The tooltip key passed to RefreshToolTip is the text "45" when expanded and "44" when
        ' collapsed.
        ToolTipHelper.RefreshToolTip(MainToolTip, PanelPin, CStr(If(PanelExpand, 45, 44)))
    End Sub

    Private Sub ApplyPanelTheme(ByVal NewIsLight As Boolean)
        'takes NewIsLight and updates the pin button and header colors

        Dim LocalPanelPin As RENLEVO1.ButtonNC = PanelPin

        ' The light theme sets a DarkGray header, which SetPanelCollapsed checks to pick the Light
        ' images.
        If NewIsLight Then 'Light Theme

            LocalPanelPin.ForeColor = System.Drawing.Color.White
            Panel32.BackColor = Drawing.Color.DarkGray
            Panel32.BackColor2 = Drawing.Color.DarkGray

            ' ModeFlagD, written by SetPanelCollapsed, decides between the collapse and expand
            ' image in each theme.
            If ModeFlagD = True Then
                LocalPanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Light, 1.0, True)
            Else
                LocalPanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Light, 1.0, True)
            End If
        Else

            LocalPanelPin.ForeColor = Drawing.Color.FromArgb(27, 63, 112)
            Panel32.BackColor = Drawing.Color.Gainsboro
            Panel32.BackColor2 = Drawing.Color.Gainsboro

            If ModeFlagD = True Then
                LocalPanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1.0, True)
            Else
                LocalPanelPin.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1.0, True)
            End If
        End If
        ' This clears only the local variable. PanelPin keeps the image and colors set above.
        LocalPanelPin = Nothing

    End Sub

    Private Sub SetSidePanelVisible(ByVal ShowPanel As Boolean)
        'shows or hides the side panel and updates its pin button

        SidePanel.Visible = ShowPanel
        ' ModeFlagB records the side panel's visibility, and the menu check mark is kept in step
        ' with it.
        ModeFlagB = ShowPanel
        Menu_View_SidePanel.Checked = ShowPanel

        If ShowPanel Then
            ' The panel is rescaled each time it is shown, not only at startup.
            DpiScaler.ScaleControls(SidePanel)
            ' Unlike the options pin, this pin always uses the Dark images, whatever the theme.
            SidePanelPinButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1.0, True)
        Else
            SidePanelPinButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1.0, True)
        End If

        ' The tooltip text is taken from a different string table entry for each state.
        ToolTipHelper.RefreshToolTip(MainToolTip, SidePanelPinButton, If(ShowPanel, StringTable2.GetText(267680), StringTable2.GetText(267645)))
    End Sub

    ' Joined by InitializeHelpButtons to each help button.
    Private Sub OnHelpButtonMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' A help button without its own tooltip shows its text.
        Dim btn As Control = CType(sender, Control)
        ' GetToolTip returns an empty string when no tooltip is set. The button text is assigned
        ' on the first hover only, so a later Text change is not reflected.
        If MainToolTip.GetToolTip(btn) = "" Then MainToolTip.SetToolTip(btn, btn.Text)
    End Sub

End Class
End Namespace
