Namespace Charting
''' <summary>
''' Geometry of the chart drawing: sine and cosine of angles in degrees, the room that a line's arrow heads
''' (pen caps) take beyond and beside the line, and the box around a line with its caps.
''' </summary>
Partial Module GeometryUtil

    ''' <summary>
    ''' The room a pen cap takes, in units of the line width: CapWidth across the line, CapLength beyond the
    ''' end point, and LCType, the kind of cap (0 none, 1 drawn path, 2 arrow head, 3 anchor).
    ''' </summary>
    Public Structure PenCapAdjStructure
        Implements ICloneable
        Public CapWidth As Single
        Public CapLength As Single
        Public LCType As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me
        End Function
    End Structure

    ''' <summary>Sine of an angle in degrees.</summary>
    Public Function SinDegrees(ByVal degrees As Double) As Double
        Return Math.Sin(degrees * Math.PI / 180.0)
    End Function

    ''' <summary>Cosine of an angle in degrees.</summary>
    Public Function CosDegrees(ByVal degrees As Double) As Double
        Return Math.Cos(degrees * Math.PI / 180.0)
    End Function

    ''' <summary>valueIfZero when selector is 0, else otherValue (the scale of a gradient shape by the symbol's line width).</summary>
    Public Function FillRadius(ByVal selector As Integer, ByVal valueIfZero As Single, ByVal otherValue As Single) As Single
        If selector = 0 Then Return valueIfZero
        Return otherValue
    End Function

    ''' <summary>
    ''' The room of the arrow style drawn by ChartHelpers.ApplyArrowCap: chevrons and bars (1 to 15, 26 to 30)
    ''' and arrow heads (17 to 25) end at the end point and spread across the line; squares and circles (32 to
    ''' 35, 37 to 40) and the anchors (16, 31, 36) are centered on it. Style 0 takes no room.
    ''' </summary>
    Public Sub GetPenCapAdjustment(ByVal arrowStyle As Integer, ByRef cap As PenCapAdjStructure, ByVal width As Integer)
        Dim sizes() As Single = {1.5F, 3.0F, 4.5F, 6.0F, 7.5F}
        cap.CapWidth = 0
        cap.CapLength = 0
        cap.LCType = 0
        Select Case arrowStyle
            Case 1 To 5
                cap.CapWidth = 2 * sizes(arrowStyle - 1)
                cap.LCType = 1
            Case 6 To 10
                cap.CapWidth = sizes(arrowStyle - 6)
                cap.LCType = 1
            Case 11 To 15
                cap.CapWidth = 2 * sizes(arrowStyle - 11) / 3
                cap.LCType = 1
            Case 17 To 20
                cap.CapWidth = sizes(arrowStyle - 16)
                cap.LCType = 2
            Case 21
                cap.CapWidth = 2 / 1.5F
                cap.LCType = 2
            Case 22 To 25
                cap.CapWidth = sizes(arrowStyle - 21) / 1.5F
                cap.LCType = 2
            Case 26 To 30
                cap.CapWidth = 2 * sizes(arrowStyle - 26)
                cap.LCType = 1
            Case 32 To 35
                cap.CapWidth = sizes(arrowStyle - 31)
                cap.CapLength = cap.CapWidth / 2
                cap.LCType = 1
            Case 37 To 40
                cap.CapWidth = sizes(arrowStyle - 36)
                cap.CapLength = cap.CapWidth / 2
                cap.LCType = 1
            Case 16, 31, 36
                cap.CapWidth = 2
                cap.CapLength = 1
                cap.LCType = 3
        End Select
    End Sub

    ''' <summary>The size of one cap unit in pixels: caps grow with the line width (at least 1).</summary>
    Public Function GetCapScale(ByVal capType As Integer, ByVal width As Integer) As Single
        Return Math.Max(1, width)
    End Function

    ''' <summary>How far the caps reach before the start (lead) and in all along the line (span: both caps).</summary>
    Public Sub GetCapOffsets(ByVal beginLength As Single, ByVal endLength As Single, ByRef lead As Single, ByRef span As Single)
        lead = beginLength
        span = beginLength + endLength
    End Sub

    ''' <summary>
    ''' The box (left, right, top, bottom) around a slanted line from (x1, y1) to (x2, y2) of the given width
    ''' with its begin and end caps.
    ''' </summary>
    Public Sub GetDiagonalBounds(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal width As Integer, ByVal beginCap As PenCapAdjStructure, ByVal endCap As PenCapAdjStructure, ByRef left As Single, ByRef right As Single, ByRef top As Single, ByRef bottom As Single)
        Dim scale As Single = GetCapScale(Math.Max(beginCap.LCType, endCap.LCType), width)
        Dim length As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        Dim ux As Double = 1, uy As Double = 0
        If length > 0 Then
            ux = (x2 - x1) / length
            uy = (y2 - y1) / length
        End If
        ' The line is extended by the caps along its direction and widened by half the wider cap (at least
        ' half the line) across it; the box holds the four corners.
        Dim half As Double = Math.Max(Math.Max(beginCap.CapWidth, endCap.CapWidth) * scale, width) / 2
        Dim sx As Double = x1 - ux * beginCap.CapLength * scale, sy As Double = y1 - uy * beginCap.CapLength * scale
        Dim ex As Double = x2 + ux * endCap.CapLength * scale, ey As Double = y2 + uy * endCap.CapLength * scale
        Dim px As Double = -uy * half, py As Double = ux * half
        left = CSng(Math.Min(Math.Min(sx + px, sx - px), Math.Min(ex + px, ex - px)))
        right = CSng(Math.Max(Math.Max(sx + px, sx - px), Math.Max(ex + px, ex - px)))
        top = CSng(Math.Min(Math.Min(sy + py, sy - py), Math.Min(ey + py, ey - py)))
        bottom = CSng(Math.Max(Math.Max(sy + py, sy - py), Math.Max(ey + py, ey - py)))
    End Sub

End Module
End Namespace
