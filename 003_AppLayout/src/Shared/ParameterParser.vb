Public Module ParameterParser

    ''' <summary>
    ''' One step of the startup done: lets the waiting window messages run, so the splash screen
    ''' keeps painting between the slower steps.
    ''' </summary>
    Public Sub Advance()
        Application.DoEvents()
    End Sub

End Module
