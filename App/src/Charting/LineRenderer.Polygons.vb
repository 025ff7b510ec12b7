Imports BRAVATRO

Namespace Charting
Partial Module LineRenderer

#Region " Private function to determine plot symbol format "

    ''' <summary>
    ''' Returns the fill format for the current point group. If FormatSource matches none of the
    ''' three cases, the result is left at its default value.
    ''' </summary>
    Friend Function ResolveFormatPair( _
      ByVal Symbol As ChartStructures.FillGroupsStructure, _
      ByVal SymbolSize As ChartStructures.FillGroupsStructure) _
      As ChartStructures.FillFormatStructure
'purpose: identify what point symbol and point size format points are
'         to be plotted. Symbol information can either come from the
'         Draw Format code if it is not equal to "multiple", or it can
'         come from from the PointSymbol and PointSize input arrays
'restrictions:   indexing metafield used to get group number
'         inputs must match assumptions listed below.
'assumptions: Symbol.FormatSource = "Group", or "Multiple", or "None"
'note: this function operates only on the current index value and does
'      not consider unselected points or groups defined by those points

'call group index routine then get symbol

        Dim GroupIndex As Integer
        ' The group index is used only by the Multiple cases.
        GroupIndex = GetGroupIndex(Symbol.Grp, _
          Symbol.NumGroups)
        Dim SymbolIndex As ChartStructures.FillFormatStructure

        Select Case Symbol.FormatSource
            Case Enums._ObjectFormatSource.Group
                ' The Group source reads the entry at ReportSettings.GroupTypeCount, so the Group
                ' array must reach that index. The fill is then taken from SymbolSize: per group
                ' when SymbolSize is Multiple, otherwise from its first entry.
                SymbolIndex = Symbol.Group(ReportSettings.GroupTypeCount).Clone
                If SymbolSize.FormatSource = Enums._ObjectFormatSource.Multiple Then
                    SymbolIndex.Fill = SymbolSize.Group(GroupIndex).Fill
                Else
                    SymbolIndex.Fill = SymbolSize.Group(0).Fill
                End If
            Case Enums._ObjectFormatSource.SingleBase
                SymbolIndex = Symbol.Group(0).Clone
            Case Enums._ObjectFormatSource.Multiple
                ' Unlike the other cases, the Multiple entry is returned without Clone.
                SymbolIndex = Symbol.Group(GroupIndex)
        End Select

        Return SymbolIndex

    End Function

    ''' <summary>
    ''' Uses the same selection as ResolveFormatPair, but the fill comes from Symbol alone.
    ''' </summary>
    Friend Function ResolveFormat( _
      ByVal Symbol As ChartStructures.FillGroupsStructure) _
      As ChartStructures.FillFormatStructure
'purpose: identify what point symbol and point size format points are
'         to be plotted. Symbol information can either come from the
'         Draw Format code if it is not equal to "multiple", or it can
'         come from from the PointSymbol and PointSize input arrays
'restrictions:   indexing metafield used to get group number
'         inputs must match assumptions listed below.
'assumptions: Symbol.FormatSource = "Group", or "Multiple", or "None"
'note: this function operates only on the current index value and does
'      not consider unselected points or groups defined by those points

'call group index routine then select type of symbol

        Dim GroupIndex As Integer
        GroupIndex = GetGroupIndex(Symbol.Grp, _
          Symbol.NumGroups)
        Dim SymbolIndex As ChartStructures.FillFormatStructure

        Select Case Symbol.FormatSource
            Case Enums._ObjectFormatSource.Group
                SymbolIndex = Symbol.Group(ReportSettings.GroupTypeCount).Clone
            Case Enums._ObjectFormatSource.SingleBase
                SymbolIndex = Symbol.Group(0).Clone
            Case Enums._ObjectFormatSource.Multiple
                SymbolIndex = Symbol.Group(GroupIndex)
        End Select
        Return SymbolIndex
    End Function

    ''' <summary>
    ''' The group arrays run from 0 to NumGroups inclusive, so NumGroups = 2 builds three entries.
    ''' Only Fill and Transparency are carried over.
    ''' </summary>
    Friend Function ToFillGroups( _
      ByVal LineGrps As ChartStructures.LineGroupsStructure) _
        As ChartStructures.FillGroupsStructure
'purpose: populate Symbol variables

        Dim FillGrps As ChartStructures.FillGroupsStructure

        FillGrps.NumGroups = LineGrps.NumGroups
        ReDim FillGrps.Group(LineGrps.NumGroups)

        For i = 0 To LineGrps.NumGroups
            FillGrps.Group(i).Fill = _
                LineGrps.Group(i).Fill.Clone
            FillGrps.Group(i).Transparency = _
                LineGrps.Group(i).Transparency
        Next i

        Return FillGrps

    End Function

    ''' <summary>
    ''' Works like ToFillGroups, but Transparency comes from the symbol group's FillTransparency.
    ''' </summary>
    Friend Function SymbolToFillGroups( _
      ByVal Symbol As ChartStructures.SymbolGroupsStructure) _
      As ChartStructures.FillGroupsStructure
