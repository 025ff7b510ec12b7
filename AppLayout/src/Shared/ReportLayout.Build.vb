Partial Public Module ReportLayout

    ''' <summary>
    ''' The step of CalendarState.Startup that reads the command line the program was started with
    ''' (SharedState.CommandLine) into SharedState.CommandLines, one argument each.
    ''' </summary>
    Public Sub Build()
        SharedState.CommandLines = New CommandLoader(SharedState.CommandLine)
    End Sub

End Module
