Namespace Charting
''' <summary>
''' The program's resource strings, looked up by number. They come from the same missing table as
''' StringTable2.GetText, so a lookup gives the same token made only from the number.
''' </summary>
Public Module ResourceStrings
    Public Function GetString(ByVal id As Integer) As String
        Return StringTable2.GetText(id)
    End Function
End Module
End Namespace
