''' <summary>
''' The resource strings, looked up by number. Their table is not part of the project either: a
''' lookup gives the number's token (see StringTable). A class and not a module, so that bare
''' Lookup(n) calls stay with StringTable.
''' </summary>
Public NotInheritable Class ResourceStrings
    Private Sub New()
    End Sub

    Public Shared Function Lookup(ByVal id As Integer) As String
        Return StringTable.Lookup(id)
    End Function

    Public Shared Function GetString(ByVal id As Integer) As String
        Return StringTable.Lookup(id)
    End Function
End Class