'purpose: populate Symbol variables

        Dim FillGrps As ChartStructures.FillGroupsStructure

        FillGrps.NumGroups = Symbol.NumGroups
        ReDim FillGrps.Group(Symbol.NumGroups)

        For i = 0 To Symbol.NumGroups
            FillGrps.Group(i).Fill = _
                Symbol.Group(i).Fill.Clone
            FillGrps.Group(i).Transparency = _
                Symbol.Group(i).FillTransparency
        Next i

        Return FillGrps

    End Function


#End Region

#Region " Private functions to support Fill plot symbols "

    ''' <summary>
    ''' Returns the box enclosing all contours left after clipping Rect to the axes.
    ''' </summary>
    Friend Function ComputeBounds(ByVal Rect As System.Drawing.Rectangle, _
      ByVal MetaField As ChartStructures.MetaType) As System.Drawing.Rectangle
'used to find the min and max bounds of the polygons built from the
'rectangle. Final bounds are converted to a rectangle

        Dim NewHi As Integer
        Dim NewLo As Integer
        Dim i As Integer
        Dim j As Integer
        Dim XHi As Integer
        Dim YHi As Integer
        Dim k As Integer
        'polygon set returned for the rectangle
        Dim PolySet As ContourSet
        'corner points of the rectangle
        Dim PolyPts() As System.Drawing.Point

        'convert coordinate points into testing array
        PolyPts = New System.Drawing.Point(3) {New System.Drawing.Point(Rect.Left, Rect.Bottom), _
            New System.Drawing.Point(Rect.Left, Rect.Top), _
            New System.Drawing.Point(Rect.Right, Rect.Top), _
            New System.Drawing.Point(Rect.Right, Rect.Bottom)}

        ' Corners are listed bottom-left, top-left, top-right, bottom-right, and 3 is the upper
        ' index of PolyPts.
        ClipPolygonToAxes(3, PolyPts, MetaField, PolySet)
        'determine min and max polygon bounds in x and y
        NewLo = Integer.MaxValue
        ' NewHi holds the smallest Y, not the largest, and becomes the rectangle's Y. Example:
        ' contours spanning X 10..40 and Y 5..25 give Rectangle(10, 5, 30, 20).
        NewHi = Integer.MaxValue
        XHi = Integer.MinValue
        YHi = Integer.MinValue
        For k = 1 To PolySet.ContourCount
            With PolySet.Contours(k)
                If .Bounds.XMin < NewLo Then
                    NewLo = .Bounds.XMin
                End If
                If .Bounds.XMax > XHi Then
                    XHi = .Bounds.XMax
                End If
                If .Bounds.YMin < NewHi Then
                    NewHi = .Bounds.YMin
                End If
                If .Bounds.YMax > YHi Then
                    YHi = .Bounds.YMax
                End If
            End With
        Next k

        ' These sentinel checks stop an empty contour set from computing MinValue - MaxValue,
        ' which would overflow. In that case X and Y stay at Integer.MaxValue and the width and
        ' height are 0.
        If NewLo < Integer.MaxValue And XHi > Integer.MinValue Then
            j = XHi - NewLo
        Else
            j = 0
        End If
        If NewHi < Integer.MaxValue And YHi > Integer.MinValue Then
            i = YHi - NewHi
        Else
            i = 0
        End If
        ComputeBounds = New Rectangle(NewLo, NewHi, j, i)

    End Function

    ''' <summary>
    ''' Clips the polygon to the axes, joins every resulting contour end to end into one array, and
    ''' fills it, with bounds taken over all contours.
    ''' </summary>
    Friend Sub DrawPolygon(ByVal DrawFromPt As Integer, ByVal DrawThruPt As Integer, ByVal Shade As ChartStructures.FillStructure, ByVal TotalPts As Integer, ByVal Polygon() As System.Drawing.Point, ByVal Bounds As ChartStructures.XYMinMaxType, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
'used to draw a solid polygon

        Dim j As Integer, b As Integer
        Dim i As ChartStructures.XYMinMaxType
        Dim NewPolygon() As System.Drawing.Point
        'polygon set returned for the polygon points
        Dim PolySet As ContourSet

        'pass polygon array to the polygon routine and
        'return a polygon set. Where more than one polygon is returned, then the
        'polygons will be overlapped in the arrays to enclose solid transparent
        'space inside the polygon.
        ClipPolygonToAxes(TotalPts, Polygon, MetaVar, PolySet)
        ' These sentinels let the first contour set all four bounds.
        i.XMax = Integer.MinValue : i.XMin = Integer.MaxValue : i.YMax = Integer.MinValue : i.YMin = Integer.MaxValue
        'define new polygon to return stitched polygons
        b = 0
        For j = 1 To PolySet.ContourCount
            ' Each contour adds LastIndex + 1 entries, because b is the count so far. Example:
            ' contours with LastIndex 3 and 4 give 4 and then 9 points, leaving b = 9.
            ReDim Preserve NewPolygon(b + PolySet.Contours(j).LastIndex)
            For k = 0 To PolySet.Contours(j).LastIndex
                NewPolygon(b) = PolySet.Contours(j).Points(k)
                b = b + 1
            Next k
            If PolySet.Contours(j).Bounds.XMin < i.XMin Then
                i.XMin = PolySet.Contours(j).Bounds.XMin
            End If
            If PolySet.Contours(j).Bounds.XMax > i.XMax Then
                i.XMax = PolySet.Contours(j).Bounds.XMax
            End If
            If PolySet.Contours(j).Bounds.YMin < i.YMin Then
                i.YMin = PolySet.Contours(j).Bounds.YMin
            End If
            If PolySet.Contours(j).Bounds.YMax > i.YMax Then
                i.YMax = PolySet.Contours(j).Bounds.YMax
            End If
        Next j
        ' If clipping leaves no contours, nothing is drawn and NewPolygon is still Nothing.
        If PolySet.ContourCount < 1 Then Exit Sub
        'have already selected points so do not check mask value

        FillPolygon(DrawFromPt, DrawThruPt, Shade, b - 1, NewPolygon, i, g)

    End Sub

    ''' <summary>
    ''' Fills the ellipse inscribed in the MinPt to MaxPt box without clipping. MinPt must be the
    ''' upper-left corner for the size to be positive.
    ''' </summary>
    Friend Sub DrawColorBarEllipse(ByVal DrawThruPt As Integer, ByVal Shade As ChartStructures.FillStructure, ByVal MinPt As System.Drawing.Point, ByVal MaxPt As System.Drawing.Point, ByRef g As System.Drawing.Graphics)
'used to fill a GDI+ ellipse circle

        Dim ShadeCopy As ChartStructures.FillStructure = Shade.Clone
        Dim Brush As System.Drawing.Brush = Nothing
        Dim Shp As System.Drawing.RectangleF
        Dim XMin As Single
        Dim XMax As Single
        Dim YMin As Single
        Dim YMax As Single
        With ShadeCopy
            .IsColorBar = False
            XMin = MinPt.X : XMax = MaxPt.X
            YMin = MinPt.Y : YMax = MaxPt.Y
            ' Bounds is set to the ellipse box, and IsColorBar is cleared, before CreateFillBrush
            ' builds the brush.
            .Bounds.Height = MaxPt.Y - MinPt.Y
            .Bounds.Width = XMax - XMin
            .Bounds.X = XMin : .Bounds.Y = YMin
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(DrawThruPt), 0, _
                ShadeCopy, Brush)
            ' This sets smoothing on g itself, so it stays in effect for later drawing on the same
            ' Graphics.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Shp = New RectangleF(XMin, YMin, .Bounds.Width, .Bounds.Height)
            g.FillEllipse(Brush, Shp)
            Brush.Dispose()
        End With

    End Sub

    ''' <summary>
    ''' If both corners lie inside the axis rectangle, the ellipse is filled directly. Otherwise it
    ''' is approximated by a 200-sided polygon and clipped to the axes.
    ''' </summary>
    Friend Sub DrawClipped(ByVal DrawThruPt As Integer, ByVal Shade As ChartStructures.FillStructure, ByVal MinPt As System.Drawing.Point, ByVal MaxPt As System.Drawing.Point, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
'used to fill a GDI+ ellipse circle for export

        Dim ShpEx As System.Drawing.RectangleF
        Dim XMin As Integer, YMin As Integer, XMax As Integer, YMax As Integer
        XMin = MetaVar.AxisLoc(MetaVar.LoVert)
        YMax = MetaVar.AxisLoc(MetaVar.HiVert)
        XMax = MetaVar.AxisLoc(MetaVar.LoHort)
        YMin = MetaVar.AxisLoc(MetaVar.HiHort)
        ' The test rectangle is built as (XMin, YMin) with width YMax - XMin and height XMax -
        ' YMin.
        ShpEx = New RectangleF(XMin, YMin, YMax - XMin, XMax - YMin)
        If ShpEx.Contains(MinPt) And ShpEx.Contains(MaxPt) Then
            DrawColorBarEllipse(DrawThruPt, Shade, MinPt, MaxPt, g)
        Else
            Dim Bounds As ChartStructures.XYMinMaxType
            Dim Polygon() As Point
            Dim NoSides As Integer = 200
            ComputeEllipsePoints(MinPt, MaxPt, NoSides, Polygon, Bounds)
            DrawPolygon(0, DrawThruPt, Shade, NoSides - 1, Polygon, Bounds, MetaVar, g)
        End If

    End Sub

    Friend Sub DrawPolygon(ByVal TotalPts As Integer, ByVal X() As Double, ByVal Y() As Double, ByVal Xmin As Double, ByVal Xmax As Double, ByVal YMin As Double, ByVal YMax As Double, ByVal Shade As ChartStructures.FillFormatStructure, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
'Fill any polygon shape defined by the X and Y arrays.

        Dim PolySet As ContourSet

        'don't fill polygon if less than 2 points are given
        If TotalPts <= 1 Then Exit Sub


        ' -1.7E+308 marks an unset limit. It is replaced by the MetaVar range for that axis, index
        ' 0 for X and 1 for Y.
        If Xmin = -1.7E+308 Then Xmin = MetaVar.Min(0)
        If Xmax = -1.7E+308 Then Xmax = MetaVar.Max(0)
        If YMin = -1.7E+308 Then YMin = MetaVar.Min(1)
        If YMax = -1.7E+308 Then YMax = MetaVar.Max(1)
        'create an enclosed polygon object
        ClipPolygonToBounds(TotalPts, X, Y, _
            Xmin, Xmax, YMin, YMax, MetaVar, PolySet)

        If PolySet.ContourCount > 0 Then

            ' Points is trimmed to PointCount entries and PointCount - 1 is passed as the last
            ' index. Only the first contour is filled.
            ReDim Preserve PolySet.Contours(1).Points(PolySet.Contours(1).PointCount - 1)
            FillPolygon(0, Shade.Transparency, Shade.Fill, PolySet.Contours(1).PointCount - 1, _
                PolySet.Contours(1).Points, PolySet.Contours(1).Bounds, g)

        End If

    End Sub

    ''' <summary>
    ''' Closes the curve against one edge: B drops to YMin, T rises to YMax, L runs to Xmin and R
    ''' runs to Xmax. X and Y are read from 1 to TotalPts.
    ''' </summary>
    Friend Sub ClipPolygonToAxis(ByVal Axis As Enums._Ax, ByVal TotalPts As Integer, ByVal X() As Double, ByVal Y() As Double, ByVal Xmin As Double, ByVal Xmax As Double, ByVal YMin As Double, ByVal YMax As Double, ByVal Shade As ChartStructures.FillFormatStructure, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
'purpose: designed to bound a curve with an enclosure defined in shade
'restrictions: ShadeIt must be positive (>=0)

        Dim TotPts As Integer
        Dim CurveX() As Double
        Dim CurveY() As Double

        'don't fill polygon if less than 2 points are plotted
        If TotalPts <= 1 Then Exit Sub

        If Xmin = -1.7E+308 Then Xmin = MetaVar.Min(0)
        If Xmax = -1.7E+308 Then Xmax = MetaVar.Max(0)
        If YMin = -1.7E+308 Then YMin = MetaVar.Min(1)
        If YMax = -1.7E+308 Then YMax = MetaVar.Max(1)
        'create a polygon to fill under the curve.
        Dim PolySet As ContourSet
        ' TotalPts + 2 leaves room for the two added end points, and slot 0 is unused. Example: 5
        ' points whose ends lie above YMin, with Axis B, give points 1..7.
        ReDim CurveX(TotalPts + 2)
        ReDim CurveY(TotalPts + 2)
        TotPts = 0

        Select Case Axis
            Case Enums._Ax.B
                ' An end point is added only when the curve end is off the edge, so an end already
                ' on the edge is not repeated.
                If Y(1) > YMin Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = X(1) : CurveY(TotPts) = YMin
                End If
                For i = 1 To TotalPts
                    TotPts = TotPts + 1
                    CurveX(TotPts) = X(i) : CurveY(TotPts) = Y(i)
                Next i
                If Y(TotalPts) > YMin Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = X(TotalPts) : CurveY(TotPts) = YMin
                End If
                ReDim Preserve CurveX(TotPts) : ReDim Preserve CurveY(TotPts)
            Case Enums._Ax.T
                If Y(1) < YMax Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = X(1) : CurveY(TotPts) = YMax
                End If
                For i = 1 To TotalPts
                    TotPts = TotPts + 1
                    CurveX(TotPts) = X(i) : CurveY(TotPts) = Y(i)
                Next i
                If Y(TotalPts) < YMax Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = X(TotalPts) : CurveY(TotPts) = YMax
                End If
                ReDim Preserve CurveX(TotPts) : ReDim Preserve CurveY(TotPts)
            Case Enums._Ax.L
                If X(1) > Xmin Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = Xmin : CurveY(TotPts) = Y(1)
                End If
                For i = 1 To TotalPts
                    TotPts = TotPts + 1
                    CurveX(TotPts) = X(i) : CurveY(TotPts) = Y(i)
                Next i
                If X(TotalPts) > Xmin Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = Xmin : CurveY(TotPts) = Y(TotalPts)
                End If
                ReDim Preserve CurveX(TotPts) : ReDim Preserve CurveY(TotPts)
            Case Enums._Ax.R
                If X(1) < Xmax Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = Xmax : CurveY(TotPts) = Y(1)
                End If
                For i = 1 To TotalPts
                    TotPts = TotPts + 1
                    CurveX(TotPts) = X(i) : CurveY(TotPts) = Y(i)
                Next i
                If X(TotalPts) < Xmax Then
                    TotPts = TotPts + 1 : CurveX(TotPts) = Xmax : CurveY(TotPts) = Y(TotalPts)
                End If
                ReDim Preserve CurveX(TotPts) : ReDim Preserve CurveY(TotPts)
        End Select

        'create an enclosed polygon object
        ClipPolygonToBounds(TotPts, _
            CurveX, CurveY, Xmin, Xmax, YMin, YMax, MetaVar, PolySet)

        If PolySet.ContourCount > 0 Then
            'set arguments to fill the curve bounds to the first point
            'define settings to shade the polygon
            ReDim Preserve PolySet.Contours(1).Points(PolySet.Contours(1).PointCount - 1)
            FillPolygon(0, Shade.Transparency, Shade.Fill, PolySet.Contours(1).PointCount - 1, _
                PolySet.Contours(1).Points, PolySet.Contours(1).Bounds, g)
        End If

    End Sub

    Friend Sub DrawBand(ByVal CurveTotalPts As Integer, ByVal SpreadTotalPts As Integer, ByVal CurveX() As Double, ByVal CurveY() As Double, ByVal SpreadX() As Double, ByVal SpreadY() As Double, ByVal XMin As Double, ByVal XMax As Double, ByVal YMin As Double, ByVal YMax As Double, ByVal Shade As ChartStructures.FillFormatStructure, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)

        ' This exits only when both curves have fewer than 2 points, so a single short curve still
        ' goes through.
        If CurveTotalPts <= 1 And SpreadTotalPts <= 1 Then Exit Sub

        If XMin = -1.7E+308 Then XMin = MetaVar.Min(0)
        If XMax = -1.7E+308 Then XMax = MetaVar.Max(0)
        If YMin = -1.7E+308 Then YMin = MetaVar.Min(1)
        If YMax = -1.7E+308 Then YMax = MetaVar.Max(1)
        'create a polygon to fill under the 2 openspread arrays
        Dim BothTotalPts As Integer = CurveTotalPts + SpreadTotalPts, i As Integer

        ' The arrays are trimmed to their counts first, so growing CurveX and CurveY to
        ' BothTotalPts puts the spread right after the last curve point. The arrays are ByVal, so
        ' ReDim Preserve only replaces the local references and the caller's arrays keep their
        ' size.
        ReDim Preserve CurveX(CurveTotalPts) : ReDim Preserve SpreadX(SpreadTotalPts)
        ReDim Preserve CurveY(CurveTotalPts) : ReDim Preserve SpreadY(SpreadTotalPts)
        ReDim Preserve CurveY(BothTotalPts) : ReDim Preserve CurveX(BothTotalPts)
        'copy high curve values into low curve to get full polygon
        i = 0
        ' The spread is appended in reverse order, so the outline runs out along the curve and
        ' back along the spread. Example: curve points 1..3 and spread points 1..2 give five
        ' points, with spread 2 at slot 4 and spread 1 at slot 5.
        For j = SpreadTotalPts To 1 Step -1
            i = i + 1
            CurveY(CurveTotalPts + i) = SpreadY(j)
            CurveX(CurveTotalPts + i) = SpreadX(j)
        Next j

        DrawPolygon(BothTotalPts, CurveX, CurveY, XMin, XMax, _
            YMin, YMax, Shade, MetaVar, g)

    End Sub

#End Region

#Region " Private function to get text Axis label format "

    ''' <summary>
    ''' Opens TextLayoutFrm modally. FormatVal takes the edited format only when the dialog is not
    ''' cancelled, and otherwise gets the saved copy back.
    ''' </summary>
    Friend Sub EditTextLine(ByVal Chartgroup As Integer, ByVal GroupCount As Integer, ByVal Txt As String, ByRef FormatVal As ChartStructures.TextLineStructure, ByVal HorizontalPixels As Integer)
'purpose: scale Axis label to default pixel values
        Dim Save As ChartStructures.TextLineStructure

        ' The format is saved before the form is touched, so a cancel restores the original.
        Save = FormatVal.Clone
        Dim TextBox As TextLayoutFrm
        ' This is the My.Forms default instance, and the next access after Dispose creates a new
        ' one.
        TextBox = My.Forms.TextLayoutFrm
        TextBox.FormType = HorizontalPixels
        TextBox.GroupCount = GroupCount
        ' InitForm runs after FormType and GroupCount are set, and the DPI scaling runs after
        ' InitForm.
        TextBox.InitForm()
        With My.Forms
            DpiScaler.ScaleForm(.TextLayoutFrm, False)
        End With

        TextBox.TextLine = FormatVal.Clone
        TextBox.LabelText = Txt
        TextBox.CurrentGroup = Chartgroup
        TextBox.ShowDialog()
        If TextBox.Cancelled = False Then

            FormatVal = TextBox.TextLine.Clone
        Else
            FormatVal = Save.Clone
        End If
        TextBox.Dispose() : TextBox = Nothing

    End Sub

    ''' <summary>
    ''' This is the 3D counterpart. GroupCount receives Chartgroup, and no current group is set.
    ''' </summary>
    Friend Sub EditTextLine3D(ByVal LabelPos As AxisBuilder.LabelPosition, ByVal Chartgroup As Integer, ByVal Txt As String, ByRef FormatVal As ChartStructures.TextLineStructure, ByVal FormType As Enums._FormType)
