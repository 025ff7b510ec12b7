' Shows scatter-plot matrices, with or without error bars, and traces a confidence ellipse as a
' closed list of points. The two Show routines log the message, register a new metafile name,
' optionally let the user edit the input text in a modal form, and then draw. BuildEllipseCurve
' must run on an EllipseState holding count, means and sums of squares: it derives the variances,
' covariance, determinant and F scale that ComputeEllipseBounds then reads for each X. The value
' -1.7E+308 marks "no value" throughout.
Imports BRAVATRO

Namespace Charting
Partial Module ChartHelpers

    Public Sub ShowScatterPlot( _
     ByRef settings As ChartStructures.SpInParmsType, _
     ByRef plotData() As ChartStructures.PlotArrayType, _
     ByRef fileCount As Integer, _
     ByRef fileNames() As String, _
     ByRef inputText As String, _
     ByRef outputForm As Object)
        RichTextHelper.AppendNote(outputForm.RichTextBox_Notes, settings.OutMsg)

        ' With no rows nothing is registered or drawn, but the note above is still appended.
        If settings.NumRows > 0 Then
            fileCount = fileCount + 1
            ' fileNames is filled from index 1 upward; Preserve keeps the earlier names while one
            ' slot is added for the new count.
            ReDim Preserve fileNames(fileCount)

            fileNames(fileCount) = FileHelpers.MakeMetaFileName("ScatPMtx", "am")
            settings.MetaFileName = fileNames(fileCount)
            If settings.EditInteractive <> 0 And ReportSettings.BatchMode = False Then

                With ScatterPlotFrm1
                    'get parameters with user interaction
                    .Frm.SPL = DirectCast(settings.Clone, ChartStructures.SpInParmsType)
                    .Frm.SPL.GraphicsInitType = 2
                    .Frm.InString = inputText
                    .Frm.XYData = plotData.Clone
                    ScatterPlotFrm1.ShowDialog()
                    If ScatterPlotFrm1.Cancelled = False Then
                        inputText = .Frm.InString
                    End If
                    ScatterPlotFrm1.Dispose()
                End With
            End If

            'Draw
            AxisRangeCalculator.DrawScatterMatrix( _
             settings, plotData, inputText)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as ShowScatterPlot, with the error variant's file prefix, form and
    ''' draw routine.
    ''' </summary>
    Public Sub ShowScatterPlotError( _
         ByRef settings As ChartStructures.SpInParmsType, _
         ByRef plotData() As ChartStructures.PlotArrayType, _
         ByRef fileCount As Integer, _
         ByRef fileNames() As String, _
         ByRef inputText As String, _
         ByRef outputForm As Object)
        RichTextHelper.AppendNote(outputForm.RichTextBox_Notes, settings.OutMsg)

        If settings.NumRows > 0 Then
            fileCount = fileCount + 1
            ReDim Preserve fileNames(fileCount)

            fileNames(fileCount) = FileHelpers.MakeMetaFileName("ScatPMtxErr", "am")
            settings.MetaFileName = fileNames(fileCount)
            If settings.EditInteractive <> 0 And ReportSettings.BatchMode = False Then

                With ScatterPlotErrorFrm
                    'get parameters with user interaction
                    .Frm.SPL = DirectCast(settings.Clone, ChartStructures.SpInParmsType)
                    .Frm.SPL.GraphicsInitType = 2
                    .Frm.InString = inputText
                    .Frm.XYData = plotData.Clone
                    ScatterPlotErrorFrm.ShowDialog()
                    If ScatterPlotErrorFrm.Cancelled = False Then
                        inputText = .Frm.InString
                    End If
                    ScatterPlotErrorFrm.Dispose()
                End With
            End If

            'Draw
            AxisRangeCalculator.DrawScatterMatrixError( _
             settings, plotData, inputText)
        End If
    End Sub

    Public Sub ComputeEllipseBounds( _
     ByRef bounds As DemingModel.EllipseBounds, _
      ByRef state As ChartStructures.EllipseState)
        'returns ellipse bounds given X value
        Dim xOffset As Double
        Dim discriminant As Double
        Dim linearTerm As Double
        Dim lower As Double
        Dim upper As Double
        Dim constantTerm As Double

        ' All outputs start at the sentinel, so a caller tests Upper or Lower against -1.7E+308 to
        ' learn that X missed the ellipse. Result is not set to anything else here.
        bounds.Result = -1.7E+308
        bounds.YRange.Lower = -1.7E+308
        bounds.YRange.Upper = -1.7E+308
        If bounds.X = -1.7E+308 Then Exit Sub
        ' With two or fewer points the state has no usable F scale, so the bounds stay unset.
        If state.Count <= 2 Then Exit Sub
        xOffset = bounds.X - state.MeanX

        ' Points on the ellipse satisfy VarX*dy^2 - 2*CovXY*dx*dy + VarY*dx^2 =
        ' Determinant*FValue, with dx and dy as offsets from the means. That is a quadratic in dy
        ' with coefficients VarX, linearTerm and constantTerm.
        linearTerm = -2 * state.CovXY * xOffset
        constantTerm = xOffset * xOffset * state.VarY - _
         state.Determinant * state.FValue
        discriminant = linearTerm * linearTerm - 4 * _
         state.VarX * constantTerm
        ' A negative discriminant means the vertical line at X misses the ellipse. Example: means
        ' 0, VarX and VarY 1, CovXY 0, Determinant 1 and FValue 4 give a circle of radius 2; X 0
        ' gives discriminant 16 and Y from -2 to 2, while X 3 gives -20 and no bounds.
        If discriminant >= 0 Then
            discriminant = Math.Sqrt(discriminant)
            lower = (-linearTerm - discriminant) / _
             (state.VarX + state.VarX) + _
             state.MeanY
            upper = (-linearTerm + discriminant) / _
             (state.VarX + state.VarX) + _
             state.MeanY
            ' A negative VarX flips the root order, so the swap keeps Lower below Upper.
            If lower > upper Then
                MathHelper.Swap(upper, lower)
            End If
            bounds.YRange.Lower = lower
            bounds.YRange.Upper = upper
        End If
    End Sub

    Public Sub BuildEllipseCurve( _
     ByRef state As ChartStructures.EllipseState)
        Dim curve() As CurveFit.FuncDataType
        Dim bounds As DemingModel.EllipseBounds
        Dim index As Integer
        Dim half As Integer
        Dim rest As Integer
        Dim stepSize As Double
        Dim upperPass As Integer
        Dim upperFactor As Double
        Dim lowerPass As Integer
        Dim lowerFactor As Double
        Dim point As Integer

        If state.Count <= 2 Then Exit Sub
        ' FValue scales the F quantile with 2 and Count-2 degrees of freedom by
        ' 2(Count-1)/(Count-2), which sets the ellipse size for the chosen Alpha.
        state.FValue = MathHelper2.InverseF( _
        1 - state.Alpha, 2, _
        state.Count - 2) * 2 * _
         (state.Count - 1) / _
         (state.Count - 2)
        state.VarX = _
         state.SumSqX / _
         (state.Count - 1)
        state.CovXY = _
         state.SumXY / _
         (state.Count - 1)
        state.VarY = _
         state.SumSqY / _
         (state.Count - 1)
        state.Determinant = _
         state.VarY _
         * state.VarX _
         - state.CovXY * _
         state.CovXY
        ' The ellipse spans MeanX plus or minus sqrt(VarX*FValue); VarX 1 and FValue 4 give MeanX
        ' ± 2. The plot X range is widened to cover it so the walk below crosses the whole
        ' ellipse.
        state.EllipseXMin = state.MeanX - _
         Math.Sqrt(Math.Abs(state.VarX * _
           state.FValue))
        state.EllipseXMax = state.MeanX + _
         Math.Sqrt(Math.Abs(state.VarX _
         * state.FValue))
        If state.PlotXMin > state.EllipseXMin Then _
         state.PlotXMin = state.EllipseXMin
        If state.PlotXMax < state.EllipseXMax Then state.PlotXMax = state.EllipseXMax
        ' Integer division truncates, so NumPoints 101 gives 50. half must exceed
        ' 1 or stepSize divides by zero. An X range of 0 to 10 with half 51 gives a step of 0.2.
        half = state.NumPoints \ 2
        rest = state.NumPoints - half
        stepSize = (state.PlotXMax - state.PlotXMin) / _
         (half - 1)
        ReDim curve(state.NumPoints)
        ' Slot 0 is only a seed one step left of PlotXMin, so the first upper point lands on
        ' PlotXMin.
        curve(0).XAlt = state.PlotXMin - stepSize
        index = 0
        ' The first pass walks left to right along the upper half of the ellipse, filling slots 1
        ' to half.
        For upperPass = 1 To half
            index += 1
            With curve(index)
                bounds.X = curve(index - 1).XAlt + stepSize
                ComputeEllipseBounds(bounds, state)
                ' When X lies outside the ellipse, retry from the previous X with shorter steps,
                ' from 0.99 of a step down to 0.1 in hundredths, to land just inside the edge. If
                ' none hits, the point keeps the sentinel and the last X tried.
                If bounds.YRange.Upper = -1.7E+308 Then
                    upperFactor = 0.99
                    While upperFactor >= 0.1
                        bounds.X = curve(index - 1).XAlt + (stepSize * upperFactor)
                        ComputeEllipseBounds(bounds, state)
                        If bounds.YRange.Upper <> -1.7E+308 Then Exit While
                        upperFactor = upperFactor + -0.01
                    End While
                End If
                .Ellipse = bounds.YRange.Upper
                .XAlt = bounds.X
                ' Only real Y values widen the plot Y range; sentinels are skipped.
                If .Ellipse > state.PlotYMax And .Ellipse _
                 <> -1.7E+308 Then state.PlotYMax = .Ellipse
                If .Ellipse < state.PlotYMin And _
                 .Ellipse <> -1.7E+308 Then state.PlotYMin = .Ellipse
            End With
        Next upperPass
        ' The second pass walks back right to left along the lower half, filling slots half+1 to
        ' 2*half.
        For lowerPass = 1 To half
            index += 1
            With curve(index)
                ' The first lower point reuses the last X of the upper pass, so the two halves
                ' meet at the right end.
                If lowerPass > 1 Then
                    bounds.X = curve(index - 1).XAlt - stepSize
                End If
                ComputeEllipseBounds(bounds, state)
                If bounds.YRange.Lower = -1.7E+308 Then
                    lowerFactor = 0.99
                    While lowerFactor >= 0.1
                        bounds.X = curve(index - 1).XAlt - (stepSize * lowerFactor)
                        ComputeEllipseBounds(bounds, state)
                        If bounds.YRange.Lower <> -1.7E+308 Then Exit While
                        lowerFactor = lowerFactor + -0.01
                    End While
                End If
                .Ellipse = bounds.YRange.Lower
                .XAlt = bounds.X
                If .Ellipse > state.PlotYMax And _
                 .Ellipse <> -1.7E+308 Then state.PlotYMax = .Ellipse
                If .Ellipse < state.PlotYMin And _
                 .Ellipse <> -1.7E+308 Then state.PlotYMin = .Ellipse
            End With
        Next lowerPass

        ' The first valid upper point is copied into the last slot to close the outline; with
        ' NumPoints 101 the passes fill 1 to 100 and slot 101 takes the copy. If no upper point is
        ' valid, that slot stays unfilled.
        For point = 1 To half
            If curve(point).Ellipse <> -1.7E+308 Then
                curve(state.NumPoints) = curve(point).Clone
                Exit For
            End If
        Next point

    End Sub


End Module
End Namespace
