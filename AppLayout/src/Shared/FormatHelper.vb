Public Module FormatHelper

    ''' <summary>Removes every occurrence of part from text.</summary>
    Public Sub RemoveText(ByRef text As String, ByVal part As String)
        If text Is Nothing OrElse part Is Nothing OrElse part = "" Then Exit Sub
        text = text.Replace(part, "")
    End Sub

    ''' <summary>
    ''' Splits text at the first separator: leftPart gets what comes before it and rightPart what
    ''' follows. Without a separator leftPart gets all of text and rightPart is empty.
    ''' </summary>
    Public Sub SplitAt(ByVal text As String, ByVal separator As String, ByRef leftPart As String, ByRef rightPart As String)
        Dim pos As Integer = If(text Is Nothing OrElse separator = "", -1, text.IndexOf(separator, StringComparison.Ordinal))
        If pos < 0 Then
            leftPart = If(text, "")
            rightPart = ""
        Else
            leftPart = text.Substring(0, pos)
            rightPart = text.Substring(pos + separator.Length)
        End If
    End Sub

End Module
