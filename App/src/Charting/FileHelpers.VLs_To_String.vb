Namespace Charting
Partial Module FileHelpers

    ''' <summary>
    ''' For a value label file kept by name only: the file name without its folder (quotes the user
    ''' typed are dropped) and the same name in quotes.
    ''' </summary>
    Public Sub VLs_To_String(ByVal labelFile As String, ByRef fileName As String, ByRef quotedName As String)
        fileName = FormatHelpers.JustFile(FormatHelpers.StripQuotes(Trim(labelFile), False), False)
        quotedName = FormatHelpers.AddQuotes(fileName, False)
    End Sub

End Module
End Namespace
