Imports System.Drawing

Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' The room a text takes across the page in its layout layType: its width, or its height when
    ''' that layout turns it (a rotation other than 0).
    ''' </summary>
    Public Function CalcTextWidth(ByVal layType As Integer, ByVal textLine As ChartStructures.TextLineStructure, ByRef g As Graphics) As Single
        Dim width, height As Single
        If String.IsNullOrEmpty(textLine.Text) Then Return 0
        TextMeasurer.MeasureText(textLine, width, height, g)
        If textLine.Rotation IsNot Nothing AndAlso layType >= 0 AndAlso layType <= textLine.Rotation.GetUpperBound(0) AndAlso textLine.Rotation(layType) <> 0 Then Return height
        Return width
    End Function

End Module
End Namespace
