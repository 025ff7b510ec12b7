' Clips a polyline to a rectangle and breaks it into the pieces that stay inside, storing each
' kept point in pixels. ClipPolygonToBounds works in data units and fills any unset bound from the
' meta. The two ClipPolygonToAxes overloads work on pixel coordinates bounded by the axis
' locations. Each walks consecutive point pairs, keeps inside points and adds the edge crossings
' reported by FindIntersection, sharing a penDown flag with AddContourPoint or
' AddAxisContourPoint, which open a new ContourPiece whenever the pen is up. Afterwards each
' piece's arrays are trimmed and the set's Bounds is merged from the pieces; ApplyClipRegion sets
' or clears a Graphics clip, and the structures hold "change all" choices with field-by-field
' Clone.
Imports BRAVATRO.Enums
Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Treats the points as consecutive segments in data units, with point index and index+1
    ''' forming each segment. The pen state carries across passes, so consecutive inside points land
    ''' in the same piece. Pieces are appended to whatever contours already holds, because
    ''' ContourCount is not reset here.
    ''' </summary>
    Friend Sub ClipPolygonToBounds(ByVal lastIndex As Integer, ByVal xValues() As Double, ByVal yValues() As Double, ByVal xMin As Double, ByVal xMax As Double, ByVal yMin As Double, ByVal yMax As Double, ByVal meta As ChartStructures.MetaType, ByRef contours As ContourSet)
        ' A bound equal to -1.7E+308 is treated as unset and replaced by the meta's Min or Max,
        ' slot 0 for x and slot 1 for y. Each bound is checked on its own, so a caller may fix
        ' some bounds and leave others.
        If xMin = -1.7E+308 Then
            xMin = meta.Min(0)
        End If
        If xMax = -1.7E+308 Then
            xMax = meta.Max(0)
        End If
        If yMin = -1.7E+308 Then
            yMin = meta.Min(1)
        End If
        If yMax = -1.7E+308 Then
            yMax = meta.Max(1)
        End If
        ' Stays false until the first kept point; while it is true, AddContourPoint appends to the
        ' current piece instead of opening a new one.
        Dim penDown As Boolean = False
        ' Four slots, one per rectangle edge, so a segment touching every edge still fits.
        Dim crossings(3) As PointF
        Dim crossCount As Integer
        Dim inside1, inside2 As Boolean
        Dim x1 As Double
        Dim x1BelowMax, x1AboveMin As Boolean
        Dim x2 As Double
        Dim x2BelowMax, x2AboveMin As Boolean
        Dim y1 As Double
        Dim y1BelowMax, y1AboveMin As Boolean
        Dim y2 As Double
        Dim y2BelowMax, y2AboveMin As Boolean
        Dim index As Integer
        Dim distance0, distance1 As Double
        Dim k, c As Integer

        For index = 1 To lastIndex
            inside1 = False
            inside2 = False
            x1 = xValues(index)
            y1 = yValues(index)
            x1AboveMin = x1 >= xMin
            x1BelowMax = x1 <= xMax
            y1AboveMin = y1 >= yMin
            y1BelowMax = y1 <= yMax
            ' The bounds are inclusive, so a point exactly on an edge counts as inside. An outside
            ' point lifts the pen, so whatever is added next starts a new piece.
            If x1AboveMin And x1BelowMax And y1AboveMin And y1BelowMax Then
                inside1 = True
                AddContourPoint(x1, y1, penDown, meta, contours)
            Else
                penDown = False
            End If
            ' The last point has no next point, so its segment collapses onto the point itself and
            ' inside2 stays false, which sends it through the edge tests below.
            If index < lastIndex Then
                x2 = xValues(index + 1)
                y2 = yValues(index + 1)
                x2AboveMin = x2 >= xMin
                x2BelowMax = x2 <= xMax
                y2AboveMin = y2 >= yMin
                y2BelowMax = y2 <= yMax
                If x2AboveMin And x2BelowMax And y2AboveMin And y2BelowMax Then
                    inside2 = True
                End If
            Else
                x2 = x1
                y2 = y1
            End If
            ' With both ends inside no crossing is needed; the far end is added as point 1 on the
            ' next pass.
            If inside1 And inside2 Then
                Continue For
            End If
            ' Edges are tested in the order left, top (yMax), right, bottom (yMin). Each hit is
            ' read from crossings(crossCount), and the count advances only on a reported hit, so
            ' after a miss that slot is reused by the next edge.
            crossCount = 0
            If FindIntersection(x1, y1, x2, y2, xMin, yMin, xMin, yMax, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If FindIntersection(x1, y1, x2, y2, xMin, yMax, xMax, yMax, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If FindIntersection(x1, y1, x2, y2, xMax, yMin, xMax, yMax, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If FindIntersection(x1, y1, x2, y2, xMin, yMin, xMax, yMin, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If crossCount <> 0 Then
                ' One crossing means the segment enters or leaves. When leaving, the pen is down
                ' and the exit point closes the current piece. When entering, the pen is up and
                ' the entry point opens a new piece that point 2 extends on the next pass.
                If crossCount = 1 Then
                    AddContourPoint(crossings(0).X, crossings(0).Y, penDown, meta, contours)
                ElseIf crossCount >= 2 Then
                    ' More than two hits occur when the segment passes through a corner and two
                    ' edges report the same point; the first crossing that differs from
                    ' crossings(0) becomes the second end.
                    If crossCount > 2 Then
                        For k = 1 To crossCount - 1
                            If Not crossings(k).Equals(crossings(0)) Then
                                crossings(1) = crossings(k)
                                Exit For
                            End If
                        Next
                    End If
                    ' Both ends are outside and two crossings are found. The crossing nearer point
                    ' 1 is added first so the kept chord runs in the segment's direction. Example:
                    ' with x bounds 0..10 and y bounds 0..10, the segment (-5,5) to (15,5) gives
                    ' (0,5) at distance 5 and (10,5) at distance 15, so (0,5) opens a new piece
                    ' and (10,5) follows in it.
                    distance0 = Math.Sqrt((x1 - crossings(0).X) ^ 2 + (y1 - crossings(0).Y) ^ 2)
                    distance1 = Math.Sqrt((x1 - crossings(1).X) ^ 2 + (y1 - crossings(1).Y) ^ 2)
                    If distance0 < distance1 Then
                        AddContourPoint(crossings(0).X, crossings(0).Y, penDown, meta, contours)
                        AddContourPoint(crossings(1).X, crossings(1).Y, penDown, meta, contours)
                    Else
                        AddContourPoint(crossings(1).X, crossings(1).Y, penDown, meta, contours)
                        AddContourPoint(crossings(0).X, crossings(0).Y, penDown, meta, contours)
                    End If
                End If
            End If
        Next

        ' The set's bounds start inverted so the first piece sets every side; with no pieces at
        ' all they stay at these extremes.
        contours.Bounds.XMax = Integer.MinValue
        contours.Bounds.XMin = Integer.MaxValue
        contours.Bounds.YMax = Integer.MinValue
        contours.Bounds.YMin = Integer.MaxValue
        For c = 1 To contours.ContourCount
            With contours.Contours(c)
                ' Recomputes LastIndex and trims the point arrays to exactly PointCount entries.
                .LastIndex = .PointCount - 1
                ReDim Preserve .PointsF(.LastIndex)
                ReDim Preserve .Points(.LastIndex)
                ' Merges each piece's pixel bounds into the set's, including pieces that contours
                ' already held before this call.
                If .Bounds.XMin < contours.Bounds.XMin Then
                    contours.Bounds.XMin = .Bounds.XMin
                End If
                If .Bounds.XMax > contours.Bounds.XMax Then
                    contours.Bounds.XMax = .Bounds.XMax
                End If
                If .Bounds.YMin < contours.Bounds.YMin Then
                    contours.Bounds.YMin = .Bounds.YMin
                End If
                If .Bounds.YMax > contours.Bounds.YMax Then
                    contours.Bounds.YMax = .Bounds.YMax
                End If
            End With
        Next
    End Sub

    ''' <summary>ClipPolygonToAxes for points 0..lastIndex given as pixel points.</summary>
    Friend Sub ClipPolygonToAxes(ByVal lastIndex As Integer, ByVal points() As Point, ByVal meta As ChartStructures.MetaType, ByRef contours As ContourSet)
        Dim xValues(lastIndex) As Integer
        Dim yValues(lastIndex) As Integer
        For index As Integer = 0 To lastIndex
            xValues(index) = points(index).X
            yValues(index) = points(index).Y
        Next
        ClipPolygonToAxes(lastIndex, xValues, yValues, meta, contours)
    End Sub

    ''' <summary>
    ''' Pixel-space twin of ClipPolygonToBounds. The rectangle comes from the axis locations in meta
    ''' instead of data bounds, the points are already in pixels, and the walk starts at index 0.
    ''' </summary>
    Friend Sub ClipPolygonToAxes(ByVal lastIndex As Integer, ByVal xValues() As Integer, ByVal yValues() As Integer, ByVal meta As ChartStructures.MetaType, ByRef contours As ContourSet)
        Dim penDown As Boolean
        Dim crossings() As PointF
        Dim crossCount As Integer
        Dim inside1, inside2 As Boolean
        Dim x1 As Integer
        Dim x1BelowMax, x1AboveMin As Boolean
        Dim x2 As Integer
        Dim x2BelowMax, x2AboveMin As Boolean
        Dim right As Integer
        ' Left and right come from the vertical axes' locations, and top and bottom from the
        ' horizontal axes'. The inside test needs left ≤ right and top ≤ bottom as pixel values,
        ' with top being the smaller row.
        Dim left As Integer = meta.AxisLoc(meta.LoVert)
        right = meta.AxisLoc(meta.HiVert)
        Dim y1 As Integer
        Dim y1BelowMax, y1AboveMin As Boolean
        Dim y2 As Integer
        Dim y2BelowMax, y2AboveMin As Boolean
        Dim bottom As Integer = meta.AxisLoc(meta.LoHort)
        Dim top As Integer = meta.AxisLoc(meta.HiHort)
        penDown = False
        crossings = New PointF(3) {}
        Dim index As Integer
        Dim distance0, distance1 As Double
        Dim k, c As Integer

        For index = 0 To lastIndex
            inside1 = False
            inside2 = False
            x1 = xValues(index)
            y1 = yValues(index)
            x1AboveMin = x1 >= left
            x1BelowMax = x1 <= right
            ' Pixel rows grow downward, so inside means a row between top and bottom inclusive.
            y1AboveMin = y1 >= top
            y1BelowMax = y1 <= bottom
            If x1AboveMin And x1BelowMax And y1AboveMin And y1BelowMax Then
                inside1 = True
                AddAxisContourPoint(x1, y1, penDown, meta, contours)
            Else
                penDown = False
            End If
            If index < lastIndex Then
                x2 = xValues(index + 1)
                y2 = yValues(index + 1)
                x2AboveMin = x2 >= left
                x2BelowMax = x2 <= right
                y2AboveMin = y2 >= top
                y2BelowMax = y2 <= bottom
                If x2AboveMin And x2BelowMax And y2AboveMin And y2BelowMax Then
                    inside2 = True
                End If
            Else
                x2 = x1
                y2 = y1
            End If
            If inside1 And inside2 Then
                Continue For
            End If
            crossCount = 0
            ' Same edge logic as the data version, with pixel edges tested in the order left,
            ' bottom, right, top.
            If FindIntersection(x1, y1, x2, y2, left, top, left, bottom, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If FindIntersection(x1, y1, x2, y2, left, bottom, right, bottom, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If FindIntersection(x1, y1, x2, y2, right, top, right, bottom, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If FindIntersection(x1, y1, x2, y2, left, top, right, top, crossings(crossCount)) Then
                crossCount = crossCount + 1
            End If
            If crossCount <> 0 Then
                If crossCount = 1 Then
                    ' Crossings are PointF values. CInt rounds each coordinate to the nearest
                    ' integer, halves to even, before AddAxisContourPoint widens it back to
                    ' Single, so PointsF holds rounded values on this path.
                    AddAxisContourPoint(CInt(crossings(0).X), CInt(crossings(0).Y), penDown, meta, contours)
                ElseIf crossCount >= 2 Then
                    If crossCount > 2 Then
                        For k = 1 To crossCount - 1
                            If Not crossings(k).Equals(crossings(0)) Then
                                crossings(1) = crossings(k)
                                Exit For
                            End If
                        Next
                    End If
                    ' Distances are in pixels here; as in the data version, the crossing nearer
                    ' point 1 is added first.
                    distance0 = Math.Sqrt((x1 - crossings(0).X) ^ 2 + (y1 - crossings(0).Y) ^ 2)
                    distance1 = Math.Sqrt((x1 - crossings(1).X) ^ 2 + (y1 - crossings(1).Y) ^ 2)
                    If distance0 < distance1 Then
                        AddAxisContourPoint(CInt(crossings(0).X), CInt(crossings(0).Y), penDown, meta, contours)
                        AddAxisContourPoint(CInt(crossings(1).X), CInt(crossings(1).Y), penDown, meta, contours)
                    Else
                        AddAxisContourPoint(CInt(crossings(1).X), CInt(crossings(1).Y), penDown, meta, contours)
                        AddAxisContourPoint(CInt(crossings(0).X), CInt(crossings(0).Y), penDown, meta, contours)
                    End If
                End If
            End If
        Next

        contours.Bounds.XMax = Integer.MinValue
        contours.Bounds.XMin = Integer.MaxValue
        contours.Bounds.YMax = Integer.MinValue
        contours.Bounds.YMin = Integer.MaxValue
        For c = 1 To contours.ContourCount
            With contours.Contours(c)
                ' Trims Points to PointCount entries and then merges the bounds the same way the
                ' data version does.
                .LastIndex = .PointCount - 1
                ReDim Preserve .Points(.LastIndex)
                If .Bounds.XMin < contours.Bounds.XMin Then
                    contours.Bounds.XMin = .Bounds.XMin
                End If
                If .Bounds.XMax > contours.Bounds.XMax Then
                    contours.Bounds.XMax = .Bounds.XMax
                End If
                If .Bounds.YMin < contours.Bounds.YMin Then
                    contours.Bounds.YMin = .Bounds.YMin
                End If
                If .Bounds.YMax > contours.Bounds.YMax Then
                    contours.Bounds.YMax = .Bounds.YMax
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Mode 0 removes any clip from g and mode 1 clips to the rectangle spanned by the axis
    ''' locations. Any other mode leaves g unchanged, since the Select has no Case Else.
    ''' </summary>
    Public Sub ApplyClipRegion(ByVal mode As Integer, ByRef meta As ChartStructures.MetaType, ByRef g As Graphics)
        Select Case mode
            Case 0
                g.ResetClip()
            Case 1
                Dim clipRect As RectangleF
                Dim height, width As Single
                ' The pair AxisLoc(0), AxisLoc(1) sets the horizontal edges, and the pair
                ' AxisLoc(3), AxisLoc(2) sets the vertical ones.
                Dim left As Single = MathHelper.MinValue(meta.AxisLoc(0), meta.AxisLoc(1))
                Dim right As Single = MathHelper.Larger(meta.AxisLoc(0), meta.AxisLoc(1))
                Dim top As Single = MathHelper.MinValue(meta.AxisLoc(3), meta.AxisLoc(2))
                Dim bottom As Single = MathHelper.Larger(meta.AxisLoc(3), meta.AxisLoc(2))
                height = MathHelper.Larger(bottom - top, 1.0F)
                width = MathHelper.Larger(right - left, 1.0F)
                clipRect = New RectangleF(left, top, width, height)
                ' SetClip with a rectangle replaces the current clip region of g rather than
                ' intersecting with it.
                g.SetClip(clipRect)
        End Select
    End Sub

#Region "Color Theme Structures"
    ''' <summary>
    ''' Holds the "change all" choice for lines: an Active flag for each part of the line a
    ''' change-all may touch, the fill source, and the line and end settings to apply.
    ''' </summary>
    <Serializable()> _
    Friend Structure LineChangeAllStructure
        Implements ICloneable
        ''' <summary>
        ''' Set to True by Initialize and carried over by Clone.
        ''' </summary>
        Dim Initialized As Boolean
        Dim FillActive As Boolean
        Dim TransparencyActive As Boolean
        Dim WidthActive As Boolean 'Changes main line width and extension width
        Dim StyleActive As Boolean 'Changes main line style and extension style
        Dim ExtensionsActive As Boolean
        Dim FillChangeType As _ObjectFillChangeAllType
        Dim Line As LineGroupsStructure
        Dim LineAddEnds As LineAddEndsType

        ''' <summary>
        ''' First use: every part of the lines changes, the fill from the saved groups when the lines are drawn by
        ''' group (multiType), else from the defaults; one black line with nothing added at its ends.
        ''' </summary>
        Friend Sub Initialize(ByVal multiType As Boolean)
            Initialized = True
            FillActive = True
            TransparencyActive = True
            WidthActive = True
            StyleActive = True
            ExtensionsActive = True
            ' multiType selects both the fill source and whether Line is set up per group or as a
            ' single line.
            FillChangeType = If(multiType, _ObjectFillChangeAllType.Groups, _ObjectFillChangeAllType.Defaults)
            Line.Initialize(If(multiType, _ObjectNumType.Group, _ObjectNumType.One), _LineDirection.Horizontal, 1, Color.Black)
            LineAddEnds.Initialize(0)
        End Sub

        ''' <summary>
        ''' ICloneable entry point that forwards to the Friend Clone.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' Copies each field by hand, passing Line and LineAddEnds through their own Clone instead
        ''' of plain assignment. The result is returned boxed as Object, so callers cast it back
        ''' with CType.
        ''' </summary>
        Friend Function Clone() As Object
            Dim temp As LineChangeAllStructure
            temp.Initialized = Initialized
            temp.FillActive = FillActive
            temp.TransparencyActive = TransparencyActive
            temp.WidthActive = WidthActive
            temp.StyleActive = StyleActive
            temp.ExtensionsActive = ExtensionsActive
            temp.FillChangeType = FillChangeType
            temp.Line = CType(Line.Clone, LineGroupsStructure)
            temp.LineAddEnds = CType(LineAddEnds.Clone, LineAddEndsType)
            Return temp
        End Function

    End Structure

    ''' <summary>
    ''' Symbol counterpart of the line choice: one Active flag for each part of the symbol, the fill
    ''' source, and the symbol to apply.
    ''' </summary>
    <Serializable()> _
    Friend Structure SymbolChangeAllStructure
        Implements ICloneable

        Dim Initialized As Boolean
        Dim SymbolShapeActive As Boolean
        Dim SymbolFillActive As Boolean
        Dim SymbolTransparencyActive As Boolean
        Dim SymbolSizeActive As Boolean
        Dim BorderWidthActive As Boolean
        Dim BorderColorActive As Boolean
        Dim BorderTransparencyActive As Boolean
        Dim FillChangeType As _ObjectFillChangeAllType
        Dim Symbol As SymbolStructure

        ''' <summary>
        ''' First use: every part of the symbols changes, the fill from the saved groups when there are groups to
        ''' update (updateSymbols), else from the defaults; a black symbol.
        ''' </summary>
        Friend Sub Initialize(ByVal updateSymbols As Boolean)
            Initialized = True
            SymbolShapeActive = True
            SymbolFillActive = True
            SymbolTransparencyActive = True
            SymbolSizeActive = True
            BorderWidthActive = True
            BorderColorActive = True
            BorderTransparencyActive = True
            ' updateSymbols selects only the fill source; Symbol is set up the same way in both
            ' cases.
            FillChangeType = If(updateSymbols, _ObjectFillChangeAllType.Groups, _ObjectFillChangeAllType.Defaults)
            Symbol.Initialize(-3, Color.Black)
        End Sub


        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' Field-by-field copy, with Symbol passed through its own Clone.
        ''' </summary>
        Friend Function Clone() As Object
            Dim temp As SymbolChangeAllStructure
            temp.Initialized = Initialized
            temp.SymbolShapeActive = SymbolShapeActive
            temp.SymbolFillActive = SymbolFillActive
            temp.SymbolTransparencyActive = SymbolTransparencyActive
            temp.SymbolSizeActive = SymbolSizeActive
            temp.BorderWidthActive = BorderWidthActive
            temp.BorderColorActive = BorderColorActive
            temp.BorderTransparencyActive = BorderTransparencyActive
            temp.FillChangeType = FillChangeType
            temp.Symbol = CType(Symbol.Clone, SymbolStructure)
            Return temp
        End Function
    End Structure

    ''' <summary>
    ''' The fill "change all" choice: whether fills and transparency change, how (saved groups, one custom fill or
    ''' the defaults) and the custom fill format.
    ''' </summary>
    <Serializable()> _
    Friend Structure FillChangeAllStructure
        Implements ICloneable
        Dim Initialized As Boolean
        Dim FillActive As Boolean
        Dim TransparencyActive As Boolean
        Dim FillChangeType As _ObjectFillChangeAllType
        Dim FillFmt As FillFormatStructure

        ''' <summary>First use: fills and transparency change, from the saved groups when there are groups, else from the defaults.</summary>
        Friend Sub Initialize(ByVal hasGroups As Boolean)
            Initialized = True
            FillActive = True
            TransparencyActive = True
            FillChangeType = If(hasGroups, _ObjectFillChangeAllType.Groups, _ObjectFillChangeAllType.Defaults)
            FillFmt.Initialize(Color.Black, 0)
        End Sub

        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' Copies the flags and the change type, and passes FillFmt through its own Clone.
        ''' </summary>
        Friend Function Clone() As Object
            Dim temp As FillChangeAllStructure
            temp.Initialized = Initialized
            temp.FillActive = FillActive
            temp.TransparencyActive = TransparencyActive
            temp.FillChangeType = FillChangeType
            temp.FillFmt = CType(FillFmt.Clone, FillFormatStructure)
            Return temp
        End Function
    End Structure

#End Region


    ''' <summary>One connected piece of a clipped line: its points in pixels (PointsF and the rounded Points).</summary>
    Friend Structure ContourPiece
        ''' <summary>
        ''' Number of points stored; both point arrays grow to match as AddAxisContourPoint adds
        ''' each point.
        ''' </summary>
        Public PointCount As Integer
        ''' <summary>
        ''' Kept equal to PointCount - 1, the last valid array index.
        ''' </summary>
        Public LastIndex As Integer
        Public PointsF() As PointF
        Public Points() As Point
        ''' <summary>
        ''' Integer pixel bounds of the rounded points. They start inverted at Integer.MaxValue and
        ''' Integer.MinValue until the first point arrives.
        ''' </summary>
        Public Bounds As ChartStructures.XYMinMaxType
    End Structure

    ''' <summary>The pieces (Contours(1) to Contours(ContourCount)) that clipping a line to the plot area leaves.</summary>
    Friend Structure ContourSet
        ''' <summary>
        ''' Contours(0) is never filled, because the count is raised before the array is resized, so
        ''' the pieces sit at indexes 1 through ContourCount.
        ''' </summary>
        Public ContourCount As Integer
        Public Contours() As ContourPiece
        ''' <summary>
        ''' Union of all the pieces' bounds, computed once clipping is finished.
        ''' </summary>
        Public Bounds As ChartStructures.XYMinMaxType
    End Structure

    ''' <summary>
    ''' Adds the data point (x, y), converted to pixels through the meta's slope and intercept of the X and Y axes,
    ''' to the current piece; with the pen up it starts a new piece and puts the pen down.
    ''' </summary>
    Friend Sub AddContourPoint(ByVal x As Double, ByVal y As Double, ByRef penDown As Boolean, ByVal meta As ChartStructures.MetaType, ByRef contours As ContourSet)
        ' Maps each coordinate as value * Slope + Intercept for the meta's X and Y axis indexes.
        ' For example, a slope of 2 and an intercept of 10 turn x = 3 into 16. CSng narrows the
        ' result before it is passed on.
        AddAxisContourPoint(CSng(x * meta.Slope(meta.iX) + meta.Intercept(meta.iX)), CSng(y * meta.Slope(meta.iY) + meta.Intercept(meta.iY)), penDown, meta, contours)
    End Sub

    ''' <summary>Same as AddContourPoint for a point already in pixels.</summary>
    Friend Sub AddAxisContourPoint(ByVal x As Single, ByVal y As Single, ByRef penDown As Boolean, ByVal meta As ChartStructures.MetaType, ByRef contours As ContourSet)
        ' A new piece starts with zero points and inverted bounds. Later calls append to it until
        ' a caller lifts the pen.
        If Not penDown Then
            contours.ContourCount += 1
            ReDim Preserve contours.Contours(contours.ContourCount)
            With contours.Contours(contours.ContourCount)
                .PointCount = 0
                .Bounds.XMin = Integer.MaxValue
                .Bounds.XMax = Integer.MinValue
                .Bounds.YMin = Integer.MaxValue
                .Bounds.YMax = Integer.MinValue
            End With
            penDown = True
        End If
        With contours.Contours(contours.ContourCount)
            ' Each point grows both arrays by one. PointsF keeps the exact pixel position and
            ' Points keeps the CInt-rounded one, so 2.5 becomes 2 and 3.5 becomes 4.
            ReDim Preserve .PointsF(.PointCount)
            ReDim Preserve .Points(.PointCount)
            .PointsF(.PointCount) = New PointF(x, y)
            .Points(.PointCount) = New Point(CInt(x), CInt(y))
            .PointCount += 1
            .LastIndex = .PointCount - 1
            ' The bounds follow the rounded coordinates, so they match Points rather than PointsF.
            If CInt(x) < .Bounds.XMin Then .Bounds.XMin = CInt(x)
            If CInt(x) > .Bounds.XMax Then .Bounds.XMax = CInt(x)
            If CInt(y) < .Bounds.YMin Then .Bounds.YMin = CInt(y)
            If CInt(y) > .Bounds.YMax Then .Bounds.YMax = CInt(y)
        End With
    End Sub

End Module

End Namespace
