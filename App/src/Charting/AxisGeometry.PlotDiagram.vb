Namespace Charting
Partial Module AxisGeometry

    ''' <summary>
    ''' Writes an axis's tick labels (Ref.RefLab at Ref.RefValue, in the font of Ref.Label) beside its
    ''' line, past its outside tick marks: centered below axis 3 and above axis 2, right-aligned left of
    ''' axis 0 and left-aligned right of axis 1. Labels of values outside the axis range are left out.
    ''' </summary>
    Public Sub DrawTickLabels(ByVal axis As ChartStructures.AxisParmsType, ByRef g As Graphics)
        Dim i As Integer
        Dim p As Double
        Dim width As Single
        Dim height As Single
        Dim gap As Integer = OutsideTickLength(axis) + 2
        Dim label As ChartStructures.TextLineStructure = axis.Ref.Label
        If axis.Ref.RefValue Is Nothing Or axis.Ref.RefLab Is Nothing Then Exit Sub
        For i = 1 To Math.Min(axis.Ref.NumRefs, Math.Min(axis.Ref.RefValue.GetUpperBound(0), axis.Ref.RefLab.GetUpperBound(0)))
            If axis.Ref.RefValue(i) <> -1.7E+308 AndAlso AxisRangeCalculator.IsWithin(axis.Ref.RefValue(i), axis.Ref.Minimum, axis.Ref.Maximum) Then
                p = axis.Ref.RefValue(i) * axis.Slope + axis.Intercept
                label.Text = axis.Ref.RefLab(i)
                If String.IsNullOrEmpty(label.Text) Then Continue For
                TextMeasurer.MeasureText(label, width, height, g)
                Select Case axis.WhichAxis
                    Case 0
                        AxisRangeCalculator.DrawText(label, width, height, CSng(axis.AX0 - gap - width / 2), CSng(p), 4, g)
                    Case 1
                        AxisRangeCalculator.DrawText(label, width, height, CSng(axis.AX0 + gap + width / 2), CSng(p), 4, g)
                    Case 2
                        AxisRangeCalculator.DrawText(label, width, height, CSng(p), CSng(axis.AY0 - gap - height / 2), 4, g)
                    Case Else
                        AxisRangeCalculator.DrawText(label, width, height, CSng(p), CSng(axis.AY0 + gap + height / 2), 4, g)
                End Select
            End If
        Next i
    End Sub

    ''' <summary>How far an axis's major tick marks reach outside its line (0 when they are off or inside).</summary>
    Private Function OutsideTickLength(ByVal axis As ChartStructures.AxisParmsType) As Integer
        If axis.TickMajor.Active = 0 Then Return 0
        Select Case axis.TickMajor.Position
            Case 0
                Return axis.TickMajor.Length
            Case 1
                Return 0
            Case Else
                Return axis.TickMajor.Length - axis.TickMajor.Length \ 2
        End Select
    End Function

    ''' <summary>The width and height of a text line, 0 by 0 when it has no text.</summary>
    Private Sub TextSize(ByVal textLine As ChartStructures.TextLineStructure, ByRef width As Single, ByRef height As Single, ByRef g As Graphics)
        width = 0 : height = 0
        If String.IsNullOrEmpty(textLine.Text) Then Exit Sub
        TextMeasurer.MeasureText(textLine, width, height, g)
    End Sub

    ''' <summary>
    ''' Lays out a scatter plot's page around its data box of PlotData.DataWidth by DataHeight: from each
    ''' side's outer margin inwards come the title, the second title, the axis label, the tick labels and
    ''' the outside ticks of that side's axis (the left and right texts stand turned, so their height is
    ''' their width), and the legend, when shown, stands right of everything with its margin. Sets the
    ''' axis box (AxisLoc 0 left, 1 right, 2 top, 3 bottom), the places of the titles (Title1, Title2)
    ''' and axis labels (AxisLabelLoc: their top on the top and bottom, their left on the sides), the
    ''' whole page (iPlot 0 to 3: left, right, top, bottom; RightEdge, Bottom) and the legend's top left.
    ''' </summary>
    Public Sub AddPlotDiagram(ByRef plot As ChartStructures.ScatterPlotType, ByRef g As Graphics)
        Dim t1(3), t2(3), lab(3), tickLab(3), tick(3) As Single
        Dim w, h As Single
        Dim side As Integer
        Dim x As Single
        Dim y As Single
        Dim legendWidth As Integer = 0
        Dim margin(3) As Integer

        With plot
            For side = 0 To 3
                If .PlotData.Margin IsNot Nothing AndAlso side <= .PlotData.Margin.GetUpperBound(0) Then margin(side) = .PlotData.Margin(side)
                ' Sides 0 and 1 stand turned: their texts take their height across.
                TextSize(.Labs.Title1(side), w, h, g) : t1(side) = h
                TextSize(.Labs.Title2(side), w, h, g) : t2(side) = h
                If .Axis(side).Active <> 0 Then
                    TextSize(.Axis(side).Label, w, h, g) : lab(side) = h
                    If .Axis(side).Ref.Active <> 0 Then tickLab(side) = If(side <= 1, .Axis(side).Ref.LabWidth, .Axis(side).Ref.LabHeight) + 2
                    tick(side) = OutsideTickLength(.Axis(side))
                End If
            Next side

            ' Left side, outside in.
            x = margin(0)
            .Meta.Title1(0) = CInt(x) : x += t1(0)
            .Meta.Title2(0) = CInt(x) : x += t2(0)
            .Meta.AxisLabelLoc(0) = CInt(x) : x += lab(0) + tickLab(0) + tick(0)
            .Meta.AxisLoc(0) = CInt(x) + .Meta.iExtend(0)
            .Meta.AxisLoc(1) = .Meta.AxisLoc(0) + .PlotData.DataWidth
            ' Right side, inside out.
            x = .Meta.AxisLoc(1) + .Meta.iExtend(1) + tick(1) + tickLab(1)
            .Meta.AxisLabelLoc(1) = CInt(x) : x += lab(1)
            .Meta.Title2(1) = CInt(x) : x += t2(1)
            .Meta.Title1(1) = CInt(x) : x += t1(1)
            If .Legend.ShowLegend <> 0 Then
                If .Legend.Margin IsNot Nothing AndAlso .Legend.Margin.GetUpperBound(0) >= 1 Then x += .Legend.Margin(0)
                .Legend.Left = CInt(x)
                legendWidth = .Legend.Width
                x += legendWidth
                If .Legend.Margin IsNot Nothing AndAlso .Legend.Margin.GetUpperBound(0) >= 1 Then x += .Legend.Margin(1)
            End If
            .Meta.RightEdge = CInt(x) + margin(1)

            ' Top side, outside in.
            y = margin(2)
            .Meta.Title1(2) = CInt(y) : y += t1(2)
            .Meta.Title2(2) = CInt(y) : y += t2(2)
            .Meta.AxisLabelLoc(2) = CInt(y) : y += lab(2) + tickLab(2) + tick(2)
            .Meta.AxisLoc(2) = CInt(y) + .Meta.iExtend(3)
            .Meta.AxisLoc(3) = .Meta.AxisLoc(2) + .PlotData.DataHeight
            ' Bottom side, inside out.
            y = .Meta.AxisLoc(3) + .Meta.iExtend(2) + tick(3) + tickLab(3)
            .Meta.AxisLabelLoc(3) = CInt(y) : y += lab(3)
            .Meta.Title1(3) = CInt(y) : y += t1(3)
            .Meta.Title2(3) = CInt(y) : y += t2(3)
            .Meta.Bottom = CInt(Math.Max(y, .Meta.AxisLoc(2) + If(.Legend.ShowLegend <> 0, .Legend.Height, 0))) + margin(3)
            .Legend.Top = .Meta.AxisLoc(2)

            .Meta.iPlot(0) = 0
            .Meta.iPlot(1) = .Meta.RightEdge
            .Meta.iPlot(2) = 0
            .Meta.iPlot(3) = .Meta.Bottom
        End With
    End Sub

End Module
End Namespace
