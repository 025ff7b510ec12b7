' Computes least-squares line statistics from running sums held in a RegressionData structure,
' then uses them to build bands around the fitted line and to draw lines and symbols on a chart.
' UpdateFitStatistics writes Slope, Intercept, DF, MSE, MeanX, SSX and the alternative slopes back
' into the caller's structure. ComputeConfidenceBounds only reads those fields, so it gives
' meaningful bands only after UpdateFitStatistics has run on the same sums. GetLabelOffsets is
' standalone integer arithmetic. The two drawing routines map data values to pixels and keep the
' output inside the plot box before handing off to LineRenderer.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend Module ChartHelpers

    Public Sub UpdateFitStatistics(ByRef Fit As ChartStructures.RegressionData)
        ' An inactive fit is returned untouched, so any previously computed values stay in place.
        If Not Fit.Active Then
            Exit Sub
        End If
        ' Every output is zeroed first, so a fit with fewer than two points comes back as all
        ' zeros rather than with values from an earlier call.
        Fit.Intercept = 0
        Fit.LineIntercept = 0
        Fit.LineIntercept2 = 0
        Fit.OrthoIntercept = 0
        Fit.InverseIntercept = 0
        Fit.Slope = 0
        Fit.LineSlope = 0
        Fit.LineSlope2 = 0
        Fit.OrthoSlope = 0
        Fit.InverseSlope = 0
        Fit.DF = 0
        Fit.MSE = 0
        Fit.RootMSE = 0
        Fit.SSX = 0
        Fit.SSXY = 0
        Fit.SSY = 0
        Fit.MeanY = 0
        Fit.MeanX = 0
        Fit.RSquared = 0
        If Fit.Count < 2 Then
            Exit Sub
        End If
        ' These are corrected sums of squares, using the total weight as the divisor. For example,
        ' x = 1,2,3 with unit weights gives SumX = 6, SumX2 = 14 and SumWeights = 3, so SSX = 14 −
        ' 36/3 = 2.
        Fit.SSX = Fit.SumX2 - Fit.SumX * Fit.SumX / Fit.SumWeights
        Fit.SSXY = Fit.SumXY - Fit.SumY * Fit.SumX / Fit.SumWeights
        Fit.SSY = Fit.SumY2 - Fit.SumY * Fit.SumY / Fit.SumWeights
        Fit.MeanX = Fit.SumX / Fit.SumWeights
        Fit.MeanY = Fit.SumY / Fit.SumWeights
        ' ModelType 0 fits a line with an intercept using the centred sums. ModelType 1 forces the
        ' line through the origin using the raw sums. Any other value leaves every output at zero.
        Select Case Fit.ModelType
            Case 0
                ' The tiny threshold avoids dividing by a near-zero spread. When all x are equal,
                ' Slope stays 0 and Intercept becomes MeanY.
                If Fit.SSX > 1.0E-150 Then
                    Fit.Slope = Fit.SSXY / Fit.SSX
                End If
                Fit.Intercept = Fit.MeanY - Fit.Slope * Fit.MeanX
                ' DF is Count − 2 here, because ModelType is 0. Continuing the example with y =
                ' 2,4,6: SSXY = 28 − 24 = 4, Slope = 2 and SSY = 8. The residual sum is 8 − 2·4 =
                ' 0, so MSE = 0 with DF = 1.
                If Fit.Count > 2 Then
                    Fit.DF = Fit.Count + Fit.ModelType - 2
                    Fit.MSE = (Fit.SSY - Fit.Slope * Fit.SSXY) / Fit.DF
                    ' Abs keeps Sqrt from failing when rounding leaves MSE slightly negative.
                    Fit.RootMSE = Math.Sqrt(Math.Abs(Fit.MSE))
                End If
                ' R² is the explained share of SSY. When y has no spread, R² is reported as 1
                ' instead of dividing by zero.
                If Fit.SSY > 1.0E-150 Then
                    Fit.RSquared = Fit.Slope * Fit.SSXY / Fit.SSY
                Else
                    Fit.RSquared = 1
                End If
                ' This is the orthogonal (major-axis) slope (VarY − VarX + √((VarY − VarX)² +
                ' 4·Cov²)) / (2·Cov). The common divisor Count − 1 cancels in the ratio. With the
                ' example, VarX = 1, VarY = 4 and Cov = 2, giving (3 + 5) / 4 = 2. The guard
                ' avoids dividing by zero covariance.
                If Math.Abs(Fit.SSXY) > 1.0E-150 Then
                    Dim VarX, CovXY As Double
                    Dim VarY As Double = Fit.SSY / (Fit.Count - 1)
                    VarX = Fit.SSX / (Fit.Count - 1)
                    CovXY = Fit.SSXY / (Fit.Count - 1)
                    Fit.OrthoSlope = VarY - VarX + Math.Sqrt(Math.Abs((VarY - VarX) ^ 2 + 4 * CovXY ^ 2))
                    Fit.OrthoSlope = Fit.OrthoSlope / (2 * CovXY)
                    Fit.OrthoIntercept = Fit.MeanY - Fit.OrthoSlope * Fit.MeanX
                End If
                ' This is the regression of x on y, x = a + b·y, fitted with b = SSXY/SSY.
                If Fit.SSY > 1.0E-150 Then
                    Fit.InverseSlope = Fit.SSXY / Fit.SSY
                End If
                Fit.InverseIntercept = Fit.MeanX - Fit.InverseSlope * Fit.MeanY
                ' The x-on-y line is rewritten as y = −a/b + (1/b)·x so it can be drawn like the
                ' others. When b is 0, the uninverted values remain.
                If Fit.InverseSlope <> 0 Then
                    Fit.InverseIntercept = -Fit.InverseIntercept / Fit.InverseSlope
                    Fit.InverseSlope = 1 / Fit.InverseSlope
                End If
                ' The group line takes its slope from differences of group sums: (Y1 + Y2 − Y3 −
                ' Y4) / (X1 + X2 − X3 − X4). If the x difference is 0, LineSlope is left at that
                ' 0. The two intercepts share this slope but pass through the midpoint of the
                ' Center points and the Group points respectively.
                If Fit.UseGroupLine Then
                    Fit.LineSlope = Fit.GroupX1 + Fit.GroupX2 - Fit.GroupX3 - Fit.GroupX4
                    If Fit.LineSlope <> 0 Then
                        Fit.LineSlope = (Fit.GroupY1 + Fit.GroupY2 - Fit.GroupY3 - Fit.GroupY4) / Fit.LineSlope
                    End If
                    Fit.LineSlope2 = Fit.LineSlope
                    Fit.LineIntercept = (Fit.CenterY1 + Fit.CenterY2) / 2 - Fit.LineSlope * (Fit.CenterX1 + Fit.CenterX2) / 2
                    Fit.LineIntercept2 = (Fit.GroupY1 + Fit.GroupY2) / 2 - Fit.LineSlope2 * (Fit.GroupX1 + Fit.GroupX2) / 2
                End If
            ' Through-origin model: the uncentred sums are used, and Intercept stays 0.
            Case 1
                If Fit.SumX2 > 1.0E-150 Then
                    Fit.Slope = Fit.SumXY / Fit.SumX2
                End If
                Fit.Intercept = 0
                If Fit.Count > 2 Then
                    ' Only one parameter is fitted here, so DF = Count − 1.
                    Fit.DF = Fit.Count - 1
                    Fit.MSE = (Fit.SumY2 - Fit.Slope * Fit.SumXY) / Fit.DF
                    Fit.RootMSE = Math.Sqrt(Math.Abs(Fit.MSE))
                End If
                If Math.Abs(Fit.SumXY) > 1.0E-150 Then
                    Dim VarX, CovXY As Double
                    ' The raw second moments divided by Count feed the same orthogonal-slope
                    ' formula, and the divisor again cancels. The line is kept through the origin.
                    Dim VarY As Double = Fit.SumY2 / Fit.Count
                    VarX = Fit.SumX2 / Fit.Count
                    CovXY = Fit.SumXY / Fit.Count
                    Fit.OrthoSlope = VarY - VarX + Math.Sqrt(Math.Abs((VarY - VarX) ^ 2 + 4 * CovXY ^ 2))
                    Fit.OrthoSlope = Fit.OrthoSlope / (2 * CovXY)
                    Fit.OrthoIntercept = 0
                End If
                ' x = b·y through the origin is inverted to y = x/b, and its intercept stays 0.
                If Fit.SumY2 > 1.0E-150 Then
                    Fit.InverseSlope = Fit.SumXY / Fit.SumY2
                End If
                Fit.InverseIntercept = 0
                If Fit.InverseSlope <> 0 Then
                    Fit.InverseSlope = 1 / Fit.InverseSlope
                End If
                If Fit.UseGroupLine Then
                    Fit.LineSlope = Fit.GroupX1 + Fit.GroupX2 - Fit.GroupX3 - Fit.GroupX4
                    If Fit.LineSlope <> 0 Then
                        Fit.LineSlope = (Fit.GroupY1 + Fit.GroupY2 - Fit.GroupY3 - Fit.GroupY4) / Fit.LineSlope
                    End If
                    Fit.LineSlope2 = Fit.LineSlope
                    Fit.LineIntercept = (Fit.CenterY1 + Fit.CenterY2) / 2 - Fit.LineSlope * (Fit.CenterX1 + Fit.CenterX2) / 2
                    Fit.LineIntercept2 = (Fit.GroupY1 + Fit.GroupY2) / 2 - Fit.LineSlope2 * (Fit.GroupX1 + Fit.GroupX2) / 2
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills Upper and Lower at each X(1..N) around the fitted line, according to ModCode. It reads
    ''' MSE, DF, MeanX and SSX as left by UpdateFitStatistics. With Count &lt; 2, the arrays are
    ''' returned as passed.
    ''' </summary>
    Public Sub ComputeConfidenceBounds(ByVal X() As Double, ByVal N As Integer, ByVal ModCode As Integer, ByRef Fit As ChartStructures.RegressionData, ByVal ConfL As Double, ByRef Lower() As Double, ByRef Upper() As Double)
        Dim VarR, h As Double
        Dim i As Integer
        Dim V(,) As Double
        Dim Ui(,) As Double
        Dim Cd As Double
        Dim F As Double
        Dim VarP As Double

        If Fit.Count < 2 Then
            Exit Sub
        End If
        ' ReDim gives N+1 elements. Index 0 is never written, matching the 1-based loop over X.
        ReDim Lower(N)
        ReDim Upper(N)

        Select Case ModCode
            ' ModCode 4 is a fixed band of ±2 around the fitted value, independent of the data
            ' spread.
            Case 4
                Select Case Fit.ModelType
                    Case 0
                        For i = 1 To N
                            VarR = Fit.Intercept + Fit.Slope * X(i)
                            Upper(i) = VarR + 2
                            Lower(i) = VarR - 2
                        Next i
                    Case 1
                        For i = 1 To N
                            VarR = Fit.Slope * X(i)
                            Upper(i) = VarR + 2
                            Lower(i) = VarR - 2
                        Next i

                End Select
            ' ModCode 1 scales √(MSE·(1 + 1/n + (x − x̄)²/SSX)) by the quantile F. When Count ≤ 2,
            ' F is 0 and both bounds collapse onto the line.
            Case 1
                'Calculate the (t/2)[df]
                If Fit.Count > 2 Then
                    h = ConfL / 2
                    F = MathHelper2.BandTQuantile(h, Fit.DF)
                    F = Math.Abs(F)
                Else
                    F = 0
                End If
                Select Case Fit.ModelType
                    Case 0
                        For i = 1 To N
                            VarR = Fit.Intercept + Fit.Slope * X(i)

                            Cd = 0
                            If Fit.SSX > 0 Then
                                Cd = X(i) - Fit.MeanX
                                ' For example, MSE = 4, n = 4 and x = x̄ give Cd = 0.25, then 1.25
                                ' after the +1, so h = √5·F. Note that 1/Count is used here, not
                                ' 1/SumWeights.
                                Cd = 1 / Fit.Count + Cd * Cd / Fit.SSX
                            End If
                            Cd = Cd + 1
                            h = Math.Sqrt(Math.Abs(Fit.MSE * Cd)) * F
                            Upper(i) = VarR + h
                            Lower(i) = VarR - h
                        Next i
                    Case 1
                        For i = 1 To N
                            VarR = Fit.Slope * X(i)
                            Cd = 0
                            ' Through the origin, the spread term is x²/SumX2 with no mean
                            ' correction. If SumX2 is not positive, only the +1 remains.
                            If Fit.SumX2 > 0 Then
                                Cd = X(i)
                                Cd = Cd * Cd / Fit.SumX2
                            End If
                            Cd = Cd + 1
                            h = Math.Sqrt(Math.Abs(Fit.MSE * Cd)) * F
                            Upper(i) = VarR + h
                            Lower(i) = VarR - h
                        Next i
                End Select
            ' ModCode 2 is the same as ModCode 1 without the +1. The band therefore narrows to
            ' √(MSE/n)·F at x = x̄, and to zero at x = 0 in the through-origin case.
            Case 2
                'Calculate the (t/2)[df]
                If Fit.Count > 2 Then
                    h = ConfL / 2
                    F = MathHelper2.BandTQuantile(h, Fit.DF)
                    F = Math.Abs(F)
                Else
                    F = 0
                End If
                Select Case Fit.ModelType
                    Case 0
                        For i = 1 To N
                            VarR = Fit.Intercept + Fit.Slope * X(i)
                            Cd = 0
                            If Fit.SSX > 0 Then
                                Cd = X(i) - Fit.MeanX
                                Cd = 1 / Fit.Count + Cd * Cd / Fit.SSX
                            End If
                            h = Math.Sqrt(Math.Abs(Fit.MSE * Cd)) * F
                            Upper(i) = VarR + h
                            Lower(i) = VarR - h
                        Next i
                    Case 1
                        For i = 1 To N
                            VarR = Fit.Slope * X(i)
                            Cd = 0
                            If Fit.SumX2 > 0 Then
                                Cd = X(i)
                                Cd = Cd * Cd / Fit.SumX2
                            End If
                            h = Math.Sqrt(Math.Abs(Fit.MSE * Cd)) * F
                            Upper(i) = VarR + h
                            Lower(i) = VarR - h
                        Next i
                End Select
            Case 3
                'Calculate the (t/2)[df]
                Select Case Fit.ModelType
                    Case 0
                        ' V is the 2×2 matrix [[W, Σx], [Σx, Σx²]] and Cd is its determinant. Ui
                        ' is its inverse, built by the explicit 2×2 formula.
                        ReDim V(1, 1)
                        ReDim Ui(1, 1)
                        V(0, 0) = Fit.SumWeights
                        V(0, 1) = Fit.SumX
                        V(1, 0) = Fit.SumX
                        V(1, 1) = Fit.SumX2
                        Cd = V(0, 0) * V(1, 1) - V(1, 0) * V(0, 1)
                        ' A non-positive determinant, or too few points for DF, makes both bounds
                        ' equal the fitted line.
                        If Cd > 0 And Fit.Count > 2 Then
                            h = 1 - ConfL
                            ' This is the simultaneous band over the whole line. The 2 passed with
                            ' DF matches the two fitted parameters, and F becomes sqrt(2 ·
                            ' BandFQuantile(...)).
                            F = Math.Sqrt(Math.Abs(MathHelper2.BandFQuantile(h, 2, Fit.DF) * 2))
                            Ui(0, 0) = V(1, 1) / Cd
                            Ui(0, 1) = -V(0, 1) / Cd
                            Ui(1, 0) = -V(1, 0) / Cd
                            Ui(1, 1) = V(0, 0) / Cd
                            For i = 1 To N
                                ' VarP = [1 x]·Ui·[1 x]ᵀ. For x = 1,2,3 with unit weights, det =
                                ' 42 − 36 = 6 and Ui = [[14/6, −1], [−1, 0.5]]. At x = 2 this
                                ' gives 14/6 − 4 + 2 = 1/3, which is 1/n.
                                VarP = Ui(0, 0) + 2 * X(i) * Ui(0, 1) + X(i) * X(i) * Ui(1, 1)
                                VarR = Fit.Intercept + Fit.Slope * X(i)
                                h = Math.Sqrt(Math.Abs(Fit.MSE * VarP)) * F
                                Upper(i) = VarR + h
                                Lower(i) = VarR - h
                            Next i
                        Else
                            For i = 1 To N
                                VarR = Fit.Intercept + Fit.Slope * X(i)
                                Upper(i) = VarR
                                Lower(i) = VarR
                            Next i
                        End If
                    Case 1
                        ' The through-origin band has half-width |x|·t·√(MSE/SumX2). The quantile
                        ' here is requested with 1 − ConfL/2, unlike the ConfL/2 used by ModCodes
                        ' 1 and 2.
                        If Fit.Count > 2 Then
                            h = 1 - ConfL / 2

                            F = Math.Abs(MathHelper2.BandTQuantile(h, Fit.DF))
                            F = Math.Sqrt(Math.Abs(Fit.MSE) / Fit.SumX2) * F
                            For i = 1 To N
                                VarR = Fit.Intercept + Fit.Slope * X(i)
                                h = Math.Abs(X(i)) * F
                                Upper(i) = VarR + h
                                Lower(i) = VarR - h
                            Next i
                        Else
                            For i = 1 To N
                                VarR = Fit.Intercept + Fit.Slope * X(i)
                                Upper(i) = VarR
                                Lower(i) = VarR
                            Next i
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Places VC and MaxX relative to MinX by Gap and Size. A nonzero B1 swaps the outcomes of b2 =
    ''' 0 and b2 = 1, while b2 = 2 gives the same result either way. Any other b2 leaves both
    ''' outputs unchanged. For example, MinX = 100, Gap = 5 and Size = 20 with B1 = 0 give VC = 105
    ''' and MaxX = 125 for b2 = 0, or 95 and 75 for b2 = 1.
    ''' </summary>
    Public Sub GetLabelOffsets(ByVal B1 As Integer, ByVal b2 As Integer, ByVal Gap As Integer, ByVal Size As Integer, ByVal MinX As Integer, ByRef VC As Integer, ByRef MaxX As Integer)
        If B1 = 0 Then
            Select Case b2
                Case 0
                    VC = MinX + Gap
                    MaxX = MinX + Size + Gap
                Case 1
                    VC = MinX - Gap
                    MaxX = MinX - Size - Gap
                Case 2
                    VC = MinX - Size - Gap
                    MaxX = MinX + Size + Gap
            End Select
        Else
            Select Case b2
                Case 0
                    VC = MinX - Gap
                    MaxX = MinX - Size - Gap
                Case 1
                    VC = MinX + Gap
                    MaxX = MinX + Size + Gap
                Case 2
                    VC = MinX - Size - Gap
                    MaxX = MinX + Size + Gap
            End Select
        End If

    End Sub

    Public Sub DrawClippedAxisLine(ByRef Line As ChartStructures.Line1Type, ByRef Axis() As ChartStructures.AxisParmsType, ByRef PlotScreen As ChartStructures.MetaType, ByRef g2 As System.Drawing.Graphics)

        Dim x() As Double
        Dim y() As Double
        Dim m As Double
        Dim B As Double
        Dim ix0, ix1, iy0, iy1 As Integer
        Dim Clipped As LineRenderer.ContourSet

        '  DrawSimpleLine() draws the line; the clipping must be performed before it is called.
        Try
            ' Points 1 and 2 are the screen images of data (0,0) and (1,1) under the linear
            ' mapping pixel = value·Slope + Intercept. The line drawn is therefore y = x in data
            ' terms.
            ReDim x(2)
            ReDim y(2)
            x(1) = PlotScreen.Intercept(PlotScreen.iX)
            y(1) = PlotScreen.Intercept(PlotScreen.iY)
            x(2) = PlotScreen.Slope(PlotScreen.iX) + PlotScreen.Intercept(PlotScreen.iX)
            y(2) = PlotScreen.Slope(PlotScreen.iY) + PlotScreen.Intercept(PlotScreen.iY)

            ' A zero screen x-extent gives m = 0 rather than a division by zero. For example, x
            ' intercept 50 and slope 10 with y intercept 300 and slope −10 give the points
            ' (50,300) and (60,290), so m = −1 and B = 350.
            If x(2) - x(1) <> 0 Then
                m = (y(2) - y(1)) / (x(2) - x(1))
            Else
                m = 0
            End If
            B = y(1) - m * x(1)

            'Some plots axes do not start and end at round numbers - extend them past what would be plotted.
            '     i.e. If iExtend() is set in PaxisT.
            ix0 = CInt(Axis(3).Ref.Minimum * PlotScreen.Slope(PlotScreen.iX) + PlotScreen.Intercept(PlotScreen.iX) - PlotScreen.iExtend(0))
            iy0 = CInt(Axis(0).Ref.Minimum * PlotScreen.Slope(PlotScreen.iY) + PlotScreen.Intercept(PlotScreen.iY) + PlotScreen.iExtend(2))
            ix1 = CInt(Axis(3).Ref.Maximum * PlotScreen.Slope(PlotScreen.iX) + PlotScreen.Intercept(PlotScreen.iX) + PlotScreen.iExtend(1))
            iy1 = CInt(Axis(0).Ref.Maximum * PlotScreen.Slope(PlotScreen.iY) + PlotScreen.Intercept(PlotScreen.iY) - PlotScreen.iExtend(3))

            ' Both endpoints are recomputed at the box's x edges so the clipper receives a segment
            ' that spans the full width.
            x(1) = ix0
            y(1) = ix0 * m + B
            x(2) = ix1
            y(2) = ix1 * m + B

            ' The two-point segment is clipped, and its first contour's points 0 and 1 are drawn.
            ' If clipping leaves no such contour, the resulting exception is caught and nothing is
            ' drawn.
            LineRenderer.ClipPolygonToBounds(2, x, y, ix0, ix1, iy0, iy1, PlotScreen, Clipped)
            Dim jP As Integer
            jP = 1
            LineRenderer.DrawSimpleLine(2, CInt(Clipped.Contours(jP).Points(0).X), CInt(Clipped.Contours(jP).Points(0).Y), CInt(Clipped.Contours(jP).Points(1).X), CInt(Clipped.Contours(jP).Points(1).Y), Line.Line.Group(0), g2)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws each extra reference symbol at its data location, skipping any that fall outside the
    ''' axis box.
    ''' </summary>
    Public Sub DrawExtraSymbols(ByRef Plot As ChartStructures.ScatterPlotType, ByRef g2 As System.Drawing.Graphics)

        Dim Value, x, y As Double
        Dim j As Integer

        For j = 1 To Plot.ExtraSymbols.NumRefs
            With Plot.ExtraSymbols
                ' The product is nonzero only when both Active and Valid are nonzero.
                If .Ref(j).Active * .Ref(j).Valid Then
                    Dim xMin, xMax, yMin, yMax As Single
                    ' The pixel box comes from AxisLoc entries 0 and 1 for x and entries 3 and 2
                    ' for y. The bounds are computed from the plot's metadata, not from the
                    ' symbol.
                    xMin = MathHelper.ClipCX(Plot.Meta.AxisLoc(0), Plot.Meta.AxisLoc(1))
                    xMax = MathHelper.Larger(Plot.Meta.AxisLoc(0), Plot.Meta.AxisLoc(1))

                    yMin = MathHelper.ClipCX(Plot.Meta.AxisLoc(3), Plot.Meta.AxisLoc(2))
                    yMax = MathHelper.Larger(Plot.Meta.AxisLoc(3), Plot.Meta.AxisLoc(2))
                    'X Location
                    Value = CDbl(Plot.ExtraSymbols.Ref(j).LocationX)
                    ' The x location uses Axis(2) and the y location uses Axis(0). Each value
                    ' first goes through that axis's scale and log-base transform, then is mapped
                    ' to a pixel.
                    x = AxisRangeCalculator.TransformValue(Value, Plot.Axis(2).Scale, Plot.Axis(2).LogBaseId)
                    'Y Location
                    Value = CDbl(Plot.ExtraSymbols.Ref(j).LocationY)
                    y = AxisRangeCalculator.TransformValue(Value, Plot.Axis(0).Scale, Plot.Axis(0).LogBaseId)
                    Dim lx, ly As Integer
                    lx = CInt(AxisGeometry.ToPixel(x, x, Plot.Axis(2).Intercept, Plot.Axis(2).Slope))
                    ly = CInt(AxisGeometry.ToPixel(y, y, Plot.Axis(0).Intercept, Plot.Axis(0).Slope))
                    ' The inclusive tests let a symbol sitting exactly on an edge still be drawn.
                    If (xMin <= lx And lx <= xMax) Then
                        If (yMin <= ly And ly <= yMax) Then

                            Call LineRenderer.DrawSymbol(.Group(j), lx, ly, g2)

                        End If
                    End If
                End If
            End With
        Next j
    End Sub

End Module
End Namespace
