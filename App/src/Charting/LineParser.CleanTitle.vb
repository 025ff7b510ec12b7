Namespace Charting
Partial Public Module LineParser

    ''' <summary>
    ''' A control's caption made a window title: the access-key marks (a single &amp;; a doubled one
    ''' stands for the character itself) and a closing colon are dropped, and the text trimmed.
    ''' </summary>
    Public Function CleanTitle(ByVal caption As String) As String
        If caption Is Nothing Then Return ""
        Dim title As New System.Text.StringBuilder
        Dim i As Integer = 0
        Do While i < caption.Length
            If caption(i) = "&"c Then
                i += 1
                If i < caption.Length AndAlso caption(i) = "&"c Then title.Append("&"c) : i += 1
            Else
                title.Append(caption(i))
                i += 1
            End If
        Loop
        Dim result As String = title.ToString().Trim()
        If result.EndsWith(":") Then result = result.Substring(0, result.Length - 1).TrimEnd()
        Return result
    End Function

End Module
End Namespace
