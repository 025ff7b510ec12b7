Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>The number in a settings text field (0 when empty or not a number).</summary>
    Public Sub ConvertToDec(ByVal text As String, ByRef value As Double)
        value = ColorConversion.ToDouble2(text)
    End Sub

End Module
End Namespace
