Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Gives the axes the data kinds of the plotted variables, so that their tick labels are written
    ''' as those values are (dates as dates): X for axes 2 and 3, Y for axes 0 and 1.
    ''' </summary>
    Friend Sub InitAxisLabels(ByRef axes() As ChartStructures.AxisParmsType, ByVal labels As ChartStructures.LabelSubstitutesType)
        axes(0).Ref.Format.VarDataType = labels.YVarDataType
        axes(1).Ref.Format.VarDataType = labels.YVarDataType
        axes(2).Ref.Format.VarDataType = labels.XVarDataType
        axes(3).Ref.Format.VarDataType = labels.XVarDataType
    End Sub

    ''' <summary>
    ''' The tick values, their labels and the largest label's size of an axis, as LayoutAxisLabels
    ''' makes them (labelScale 0: the values themselves; else each as a percent of labelScale).
    ''' </summary>
    Friend Sub LayoutTickLabels(ByRef axis As ChartStructures.AxisParmsType, ByRef g As Graphics, ByVal labelScale As Double)
        ChartAxisHelpers.LayoutAxisLabels("", labelScale, axis, "", g)
    End Sub

    ''' <summary>
    ''' One part of an axis (WhichAxis 0 left, 1 right, 2 top, 3 bottom). Part -1 places the axis
    ''' line on its side of the axis box (AX0, AY0 to AX1, AY1, with the box's extensions); 4 and 7
    ''' draw the axis line, 6 and 9 its major and minor tick marks (Position 0 outside, 1 inside,
    ''' else across), 2 and 3 its major and minor grid lines across the box. Ticks and grid lines
    ''' stand at the tick values (RefValue and MinorValue, on the axis scale) within the axis range.
    ''' </summary>
    Friend Sub DrawAxisPart(ByVal part As Integer, ByRef axis As ChartStructures.AxisParmsType, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        Dim vertical As Boolean = (axis.WhichAxis = 0 Or axis.WhichAxis = 1)
        Dim i As Integer
        Select Case part
            Case -1
                Select Case axis.WhichAxis
                    Case 0, 1
                        axis.AX0 = meta.AxisLoc(axis.WhichAxis) : axis.AX1 = axis.AX0
                        axis.AY0 = meta.AxisLoc(3) + meta.iExtend(2) : axis.AY1 = meta.AxisLoc(2) - meta.iExtend(3)
                    Case Else
                        axis.AY0 = meta.AxisLoc(axis.WhichAxis) : axis.AY1 = axis.AY0
                        axis.AX0 = meta.AxisLoc(0) - meta.iExtend(0) : axis.AX1 = meta.AxisLoc(1) + meta.iExtend(1)
                End Select
            Case 4, 7
                DrawLine(If(vertical, 3, 5), axis.AX0, axis.AY0, axis.AX1, axis.AY1, axis.Line, g)
            Case 6, 9
                If axis.TickMajor.Active <> 0 And axis.Ref.RefValue IsNot Nothing Then
                    For i = 1 To Math.Min(axis.Ref.NumRefs, axis.Ref.RefValue.GetUpperBound(0))
                        DrawAxisTick(axis, axis.TickMajor, axis.Ref.RefValue(i), g)
                    Next i
                End If
                If axis.TickMinor.Active <> 0 And axis.Ref.MinorValue IsNot Nothing Then
                    For i = 1 To Math.Min(CInt(axis.Ref.NumMinorValues), axis.Ref.MinorValue.GetUpperBound(0))
                        DrawAxisTick(axis, axis.TickMinor, axis.Ref.MinorValue(i), g)
                    Next i
                End If
            Case 2, 3
                If axis.GridMajor.Active <> 0 And axis.Ref.RefValue IsNot Nothing Then
                    For i = 1 To Math.Min(axis.Ref.NumRefs, axis.Ref.RefValue.GetUpperBound(0))
                        DrawGridLine(axis, axis.GridMajor, axis.Ref.RefValue(i), meta, g)
                    Next i
                End If
                If axis.GridMinor.Active <> 0 And axis.Ref.MinorValue IsNot Nothing Then
                    For i = 1 To Math.Min(CInt(axis.Ref.NumMinorValues), axis.Ref.MinorValue.GetUpperBound(0))
                        DrawGridLine(axis, axis.GridMinor, axis.Ref.MinorValue(i), meta, g)
                    Next i
                End If
        End Select
    End Sub

    ''' <summary>The pixel of an axis-scale value along the axis, or -1 when it lies outside the axis range.</summary>
    Private Function AxisPixel(ByVal axis As ChartStructures.AxisParmsType, ByVal value As Double) As Integer
        If value = -1.7E+308 Or Not AxisRangeCalculator.IsWithin(value, axis.Ref.Minimum, axis.Ref.Maximum) Then Return -1
        Return CInt(value * axis.Slope + axis.Intercept)
    End Function

    Private Sub DrawAxisTick(ByVal axis As ChartStructures.AxisParmsType, ByVal tick As ChartStructures.TickmarkStructure, ByVal value As Double, ByRef g As Graphics)
        Dim p As Integer = AxisPixel(axis, value)
        If p < 0 Or tick.Length <= 0 Then Exit Sub
        ' Outward is left for axis 0, right for 1, up for 2 and down for 3.
        Dim outward As Integer = If(axis.WhichAxis = 0 Or axis.WhichAxis = 2, -1, 1)
        Dim fromLen As Integer, toLen As Integer
        Select Case tick.Position
            Case 0
                fromLen = 0 : toLen = tick.Length
            Case 1
                fromLen = -tick.Length : toLen = 0
            Case Else
                fromLen = -tick.Length \ 2 : toLen = tick.Length - tick.Length \ 2
        End Select
        Dim brush As System.Drawing.Brush = Nothing
        ' A gradient fill spans the axis's reach of its tick marks.
        tick.TickFill.Bounds = New RectangleF(Math.Min(axis.AX0, axis.AX1) - tick.Length, Math.Min(axis.AY0, axis.AY1) - tick.Length,
                                              Math.Abs(axis.AX1 - axis.AX0) + 2 * tick.Length, Math.Abs(axis.AY1 - axis.AY0) + 2 * tick.Length)
        ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(tick.Transparency), 0, tick.TickFill, brush)
        Using tickPen As New Pen(brush, Math.Max(1, tick.Width))
            If axis.WhichAxis = 0 Or axis.WhichAxis = 1 Then
                g.DrawLine(tickPen, axis.AX0 + outward * fromLen, p, axis.AX0 + outward * toLen, p)
            Else
                g.DrawLine(tickPen, p, axis.AY0 + outward * fromLen, p, axis.AY0 + outward * toLen)
            End If
        End Using
        brush.Dispose()
    End Sub

    Private Sub DrawGridLine(ByVal axis As ChartStructures.AxisParmsType, ByVal grid As ChartStructures.GridParmsType, ByVal value As Double, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        Dim p As Integer = AxisPixel(axis, value)
        If p < 0 Then Exit Sub
        If axis.WhichAxis = 0 Or axis.WhichAxis = 1 Then
            DrawLine(5, meta.AxisLoc(0), p, meta.AxisLoc(1), p, grid.Line, g)
        Else
            DrawLine(3, p, meta.AxisLoc(2), p, meta.AxisLoc(3), grid.Line, g)
        End If
    End Sub

End Module
End Namespace
