Namespace Charting
Partial Module RoseStatistics

    ''' <summary>
    ''' The sine and cosine of angle (radians), and those of the angle as the rose shows it: turned
    ''' the other way when clockWise is set, then moved by offset (radians).
    ''' </summary>
    Public Sub degree2theta(ByVal angle As Double, ByVal clockWise As Integer, ByVal offset As Double, ByRef sinValue As Double, ByRef cosValue As Double, ByRef sinOff As Double, ByRef cosOff As Double)
        sinValue = Math.Sin(angle)
        cosValue = Math.Cos(angle)
        Dim shown As Double = If(clockWise <> 0, offset - angle, offset + angle)
        sinOff = Math.Sin(shown)
        cosOff = Math.Cos(shown)
    End Sub

End Module
End Namespace
