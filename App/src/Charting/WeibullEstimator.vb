' Fits a Weibull scale for the current group by weighted least squares through the origin, pairing
' threshold-shifted times with FindQuantileWeibull values of plotting positions. It then derives
' the mean, variance, mode and median from the fitted parameters, and fills line-plot point lists
' for a group. EstimateGroupScale reads Shape and Threshold already stored for the group, and
' ComputeSummaryStatistics needs Scale, Shape and Threshold set first. Both curve builders append
' through AddDataPoint and then trim XYData to NumDataPoints.
Option Strict Off
Option Explicit On
Namespace Charting

Module WeibullEstimator
    Public Sub EstimateGroupScale(ByRef inDat As StatisticalRecords.ChartSettings, ByRef WRT() As StatisticalRecords.WeibullRowType)

        Dim N As Integer
        Dim SumT As Double
        Dim I As Integer
        Dim j As Integer
        Dim countedRows As Double
        Dim adjustedRank As Double
        Dim sumXY As Double
        Dim sumXX As Double
        Dim Yr As Double
        Dim flag As Integer
        Dim Ckp1 As Double
        Dim sumYY As Double
        Dim NTies As Double
        Dim eta As Double

        With inDat
            j = .CurrentGroup
            N = .Groups(j).N
            SumT = .Groups(j).SumTotalCount
            sumXX = 0.0#
            sumXY = 0.0#
            adjustedRank = 0.0#
            countedRows = 0#
            flag = 0
            .Groups(j).Nxy = 0
            ' eta holds the shape, not a scale, and is only passed to the quantile routine.
            eta = .Groups(j).wPP.Shape.Value

            For I = 1 To N
                With WRT(I)
                    ' Only Censor = 1 rows enter the fit. Other rows only raise countedRows, which lifts
                    ' the rank increment of later points.
                    If (.Censor = 1) Then
                        inDat.Groups(j).Nxy = inDat.Groups(j).Nxy + 1
                        .Y = .Time - inDat.Groups(j).wPP.Threshold.Value
                        ' When a fitted row is directly followed by a Censor = 0 row at the same
                        ' time, that row's count is added before this rank step, and flag makes
                        ' the next pass skip it so it is not counted twice.
                        If ((I < N) AndAlso (.Time = WRT(I + 1).Time And WRT(I + 1).Censor = 0)) Then
                            countedRows = countedRows + WRT(I + 1).Count
                            flag = 1
                        End If
                        ' This is the rank increment, which grows as rows before this point are
                        ' taken out of the risk set. With SumT = 10 and nothing before, it is
                        ' 11/11 = 1. After one fitted row and one suspended row, each with count
                        ' 1, it is (11 - 1)/(11 - 2), about 1.111.
                        Ckp1 = (SumT + 1.0# - adjustedRank) / (1.0# + SumT - countedRows)
                        NTies = NTies + .Count
                        adjustedRank = adjustedRank + Ckp1 * .Count
                        Yr = WeibullFunctions.ComputePlottingPosition(inDat.PlottingPositionType, adjustedRank, SumT)
                        .X = MathHelper2.FindQuantileWeibull(Yr, eta)
                        ' The sums are weighted by Count, so a row standing for several units
                        ' weighs that many times.
                        sumXY = sumXY + .X * .Y * .Count
                        sumXX = sumXX + .X * .X * .Count
                        sumYY = sumYY + .Y * .Y * .Count
                        countedRows = countedRows + .Count
                    ElseIf flag = 0 Then
                        countedRows = countedRows + .Count
                    Else
                        flag = 0
                    End If
                End With
            Next
            ' With RegressXOnY = 0, Y = Scale·X, so Scale = ΣXY/ΣXX; X = 1, 2 and Y = 2, 4 give
            ' 10/5 = 2. Otherwise X is regressed on Y and Scale = ΣYY/ΣXY. A non-positive
            ' denominator, as when no rows were fitted, falls back to 1.
            If .RegressXOnY = 0 Then
                If sumXX > 0.0# Then
                    .Groups(j).wPP.Scale.Value = sumXY / sumXX
                Else
                    .Groups(j).wPP.Scale.Value = 1.0#
                End If
            Else
                If sumXY > 0.0# Then
                    .Groups(j).wPP.Scale.Value = sumYY / sumXY
                Else
                    .Groups(j).wPP.Scale.Value = 1.0#
                End If
            End If
        End With

    End Sub
    Public Sub ComputeSummaryStatistics(ByRef wPP As StatisticalRecords.WeibullParmsType)
        Dim square As Double

        ' Mean = threshold + scale·Γ(1 + 1/shape).
        wPP.Mean = wPP.Threshold.Value + wPP.Scale.Value * MathHelper2.GammaFunction(1.0# + 1.0# / wPP.Shape.Value)
        square = wPP.Scale.Value * wPP.Scale.Value
        ' Variance = scale²·(Γ(1 + 2/shape) − Γ(1 + 1/shape)²).
        wPP.Variance = square * (MathHelper2.GammaFunction(1.0# + 2.0# / wPP.Shape.Value) - MathHelper2.GammaFunction(1.0# + 1.0# / wPP.Shape.Value) ^ 2)


        ' For shape ≤ 1 the density peaks at the threshold itself.
        If (wPP.Shape.Value > 1.0#) Then
            wPP.Mode = wPP.Scale.Value * ((wPP.Shape.Value - 1.0#) / wPP.Shape.Value) ^ (1.0# / wPP.Shape.Value) + wPP.Threshold.Value
        Else
            wPP.Mode = wPP.Threshold.Value
        End If

        ' The median is the 0.5 quantile at this shape, scaled and shifted by the threshold.
        wPP.median = wPP.Threshold.Value + MathHelper2.FindQuantileWeibull(0.5, wPP.Shape.Value) * wPP.Scale.Value

    End Sub


    Public Sub BuildGroupCurve(ByVal Request As KMPlotHelpers.PlotKind, ByVal i As Integer, ByRef inDat As StatisticalRecords.ChartSettings, ByRef WRT() As StatisticalRecords.WeibullRowType, ByRef GPLine As ChartStructures.LinePlotDataType)

        Dim NI As Integer
        Dim LastS As Double
        Dim Lastx As Double
        Dim curTime As Double
        Dim UCL As Double
        Dim LCL As Double
        Dim Surv As Double

        ' All rows are scanned; only those whose GroupNum equals i are drawn.
        NI = inDat.RowCount

        If NI < 1 Then
            Exit Sub
        End If

        GPLine.XMinMax.Min = inDat.MinTime
        GPLine.XMinMax.Max = inDat.MaxTime

        With GPLine
            ReDim Preserve .XYData(0)

            ' Survival curves start at 1 and hazard curves at 0. Any other Request leaves the
            ' values at 0.
            Select Case Request
                Case KMPlotHelpers.PlotKind.LegendPercentFitCI
                    Surv = 1.0#
                    UCL = 1.0#
                    LCL = 1.0#

                Case KMPlotHelpers.PlotKind.LegendNumberFitBand
                    Surv = 0
                    UCL = 0
                    LCL = 0

            End Select
            curTime = 0.0#
            ' Every curve begins with a point at time 0.
            Call KMPlotHelpers.AddDataPoint(curTime, Surv, LCL, UCL, 0, GPLine)

            Lastx = curTime
            LastS = Surv
            Dim wloopVariableI As Integer
            For wloopVariableI = 1 To NI
                With WRT(wloopVariableI)
                    If .GroupNum = i Then
                        ' A failure row adds two points at its time, one before and one after the
                        ' new estimate, which draws a vertical step.
                        If .Censor Then
                            ' LastS keeps the level from before the first step at this time.
                            ' Censored rows at the same time are then drawn at that earlier level.
                            If Lastx <> .Time Then
                                Lastx = .Time
                                LastS = Surv
                            End If
                            Call KMPlotHelpers.AddDataPoint(.Time, Surv, LCL, UCL, 0, GPLine)
                            Select Case Request
                                Case KMPlotHelpers.PlotKind.LegendPercentFitCI
                                    Surv = .SurvivalCL(inDat.EstimateIndex).Value
                                    UCL = .SurvivalCL(inDat.EstimateIndex).Upper
                                    LCL = .SurvivalCL(inDat.EstimateIndex).Lower

                                Case KMPlotHelpers.PlotKind.LegendNumberFitBand
                                    Surv = .Hazard(inDat.EstimateIndex).Value
                                    UCL = .Hazard(inDat.EstimateIndex).Upper
                                    LCL = .Hazard(inDat.EstimateIndex).Lower

                            End Select

                            Call KMPlotHelpers.AddDataPoint(.Time, Surv, LCL, UCL, 0, GPLine)
                        Else
                            If .Time = Lastx Then
                                ' The flag 1 marks a censored point, and its bands are set to 0.
                                Call KMPlotHelpers.AddDataPoint(.Time, LastS, 0.0#, 0.0#, 1, GPLine)
                            Else
                                Call KMPlotHelpers.AddDataPoint(.Time, Surv, 0.0#, 0.0#, 1, GPLine)
                            End If
                        End If
                    End If
                End With
            Next wloopVariableI
            ' When the latest censoring comes after the latest failure, the last level is carried
            ' out to that time.
            If (inDat.Groups(i).TMaxFail < inDat.Groups(i).TMaxCensor) AndAlso (.NumDataPoints > 1) Then
                Call KMPlotHelpers.AddDataPoint(inDat.Groups(i).TMaxCensor, Surv, LCL, UCL, 0, GPLine)
            End If

            ' Trims the spare capacity so the array matches the points added.
            ReDim Preserve .XYData(.NumDataPoints)

        End With


    End Sub

    Public Sub BuildCurveFromArray(ByVal i As Integer, ByRef NI As Integer, ByRef inDat As StatisticalRecords.ChartSettings, ByRef PCGPTime(,,) As Double, ByRef GPLine As ChartStructures.LinePlotDataType)

        Dim j As Integer

        If NI < 1 Then
            Exit Sub
        End If

        GPLine.XMinMax.Min = inDat.MinTime
        GPLine.XMinMax.Max = inDat.MaxTime

        With GPLine
            ReDim Preserve .XYData(0)

            For j = 1 To NI
                ' Slice 0 holds times, 2 estimates, 1 lower bounds and 3 upper bounds for group i,
                ' in AddDataPoint's x, y, lower, upper order.
                Call KMPlotHelpers.AddDataPoint(PCGPTime(0, i, j), PCGPTime(2, i, j), PCGPTime(1, i, j), PCGPTime(3, i, j), 0, GPLine)
            Next j

            ReDim Preserve .XYData(.NumDataPoints)

        End With

    End Sub



End Module
End Namespace
