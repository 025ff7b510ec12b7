Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Shows Text in the data window's status line (an empty text clears it). Refresh repaints
    ''' the line at once; DoEvents lets the window process its messages during a long job.
    ''' </summary>
    Public Sub ShowStatus(ByVal Text As String, ByVal Refresh As Boolean, ByVal DoEvents As Boolean)
        Dim label As Control = AppContext.ChartFormFactory.ActiveForm().StatusLabel
        label.Text = Text
        If Refresh Then label.Refresh()
        If DoEvents Then Application.DoEvents()
    End Sub

End Module
End Namespace
