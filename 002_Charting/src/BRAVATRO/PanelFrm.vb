Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits Form

#Region " Windows Form Designer generated code "

    Public Sub New()

        RecentList = New ContextMenuStrip()
        FavoritesList = New ContextMenuStrip()
        CurrentsList = New ContextMenuStrip()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Manual, so a Location set in code is honoured.
        StartPosition = FormStartPosition.Manual
        ' After InitializeComponent, since MenuBar is created there.
        RecentList.Font = Me.MenuBar.Font
        FavoritesList.Font = Me.MenuBar.Font

    End Sub

#End Region

#Region " Declarations "

    Private DefaultButton As New RENLEVO1.ButtonNC
    Private ActivePanel As New RENLEVO1.PanelNC

    Private OffsetBase As Integer = -1

#End Region

    ' Form events and the handlers that Panel_Init, InitializeMenus and InitializeHelpButtons join
    ' with AddHandler.

    Private Sub PanelFrm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The active tab's button (DefaultButton, set by TabButton_MouseDown) takes the focus back.
        If EventsEnabled Then DefaultButton.Focus()
    End Sub

    Private Sub PanelFrm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' UpdateDisplay does nothing until IsInitialized is set.
        IsInitialized = True
        UpdateControlVisibility()
    End Sub

    Private Sub PanelFrm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not IsInitialized Then Exit Sub
        If Not (MyBase.WindowState = FormWindowState.Minimized) Then UpdateControlVisibility()
    End Sub

    Private Sub PanelFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves what HandleFormLoad reads back: the form size, the side panel, the options panel and
        ' the splitter position.
        DpiScaler.UnloadForm(Me)
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264632), ModeFlagB.ToString, True)
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(399675), ModeFlagD.ToString, True)
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(399642), CStr(Me.SplitContainerNC1.SplitterDistance), True)
    End Sub

    Private Sub OnCalculateMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        RunProcedure()
    End Sub

    Private Sub LayoutPanel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A click on the empty page takes the focus, so an edited input is validated.
        CType(sender, Control).Focus()
    End Sub

    Private Sub TabButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim button As Integer = Array.IndexOf(TabButton1, sender)
        If button <= 0 OrElse button = ActiveTabIndex Then Exit Sub
        TabButtonPanel1(button).BackColor = Color.Gainsboro
        TabButtonPanel1(button).BackColor2 = Color.Gainsboro
    End Sub

    Private Sub TabButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim button As Integer = Array.IndexOf(TabButton1, sender)
        If button <= 0 OrElse button = ActiveTabIndex Then Exit Sub
        TabButtonPanel1(button).BackColor = Color.Transparent
        TabButtonPanel1(button).BackColor2 = Color.Transparent
    End Sub

    Private Sub TabButton_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As Control = CType(sender, Control)
        btn.Font = New Drawing.Font(btn.Font, btn.Font.Style Or FontStyle.Underline)
    End Sub

    Private Sub TabButton_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As Control = CType(sender, Control)
        btn.Font = New Drawing.Font(btn.Font, btn.Font.Style And Not FontStyle.Underline)
    End Sub

    Private Sub OnHelpButtonMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' A help button without its own tooltip shows its text.
        Dim btn As Control = CType(sender, Control)
        If MainToolTip.GetToolTip(btn) = "" Then MainToolTip.SetToolTip(btn, btn.Text)
    End Sub

End Class
End Namespace