'purpose: scale Axis label to default pixel values
        Dim Save As ChartStructures.TextLineStructure

        Save = FormatVal.Clone
        Dim TextBox As TextLayout3DFrm
        TextBox = My.Forms.TextLayout3DFrm
        TextBox.FormType = FormType
        TextBox.Position = LabelPos
        TextBox.GroupCount = Chartgroup
        TextBox.InitForm()
        With My.Forms
            DpiScaler.ScaleForm(.TextLayout3DFrm, False)
        End With

        TextBox.TextLine = FormatVal.Clone
        TextBox.LabelText = Txt
        TextBox.ShowDialog()
        If TextBox.Cancelled = False Then

            FormatVal = TextBox.TextLine.Clone
        Else
            FormatVal = Save.Clone
        End If
        TextBox.Dispose() : TextBox = Nothing

    End Sub


#End Region


    ''' <summary>
    ''' Fills the polygon points(firstIndex) to points(lastIndex) with a fill at a transparency, the fill spread
    ''' over the points' bounds.
    ''' </summary>
    Friend Sub FillPolygon(ByVal firstIndex As Integer, ByVal transparency As Integer, ByVal fill As ChartStructures.FillStructure, ByVal lastIndex As Integer, ByVal points() As System.Drawing.Point, ByVal bounds As ChartStructures.XYMinMaxType, ByRef g As System.Drawing.Graphics)
        If lastIndex - firstIndex < 2 Then Exit Sub
        Dim corners(lastIndex - firstIndex) As System.Drawing.Point
        Array.Copy(points, firstIndex, corners, 0, lastIndex - firstIndex + 1)
        fill.Bounds = New RectangleF(bounds.XMin, bounds.YMin, Math.Max(1, bounds.XMax - bounds.XMin), Math.Max(1, bounds.YMax - bounds.YMin))
        Dim brush As System.Drawing.Brush = Nothing
        ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(transparency), 0, fill, brush)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.FillPolygon(brush, corners)
        brush.Dispose()
    End Sub
End Module
End Namespace
