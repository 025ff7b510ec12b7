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
End Class
