Namespace Charting
''' <summary>Reading numbers that the user typed into chart settings.</summary>
Partial Module CodeParser

    ''' <summary>The number in text, or the missing value -1.7E+308 when the text is blank or not a number.</summary>
    Public Sub NumberTest(ByVal text As String, ByRef value As Double)
        If text IsNot Nothing AndAlso IsNumeric(text.Trim()) Then
            value = CDbl(text.Trim())
        Else
            value = -1.7E+308
        End If
    End Sub

    ''' <summary>The position of a reference line typed as text: the number, or -1.7E+308 (no line).</summary>
    Public Function GetLineNumber(ByVal text As String) As Double
        Dim value As Double
        NumberTest(text, value)
        Return value
    End Function

End Module
End Namespace
