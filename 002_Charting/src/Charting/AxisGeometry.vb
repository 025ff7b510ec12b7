Namespace Charting
''' <summary>
''' Placing chart items: from axis values to pixels through the axis's slope and intercept.
''' </summary>
Partial Module AxisGeometry

    ''' <summary>
    ''' The pixel of a value on the axis scale: value * slope + intercept. Every caller passes the value in
    ''' both of the first two places.
    ''' </summary>
    Public Function ToPixel(ByVal value As Double, ByVal sameValue As Double, ByVal intercept As Double, ByVal slope As Double) As Double
        Return value * slope + intercept
    End Function

End Module
End Namespace
