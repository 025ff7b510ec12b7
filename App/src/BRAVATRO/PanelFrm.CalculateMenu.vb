Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm

    ''' <summary>
    ''' RunProcedure stands in PanelFrm.RunProcedure.vb, which comes in with the procedures' classes; until then
    ''' the call below compiles to nothing, as a procedure id with no case.
    ''' </summary>
    Partial Private Sub RunProcedure()
    End Sub

    ' The Calculate menu (InitializeMenus joins it) runs the procedure; as the panel's other handlers,
    ' only on this program's own panels (ReportSettings.Mode 0: the other program calculates its own).
    Private Sub OnCalculateMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        If ReportSettings.Mode <> 0 Then Exit Sub
        RunProcedure()
    End Sub

    ' Window > Output (and the Output button) shows the main output window, on this program's own panels.
    Private Sub OnWindowOutputClick(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Window_Output.Click
        If ReportSettings.Mode <> 0 Then Exit Sub
        ReportSettings.EditorHost.ShowOutputFrm()
    End Sub

End Class
End Namespace
