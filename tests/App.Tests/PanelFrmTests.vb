Imports System.Windows.Forms

Public Class PanelFrmTests
    <Fact>
    Public Sub PanelWindowHasTheCalculateCommandInItsMenuBar()
        ' A panel is shown only after Panel_Init has built its procedure's layout (FrameNavigator.ShowProcedure),
        ' and every layout reads packed values from hidden strings: without the string table none builds here.
        Using panel As New BRAVATRO.PanelFrm()
            ' The Calculate command sits in one of the menu bar's menus.
            Dim found = panel.MenuBar.Items.OfType(Of ToolStripMenuItem)().Any(Function(m) m.DropDownItems.Contains(panel.Menu_Panel_Calculate))
            Assert.True(found)
        End Using
    End Sub

    <Fact>
    Public Sub ClickDuringRunSetUpLeavesNoRunMarkedAsGoing()
        ' A second call while a run is being set up (StopFlag raised, no procedure running yet)
        ' starts nothing and leaves the running flag at 0, so the run being set up still starts.
        Dim registered As Boolean = Charting.ReportSettings.LicenseInfo.IsRegistered
        Charting.ReportSettings.LicenseInfo.IsRegistered = True
        Try
            Using panel As New BRAVATRO.PanelFrm()
                Charting.ReportSettings.RunningProcFlag = 0
                panel.StopFlag = True
                GetType(BRAVATRO.PanelFrm).GetMethod("RunProcedure", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(panel, Nothing)
                Assert.Equal(0, Charting.ReportSettings.RunningProcFlag)
            End Using
        Finally
            Charting.ReportSettings.LicenseInfo.IsRegistered = registered
            Charting.ReportSettings.RunningProcFlag = 0
        End Try
    End Sub
End Class
