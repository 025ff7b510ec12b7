Namespace Charting
''' <summary>
''' The program's text table, looked up by number. The table itself is not part of the project, so
''' a lookup gives a token made only from the number: the same number always gives the same token,
''' and keys, file names and separators built from it stay consistent.
''' </summary>
Public Module StringTable2
    Public Function GetText(ByVal id As Integer) As String
        Return "~" & id.ToString(Globalization.CultureInfo.InvariantCulture) & "~"
    End Function
End Module
End Namespace
