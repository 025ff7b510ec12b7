Namespace Charting
Partial Module ChartAxisHelpers

    ''' <summary>A numbered pen: its OLE color, style (as PagePen reads it) and width in page units.</summary>
    Private Structure PagePenEntry
        Dim Color As Integer
        Dim Style As Integer
        Dim Width As Integer
    End Structure

    Private ReadOnly PagePens As New Dictionary(Of Integer, PagePenEntry)
    Private ReadOnly PageBrushes As New Dictionary(Of Integer, Integer)

    ''' <summary>The number of a pen of color (OLE), style and width, for drawing on a page.</summary>
    Public Function GetPen(ByVal color As Integer, ByVal style As Integer, ByVal width As Integer) As Integer
        Dim entry As PagePenEntry
        entry.Color = color : entry.Style = style : entry.Width = width
        Dim number As Integer = PagePens.Count + 1
        PagePens(number) = entry
        Return number
    End Function

    ''' <summary>A symbol's pen gets its number (pen.Pen), from its color, pattern and width.</summary>
    Public Sub cmdSymSlashFont(ByRef pen As ChartStructures.PenType)
        pen.Pen = GetPen(pen.Color, pen.Pattern, pen.Width)
    End Sub

    ''' <summary>The pen numbered pen in the color (OLE) given; a plain one unit wide pen when there is no such number.</summary>
    Friend Function NumberedPen(ByVal pen As Integer, ByVal color As Integer) As Pen
        Dim entry As PagePenEntry
        If Not PagePens.TryGetValue(pen, entry) Then Return PagePen(0, color)
        Dim result As Pen = PagePen(entry.Style, color)
        result.Width = Math.Max(1, entry.Width)
        Return result
    End Function

    ''' <summary>The number of a solid brush of the ARGB color, for filling on a page.</summary>
    Friend Function GetBrush(ByVal argb As Integer) As Integer
        Dim number As Integer = PageBrushes.Count + 1
        PageBrushes(number) = argb
        Return number
    End Function

    ''' <summary>A line from (x0, y0) to (x1, y1) on page handle in pen number pen, in the color (OLE) given.</summary>
    Public Sub d_APIlgline(ByVal handle As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal pen As Integer, ByVal color As Integer)
        Dim g As Graphics = PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        Using linePen As Pen = NumberedPen(pen, color)
            g.DrawLine(linePen, x0, y0, x1, y1)
        End Using
    End Sub

    ''' <summary>
    ''' The polygon of points 1 to count on page handle: outlined in pen number pen, and first filled
    ''' with brush number brush when fill is 1.
    ''' </summary>
    Public Sub d_APIPolygon(ByVal handle As Integer, ByRef points() As ChartStructures.PointApiType, ByVal count As Integer, ByVal fill As Integer, ByVal pen As Integer, ByVal brush As Integer)
        Dim g As Graphics = PlotCanvas(handle)
        If g Is Nothing OrElse count < 2 Then Exit Sub
        Dim corners(count - 1) As Point
        For k As Integer = 1 To count
            corners(k - 1) = New Point(points(k).X, points(k).Y)
        Next k
        Dim argb As Integer
        If fill = 1 AndAlso PageBrushes.TryGetValue(brush, argb) Then
            Using area As New SolidBrush(Color.FromArgb(argb))
                g.FillPolygon(area, corners)
            End Using
        End If
        Dim entry As PagePenEntry
        Dim outlineColor As Integer = If(PagePens.TryGetValue(pen, entry), entry.Color, 0)
        Using outline As Pen = NumberedPen(pen, outlineColor)
            g.DrawPolygon(outline, corners)
        End Using
    End Sub

    ''' <summary>
    ''' Text on page handle at (x, y) in the color (OLE) and font number font (GetFontColor), turned by
    ''' angle: alignH 0 starts it at x, 2 ends it there; alignV 1 puts its foot at y, 0 its top.
    ''' </summary>
    Public Sub d_APIlgtext(ByVal handle As Integer, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal color As Integer, ByVal angle As Integer, ByVal font As Integer, ByVal alignV As Integer, ByVal alignH As Integer)
        If alignV = 1 Then y -= PlotFont(font).Size * 42
        AxisRangeCalculator.DrawText(handle, text, x, y, color, font, angle, alignH)
    End Sub

End Module
End Namespace
