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


    ''' <summary>
    ''' Sets a plot point from its position along the category (x) and value (y) axes, swapped on rotated
    ''' (inverted) charts, and widens bounds to hold it (bounds still all zero count as empty).
    ''' </summary>
    Public Sub SetPoint(ByRef point As Point, ByVal inverted As Boolean, ByVal x As Integer, ByVal y As Integer, ByRef bounds As ChartStructures.XYMinMaxType)
        If inverted Then
            point = New Point(y, x)
        Else
            point = New Point(x, y)
        End If
        If bounds.XMin = 0 And bounds.XMax = 0 And bounds.YMin = 0 And bounds.YMax = 0 Then
            bounds.XMin = point.X : bounds.XMax = point.X : bounds.YMin = point.Y : bounds.YMax = point.Y
        Else
            bounds.XMin = Math.Min(bounds.XMin, point.X) : bounds.XMax = Math.Max(bounds.XMax, point.X)
            bounds.YMin = Math.Min(bounds.YMin, point.Y) : bounds.YMax = Math.Max(bounds.YMax, point.Y)
        End If
    End Sub

    ''' <summary>
    ''' Spreads a legend's entries (the entries of its sections 1 to numSections) over its columns, top to bottom
    ''' and then across: every column but the last holds the same number of rows, the smallest that fits them all.
    ''' </summary>
    Public Sub DistributeRows(ByVal numColumns As Integer, ByVal numSections As Integer, ByVal sectionCount() As Integer, ByRef rowsThisColumn() As Integer)
        Dim total As Integer = 0
        For section As Integer = 1 To numSections
            total += sectionCount(section)
        Next
        ReDim rowsThisColumn(Math.Max(0, numColumns))
        If numColumns < 1 Then Exit Sub
        Dim perColumn As Integer = CInt(Math.Ceiling(total / numColumns))
        Dim remaining As Integer = total
        For column As Integer = 1 To numColumns
            rowsThisColumn(column) = Math.Min(perColumn, remaining)
            remaining -= rowsThisColumn(column)
        Next
    End Sub

    ''' <summary>
    ''' The pixel mapping of an axis whose range minimum..maximum (in axis-scale units) runs from pixel
    ''' pixelAtMinimum to pixelAtMaximum: pixel = value * slope + intercept. An empty range puts every value
    ''' midway between the two pixels.
    ''' </summary>
    Public Sub ComputeSlopeIntercept(ByVal minimum As Double, ByVal maximum As Double, ByVal pixelAtMinimum As Double, ByVal pixelAtMaximum As Double, ByRef intercept As Double, ByRef slope As Double)
        If maximum = minimum Then
            slope = 0
            intercept = (pixelAtMinimum + pixelAtMaximum) / 2
        Else
            slope = (pixelAtMaximum - pixelAtMinimum) / (maximum - minimum)
            intercept = pixelAtMinimum - slope * minimum
        End If
    End Sub

    ''' <summary>
    ''' Where an axis line is drawn: at its own side (ownLine) unless the axis is set to cross the opposite axis
    ''' at a value (crossesAxis, typed in the opposite axis's scale), which is then placed through that axis's
    ''' intercept and slope and kept between the two sides.
    ''' </summary>
    Public Function AxisLineLoc(ByVal crossesAxis As String, ByVal scaleOpposite As Integer, ByVal logBaseIdOpposite As Integer, ByVal ownLine As Integer, ByVal otherLine As Integer, ByVal intercept As Double, ByVal slope As Double) As Integer
        If crossesAxis Is Nothing OrElse Not IsNumeric(crossesAxis.Trim()) Then Return ownLine
        Dim value As Double = AxisRangeCalculator.TransformValue(CDbl(crossesAxis.Trim()), scaleOpposite, logBaseIdOpposite)
        If value = -1.7E+308 Then Return ownLine
        Dim pixel As Double = ToPixel(value, value, intercept, slope)
        pixel = Math.Max(Math.Min(ownLine, otherLine), Math.Min(Math.Max(ownLine, otherLine), pixel))
        Return CInt(pixel)
    End Function
End Module
End Namespace
