Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' Reads a data value for an axis of the given scale, as ValidateAxisValue checks a value with no
    ''' bounds: valid is True when the value is present (and positive on a log scale).
    ''' </summary>
    Public Sub ParseValue(ByRef value As Object, ByVal scale As Integer, ByRef x As Double, ByRef valid As Boolean)
        ValidateAxisValue(value, scale, -1.7E+308, -1.7E+308, x, valid)
    End Sub

End Module
End Namespace
