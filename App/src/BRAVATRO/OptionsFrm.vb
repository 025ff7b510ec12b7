Namespace BRAVATRO
''' <summary>
''' The options dialog (File > Options of the data window and of the procedure panel): the data
''' window's view settings, the toolbar panel and the variable information pane. OK applies them to
''' the data window, which saves them when the program ends; Cancel changes nothing.
''' </summary>
Public Class OptionsFrm
    Inherits ChartFormatDialog

    Friend ReadOnly CheckBox_ShowPanel As New CheckBox
    Friend ReadOnly CheckBox_ShowVarInfo As New CheckBox

    Public Sub New()
        Me.Text = "Options"
        CheckBox_ShowPanel.Text = "Show the toolbar panel"
        CheckBox_ShowPanel.SetBounds(12, 16, 320, 24)
        CheckBox_ShowVarInfo.Text = "Show the variable information"
        CheckBox_ShowVarInfo.SetBounds(12, 48, 320, 24)
        Me.Controls.AddRange(New Control() {CheckBox_ShowPanel, CheckBox_ShowVarInfo})
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        With AppContext.ChartFormFactory.GetMainForm()
            CheckBox_ShowPanel.Checked = .Menu_View_Panel.Checked
            CheckBox_ShowVarInfo.Checked = .VariableInfoMenuItem.Checked
        End With
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If Not Cancelled Then
            With AppContext.ChartFormFactory.GetMainForm()
                If .Menu_View_Panel.Checked <> CheckBox_ShowPanel.Checked Then .SetPanelExpanded(CheckBox_ShowPanel.Checked)
                If .VariableInfoMenuItem.Checked <> CheckBox_ShowVarInfo.Checked Then .SetVarInfoShowing(CheckBox_ShowVarInfo.Checked)
            End With
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
End Namespace
