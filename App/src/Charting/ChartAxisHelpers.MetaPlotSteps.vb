Namespace Charting
Partial Module ChartAxisHelpers

    ''' <summary>
    ''' The symbols of groups 1 to the plot's group count take the size of a symbol in the plot font
    ''' (symbolWidth across, so a radius of half of it) where they have no size of their own.
    ''' </summary>
    Public Sub ComputeSymbolSizes(ByRef plot As ChartStructures.ScatterPlotType, ByRef symbols() As ChartStructures.SymType, ByVal symbolWidth As Integer)
        For grp As Integer = 1 To Math.Min(plot.PlotData.NumGroups, symbols.GetUpperBound(0))
            If symbols(grp).Radius <= 0 Then symbols(grp).Radius = symbolWidth \ 2
        Next grp
    End Sub

    ''' <summary>
    ''' The data box of the plot on page handle (AxisLoc left, right, top, bottom) outlined in the line
    ''' of its horizontal axis.
    ''' </summary>
    Public Sub DrawFrame(ByVal handle As Integer, ByRef plot As ChartStructures.ScatterPlotType)
        Dim g As Graphics = PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        LineRenderer.DrawLegendFrame(plot.Axis(3).Line, plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), g)
    End Sub

    ''' <summary>
    ''' A line from (X1, Y1) to (X2, Y2) on page handle in a group's pen: pen number pen (GetPen) in
    ''' the group's OLE color.
    ''' </summary>
    Public Sub DrawGroupedLine(ByVal handle As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal pen As Integer, ByVal color As Integer)
        Dim g As Graphics = PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        Using linePen As Pen = NumberedPen(pen, color)
            g.DrawLine(linePen, X1, Y1, X2, Y2)
        End Using
    End Sub

    ''' <summary>A pen of style penStyle (0 solid, 1 dash, 2 dot, 3 dash-dot, 4 dash-dot-dot) in the OLE color, one unit wide.</summary>
    Friend Function PagePen(ByVal penStyle As Integer, ByVal color As Integer) As Pen
        Dim result As New Pen(ColorTranslator.FromOle(color), 1)
        Select Case penStyle
            Case 1 : result.DashStyle = Drawing2D.DashStyle.Dash
            Case 2 : result.DashStyle = Drawing2D.DashStyle.Dot
            Case 3 : result.DashStyle = Drawing2D.DashStyle.DashDot
            Case 4 : result.DashStyle = Drawing2D.DashStyle.DashDotDot
        End Select
        Return result
    End Function

End Module
End Namespace
