Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' The whole number a setting's text holds, kept within minValue..maxValue; text that holds no
    ''' number gives 0 (the panel then falls back to its maximum).
    ''' </summary>
    Public Function ParseBoundedInteger(ByVal text As String, ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim value As Integer
        If Not Integer.TryParse(Trim(text), value) Then Return 0
        If value < minValue Then value = minValue
        If value > maxValue Then value = maxValue
        Return value
    End Function
End Module
End Namespace
