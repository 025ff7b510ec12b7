Namespace Charting
Partial Friend NotInheritable Class ReportWriter

    ''' <summary>
    ''' A sale's label as the report shows it: with shorten set (nonzero) and length above 0, a label
    ''' longer than length keeps its first length characters (fromEnd 0) or its last ones (any other
    ''' fromEnd); otherwise the label stays whole.
    ''' </summary>
    Private Function TruncateLabel(ByVal label As String, ByVal fromEnd As Integer, ByVal shorten As Integer, ByVal length As Integer) As String
        If shorten = 0 OrElse length <= 0 OrElse Len(label) <= length Then Return label
        If fromEnd = 0 Then Return Left(label, length)
        Return Right(label, length)
    End Function

End Class
End Namespace
