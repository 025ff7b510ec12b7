Namespace Charting
Partial Public Module LineParser

    ''' <summary>
    ''' The label of the lower record of a two-record point (average and deviation charts): prefix
    ''' and the part of text before separator (all of text when it has none).
    ''' </summary>
    Public Function FormatLowerLabel(ByVal text As String, ByVal separator As String, ByVal prefix As String) As String
        Dim i As Integer = If(String.IsNullOrEmpty(separator), 0, InStr(text, separator))
        Return prefix & If(i > 0, Left(text, i - 1), text)
    End Function

    ''' <summary>The label of the upper record: prefix and the part of text after separator (nothing when it has none).</summary>
    Public Function FormatUpperLabel(ByVal text As String, ByVal separator As String, ByVal prefix As String) As String
        Dim i As Integer = If(String.IsNullOrEmpty(separator), 0, InStr(text, separator))
        Return prefix & If(i > 0, Mid(text, i + separator.Length), "")
    End Function

End Module
End Namespace
