Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>Checks the check box of field item (ButtonGridClick's select-all buttons).</summary>
    Private Sub CheckItem(ByVal item As Integer)
        Checkbox1(item).Checked = True
    End Sub

    ''' <summary>Clears the check box of field item (ButtonGridClick's clear buttons).</summary>
    Private Sub UncheckItem(ByVal item As Integer)
        Checkbox1(item).Checked = False
    End Sub

    ''' <summary>The program's main window (the data grid), whose font the tab buttons take.</summary>
    Private Function GetMainForm() As GridForm
        Return Charting.AppContext.ChartFormFactory.GetMainForm()
    End Function

    ''' <summary>The procedure form the tabs sit on: this panel.</summary>
    Private Function FindProcForm() As PanelFrm
        Return Me
    End Function

    ''' <summary>The label at the top of the panel that shows the active tab's caption.</summary>
    Private Function GetTitleLabel() As RENLEVO1.LabelNC
        Return PanelTopLabel1
    End Function

    ''' <summary>
    ''' Writes the check state of the list of field Row into its record (BuildCheckedListValue's
    ''' item string). While ResizeFlag is set (a tick-all or untick-all loop) nothing is written;
    ''' the loop calls this once when it ends.
    ''' </summary>
    Private Sub CheckedListbox1_SelectedIndexChanged(ByVal Row As Integer)
        If Not ResizeFlag Then
            Records(Row).Text(0) = BuildCheckedListValue(Row)
        End If
    End Sub

End Class
End Namespace
