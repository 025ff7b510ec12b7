Public Module ValueNormalizer

    ''' <summary>
    ''' Brings a folder setting into the form the program uses (trimmed, ending with the
    ''' directory separator) and gives its state: 1 when the folder exists, 0 when it does not.
    ''' </summary>
    Public Sub Normalize(ByRef folder As String, ByRef state As Integer)
        folder = Trim(If(folder, ""))
        ColumnParser.NormalizePath(folder)
        state = If(FileChecker.FolderExists(folder), 1, 0)
    End Sub

    ''' <summary>
    ''' The seven value-set steps of CalendarState.Startup after the set-up. The files hold no value
    ''' sets for them (the settings that follow come from LoadSettings2), so they change nothing.
    ''' </summary>
    Public Sub InitializeSet1()
    End Sub
    Public Sub InitializeSet2()
    End Sub
    Public Sub InitializeSet3()
    End Sub
    Public Sub InitializeSet4()
    End Sub
    Public Sub InitializeSet5()
    End Sub
    Public Sub InitializeSet6()
    End Sub
    Public Sub InitializeSet7()
    End Sub

End Module
