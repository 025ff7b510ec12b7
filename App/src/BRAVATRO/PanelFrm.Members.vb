Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' False while a procedure runs from the panel: RunProcedure clears it at the start of a run
    ''' and ReportPrinter sets it again when the output is ready, as on the output window.
    ''' </summary>
    Public ProcNotRunning As Boolean = True

    ''' <summary>Checks the check box of field item (ButtonGridClick's select-all buttons).</summary>
    Private Sub CheckItem(ByVal item As Integer)
        Checkbox1(item).Checked = True
    End Sub

    ''' <summary>Clears the check box of field item (ButtonGridClick's clear buttons).</summary>
    Private Sub UncheckItem(ByVal item As Integer)
        Checkbox1(item).Checked = False
    End Sub

    ''' <summary>The procedure form the tabs sit on: this panel.</summary>
    Private Function FindProcForm() As PanelFrm
        Return Me
    End Function

    ''' <summary>The label at the top of the panel that shows the active tab's caption.</summary>
    Private Function GetTitleLabel() As RENLEVO1.LabelNC
        Return PanelTopLabel1
    End Function

End Class
End Namespace
