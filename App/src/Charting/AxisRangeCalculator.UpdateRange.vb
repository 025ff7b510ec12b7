Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' Widens low..high (data values) to hold values 1 to count, which are on the axis scale (turned
    ''' back with AxisValue); missing values are left out.
    ''' </summary>
    Public Sub UpdateRange(ByVal count As Integer, ByVal values() As Double, ByVal scale As Integer, ByVal logBaseId As Integer, ByRef low As Double, ByRef high As Double)
        Dim i As Integer
        Dim value As Double
        If values Is Nothing Then Exit Sub
        For i = 1 To Math.Min(count, values.GetUpperBound(0))
            If values(i) <> -1.7E+308 Then
                value = AxisValue(values(i), scale, logBaseId)
                If value < low Then low = value
                If value > high Then high = value
            End If
        Next i
    End Sub

End Module
End Namespace
