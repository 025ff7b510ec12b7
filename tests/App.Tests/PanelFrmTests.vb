Imports System.Windows.Forms

Public Class PanelFrmTests
    <Fact>
    Public Sub PanelWindowOpensWithTheCalculateCommandInItsMenuBar()
        Using panel As New BRAVATRO.PanelFrm()
            panel.Show()
            Application.DoEvents()
            Assert.True(panel.Visible)
            ' The Calculate command sits in one of the menu bar's menus.
            Dim found = panel.MenuBar.Items.OfType(Of ToolStripMenuItem)().Any(Function(m) m.DropDownItems.Contains(panel.Menu_Panel_Calculate))
            Assert.True(found)
            panel.Close()
        End Using
    End Sub
End Class
