Namespace Charting
Partial Module ColorConversion

    ''' <summary>
    ''' Reads a number from a field of a saved settings string. The fields were written with the
    ''' writer's culture, so a decimal point or a decimal comma are both taken. An empty field, or
    ''' one that is not a number, reads as 0.
    ''' </summary>
    Public Function ToDouble2(ByVal value As Object) As Double
        If value Is Nothing OrElse IsDBNull(value) Then Return 0
        If Not TypeOf value Is String Then
            If IsNumeric(value) Then Return CDbl(value)
            value = value.ToString()
        End If
        Dim text As String = CStr(value).Trim()
        If text = "" Then Return 0
        Dim result As Double
        Const styles As Globalization.NumberStyles = Globalization.NumberStyles.Float
        If Double.TryParse(text, styles, Globalization.CultureInfo.CurrentCulture, result) Then Return result
        If Double.TryParse(text, styles, Globalization.CultureInfo.InvariantCulture, result) Then Return result
        If Double.TryParse(text.Replace(","c, "."c), styles, Globalization.CultureInfo.InvariantCulture, result) Then Return result
        Return 0
    End Function

End Module
End Namespace
