' Runs Monte Carlo randomization tests and builds interval life tables with their plot series.
' ComputeRandomizationProbabilities shuffles group labels across subjects, reruns
' KaplanMeierAnalysis.PrepareGroups on each shuffle, and counts how often each test statistic
' reaches the observed one. ComputeRegressionRandomizationTest does the same for a regression
' slope by calling ComputeWeightedSlope on permuted Y values. BuildHazardTable fills a
' group-by-interval table and widens the range fields in km, and FillHazardPlotSeries and
' FillFailurePlotSeries then read both the table and those ranges, so the table must be built
' first. The value -1.7E+308 marks a missing result throughout.
Namespace Charting
    Friend Module RandomizationTests

        ''' <summary>
        ''' Permutation test over group labels. Subject counts per group stay fixed and each run
        ''' deals the labels out afresh, so rows must hold one entry per distinct subject pattern
        ''' whose Count values add up to the group totals taken from km.KMGroups.
        ''' </summary>
        Public Sub ComputeRandomizationProbabilities(ByRef km As ChartDataModule.KMType, ByRef rows() As ChartDataModule.KMRowType, ByRef panel As BRAVATRO.PanelFrm)
            Dim randomizedKm As ChartDataModule.KMType
            ReportTitleLayout.InitializePageLayout(randomizedKm.LPP)

            'Determine if there are at least two groups
            If km.NumGroups <= 1 Then Exit Sub

            'Create a temporary KM structure
            Dim seed As Single
            RandomSource.InitializeSeed(seed)
            ' The clone takes the shuffled analyses so km keeps the observed statistics in
            ' CsValues that each run is compared against.
            randomizedKm = km.Clone()

            ' Arrays here are 1-based with index 0 unused. A group's size is its censored plus
            ' failed rows, so every subject is counted once.
            Dim groupCounts() As Integer = New Integer(km.NumGroups) {}
            randomizedKm.N = 0
            Dim grp As Integer
            For grp = 1 To km.NumGroups
                groupCounts(grp) = CInt(randomizedKm.KMGroups(grp).SumRowsCensor + randomizedKm.KMGroups(grp).SumRowsFail)
                randomizedKm.N += groupCounts(grp)
            Next grp

            'Load the group numbers.
            Dim groupNums() As Integer = New Integer(randomizedKm.N) {}
            ' Lays the labels out in group order, so counts of 3 and 2 give groupNums 1,1,1,2,2.
            ' Shuffling positions later keeps these totals exact.
            Dim pos As Integer = 0
            Dim k As Integer
            For grp = 1 To km.NumGroups
                For k = 1 To groupCounts(grp)
                    pos += 1
                    groupNums(pos) = grp
                Next k
            Next grp

            'Create variables that will be needed for the randomizing process.
            Dim total As Integer = randomizedKm.N
            ' Both buffers are made once and reused by every run to avoid reallocating inside the
            ' loop.
            Dim randomValues() As Double = New Double(total) {}
            Dim order() As Integer = New Integer(total) {}

            'Originally set the random probability to 1 for each test.
            ReDim km.RandProb(km.NumTests)
            ' Starting each count at 1 treats the observed data as one of the permutations.
            ' Together with count = 1 and runs starting at 2, the divisor ends up equal to NMC.
            For k = 1 To km.NumTests
                km.RandProb(k) = 1
            Next k
            Dim count As Double = 1
            Dim run As Integer

            'Start the looping process for the randomize tests
            For run = 2 To km.NMC

                ' Every tenth run writes a progress note and yields through AppHelpers.Tick so the
                ' panel stays responsive.
                If run Mod 10 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(976753) & run)
                    AppHelpers.Tick()
                End If

                ' This is restored every run so PrepareGroups sees one row per subject, whatever
                ' the previous run left in randomizedKm.
                randomizedKm.N = total

                Dim idx As Integer
                For idx = 1 To total
                    ' Sorting uniform random keys yields a random permutation in order(), and that
                    ' permutation picks which label each expanded row receives.
                    randomValues(idx) = RandomSource.NextDouble()
                Next idx

                RankUtilities.SortIndices2(total, randomValues, order)
                Dim randRows(total) As ChartDataModule.KMRowType
                Dim rowNum As Integer = 0
                ' Expands every weighted row into Count unit rows. The total over km.N rows must
                ' equal total, or rowNum would run past the end of randRows.
                For k = 1 To km.N
                    Dim copy As Integer
                    For copy = 1 To CInt(rows(k).Count)
                        rowNum += 1
                        randRows(rowNum) = rows(k).Clone()
                        randRows(rowNum).Count = 1
                        randRows(rowNum).GroupNum = groupNums(order(rowNum))
                    Next copy
                Next k

                'Create and calculate the KM to be used for this randomized iteration. Add to RandProb if appropiate.
                'The randomization probability is incremented for every SS Change statistic that exceeds the unadjusted SS Change statistic.
                KaplanMeierAnalysis.PrepareGroups(randomizedKm, randRows, panel)
                For k = 1 To km.NumTests
                    ' Ties count as at least as extreme. For example, with NMC = 1000 and 49
                    ' shuffled runs reaching the observed value, RandProb becomes 50 / 1000 =
                    ' 0.05.
                    If randomizedKm.CsValues(k) >= km.CsValues(k) Then km.RandProb(k) += 1
                Next k
                count += 1
            Next run

            'Calculate the randomization probabilities.
            If count > 0 Then
                For k = 1 To km.NumTests
                    km.RandProb(k) /= count
                Next k
            End If
        End Sub

        ''' <summary>
        ''' Draws one random permutation of yValues against fixed xValues and weights and returns
        ''' the weighted least-squares slope. The caller supplies order and randomValues with at
        ''' least count + 1 slots.
        ''' </summary>
        Public Sub ComputeWeightedSlope(ByRef slope As Double, ByRef count As Integer, ByRef noIntercept As Integer, ByRef xValues() As Double, ByRef yValues() As Double, ByRef weights() As Double, ByRef order() As Integer, ByRef randomValues() As Double)
            'Calculate the slope based on a random permutation of the Y values.
            Dim r As Integer
            For r = 1 To count
                randomValues(r) = RandomSource.NextDouble()
            Next r

            RankUtilities.SortIndices2(count, randomValues, order)
            Dim sumW As Double = 0
            Dim sumXX As Double = 0
            Dim sumXY As Double = 0

            'Compute sums of squares necessary to compute SS Regression.
            Dim weight As Double
            Dim xVal As Double
            Dim yVal As Double
            Dim prevSumW As Double
            Dim meanX As Double
            Dim factor As Double
            Dim meanY As Double
            ' With an intercept, the weighted means and centred sums are updated one point at a
            ' time instead of over two passes. For example, x = 0, 2 and y = 1, 3 with unit
            ' weights: after the second point meanX = 1, meanY = 2, sumXX = 2, sumXY = 2, giving
            ' slope 1.
            If noIntercept = 0 Then
                For r = 1 To count
                    weight = weights(r) : xVal = xValues(r) : yVal = yValues(order(r))
                    If r > 1 Then
                        ' factor is first the new point's share of the running weight. It is then
                        ' reused as prevSumW * share * deviation, the term each centred sum gains.
                        prevSumW = sumW : sumW += weight : factor = weight / sumW : xVal -= meanX : yVal -= meanY
                        meanX += xVal * factor : meanY += yVal * factor : factor = prevSumW * factor * xVal
                        sumXX += factor * xVal : sumXY += factor * yVal
                    Else
                        sumW = weight : meanX = xVal : meanY = yVal
                    End If
                Next r
            Else
                For r = 1 To count
                    weight = weights(r) : xVal = xValues(r) : yVal = yValues(order(r))
                    ' Without an intercept the line passes through the origin, so raw weighted
                    ' sums of x*x and x*y are enough.
                    sumW += weight : factor = weight * yVal : sumXY += factor * xVal : sumXX += weight * xVal * xVal
                Next r
            End If
            ' A near-zero spread in x gives no usable slope, so the missing marker is returned and
            ' the caller skips that run.
            If sumXX > ReportSettings.Tolerance Then slope = sumXY / sumXX Else slope = -1.7E+308
        End Sub

        ''' <summary>
        ''' Estimates how often a permuted slope is larger in magnitude than the observed Beta(1).
        ''' ProbRand stays at the missing marker when no tests are asked for or N is 1 or less.
        ''' </summary>
        Public Sub ComputeRegressionRandomizationTest(ByRef xValues() As Double, ByRef yValues() As Double, ByRef weights() As Double, ByRef regression As DemingModel.LinRegType, ByRef panel As BRAVATRO.PanelFrm)
            regression.ProbRand = -1.7E+308
            regression.ProbRandN = 0
            If regression.NRandTest <= 0 Or regression.N <= 1.0 Then Exit Sub
            Dim slope As Double
            ' Both counters start at 1 so the observed slope counts as one permutation. For
            ' example, 500 tests, all valid, with 24 larger slopes give 25 / 500 = 0.05.
            Dim numValid As Double = 1.0
            Dim numGreater As Double = 1.0
            Dim randomValues() As Double = New Double(CInt(regression.N)) {}
            Dim order() As Integer = New Integer(CInt(regression.N)) {}
            Dim run As Integer
            For run = 2 To regression.NRandTest
                ' Every 200th run writes a progress note and yields, which is rarer than the
                ' Kaplan-Meier loop because each slope run is cheap.
                If run Mod 200 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(965116) & run)
                    AppHelpers.Tick()
                End If
                ComputeWeightedSlope(slope, CInt(regression.N), regression.NoInt, xValues, yValues, weights, order, randomValues)
                ' Runs with no valid slope are left out of both counts, so ProbRandN reports how
                ' many runs the probability rests on.
                If slope <> -1.7E+308 Then
                    numValid += 1.0
                    ' Unlike the Kaplan-Meier test, this comparison is strict and uses absolute
                    ' values, so it is two-sided and ties do not count.
                    If Math.Abs(slope) > Math.Abs(regression.Beta(1)) Then numGreater += 1.0
                End If
            Next run
            regression.ProbRand = numGreater / numValid : regression.ProbRandN = numValid
        End Sub

        ''' <summary>
        ''' Builds an actuarial table in which interval t starts at km.RelTimes(t). It counts
        ''' subjects at risk, deaths and censorings, then derives survival, cumulative hazard,
        ''' per-interval rates and half-survival times for each group.
        ''' </summary>
        Public Sub BuildHazardTable(ByRef km As ChartDataModule.KMType, ByRef rows() As ChartDataModule.KMRowType, ByRef table(,) As ChartDataModule.HazardCell)
            Dim numTimes As Integer = km.NumRelTimes
            Dim numGroups As Integer = km.NumGroups
            ' ReDim without Preserve gives every cell zero counts, which the += accumulation below
            ' relies on.
            ReDim table(numGroups, numTimes)
            Dim startTime As Double
            Dim halfSurvival As Double
            Dim time As Double
            Dim rowCount As Double
            Dim censor As Integer
            Dim grp As Integer
            Dim row As Integer
            Dim t As Integer
            For row = 1 To km.N
                grp = rows(row).GroupNum
                time = rows(row).Time
                censor = rows(row).Censor
                rowCount = rows(row).Count
                For t = 1 To numTimes
                    ' A row is at risk in every interval starting at or before its time. Its event
                    ' goes to the interval whose next start is above that time. For example, with
                    ' RelTimes 0, 5, 10 and a death at 7, the row is at risk in intervals 1 and 2
                    ' and dies in interval 2.
                    If km.RelTimes(t) <= time Then
                        'Increase the number at risk.
                        table(grp, t).NAtRisk += rowCount
                        If t < numTimes Then
                            If time < km.RelTimes(t + 1) Then
                                'A death (or failure) occurred below the next relative time.
                                If censor = 1 Then
                                    ' Censor codes other than 1 and 0 add to the number at risk
                                    ' only.
                                    table(grp, t).NWentDead += rowCount
                                ElseIf censor = 0 Then
                                    'A censor occurred below the next relative time.
                                    table(grp, t).NCensored += rowCount
                                End If
                            End If
                        Else
                            'Time is greater than or equal to the upper relative time.
                            If censor = 1 Then
                                'A death or failure occurred.
                                table(grp, t).NWentDead += rowCount
                            ElseIf censor = 0 Then
                                'A censor occurred.
                                table(grp, t).NCensored += rowCount
                            End If
                        End If
                    End If
                Next t
            Next row

            'Calculate all the survival and hazard values for each group.
            For grp = 1 To numGroups
                ' These accumulators run across the intervals of one group and are reset for each
                ' group.
                Dim cumSurvival As Double = 1.0
                Dim survivalVar As Double = 0
                Dim hazardSum As Double = 0
                Dim hazardVar As Double = 0
                For t = 1 To numTimes
                    With table(grp, t)
                        If t < numTimes Then
                            .TMin = km.RelTimes(t)
                            .TMax = km.RelTimes(t + 1)
                            .Width = .TMax - .TMin
                            .Center = (.TMin + .TMax) / 2.0
                            'A positive value of .Power indicates that there is at least one subject at risk
                            'in this relative time period.
                            .Power = .NAtRisk - .NCensored / 2.0
                            If .Power > 0.0 Then
                                'Compute the hazard rate
                                .HazardRate = .NWentDead / .Power
                                hazardSum = hazardSum + .HazardRate
                                KaplanMeierAnalysis.AccumulateSeriesTerm(km.HazardVarType, hazardVar, .NWentDead, .Power)
                            End If
                            'Computes the probability of surviving
                            .SurvivalProb = 1.0 - .HazardRate
                            'Load the survival and cumulative hazard values.
                            .Survival.Value = cumSurvival : .Survival.SE = cumSurvival * Math.Sqrt(Math.Abs(survivalVar))
                            .CumHazard.Value = hazardSum : .CumHazard.SE = Math.Sqrt(hazardVar)

                            If .Width > 0.0 And .HazardRate > 0.0 And .Power > 0.0 Then
                                ' Both values are per unit of interval width. MedianSS is survival
                                ' times the interval rate, and MedianHazard uses the interval
                                ' midpoint through the (1 + SurvivalProb) term.
                                .MedianSS.Value = cumSurvival * .HazardRate / .Width
                                .MedianHazard.Value = 2.0 * .HazardRate / .Width / (1.0 + .SurvivalProb)
                                .MedianSS.SE = cumSurvival * .HazardRate / .Width * Math.Sqrt(Math.Abs(survivalVar + .SurvivalProb / .Power / .HazardRate))
                                .MedianHazard.SE = Math.Sqrt(Math.Abs(.Power * .HazardRate))
                                If .MedianHazard.SE > 0.0 Then
                                    .MedianHazard.SE = .MedianHazard.Value / .MedianHazard.SE * Math.Sqrt(Math.Abs(1 - (.MedianHazard.Value * .Width / 2.0) ^ 2.0))
                                Else
                                    .MedianHazard.SE = -1.7E+308
                                End If
                            Else
                                'Assign the missing values.
                                .MedianSS.Value = -1.7E+308 : .MedianHazard.Value = -1.7E+308
                                .MedianSS.SE = -1.7E+308 : .MedianHazard.SE = -1.7E+308
                            End If
                            If .Power > 0.0 Then
                                If .SurvivalProb > 0.0 Then
                                    'Only accumulate S if SURVIVAL is nonzero or else an error occurs.
                                    survivalVar = survivalVar + (.HazardRate / .Power / .SurvivalProb)
                                End If
                            End If
                            cumSurvival = cumSurvival * .SurvivalProb
                        Else
                            ' The last interval has no next start time, so rate-per-width values
                            ' are set to missing. Survival and cumulative hazard are still
                            ' reported there.
                            .TMin = km.RelTimes(t)
                            .Width = .TMax - .TMin
                            .Power = .NAtRisk - .NCensored / 2.0
                            If .Power > 0.0 Then
                                'Compute the hazard rate
                                .HazardRate = .NWentDead / .Power
                                hazardSum = hazardSum + .HazardRate
                                KaplanMeierAnalysis.AccumulateSeriesTerm(km.HazardVarType, hazardVar, .NWentDead, .Power)
                            End If
                            .CumHazard.Value = hazardSum : .CumHazard.SE = Math.Sqrt(hazardVar)
                            .SurvivalProb = 1.0 - .HazardRate
                            .Survival.Value = cumSurvival
                            .MedianSS.Value = -1.7E+308 : .MedianHazard.Value = -1.7E+308
                            .MedianSS.SE = -1.7E+308 : .MedianHazard.SE = -1.7E+308
                            .Survival.SE = cumSurvival * Math.Sqrt(Math.Abs(survivalVar))
                            ' With only one interval, this resets cumSurvival to 1.
                            If t > 1 Then
                                cumSurvival = cumSurvival * .SurvivalProb
                            Else
                                cumSurvival = 1.0
                            End If
                        End If
                    End With
                Next t

                'Calculate time to half survival.
                For t = 1 To numTimes
                    ' For each interval start, looks ahead for the time when survival falls to
                    ' half its value at that start. The last interval has nothing after it and
                    ' stays missing.
                    If t = numTimes Then
                        table(grp, t).TimeHalfSurvival.Value = -1.7E+308
                        table(grp, t).TimeHalfSurvival.SE = -1.7E+308
                    Else
                        halfSurvival = table(grp, t).Survival.Value / 2.0
                        With table(grp, t)
                            .TimeHalfSurvival.Value = -1.7E+308
                            .TimeHalfSurvival.SE = -1.7E+308
                            Dim k As Integer

                            'Find the upper time where the survival is still above 1/2.
                            For k = t To numTimes - 1
                                ' The search stops at numTimes - 1 because it reads interval k +
                                ' 1. If survival never crosses the half level, the missing marker
                                ' remains.
                                If table(grp, k).Survival.Value >= halfSurvival Then
                                    If table(grp, k + 1).Survival.Value < halfSurvival Then
                                        startTime = .TMin
                                        'Interpolate between the last time survival is above 1/2 and the subsequent time.
                                        Dim diff As Double = table(grp, k).Survival.Value - table(grp, k + 1).Survival.Value
                                        If diff > 0.0 Then
                                            ' Linear interpolation within interval k. For example,
                                            ' starting at TMin 0 with survival 0.8, the half level
                                            ' is 0.4. If interval k starts at 10 with width 5 and
                                            ' survival 0.5 falling to 0.3, the crossing is 10 + 5
                                            ' * 0.1 / 0.2 = 12.5.
                                            table(grp, t).TimeHalfSurvival.Value = table(grp, k).TMin - startTime + table(grp, k).Width * (table(grp, k).Survival.Value - halfSurvival) / diff
                                            table(grp, t).TimeHalfSurvival.SE = Math.Abs(halfSurvival / table(grp, k).MedianSS.Value)
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next k
                            ' The standard error is scaled by the square root of the effective
                            ' number at risk at the starting interval.
                            If .TimeHalfSurvival.SE <> -1.7E+308 And .Power > 0.0 Then .TimeHalfSurvival.SE = Math.Abs(.TimeHalfSurvival.SE / Math.Sqrt(Math.Abs(.Power)))
                        End With

                    End If
                Next t

                For t = 1 To numTimes
                    With table(grp, t)
                        ' Confidence limits are set for each value. The running minima and maxima
                        ' gathered in km become the axis ranges used by the two plot routines.
                        KaplanMeierAnalysis.SetSurvivalLimits(km.CL_Type, km.ZAlpha, .Survival)
                        KaplanMeierAnalysis.SetCumulativeHazardLimits(km.CL_Type, km.ZAlpha, .MedianSS)
                        KaplanMeierAnalysis.SetCumulativeHazardLimits(km.CL_Type, km.ZAlpha, .CumHazard)
                        MathHelper.UpdateRange(.CumHazard.Value, km.HazardMin, km.HazardMax)
                        MathHelper.UpdateRange(.CumHazard.Lower, km.HazardCLMin, km.HazardCLMax)
                        MathHelper.UpdateRange(.CumHazard.Upper, km.HazardCLMin, km.HazardCLMax)
                        KaplanMeierAnalysis.SetCumulativeHazardLimits(km.CL_Type, km.ZAlpha, .MedianHazard)
                        MathHelper.UpdateRange(.MedianHazard.Value, km.MinHazardRate, km.MaxHazardRate)
                        MathHelper.UpdateRange(.MedianHazard.Lower, km.MinHazardRateCL, km.MaxHazardRateCL)
                        MathHelper.UpdateRange(.MedianHazard.Upper, km.MinHazardRateCL, km.MaxHazardRateCL)
                        KaplanMeierAnalysis.SetCumulativeHazardLimits(km.CL_Type, km.ZAlpha, .TimeHalfSurvival)
                    End With
                Next t
            Next grp
        End Sub

        ''' <summary>
        ''' Turns one group's column of the table into a step line. Each interval start gets two
        ''' points, the previous y and then the new y, which draws vertical jumps. The kind chooses
        ''' survival, starting at 1, or cumulative hazard, starting at 0.
        ''' </summary>
        Public Sub FillHazardPlotSeries(ByVal kind As KMPlotHelpers.PlotKind, ByVal grp As Integer, ByRef km As ChartDataModule.KMType, ByRef table(,) As ChartDataModule.HazardCell, ByRef plotData As ChartStructures.LinePlotDataType)

            'Set the label for the plot data type and if necessary, return.
            If km.NumRelTimes < 1 Then Exit Sub
            plotData.Label = km.GroupLabels(grp)

            'Set the X and Y axis ranges in the plot window.
            plotData.XMinMax.Min = km.TMin : plotData.XMinMax.Max = km.TMax
            ReDim Preserve plotData.XYData(0)

            'Set values for the start of the plotting process.
            Dim xPos As Double
            Dim lower As Double
            Dim upper As Double
            Dim yValue As Double
            Select Case kind
                Case Is = KMPlotHelpers.PlotKind.LegendNumberFit : yValue = 1 : upper = 1 : lower = 1
                Case Is = KMPlotHelpers.PlotKind.LegendNumberFitCI : yValue = 0 : upper = 0 : lower = 0
                    ' Only the cumulative-hazard kind sets y and confidence ranges here, from the
                    ' ranges BuildHazardTable collected.
                    plotData.YMinMax.Min = km.HazardMin : plotData.YMinMax.Max = km.HazardMax
                    plotData.CLMinMax.Min = km.HazardCLMin : plotData.CLMinMax.Max = km.HazardCLMax
            End Select
            xPos = 0
            KMPlotHelpers.AddDataPoint(xPos, yValue, lower, upper, 0, plotData)

            'Plot points.
            Dim t As Integer
            For t = 1 To km.NumRelTimes
                KMPlotHelpers.AddDataPoint(table(grp, t).TMin, yValue, lower, upper, 0, plotData)
                Select Case kind
                    Case Is = KMPlotHelpers.PlotKind.LegendNumberFit
                        yValue = table(grp, t).Survival.Value : upper = table(grp, t).Survival.Upper : lower = table(grp, t).Survival.Lower
                    Case Is = KMPlotHelpers.PlotKind.LegendNumberFitCI
                        yValue = table(grp, t).CumHazard.Value : upper = table(grp, t).CumHazard.Upper : lower = table(grp, t).CumHazard.Lower
                End Select
                KMPlotHelpers.AddDataPoint(table(grp, t).TMin, yValue, lower, upper, 0, plotData)
            Next t

            'Plot a final point at .TMaxCensor to maintain a horizontal line.
            If km.KMGroups(grp).TMaxFail < km.KMGroups(grp).TMaxCensor Then If plotData.NumDataPoints > 1 Then KMPlotHelpers.AddDataPoint(km.KMGroups(grp).TMaxCensor, yValue, lower, upper, 0, plotData)
            ' Trims XYData to the number of points actually added.
            ReDim Preserve plotData.XYData(plotData.NumDataPoints)
        End Sub

        ''' <summary>
        ''' Plots one group's MedianHazard rates as a step line that starts at zero. The x range
        ''' covers failure times, and the y range comes from BuildHazardTable.
        ''' </summary>
        Public Sub FillFailurePlotSeries(ByVal grp As Integer, ByRef km As ChartDataModule.KMType, ByRef table(,) As ChartDataModule.HazardCell, ByRef plotData As ChartStructures.LinePlotDataType)

            'Set the label for the plot data type and if necessary, return.
            If km.NumRelTimes < 1 Then Exit Sub
            plotData.Label = km.GroupLabels(grp)

            'Set the X and Y axis ranges in the plot window.
            plotData.XMinMax.Min = km.TMinFail : plotData.XMinMax.Max = km.TMaxFail
            plotData.YMinMax.Min = km.MinHazardRate : plotData.YMinMax.Max = km.MaxHazardRate
            plotData.CLMinMax.Min = km.MinHazardRateCL : plotData.CLMinMax.Max = km.MaxHazardRateCL
            ReDim Preserve plotData.XYData(0)

            'Set values for the start of the plotting process.
            Dim lower As Double
            Dim upper As Double
            Dim yValue As Double = 0
            Dim xPos As Double = 0
            KMPlotHelpers.AddDataPoint(xPos, yValue, 0, 0, 0, plotData)

            'Plot the values from the other time points in this group.
            Dim t As Integer
            For t = 1 To km.NumRelTimes
                ' On the first pass lower and upper are still their zero defaults, matching the
                ' zero starting point.
                KMPlotHelpers.AddDataPoint(table(grp, t).TMin, yValue, lower, upper, 0, plotData)
                yValue = table(grp, t).MedianHazard.Value : upper = table(grp, t).MedianHazard.Upper : lower = table(grp, t).MedianHazard.Lower
                KMPlotHelpers.AddDataPoint(table(grp, t).TMin, yValue, lower, upper, 0, plotData)
            Next t

            'Plot a final point at .TMaxCensor to maintain a horizontal line.
            If km.KMGroups(grp).TMaxFail < km.KMGroups(grp).TMaxCensor Then If plotData.NumDataPoints > 1 Then KMPlotHelpers.AddDataPoint(km.KMGroups(grp).TMaxCensor, yValue, lower, upper, 0, plotData)
            ' Trims XYData to the points added, the same as in the hazard series.
            ReDim Preserve plotData.XYData(plotData.NumDataPoints)
        End Sub
    End Module
End Namespace
