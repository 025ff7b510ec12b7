''' <summary>
''' The program's string table, looked up by number. The table itself is not part of the project,
''' so a lookup gives a token made only from the number: the same number always gives the same
''' token, and keys, file names and separators built from it stay consistent.
''' A module, so that the bare Lookup(n) calls of the layout files reach it.
''' </summary>
Public Module StringTable
    Public Function Lookup(ByVal id As Integer) As String
        Return "~" & id.ToString(Globalization.CultureInfo.InvariantCulture) & "~"
    End Function
End Module
