' Computes Kaplan-Meier survival, cumulative hazard and kernel-smoothed hazard rates, with
' confidence limits, for grouped survival rows. PrepareGroups splits the rows by GroupNum and
' records time extrema. It then passes each group to CollapseTiedRows, which sorts and merges tied
' rows and runs ComputeKaplanMeier, and finally joins the collapsed groups back into rows.
' ComputeHazardEstimates must run after that, because it reads each group's HT values and the
' collapsed sizes in km.KMGroups(...).N. It tells ComputeKernelHazard which group to fill through
' km.GroupCount. Throughout, -1.7E+308 is the "no value" marker that each step tests before it
' uses a number, and row 0 of the hazard tables holds the evaluation times.
Namespace Charting
Partial Module KaplanMeierAnalysis
#Region "Methods"

    ''' <summary>
    ''' Fills limits.Lower and limits.Upper for a survival probability from Value and SE, by
    ''' limitType: 1 is arithmetic, 2 is log-log ("Geometric"), and any other value uses the
    ''' arcsine-square-root transform. Where no branch applies, such as a Value of 0 outside the
    ''' arithmetic case, the bounds are left as they came in, which in ComputeKaplanMeier is the
    ''' missing marker.
    ''' </summary>
    Public Sub SetSurvivalLimits(ByRef limitType As Integer, ByRef zAlpha As Double, ByRef limits As EquivalenceTests.ConLimType)
        ' Specialized Confidence Limits (Survival Curve)
        Dim angle, lowerAngle, upperAngle, relativeSE As Double
        If limits.Value <> -1.7000000000000001E+308 And limits.SE <> -1.7000000000000001E+308 Then
            ' This is computed before any branch. A Value of 0 gives an infinite or NaN ratio
            ' rather than an exception, and the transformed branches only use the ratio when Value
            ' is strictly between 0 and 1.
            relativeSE = limits.SE / limits.Value
            ' Arithmatic
            If limitType = 1 Then
                ' A plain normal-theory interval, then clamped to the valid probability range [0,
                ' 1].
                limits.Lower = limits.Value - zAlpha * limits.SE
                If limits.Lower < 0 Then limits.Lower = 0
                limits.Upper = limits.Value + zAlpha * limits.SE
                If limits.Upper > 1 Then limits.Upper = 1
                Exit Sub
            End If
            ' Geometric
            If limitType = 2 Then
                Dim factor As Double
                If limits.Value > 0 And limits.Value < 1 Then
                    ' ln(Value) is negative here, so the factor is negative and Exp gives a number
                    ' below 1. Raising Value to 1/factor therefore lowers it, and raising it to
                    ' factor raises it. Example: Value 0.5, SE 0.05, zAlpha 1.96 gives factor
                    ' -0.283 and Exp 0.754, so the limits are about 0.399 and 0.593.
                    factor = zAlpha * relativeSE / Math.Log(limits.Value)
                    ' The cap keeps Math.Exp below the point where a double overflows, which is
                    ' about 709.
                    If factor < 700 Then
                        factor = Math.Exp(factor)
                        If factor > 0 Then
                            limits.Lower = limits.Value ^ (1 / factor)
                            limits.Upper = limits.Value ^ factor
                        End If
                    End If
                    Exit Sub
                End If
                ' A survival of exactly 1 has no width on this scale, so both bounds become 1. A
                ' value of 0 leaves the bounds untouched.
                If limits.Value = 1 Then
                    limits.Lower = 1
                    limits.Upper = 1
                End If
                Exit Sub
            End If
            ' ArcSin Square Root
            Dim root As Double = Math.Sqrt(Math.Abs(limits.Value))
            angle = MathHelper.ArcSin(root)
            If limits.Value > 0 And limits.Value < 1 Then
                ' The half-width on the angle scale is zAlpha/2 * (SE/S) * sqrt(S/(1-S)). Example:
                ' Value 0.5, SE 0.05, zAlpha 1.96 gives angle 0.785 and half-width 0.098, so
                ' angles 0.687 and 0.883 map back to about 0.403 and 0.597.
                lowerAngle = angle - zAlpha / 2 * relativeSE * Math.Sqrt(limits.Value / (1 - limits.Value))
                upperAngle = angle + zAlpha / 2 * relativeSE * Math.Sqrt(limits.Value / (1 - limits.Value))
                ' The angles are clamped to [0, pi/2] and held for a moment in Lower and Upper.
                ' Squaring their sines turns them back into probabilities, so the results lie in
                ' [0, 1].
                If lowerAngle > 0 Then limits.Lower = lowerAngle Else limits.Lower = 0
                If upperAngle < 1.570796326794895 Then limits.Upper = upperAngle Else limits.Upper = 1.570796326794895
                limits.Lower = System.Math.Sin(limits.Lower) ^ 2
                limits.Upper = System.Math.Sin(limits.Upper) ^ 2
            Else
                If limits.Value = 1 Then
                    limits.Lower = 1
                    limits.Upper = 1
                End If
            End If
        Else
            ' One of the inputs carries the missing marker, so both bounds are marked missing too.
            limits.Lower = -1.7000000000000001E+308
            limits.Upper = -1.7000000000000001E+308
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as SetSurvivalLimits, but for a cumulative hazard H, which has no upper bound of
    ''' 1. Type 1 is arithmetic, type 2 is log scale, and any other value uses an arcsine transform
    ''' built on S = exp(-H).
    ''' </summary>
    Public Sub SetCumulativeHazardLimits(ByRef limitType As Integer, ByRef zAlpha As Double, ByRef limits As EquivalenceTests.ConLimType)
        ' Specialized Confidence Limits (Hazard Rates)
        Dim angle As Double
        Dim halfWidth As Double
        Dim lowerAngle As Double
        Dim upperAngle As Double
        Dim logSine As Double
        Dim factor As Double
        If limits.Value <> -1.7000000000000001E+308 And limits.SE <> -1.7000000000000001E+308 Then
            ' Arithmatic
            If limitType = 1 Then
                ' Only the lower bound is clamped, at 0; a hazard has no natural upper bound.
                limits.Lower = limits.Value - zAlpha * limits.SE
                If limits.Lower < 0 Then limits.Lower = 0
                limits.Upper = limits.Value + zAlpha * limits.SE
                Exit Sub
            End If
            ' Geometric
            If limitType = 2 Then
                If limits.Value > 0 Then
                    ' The log-scale interval runs from H/exp(z*SE/H) to H*exp(z*SE/H). Example: H
                    ' 0.2, SE 0.05, zAlpha 1.96 gives Exp(0.49) = 1.632, so the limits are about
                    ' 0.123 and 0.326. A non-positive H leaves the bounds unchanged.
                    factor = zAlpha * limits.SE / limits.Value
                    If factor < 700 Then
                        factor = Math.Exp(factor)
                        If factor > 0 Then
                            limits.Lower = limits.Value / factor
                            limits.Upper = limits.Value * factor
                        End If
                    End If
                End If
                Exit Sub
            End If
            ' Arcsin
            If limits.Value = 0 Then
                limits.Lower = -1.7000000000000001E+308
                limits.Upper = -1.7000000000000001E+308
                Exit Sub
            End If
            ' exp(-H/2) equals sqrt(S) for S = exp(-H), so this angle matches the survival arcsine
            ' transform. The half-width is the hazard SE converted to that angle scale.
            factor = Math.Exp(-limits.Value / 2)
            angle = MathHelper.ArcSin(factor)
            halfWidth = zAlpha / 2 * limits.SE / Math.Sqrt(Math.Abs(Math.Exp(limits.Value) - 1))
            ' A larger angle means a larger survival and so a smaller hazard. That is why the
            ' upper angle yields limits.Lower and the lower angle yields limits.Upper, through H =
            ' -2 ln(sin(angle)). Example: H 0.2, SE 0.05, zAlpha 1.96 gives angle 1.131 and
            ' half-width 0.104, so the limits are about 0.115 and 0.312.
            lowerAngle = angle - halfWidth
            upperAngle = angle + halfWidth
            ' If the upper angle is clamped at pi/2, its sine is 1 and limits.Lower is exactly 0.
            ' If the lower angle is clamped to 0, the upper limit is skipped, because ln(sin 0) is
            ' undefined, and it stays as it came in.
            If upperAngle >= 1.570796326794895 Then upperAngle = 1.570796326794895
            If lowerAngle < 0 Then lowerAngle = 0
            If upperAngle <> -1.7000000000000001E+308 And upperAngle <> 0 Then
                logSine = Math.Log(Math.Abs(Math.Sin(upperAngle)))
                limits.Lower = -2 * logSine
            End If
            If lowerAngle <> -1.7000000000000001E+308 And lowerAngle <> 0 Then
                logSine = Math.Log(Math.Abs(Math.Sin(lowerAngle)))
                limits.Upper = -2 * logSine
            End If
        Else
            limits.Lower = -1.7000000000000001E+308
            limits.Upper = -1.7000000000000001E+308
        End If
    End Sub

    ''' <summary>
    ''' Works on rows 1..rowCount, which must already be in time order (CollapseTiedRows sorts
    ''' them), because the risk set only looks at later rows. A row with Censor = 1 is an event row
    ''' whose Count is the number of events; every other row is censored. It writes risk sets,
    ''' increments, product-limit survival (ST) and summed-increment cumulative hazard (HT), with
    ''' their SEs and limits, back into rows.
    ''' </summary>
    Public Sub ComputeKaplanMeier(ByRef rowCount As Integer, ByRef km As ChartDataModule.KMType, ByRef rows As ChartDataModule.KMRowType())
        ' Kaplan-Meier Calulations
        Dim cumHazard, hazardSE As Double
        Dim row, laterRow As Integer
        Dim survival, survivalSE, greenwoodSum, hazardVariance As Double
        ' The at-risk count is the row's own Count plus the Count of each later row whose entry
        ' time Time0 is before this row's Time. Late entrants therefore join the risk set only
        ' after they have entered.
        For row = 1 To rowCount
            rows(row).Risk = rows(row).Count
            For laterRow = row + 1 To rowCount
                If rows(row).Time > rows(laterRow).Time0 Then rows(row).Risk = rows(row).Risk + rows(laterRow).Count
            Next laterRow
            If rows(row).Censor = 1 Then
                ' Event rows get the hazard jump d/n and the survival factor 1 - d/n. Censored
                ' rows keep whatever increments they already held, and the second loop ignores
                ' those.
                rows(row).HazardIncrement = rows(row).Count / rows(row).Risk
                rows(row).SurvivalIncrement = 1 - rows(row).HazardIncrement
            End If
        Next row
        cumHazard = 0
        survival = 1
        greenwoodSum = 0
        hazardVariance = 0
        ' The running survival and cumulative hazard carry across censored rows, so each row
        ' reports the estimate in force at its time. Example: rows (t 2, 1 event), (t 3, 1
        ' censored) and (t 5, 2 events), with Time0 below 2, get risks 4, 3, 2 and survival 0.75,
        ' 0.75, 0.
        For row = 1 To rowCount
            ' SE and bounds start as the missing marker, so rows that fail the guards below carry
            ' no stale numbers.
            rows(row).HT.SE = -1.7000000000000001E+308
            rows(row).HT.Lower = -1.7000000000000001E+308
            rows(row).HT.Upper = -1.7000000000000001E+308
            rows(row).ST.SE = -1.7000000000000001E+308
            rows(row).ST.Lower = -1.7000000000000001E+308
            rows(row).ST.Upper = -1.7000000000000001E+308
            If rows(row).Censor = 1 Then
                survival = survival * rows(row).SurvivalIncrement
                cumHazard = cumHazard + rows(row).HazardIncrement
            End If
            rows(row).ST.Value = survival
            rows(row).HT.Value = cumHazard
            MathHelper.UpdateRange(rows(row).HT.Value, km.HazardMin, km.HazardMax)
            ' The hazard SE and limits need a non-empty risk set. AccumulateSeriesTerm adds to the
            ' variance according to km.HazardVarType, and only on event rows.
            If rows(row).Risk >= 1 Then
                If rows(row).Censor = 1 Then
                    AccumulateSeriesTerm(km.HazardVarType, hazardVariance, rows(row).Count, rows(row).Risk)
                End If
                hazardSE = Math.Sqrt(Math.Abs(hazardVariance))
                rows(row).HT.SE = Math.Sqrt(Math.Abs(hazardVariance))
                SetCumulativeHazardLimits(km.CL_Type, km.ZAlpha, rows(row).HT)
                MathHelper.UpdateRange(rows(row).HT.Lower, km.HazardCLMin, km.HazardCLMax)
                MathHelper.UpdateRange(rows(row).HT.Upper, km.HazardCLMin, km.HazardCLMax)
            End If
            ' Greenwood's sum adds d/(n(n-d)), which needs n > d, so once every remaining subject
            ' fails, the survival SE and limits stay missing. In the example above, row 1 adds
            ' 1/12, giving SE 0.75*sqrt(1/12) = 0.217 for rows 1 and 2, while row 3 (n = d = 2)
            ' keeps the marker.
            If rows(row).Risk > rows(row).Count Then
                If rows(row).Censor = 1 Then
                    greenwoodSum = greenwoodSum + rows(row).Count / (rows(row).Risk * (rows(row).Risk - rows(row).Count))
                End If
                survivalSE = survival * Math.Sqrt(Math.Abs(greenwoodSum))
                rows(row).ST.SE = survivalSE
                SetSurvivalLimits(km.CL_Type, km.ZAlpha, rows(row).ST)
            End If
        Next row
    End Sub

    ''' <summary>
    ''' Turns one group's cumulative hazard steps into a kernel-smoothed hazard rate on a time grid.
    ''' The group is km.GroupCount and the row count comes from km.KMGroups(...).N, so both must
    ''' match the rows passed in. Results go into that group's row of hazard, hazardSE, hazardLower
    ''' and hazardUpper.
    ''' </summary>
    Public Sub ComputeKernelHazard(ByRef timeCount As Integer, ByRef hazard As Double(,), ByRef hazardLower As Double(,), ByRef hazardUpper As Double(,), ByRef hazardSE As Double(,), ByRef rows As ChartDataModule.KMRowType(), ByRef km As ChartDataModule.KMType)
        Dim varianceIncrements As Double()
        Dim hazardIncrements(), eventCounts() As Double
        Dim bandwidth As Double
        Dim previousHazard, evalTime As Double
        Dim eventTimes() As Double
        Dim weight, kernelValue, hazardSum, lastEventTime As Double
        Dim groupIndex As Integer = km.GroupCount
        Dim rowIndex, timeIndex As Integer
        Dim previousVariance As Double
        Dim logFactor As Double
        Dim currentVariance As Double
        Dim eventCount As Integer
        Dim varianceSum As Double
        Dim inKernel As Integer
        Dim groupRowCount As Integer
        groupRowCount = km.KMGroups(groupIndex).N
        ReDim hazardIncrements(groupRowCount)
        ReDim varianceIncrements(groupRowCount)
        ReDim eventCounts(groupRowCount)
        ReDim eventTimes(groupRowCount)
        eventCount = 0
        previousHazard = 0
        previousVariance = 0
        ' Only event rows with a known cumulative hazard contribute. Each adds the jump in
        ' HT.Value and the change in HT.SE squared since the previous event row, so the increments
        ' add back up to the cumulative values.
        For rowIndex = 1 To groupRowCount
            If rows(rowIndex).Censor = 1 And rows(rowIndex).HT.Value <> -1.7000000000000001E+308 Then
                eventCount = eventCount + 1
                eventTimes(eventCount) = rows(rowIndex).Time
                eventCounts(eventCount) = rows(rowIndex).Count
                currentVariance = rows(rowIndex).HT.SE * rows(rowIndex).HT.SE
                hazardIncrements(eventCount) = rows(rowIndex).HT.Value - previousHazard
                varianceIncrements(eventCount) = Math.Abs(currentVariance - previousVariance)
                previousHazard = rows(rowIndex).HT.Value
                previousVariance = currentVariance
            End If
        Next rowIndex
        AppHelpers.Tick()
        ' With fewer than two event times no smoothing is done, and this group's output rows are
        ' left as they were.
        If eventCount <= 1 Then Exit Sub
        lastEventTime = eventTimes(eventCount)
        ' Compute bandwidth
        If km.BandWidthType = 0 Then
            km.BandWidth = km.BandWidthAmt
        Else
            km.BandWidth = km.BandWidthAmt / 100 * km.TMaxFail
        End If
        If km.BandWidth <= 0 Then km.BandWidth = 1000
        If km.BandWidth > km.TMaxFail Then km.BandWidth = km.TMaxFail
        bandwidth = km.BandWidth
        For timeIndex = 1 To timeCount
            If timeIndex Mod 50 = 0 Then AppHelpers.Tick()
            evalTime = hazard(0, timeIndex)
            ' Times beyond the latest failure time in the data get all four outputs marked
            ' missing.
            If evalTime <= km.TMaxFail Then
                hazardSum = 0
                varianceSum = 0
                inKernel = 0
                ' The estimate is the sum of K/b times each hazard jump, and its variance is the
                ' sum of (K/b)^2 times each variance jump, with K from
                ' SurvivalFunctions.KernelWeight. Event times ascend, so once the kernel has been
                ' positive and then turns zero, the loop stops.
                For rowIndex = 1 To eventCount
                    kernelValue = SurvivalFunctions.KernelWeight(km.Kernel, bandwidth, evalTime, eventTimes(rowIndex), lastEventTime)
                    If kernelValue > 0 Then
                        inKernel = 1
                        weight = kernelValue / bandwidth
                        hazardSum = hazardSum + weight * hazardIncrements(rowIndex)
                        varianceSum = varianceSum + weight * weight * varianceIncrements(rowIndex)
                    Else
                        If inKernel = 1 Then Exit For
                    End If
                Next rowIndex
                ' A zero sum means no event fell inside the window, so the point is marked missing
                ' rather than reported as zero.
                If hazardSum > 0 Then
                    hazard(groupIndex, timeIndex) = hazardSum
                    ' MaxHazardRate and MaxHazardRateCL are running maxima that are never reset
                    ' here, so they span all groups and both time grids.
                    If hazardSum > km.MaxHazardRate Then km.MaxHazardRate = hazardSum
                    hazardSE(groupIndex, timeIndex) = Math.Sqrt(Math.Abs(varianceSum))
                    If hazard(groupIndex, timeIndex) <> -1.7000000000000001E+308 Then
                        If hazard(groupIndex, timeIndex) > 0 Then
                            ' The log-scale limits are hazard*exp(-/+ z*SE/hazard). Example:
                            ' hazard 0.1, SE 0.02, zAlpha 1.96 gives factor 0.392 and limits about
                            ' 0.068 and 0.148. The 300 checks keep Exp far from overflow and mark
                            ' the bound missing instead.
                            logFactor = km.ZAlpha * hazardSE(groupIndex, timeIndex) / hazard(groupIndex, timeIndex)
                            If -logFactor < 300 Then
                                hazardLower(groupIndex, timeIndex) = hazard(groupIndex, timeIndex) * Math.Exp(-logFactor)
                            Else
                                hazardLower(groupIndex, timeIndex) = -1.7000000000000001E+308
                            End If
                            If logFactor < 300 Then
                                hazardUpper(groupIndex, timeIndex) = hazard(groupIndex, timeIndex) * Math.Exp(logFactor)
                            Else
                                hazardUpper(groupIndex, timeIndex) = -1.7000000000000001E+308
                            End If
                            If hazardLower(groupIndex, timeIndex) > km.MaxHazardRateCL Then km.MaxHazardRateCL = hazardLower(groupIndex, timeIndex)
                            If hazardUpper(groupIndex, timeIndex) > km.MaxHazardRateCL Then km.MaxHazardRateCL = hazardUpper(groupIndex, timeIndex)
                        End If
                    Else
                        hazardLower(groupIndex, timeIndex) = -1.7000000000000001E+308
                        hazardUpper(groupIndex, timeIndex) = -1.7000000000000001E+308
                    End If
                Else
                    hazard(groupIndex, timeIndex) = -1.7000000000000001E+308
                    hazardSE(groupIndex, timeIndex) = -1.7000000000000001E+308
                    hazardLower(groupIndex, timeIndex) = -1.7000000000000001E+308
                    hazardUpper(groupIndex, timeIndex) = -1.7000000000000001E+308
                End If
            Else
                hazard(groupIndex, timeIndex) = -1.7000000000000001E+308
                hazardSE(groupIndex, timeIndex) = -1.7000000000000001E+308
                hazardLower(groupIndex, timeIndex) = -1.7000000000000001E+308
                hazardUpper(groupIndex, timeIndex) = -1.7000000000000001E+308
            End If
        Next timeIndex
    End Sub

    ''' <summary>
    ''' Merges a group's rows that share Time (and Time0, when km.Time0Var is non-zero) and Censor
    ''' flag by summing their Count. It then reruns ComputeKaplanMeier on the result and hands the
    ''' new rowCount back to the caller. Example: rows at time 5 of (event, 1), (event, 2) and
    ''' (censored, 1) become (event, 3) and (censored, 1).
    ''' </summary>
    Public Sub CollapseTiedRows(ByRef rowCount As Integer, ByRef km As ChartDataModule.KMType, ByRef rows As ChartDataModule.KMRowType())
        ' Combine Overlapping Intervals
        Dim rowIndex As Integer
        Dim censorKeys() As Double
        Dim sourceRow, collapsedCount, lastCensor As Integer
        Dim lastTime, lastTime0 As Double
        Dim sortOrder() As Integer
        Dim collapsed() As ChartDataModule.KMRowType
        Dim times() As Double
        ' An empty group returns at once, with no estimates computed.
        If rowCount = 0 Then Exit Sub
        ReDim censorKeys(rowCount)
        ReDim times(rowCount)
        ReDim collapsed(rowCount)
        For rowIndex = 1 To rowCount
            times(rowIndex) = rows(rowIndex).Time
            ' The negated censor flag is the second sort key, so rows sharing a time are also
            ' grouped by censor status. That lets the loops below merge a row by comparing it only
            ' with the previous one.
            censorKeys(rowIndex) = -rows(rowIndex).Censor
        Next rowIndex
        ReDim sortOrder(rowCount)
        ' Sort Data
        RankUtilities.SortByGroupedKeys(rowCount, times, censorKeys, sortOrder)
        Erase times
        Erase censorKeys
        ' With and without time0
        If km.Time0Var = 0 Then
            For rowIndex = 1 To rowCount
                sourceRow = sortOrder(rowIndex)
                With rows(sourceRow)
                    If rowIndex = 1 Then
                        collapsedCount = 1
                        ' Clones are stored so that adding counts to a collapsed entry does not
                        ' change the source row it came from.
                        collapsed(collapsedCount) = CType(rows(sourceRow).Clone(), ChartDataModule.KMRowType)
                        lastTime = .Time
                        lastCensor = .Censor
                    Else
                        If .Time = lastTime Then
                            If lastCensor = .Censor Then
                                collapsed(collapsedCount).Count = collapsed(collapsedCount).Count + .Count
                            Else
                                ' Same time but a different censor status starts a new row.
                                ' lastTime stays as it is, so a following row at that time is
                                ' still compared against it.
                                collapsedCount = collapsedCount + 1
                                collapsed(collapsedCount) = CType(rows(sourceRow).Clone(), ChartDataModule.KMRowType)
                                lastCensor = .Censor
                            End If
                        Else
                            collapsedCount = collapsedCount + 1
                            collapsed(collapsedCount) = CType(rows(sourceRow).Clone(), ChartDataModule.KMRowType)
                            lastTime = .Time
                            lastCensor = .Censor
                        End If
                    End If
                End With
            Next rowIndex
        Else
            For rowIndex = 1 To rowCount
                sourceRow = sortOrder(rowIndex)
                With rows(sourceRow)
                    If rowIndex = 1 Then
                        collapsedCount = 1
                        collapsed(collapsedCount) = CType(rows(sourceRow).Clone(), ChartDataModule.KMRowType)
                        lastTime = .Time
                        lastTime0 = .Time0
                        lastCensor = .Censor
                    Else
                        If .Time = lastTime And .Time0 = lastTime0 Then
                            If lastCensor = .Censor Then
                                collapsed(collapsedCount).Count = collapsed(collapsedCount).Count + .Count
                            Else
                                collapsedCount = collapsedCount + 1
                                collapsed(collapsedCount) = CType(rows(sourceRow).Clone(), ChartDataModule.KMRowType)
                                lastCensor = .Censor
                            End If
                        Else
                            collapsedCount = collapsedCount + 1
                            collapsed(collapsedCount) = CType(rows(sourceRow).Clone(), ChartDataModule.KMRowType)
                            lastTime = .Time
                            lastTime0 = .Time0
                            lastCensor = .Censor
                        End If
                    End If
                End With
            Next rowIndex
        End If
        ' The collapsed rows overwrite the first collapsedCount slots. Slots past the new rowCount
        ' keep their old contents, and the array is not resized.
        rowCount = collapsedCount
        For rowIndex = 1 To rowCount
            rows(rowIndex) = CType(collapsed(rowIndex).Clone(), ChartDataModule.KMRowType)
        Next rowIndex
        Erase collapsed
        ' Risk sets and estimates are computed on the merged, time-ordered rows.
        ComputeKaplanMeier(rowCount, km, rows)
    End Sub

    ''' <summary>
    ''' Splits rows by GroupNum, records per-group and overall time extrema and counts, collapses
    ''' and estimates each group, then rebuilds rows as the groups laid end to end in group order.
    ''' Afterwards km.N is the collapsed total and each km.KMGroups(g).N is that group's collapsed
    ''' size.
    ''' </summary>
    Public Sub PrepareGroups(ByRef km As ChartDataModule.KMType, ByRef rows As ChartDataModule.KMRowType(), ByRef panel As BRAVATRO.PanelFrm)
        ' Save Results in "Working Variables"
        Dim rowWeight As Double
        Dim censor As Integer
        Dim rowIndex As Integer
        Dim totalRows As Integer = 0, groupRowCount As Integer, rowTime As Double
        Dim groupRows() As ChartDataModule.KMRowType, allRows(km.N) As ChartDataModule.KMRowType
        Dim groupIndex As Integer
        For groupIndex = 1 To km.NumGroups
            With panel
                ' Writes a note for each group to the panel's notes box: the StringTable2 text
                ' followed by the group number.
                RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(975139) & groupIndex.ToString())
            End With
            With km.KMGroups(groupIndex)
                ' The extremes start at the opposite ends of the double range, so the first row of
                ' the group replaces them. The group counters and all of km's own extrema and
                ' counters are not reset here; they keep whatever values they held on entry.
                .TMax = -1.7000000000000001E+308
                .TMin = 1.7000000000000001E+308
                .TMaxCensor = -1.7000000000000001E+308
                .TMaxFail = -1.7000000000000001E+308
                .TMinCensor = 1.7000000000000001E+308
                .TMinFail = 1.7000000000000001E+308
            End With
            km.GroupCount = groupIndex
            ReDim groupRows(km.N)
            groupRowCount = 0
            For rowIndex = 1 To km.N
                ' Rows are copied as clones into a work array sized for all N rows, so collapsing
                ' the group does not alter the caller's original rows.
                If rows(rowIndex).GroupNum <> groupIndex Then Continue For
                groupRowCount = groupRowCount + 1
                groupRows(groupRowCount) = CType(rows(rowIndex).Clone(), ChartDataModule.KMRowType)
                With groupRows(groupRowCount)
                    rowTime = .Time
                    rowWeight = .Count
                    censor = .Censor
                    With km.KMGroups(groupIndex)
                        If rowTime > .TMax Then .TMax = rowTime
                        If rowTime < .TMin Then
                            .TMin = rowTime
                        End If
                        ' Censor 0 counts as censored and any other value is tallied as a failure;
                        ' the SumRows fields add the row's Count as a weight. The group .N counted
                        ' here is later replaced by the collapsed row count.
                        If censor = 0 Then
                            If rowTime > .TMaxCensor Then
                                .TMaxCensor = rowTime
                            End If
                            If rowTime < .TMinCensor Then
                                .TMinCensor = rowTime
                            End If
                            .NumRowsCensor = .NumRowsCensor + 1
                            .N = .N + 1
                            .SumRowsCensor = .SumRowsCensor + rowWeight
                        Else
                            If rowTime > .TMaxFail Then
                                .TMaxFail = rowTime
                            End If
                            If rowTime < .TMinFail Then
                                .TMinFail = rowTime
                            End If
                            .NumRowsFail = .NumRowsFail + 1
                            .N = .N + 1
                            .SumRowsFail = .SumRowsFail + rowWeight
                        End If
                    End With
                    If rowTime > km.TMax Then km.TMax = rowTime
                    If rowTime < km.TMin Then km.TMin = rowTime
                    If censor = 0 Then
                        If rowTime > km.TMaxCensor Then km.TMaxCensor = rowTime
                        If rowTime < km.TMinCensor Then km.TMinCensor = rowTime
                        km.NumRowsCensor = km.NumRowsCensor + 1
                        km.SumRowsCensor = km.SumRowsCensor + rowWeight
                    Else
                        If rowTime > km.TMaxFail Then km.TMaxFail = rowTime
                        If rowTime < km.TMinFail Then km.TMinFail = rowTime
                        km.NumRowsFail = km.NumRowsFail + 1
                        km.SumRowsFail = km.SumRowsFail + rowWeight
                    End If
                End With
            Next rowIndex
            ' groupRowCount comes back as the number of rows after merging.
            CollapseTiedRows(groupRowCount, km, groupRows)
            For rowIndex = 1 To groupRowCount
                totalRows = totalRows + 1
                allRows(totalRows) = CType(groupRows(rowIndex).Clone(), ChartDataModule.KMRowType)
            Next rowIndex
            km.KMGroups(groupIndex).N = groupRowCount
        Next groupIndex
        Erase groupRows
        ' rows is replaced by a new array sized to the collapsed total, so the caller's array
        ' reference changes.
        km.N = totalRows
        ReDim rows(totalRows)
        For rowIndex = 1 To totalRows
            rows(rowIndex) = CType(allRows(rowIndex).Clone(), ChartDataModule.KMRowType)
        Next rowIndex
        Erase allRows
        ' GroupLastObs(g) is the index of group g's last row in the combined array; a group with
        ' no rows keeps 0.
        ReDim km.GroupLastObs(km.NumGroups)
        If km.NumGroups = 1 Then
            km.GroupLastObs(1) = km.N
        Else
            For groupIndex = 1 To km.NumGroups
                For rowIndex = 1 To km.N
                    If rows(rowIndex).GroupNum = groupIndex Then
                        km.GroupLastObs(groupIndex) = rowIndex
                    End If
                Next rowIndex
            Next groupIndex
        End If
        ' Method 0 goes on to ComputeHazardRatios on the rebuilt rows.
        If km.Method = 0 Then
            ComputeHazardRatios(km, rows, panel)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the smoothed-hazard tables for two time grids: the relative times (the HR tables) and
    ''' an even grid over [0, TMaxFail] (the HazNP tables). It then fills each group's row of both.
    ''' It must follow PrepareGroups, whose HT values and group sizes it reads.
    ''' </summary>
    Public Sub ComputeHazardEstimates(ByRef km As ChartDataModule.KMType, ByRef rows As ChartDataModule.KMRowType(), ByRef groupRows As ChartDataModule.KMRowType())
        ' Get Hazard Rates and Survival Probabilities
        ReDim km.HR(km.NumGroups, km.NumRelTimes)
        ReDim km.HRV(km.NumGroups, km.NumRelTimes)
        ReDim km.HRCLU(km.NumGroups, km.NumRelTimes)
        ReDim km.HRCLL(km.NumGroups, km.NumRelTimes)
        ReDim km.HazNP(km.NumGroups, km.LPP.NumSurvivors)
        ReDim km.HazNPV(km.NumGroups, km.LPP.NumSurvivors)
        ReDim km.HazNPCLU(km.NumGroups, km.LPP.NumSurvivors)
        ReDim km.HazNPCLL(km.NumGroups, km.LPP.NumSurvivors)
        ' Get Times for The Nonparametric Probabilities
        Dim groupRowCount, survivorIndex, timeIndex, groupIndex, rowIndex As Integer
        ' The grid is evenly spaced from 0 to TMaxFail inclusive; starting at -step and adding
        ' step before each store makes the first point 0. Example: TMaxFail 100 with 5 points
        ' gives 0, 25, 50, 75, 100.
        Dim timeStep As Double = km.TMaxFail / (km.LPP.NumSurvivors - 1.0)
        Dim currentTime As Double = (-timeStep)
        For survivorIndex = 1 To km.LPP.NumSurvivors
            currentTime = (currentTime + timeStep)
            km.HazNP(0, survivorIndex) = currentTime
        Next survivorIndex
        For timeIndex = 1 To km.NumRelTimes
            ' Row 0 of each table holds its time grid, which ComputeKernelHazard reads as its
            ' evaluation times.
            km.HR(0, timeIndex) = km.RelTimes(timeIndex)
        Next timeIndex
        For groupIndex = 1 To km.NumGroups
            ' ComputeKernelHazard takes the group index from km.GroupCount, so it is set before
            ' each call.
            km.GroupCount = groupIndex
            ReDim groupRows(km.N)
            groupRowCount = 0
            For rowIndex = 1 To km.N
                If rows(rowIndex).GroupNum <> groupIndex Then Continue For
                groupRowCount = groupRowCount + 1
                groupRows(groupRowCount) = CType(rows(rowIndex).Clone(), ChartDataModule.KMRowType)
            Next rowIndex
            ' Trimmed to the group's row count. groupRows is ByRef, so the caller's variable ends
            ' up holding the last group's rows.
            ReDim Preserve groupRows(groupRowCount)
            ' Both calls use the same group rows; the first fills HR, HRV, HRCLL and HRCLU, and
            ' the second fills the HazNP tables.
            ComputeKernelHazard(km.NumRelTimes, km.HR, km.HRCLL, km.HRCLU, km.HRV, groupRows, km)
            ComputeKernelHazard(km.LPP.NumSurvivors, km.HazNP, km.HazNPCLL, km.HazNPCLU, km.HazNPV, groupRows, km)
        Next groupIndex
    End Sub
#End Region 'Methods
End Module
End Namespace
