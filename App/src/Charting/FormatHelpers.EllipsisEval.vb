Namespace Charting
Partial Module FormatHelpers

    ''' <summary>
    ''' A formula or value made ready to name an edit (an undo caption): unquoted as GeneralUnTic
    ''' does and cut to 20 characters with "...", as names in messages are; with inQuotes it is
    ''' shown in double quotes.
    ''' </summary>
    Public Function EllipsisEval(ByVal text As String, ByVal inQuotes As Boolean) As String
        Dim s As String = AppHelpers.Ellipsis(GeneralUnTic(text, False), 20)
        Return If(inQuotes, """" & s & """", s)
    End Function

End Module
End Namespace
