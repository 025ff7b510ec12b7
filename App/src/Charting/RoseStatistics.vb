' Computes circular statistics for grouped angle data and draws rose diagrams from per-bin counts.
' ComputeRoseStatistics does most of the work. It builds each group's trigonometric sums, then
' derives descriptive values, confidence intervals and single-sample tests from them. Next it runs
' ComputeCircularRankTest and ComputeGroupTests once for all groups with data (result slot 0) and
' once per pair of groups (slots 1 and up), followed by goodness-of-fit, uniformity and
' correlation sections. BuildRoseBins sorts angles into equal sectors, DrawRosePlot renders dots,
' petals or bars from binned arrays, and the remaining routines convert angle units or copy chart
' settings. Arrays are used from index 1, with index 0 holding totals or the all-groups result,
' and -1.7E+308 marks a value that was not computed or is missing.
Namespace Charting
Partial Module RoseStatistics

    ''' <summary>
    ''' Pools the values of the listed groups, ranks them with ties averaged, and spreads the ranks
    ''' evenly round the circle. It then compares each group's resultant of these rank angles.
    ''' groupList(1..numGroups) holds group numbers that index groupSizes and the rows of values,
    ''' and values(group, 1..size) must hold that group's observations. Results come back through
    ''' statistic and probability.
    ''' </summary>
    Public Sub ComputeCircularRankTest(ByRef numGroups As Integer, ByRef groupList() As Integer, ByRef groupSizes() As Integer, ByRef values(,) As Double, ByRef statistic As Double, ByRef probability As Double)

        ' Both outputs start at the not-computed marker, so an early exit for fewer than two
        ' groups, or for at most one pooled value, leaves them marked.
        statistic = -1.7E+308
        probability = -1.7E+308

        If numGroups < 2 Then
            Exit Sub
        End If

        Dim sumCos() As Double
        Dim df As Double, rankScale As Double
        Dim group, k As Integer
        Dim groupOf() As Integer
        Dim t, pos As Integer
        Dim order() As Integer
        Dim tieValue As Double
        Dim total As Integer = 0
        Dim size, m As Integer
        Dim tieCount As Integer
        Dim ranks() As Double
        Dim sumSin() As Double
        Dim tieSum As Double
        Dim pooled() As Double

        For k = 1 To numGroups
            ' groupList entries are group numbers, not positions, so they index groupSizes
            ' directly; for example, groups of sizes 3 and 4 give total 7.
            group = groupList(k)
            total += groupSizes(group)
        Next

        If total <= 1 Then
            Exit Sub
        End If

        ' Arrays are used from index 1, so sizing each to total gives indices 1..total.
        ReDim pooled(total)
        ReDim order(total)
        ReDim groupOf(total)

        ' pooled(pos) is a value and order(pos) starts as the identity permutation. groupOf(pos)
        ' records the position k in groupList, not the group number, so the later per-group sums
        ' are indexed 1..numGroups.
        pos = 0
        For k = 1 To numGroups
            group = groupList(k)
            size = groupSizes(group)
            For m = 1 To size
                pos += 1
                pooled(pos) = values(group, m)
                order(pos) = pos
                groupOf(pos) = k
            Next
        Next

        'Sort Values
        RankUtilities.SortIndices2(total, pooled, order)

        'Assign ranks, averaging ties
        ReDim ranks(total)
        ' The rank loop reads pooled(order(pos)) as ascending in pos after the sort. Starting
        ' tieValue one below the smallest value makes the first element open a new run through the
        ' Else branch.
        tieValue = pooled(order(1)) - 1

        ' ranks is indexed by original pooled position, so each value first gets its sort
        ' position, and tied runs are then overwritten with the run's mean position. Example:
        ' sorted values 10, 20, 20, 30 give 1, 2, 3, 4 on the first pass; at pos 4 the run of two
        ' 20s (tieSum 5) is closed and both become 2.5.
        For pos = 1 To total
            ranks(order(pos)) = pos
            If pooled(order(pos)) = tieValue Then
                tieCount += 1
                tieSum += pos
                ' A run that reaches the last element has no following value to close it, so it is
                ' averaged here. t counts back from pos itself, whereas the Else branch counts
                ' back from the position before the new value.
                If pos = total Then
                    If tieCount > 1 Then
                        tieSum /= tieCount
                        For t = 0 To tieCount - 1
                            ranks(order(pos - t)) = tieSum
                        Next
                    End If
                End If
            Else
                ' Closes the previous run: tieSum divided by tieCount is its mean position,
                ' written to the tieCount entries just before pos. A run of one keeps its own
                ' rank.
                If tieCount > 1 Then
                    tieSum /= tieCount
                    For t = 1 To tieCount
                        ranks(order(pos - t)) = tieSum
                    Next
                End If
                ' Opens a new run with the current value as its only member.
                tieCount = 1
                tieValue = pooled(order(pos))
                tieSum = pos
            End If
        Next

        ' Scaling by 2π/total turns ranks into evenly spaced angles. With total 4 the scale is
        ' π/2, so rank 1 maps to π/2 and a tied rank of 2.5 to about 3.93 radians.
        rankScale = 6.28318530717958 / total
        ReDim sumCos(numGroups)
        ReDim sumSin(numGroups)

        ' sumCos and sumSin are indexed by the groupList position held in groupOf, not by group
        ' number.
        For pos = 1 To total
            ranks(pos) = ranks(pos) * rankScale
            group = groupOf(pos)
            sumCos(group) = sumCos(group) + Math.Cos(ranks(pos))
            sumSin(group) = sumSin(group) + Math.Sin(ranks(pos))
        Next

        statistic = 0
        For group = 1 To numGroups
            ' Each group adds (C² + S²) divided by its size, looked up through groupList because
            ' group is a position here. The sum is doubled below.
            statistic = statistic + (sumCos(group) * sumCos(group) + sumSin(group) * sumSin(group)) / groupSizes(groupList(group))
        Next

        ' Degrees of freedom are 2(numGroups - 1), so a two-group comparison uses 2.
        df = 2.0 * numGroups - 2.0
        statistic = statistic + statistic
        ' probability is the complement of MathHelper2.Evaluate at the doubled statistic with df.
        probability = 1 - MathHelper2.Evaluate(statistic, df)

    End Sub

    ''' <summary>
    ''' Runs the multi-sample tests for the groups in groupList(1..numInTest) and writes them to
    ''' slot pairIndex of rose's FTest, FTestProb, KappaTest and KappaProb arrays. It reads SumCos,
    ''' SumSin, R, Rbar and validRowsCount from groups, so ComputeRoseStatistics must fill those
    ''' first. One test compares mean directions; the other compares concentrations by a method
    ''' chosen from the pooled mean resultant length.
    ''' </summary>
    Public Sub ComputeGroupTests(ByRef pairIndex As Integer, ByRef numInTest As Integer, ByRef groupList() As Integer, ByRef groups() As StatisticalRecords.RoseGroup, ByRef rose As StatisticalRecords.RoseType)

        ' All four results start as the not-computed marker, and any test whose guard fails leaves
        ' its marker in place.
        rose.FTest(pairIndex) = -1.7E+308
        rose.FTestProb(pairIndex) = -1.7E+308
        rose.KappaTest(pairIndex) = -1.7E+308
        rose.KappaProb(pairIndex) = -1.7E+308

        If numInTest < 2 Then
            Exit Sub
        End If

        Dim sqrtC As Double, sumCos As Double, corr As Double
        Dim flag As Integer
        Dim fNum As Double, fDen As Double, transformed As Double
        Dim group, k As Integer
        Dim kappaHat As Double, kappa As Double
        Dim total As Integer = 0
        sumCos = 0
        Dim resultant As Double, rbar As Double
        Dim sumSin As Double = 0
        Dim logSum, sumR, invDfSum, ratio, dfPooled, weightSum, weightedSum, weightedSq, weight As Double

        ' Pooling adds the raw cosine and sine sums, so the pooled resultant below weights each
        ' group by its size.
        For k = 1 To numInTest
            group = groupList(k)
            With groups(group)
                total = CInt(total + .validRowsCount)
                sumCos += .SumCos
                sumSin += .SumSin
            End With
        Next

        If total <= 1 Then
            Exit Sub
        End If

        ' resultant is the pooled resultant length scaled by rose.Factor, and rbar divides it by
        ' the pooled count. For example, sums 6 and 8 with Factor 1 over 20 rows give resultant 10
        ' and rbar 0.5.
        resultant = Math.Sqrt(sumCos * sumCos + sumSin * sumSin) * rose.Factor
        rbar = resultant / total

        ' kappa and kappaHat come back through the call for the pooled sample. kappa feeds the
        ' F-test correction and must be nonzero for that test.
        MathHelper2.EstimateVonMisesKappa(CDbl(total), rbar, kappa, kappaHat)

        ' These accumulators feed only the concentration test. flag becomes nonzero when any group
        ' is unfit for it; only zero versus nonzero matters later, since a later group may
        ' overwrite an earlier code.
        sumR = 0
        logSum = 0
        invDfSum = 0
        weightedSq = 0
        weightSum = 0
        weightedSum = 0
        flag = 0
        ' sqrtC is √(3/8), the factor applied to 2·Rbar before the arcsine in the
        ' low-concentration branch.
        sqrtC = Math.Sqrt(0.375)

        ' The branch is chosen by the pooled rbar, not each group's own Rbar, so all groups in one
        ' call use the same transform. Groups with fewer than five rows, or none, set flag and
        ' block the concentration test.
        For k = 1 To numInTest
            group = groupList(k)
            With groups(group)
                If .validRowsCount > 0 Then
                    ' sumR totals the groups' own resultant lengths and is added for every group
                    ' with rows, including those that set flag.
                    sumR += .R
                    If .validRowsCount >= 5 Then
                        If rbar < 0.45 Then
                            ' Example: a group of 10 rows gets weight (10 - 4)·4/3 = 8. The
                            ' weighted sums build Σw, Σw·x and Σw·x² for the weighted variance
                            ' below.
                            weight = (.validRowsCount - 4) * 4 / 3
                            transformed = sqrtC * (.Rbar + .Rbar)
                            transformed = MathHelper.ArcSin(transformed)
                            weightSum += weight
                            weightedSum += weight * transformed
                            weightedSq += weight * transformed * transformed
                        ElseIf rbar <= 0.7 Then
                            ' Middle branch: the weight is (n - 3)/0.797449 and the transform is
                            ' applied to the standardized Rbar. The accumulation that follows
                            ' matches the low branch.
                            weight = (.validRowsCount - 3) / 0.797449
                            transformed = MathHelper.StabilizingTransform(4, (.Rbar - 1.089) / 0.258)
                            weightSum += weight
                            weightedSum += weight * transformed
                            weightedSq += weight * transformed * transformed
                        Else
                            ' High branch: each group contributes its degrees of freedom n - 1 and
                            ' the log of (n - R)/(n - 1). A nonpositive ratio, as when R equals n,
                            ' cannot be logged and sets flag.
                            transformed = .validRowsCount - 1
                            weight = (.validRowsCount - .R) / transformed
                            If weight > 0 Then
                                invDfSum += 1 / transformed
                                logSum += transformed * Math.Log(Math.Abs(weight))
                            Else
                                flag = 1
                            End If
                        End If
                    Else
                        flag = 2
                    End If
                Else
                    flag = 3
                End If
            End With
        Next

        'F Test for equal mean directions
        If total >= numInTest + 1 And numInTest > 1 And kappa <> 0 Then
            ' F is the between-groups spread (ΣR - R)/(q - 1) over the within-groups spread (N -
            ' ΣR)/(N - q), for q groups and N pooled rows, then multiplied by 1 + 3/(8·kappa).
            ' Example: N = 20, q = 2, ΣR = 12 and R = 10 give 2 / (8/18) = 4.5 before the
            ' correction.
            fNum = (sumR - resultant) / (numInTest - 1)
            fDen = (total - sumR) / (total - numInTest)
            If fDen > 0 Then
                fNum /= fDen
                rose.FTest(pairIndex) = fNum * (1 + 0.375 / kappa)
                ' The probability uses MathHelper2.ProbF with q - 1 and N - q degrees of freedom.
                ' A nonpositive denominator leaves the markers.
                rose.FTestProb(pairIndex) = 1 - MathHelper2.ProbF(rose.FTest(pairIndex), numInTest - 1, total - numInTest)
            End If
        End If

        'Test for equal concentrations
        If flag = 0 Then
            ' The low and middle branches both score Σw·x² - (Σw·x)²/Σw, the weighted sum of
            ' squared deviations from the weighted mean. Weights 1 and 1 with values 0 and 2 give
            ' 4 - 4/2 = 2, compared against q - 1 degrees of freedom.
            If rbar < 0.45 Then
                If weightSum > 0 Then
                    rose.KappaTest(pairIndex) = weightedSq - weightedSum * weightedSum / weightSum
                    rose.KappaProb(pairIndex) = 1 - MathHelper2.Evaluate(rose.KappaTest(pairIndex), numInTest - 1)
                End If
            ElseIf rbar <= 0.7 Then
                If weightSum > 0 Then
                    rose.KappaTest(pairIndex) = weightedSq - weightedSum * weightedSum / weightSum
                    rose.KappaProb(pairIndex) = 1 - MathHelper2.Evaluate(rose.KappaTest(pairIndex), numInTest - 1)
                End If
            Else
                ' High branch: the pooled log variance ratio minus the per-group sum, divided by 1
                ' + (Σ1/(n_i - 1) - 1/(N - q)) / (3(q - 1)). A nonpositive pooled ratio leaves the
                ' markers.
                dfPooled = total - numInTest
                If dfPooled > 0 Then
                    ratio = (total - sumR) / dfPooled
                    If ratio > 0 Then
                        ratio = dfPooled * Math.Log(ratio) - logSum
                        corr = invDfSum - 1 / dfPooled
                        corr = corr / (numInTest - 1) / 3
                        rose.KappaTest(pairIndex) = ratio / (1 + corr)
                        rose.KappaProb(pairIndex) = 1 - MathHelper2.Evaluate(rose.KappaTest(pairIndex), numInTest - 1)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts a value in the unit chosen by unitType into degrees folded into 0 to 360. Unit 1 is
    ''' radians and unit 2 doubles the value. Units 4, 5 and 6 scale a 24-, 7- and 12-step cycle
    ''' onto the full circle. Unit 3 looks the compass text up, and any other code passes value
    ''' through unchanged.
    ''' </summary>
    Public Function ConvertCompassToDegrees(ByRef value As Double, ByRef compass As String, ByRef unitType As Integer) As Double

        Dim degrees As Double

        Select Case unitType
            Case 1
                degrees = value / 3.14159265358979 * 180
            Case 2
                degrees = value + value
            Case 3
                ' Each set of looked-up texts maps to one of sixteen multiples of 22.5 degrees,
                ' and value is ignored in this branch. The text must match exactly; unmatched text
                ' falls to Case Else and gives 0, the same result as the first case.
                Select Case compass
                    Case StringTable2.GetText(513502)
                        degrees = 0
                    Case StringTable2.GetText(1174090), StringTable2.GetText(536478), StringTable2.GetText(1174097)
                        degrees = 22.5
                    Case StringTable2.GetText(536473), StringTable2.GetText(1174104)
                        degrees = 45
                    Case StringTable2.GetText(536466), StringTable2.GetText(1174109), StringTable2.GetText(1174116)
                        degrees = 67.5
                    Case StringTable2.GetText(506202)
                        degrees = 90
                    Case StringTable2.GetText(1174123), StringTable2.GetText(536485), StringTable2.GetText(1174130)
                        degrees = 112.5
                    Case StringTable2.GetText(536492), StringTable2.GetText(1174137)
                        degrees = 135
                    Case StringTable2.GetText(536497), StringTable2.GetText(1174142), StringTable2.GetText(1174149)
                        degrees = 157.5
                    Case StringTable2.GetText(166492)
                        degrees = 180
                    Case StringTable2.GetText(536504), StringTable2.GetText(1174156), StringTable2.GetText(1174163)
                        degrees = 202.5
                    Case StringTable2.GetText(532155), StringTable2.GetText(1174170)
                        degrees = 225
                    Case StringTable2.GetText(1174175), StringTable2.GetText(536511), StringTable2.GetText(1174182)
                        degrees = 247.5
                    Case StringTable2.GetText(276859)
                        degrees = 270
                    Case StringTable2.GetText(1174189), StringTable2.GetText(536447), StringTable2.GetText(1174196)
                        degrees = 292.5
                    Case StringTable2.GetText(536454), StringTable2.GetText(1174203)
                        degrees = 315
                    Case StringTable2.GetText(536459), StringTable2.GetText(1174208), StringTable2.GetText(1174215)
                        degrees = 337.5
                    Case Else
                        degrees = 0
                End Select
            Case 4
                degrees = value * 15
            Case 5
                degrees = value / 7 * 360
            Case 6
                degrees = value * 30
            Case Else
                degrees = value
        End Select

        ' Folding subtracts or adds whole turns: 725 becomes 5 and -30 becomes 330. Exactly 360 is
        ' kept as 360 because the test is strictly greater, and very large magnitudes take many
        ' iterations.
        Do While degrees > 360
            degrees -= 360
        Loop
        Do While degrees < 0
            degrees += 360
        Loop

        Return degrees

    End Function

    ''' <summary>
    ''' Inverse of ConvertCompassToDegrees for the numeric units. The value is read as degrees, or
    ''' as radians when inRadians is nonzero, folded into 0 to 360, and then scaled into the unit
    ''' named by unitType. Unit 3 returns plain degrees rather than text.
    ''' </summary>
    Public Function ConvertDegreesToUnit(ByRef inRadians As Integer, ByRef value As Double, ByRef unitType As Integer) As Double

        Dim degrees As Double, result As Double

        ' The not-computed marker passes through unchanged, so missing statistics stay
        ' recognizable after conversion.
        If value = -1.7E+308 Then
            result = -1.7E+308
        Else
            If inRadians = 0 Then
                degrees = value
            Else
                degrees = value / 3.14159265358979 * 180
            End If

            Do While degrees > 360
                degrees -= 360
            Loop
            Do While degrees < 0
                degrees += 360
            Loop

            ' Example: 180 degrees becomes π for unit 1, 90 for unit 2, 12 for unit 4, 3.5 for
            ' unit 5 and 6 for unit 6.
            Select Case unitType
                Case 1
                    result = degrees / 180 * 3.14159265358979
                Case 2
                    result = degrees / 2
                Case 3
                    result = degrees
                Case 4
                    result = degrees / 15
                Case 5
                    result = degrees * 7 / 360
                Case 6
                    result = degrees / 30
                Case Else
                    result = degrees
            End Select
        End If

        Return result

    End Function

    ''' <summary>
    ''' Bins grouped angle observations into FreqLow equal sectors per group. RoseData row 1 holds
    ''' each bin's centre angle, radian, trig values and scaled Value; rows 2..NumGroups are clones
    ''' of it, and row 0 collects totals over groups. RoseMax returns the largest single group-bin
    ''' count and RoseCount the largest bin total, both rounded up to an axis scale when RoseRad is
    ''' 1.
    ''' </summary>
    Public Sub BuildRoseBins(ByRef N As Integer, ByRef NumGroups As Integer, ByRef FreqLow As Integer, ByRef RoseCount As Integer, ByRef RoseMax As Integer, ByRef RoseRad As Integer, ByRef Radmin As Double, ByRef Radmax As Double, ByRef Group() As StatisticalRecords.RoseDataType, ByRef RoseData(,) As StatisticalRecords.RoseDataType, ByRef RoseClockWise As Integer, ByRef RoseOffset As Double)

        ' ReDim discards any previous contents, so counts start at zero. Group(row).Group must lie
        ' in 1..NumGroups.
        ReDim RoseData(NumGroups, FreqLow)

        Dim GroupStart As Double, DegToRad As Double
        Dim j, k, RoseL, row As Integer
        Dim TempDeg As Double
        Dim TempValue As Double, X1 As Double, X2 As Double
        ' With FreqLow 8 the bins are 45 degrees wide and centred at 22.5, 67.5 and so on up to
        ' 337.5. TempDeg is the half-width that turns a centre into the bin's upper edge.
        Dim binWidth As Double = 360 / FreqLow

        TempDeg = binWidth / 2

        ' GroupStart maps 0..360 degrees linearly onto Radmin..Radmax for each bin's Value.
        GroupStart = (Radmax - Radmin) / 360
        DegToRad = 0.017453292519943278

        For j = 1 To NumGroups
            If j = 1 Then
                For k = 1 To FreqLow
                    With RoseData(j, k)
                        .Degree = binWidth / 2 + (k - 1) * binWidth
                        .Radian = .Degree * DegToRad
                        ' degree2theta receives the bin's radian, the clockwise flag and the
                        ' offset along with the bin's four trig fields. DrawRosePlot later reads
                        ' CosOff and SinOff from these records to place points.
                        degree2theta(.Radian, RoseClockWise, RoseOffset, .Sin, .Cos, .SinOff, .CosOff)
                        .Value = .Degree * GroupStart + Radmin
                    End With
                Next k
            Else
                ' Later groups share the same bin geometry, so they copy row 1 through Clone
                ' instead of recomputing it.
                For k = 1 To FreqLow
                    RoseData(j, k) = RoseData(1, k).Clone
                Next k
            End If
        Next j

        For row = 1 To N
            TempValue = Group(row).Degree
            j = Group(row).Group
            RoseL = FreqLow
            ' Each observation lands in the first bin whose upper edge is at or above its angle:
            ' with 45-degree bins, 45 goes to bin 1 and 45.1 to bin 2. A negative angle lands in
            ' bin 1, and one beyond the last edge stays in the default last bin.
            For k = 1 To FreqLow
                If TempValue <= RoseData(1, k).Degree + TempDeg Then
                    RoseL = k
                    Exit For
                End If
            Next k
            ' Each input row adds its Count, so one row can stand for several observations.
            RoseData(j, RoseL).Count += Group(row).Count
        Next row

        RoseCount = 0
        RoseMax = 0
        ' Row 0 receives the per-bin totals across groups.
        For k = 1 To FreqLow
            For j = 1 To NumGroups
                RoseData(0, k).Count += RoseData(j, k).Count
                If RoseData(j, k).Count > RoseMax Then RoseMax = RoseData(j, k).Count
            Next
            If RoseData(0, k).Count > RoseCount Then RoseCount = RoseData(0, k).Count
        Next

        ' ComputeAxisScale is given 0 and each maximum, and its X2 output, converted to an
        ' integer, replaces that maximum.
        If RoseRad = 1 Then
            TempValue = RoseMax
            PlotCalculations.ComputeAxisScale(0, TempValue, X1, X2, 0)
            RoseMax = CInt(X2)
            TempValue = RoseCount
            PlotCalculations.ComputeAxisScale(0, TempValue, X1, X2, 0)
            RoseCount = CInt(X2)
        End If

    End Sub

    ''' <summary>
    ''' Fills GroupStats with per-group descriptive statistics, intervals and single-sample tests,
    ''' and fills RoseInfo's slotted multi-sample results. When asked, it also fills USCorr with
    ''' circular correlations between the columns of Y. Each Data row carries a group number, a
    ''' radian angle and precomputed trig values; the group sums are built first and every later
    ''' step reads them. Results that cannot be formed keep -1.7E+308, or 9999 for skewness and
    ''' kurtosis.
    ''' </summary>
    Public Sub ComputeRoseStatistics(ByRef RoseInfo As StatisticalRecords.RoseType, ByRef Y(,) As Double, ByRef Data() As StatisticalRecords.RoseDataType, ByRef GroupStats() As StatisticalRecords.RoseGroup, ByRef USCorr(,) As StatisticalRecords.RoseCell)

        ' ReDim clears every group record, including slot 0, which collects the totals of all
        ' groups with data below.
        ReDim GroupStats(RoseInfo.NumGroups)

        Dim i, j, k, l As Integer
        Dim NR As Integer
        Dim maxSize As Integer = 0
        Dim numUsed As Integer
        Dim pairIndex, testIndex As Integer
        Dim sizes() As Integer
        Dim groupList() As Integer
        Dim usedList() As Integer
        Dim sorted(,) As Double
        Dim CD() As Double

        Dim tempSin, tempCos, tempSinOff, tempCosOff As Double
        Dim zValue, chiValue, tempSum, sigma, limit As Double
        Dim alpha, lowerChi, upperChi, ratio, scale As Double

        Dim groupSize, meanAngle, kappa, meanCD, maxDiff, minDiff, SumW, tempW, sumCdf, compare, cdfAlpha As Double
        Dim sumCos2, sumSin2, twoAngle, i0, a1, a2, a3, a4, covar, varCos, varCos2, varSin2, zCos, zSin As Double
        Dim rbarTemp As Double
        Dim R1, R2 As Double
        Dim UC, NU0 As Double

        'Gather sums for each group
        For j = 1 To RoseInfo.N
            ' validRowsCount adds each row's Count while the trig sums add each row's values once.
            ' maxSize tracks the largest validRowsCount and later sizes the sorted matrix.
            i = Data(j).Group
            With GroupStats(i)
                .SumCos += Data(j).Cos
                .SumSin += Data(j).Sin
                .Cos0 += Data(j).Cos0
                .Sin0 += Data(j).Sin0
                .validRowsCount += Data(j).Count

                If maxSize < .validRowsCount Then maxSize = CInt(.validRowsCount)

                'Calculate Circular Variance Data
                degree2theta(Data(j).Radian * 2, RoseInfo.ClockWise, RoseInfo.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                .Cos2 += tempCos
                .Sin2 += tempSin
            End With
        Next

        '------------------------------------------------
        'Calculate Stats for Each Group

        numUsed = 0

        ' Only groups with data are counted in numUsed and added into GroupStats(0).
        For i = 1 To RoseInfo.NumGroups

            With GroupStats(i)

                If .validRowsCount > 0 Then

                    numUsed += 1

                    ' R is the resultant length scaled by RoseInfo.Factor. With Factor 1, Rbar =
                    ' R/n lies in 0..1. Cos0 and Sin0 are divided by n here, so from this point on
                    ' they hold means instead of sums.
                    .R = Math.Sqrt(.SumCos * .SumCos + .SumSin * .SumSin) * RoseInfo.Factor
                    GroupStats(0).SumCos += .SumCos
                    GroupStats(0).SumSin += .SumSin
                    GroupStats(0).validRowsCount += .validRowsCount

                    .CosMean = .SumCos / .validRowsCount
                    .SinMean = .SumSin / .validRowsCount
                    .Cos0 = .Cos0 / .validRowsCount
                    .Sin0 = .Sin0 / .validRowsCount
                    .Rbar0 = Math.Sqrt(.Cos0 * .Cos0 + .Sin0 * .Sin0) * RoseInfo.Factor
                    .MeanAngle = CDbl(MathHelper.atan2(.SinMean, .CosMean))
                    .Rbar = .R / .validRowsCount
                    .MeanResultant = .Rbar
                    ' Circular variance is 1 - Rbar and the deviation is √(2·|ln Rbar|): Rbar 0.5
                    ' gives variance 0.5 and a deviation of about 1.177 radians. Rbar 0 gives
                    ' variance 1, and the deviation is then set to 0 rather than infinity.
                    .CircVariance = 1 - .Rbar

                    If .CircVariance < 1 Then
                        .CircStdDev = Math.Sqrt(Math.Abs(2 * Math.Log(1 - .CircVariance)))
                    Else
                        .CircStdDev = 0
                    End If

                    ' Cos2 and Sin2 become mean second moments, with Rbar2 as their length and
                    ' MeanAngle2 as their direction.
                    .Cos2 = .Cos2 / .validRowsCount
                    .Sin2 = .Sin2 / .validRowsCount
                    .Rbar2 = Math.Sqrt(.Cos2 * .Cos2 + .Sin2 * .Sin2) * RoseInfo.Factor
                    .MeanAngle2 = CDbl(MathHelper.atan2(.Sin2, .Cos2))

                    .InitialStep = (1 - .Rbar2) / (2 * .Rbar * .Rbar)
                    .MeanCI.SE = Math.Sqrt(Math.Abs(.InitialStep / .validRowsCount))

                    ' zValue is the absolute normal quantile at (1 - CAlpha)/2 and sets the width
                    ' of the mean-direction interval. chiValue squares the normal quantile at
                    ' CAlpha and is used by the second interval.
                    zValue = Math.Abs(MathHelper2.NormalQuantile((1 - RoseInfo.CAlpha) / 2))
                    chiValue = Math.Abs(MathHelper2.NormalQuantile(RoseInfo.CAlpha)) ^ 2

                    ' tempSum combines the doubled-angle moments with the sine and cosine of twice
                    ' the mean angle. sigma = n(1 - tempSum)/(4R²), and the standard error is
                    ' √(2·sigma).
                    degree2theta(.MeanAngle + .MeanAngle, RoseInfo.ClockWise, RoseInfo.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                    tempSum = tempCos * .Cos2 + tempSin * .Sin2

                    sigma = .validRowsCount * (1 - tempSum) / (4 * .R * .R)
                    .MeanCI.SE = Math.Sqrt(Math.Abs(sigma + sigma))

                    limit = .MeanCI.SE * zValue

                    ' The bounds are the mean ± arcsin(SE·z), converted by RadToDeg360. A
                    ' half-width above 1 has no arcsine, so both bounds get the marker.
                    .MeanCI.Value = MathHelper2.RadToDeg360(.MeanAngle)

                    If Math.Abs(limit) <= 1 Then
                        limit = MathHelper.ArcSin(limit)
                        .MeanCI.Lower = MathHelper2.RadToDeg360(.MeanAngle - limit)
                        .MeanCI.Upper = MathHelper2.RadToDeg360(.MeanAngle + limit)
                    Else
                        .MeanCI.Lower = -1.7E+308
                        .MeanCI.Upper = -1.7E+308
                    End If

                    ' Second interval: for Rbar up to 2/3 the half-width cosine is √(2n(2R² -
                    ' nχ)/(4n - χ))/R, and above that it is √(n² - (n² - R²)·e^(χ/n))/R, with χ
                    ' the chiValue. A negative first radicand makes Math.Sqrt return NaN, NaN
                    ' fails the ≤ 1 test below, and the bounds get the marker.
                    If .Rbar <= 0.666667 Then
                        limit = 2 * .R * .R - .validRowsCount * chiValue
                        limit = Math.Sqrt(2 * .validRowsCount * limit / (4 * .validRowsCount - chiValue)) / .R
                    Else
                        limit = .validRowsCount * .validRowsCount - (.validRowsCount * .validRowsCount - .R * .R) * Math.Exp(chiValue / .validRowsCount)
                        limit = Math.Sqrt(Math.Abs(limit)) / .R
                    End If

                    .MeanCI2.Value = .MeanCI.Value

                    If Math.Abs(limit) <= 1 Then
                        ' The bounds are the mean ± arccos(limit), so a limit of 1 gives a
                        ' zero-width interval.
                        .MeanCI2.Upper = MathHelper2.RadToDeg360(.MeanAngle + MathHelper.ArcCos(limit))
                        .MeanCI2.Lower = MathHelper2.RadToDeg360(.MeanAngle - MathHelper.ArcCos(limit))
                    Else
                        .MeanCI2.Upper = -1.7E+308
                        .MeanCI2.Lower = -1.7E+308
                    End If

                    'Concentration estimates
                    MathHelper2.EstimateVonMisesKappa(.validRowsCount, .Rbar, .Kappa, .KappaHat)
                    ' KappaHat serves both as the concentration estimate and as the interval's
                    ' centre.
                    .KappaCI.Value = .KappaHat

                    ' The interval is formed only when KappaHat exceeds 2. Each bound maps x = n(1
                    ' - Rbar)/quantile through (1 + √(1 + 3x))/(4x), using inverse chi-square
                    ' quantiles at alpha/2 and 1 - alpha/2 with n - 1 degrees of freedom.
                    If .KappaHat > 2 Then
                        alpha = 1 - RoseInfo.CAlpha
                        lowerChi = .validRowsCount * (1 - .Rbar) / MathHelper2.InverseChiSquare(alpha / 2, .validRowsCount - 1)
                        upperChi = .validRowsCount * (1 - .Rbar) / MathHelper2.InverseChiSquare(1 - alpha / 2, .validRowsCount - 1)
                        .KappaCI.Lower = (1 + Math.Sqrt(1 + 3 * lowerChi)) / (4 * lowerChi)
                        .KappaCI.Upper = (1 + Math.Sqrt(1 + 3 * upperChi)) / (4 * upperChi)
                    Else
                        .KappaCI.Lower = -1.7E+308
                        .KappaCI.Upper = -1.7E+308
                    End If

                    ' Skewness is Rbar2·sin(MeanAngle2 - 2·MeanAngle)/V^1.5 and kurtosis is
                    ' (Rbar2·cos(same) - Rbar⁴)/V², with V the circular variance. A V of 0 would
                    ' divide by zero and a V of 1 leaves no mean direction, so both cases give
                    ' 9999.
                    If .CircVariance < 1 Then
                        degree2theta(.MeanAngle2 - .MeanAngle - .MeanAngle, RoseInfo.ClockWise, RoseInfo.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                        .Skewness = .Rbar2 * tempSin
                        If .CircVariance > 0 Then
                            .Skewness = .Skewness / Math.Pow(Math.Abs(.CircVariance), 1.5)
                        Else
                            .Skewness = 9999
                        End If

                        .Kurtosis = .Rbar2 * tempCos - Math.Pow(.Rbar, 4)

                        If .CircVariance > 0 Then
                            .Kurtosis = .Kurtosis / (.CircVariance * .CircVariance)
                        Else
                            .Kurtosis = 9999
                        End If
                    Else
                        .Skewness = 9999
                        .Kurtosis = 9999
                    End If

                    .Conc.Value = -1.7E+308
                    .Conc.Prob = -1.7E+308

                    ' ratio becomes BesselI(1)/BesselI(0) at KappaHat. The statistic
                    ' n·KappaHat/ratio·Sin0² is scored on one degree of freedom, and a zero at
                    ' either division leaves the markers.
                    ratio = MathHelper2.BesselI(0, .KappaHat)

                    If ratio <> 0 Then
                        ratio = MathHelper2.BesselI(1, .KappaHat) / ratio
                        If ratio <> 0 Then
                            .Conc.Value = .validRowsCount * .KappaHat / ratio * .Sin0 * .Sin0
                            .Conc.Prob = 1 - MathHelper2.Evaluate(.Conc.Value, 1)
                        End If
                    End If

                    .CHT.Value = -1.7E+308
                    .CHT.Prob = -1.7E+308

                    ' Needs at least two rows. The statistic is (Rbar0 - Cos0) divided by (1 -
                    ' Rbar0)/(n - 1), scored by ProbF with 1 and n - 1 degrees of freedom and kept
                    ' only when positive. Example: n 11, Rbar0 0.8 and Cos0 0.7 give 0.1/0.02 = 5.
                    If .validRowsCount > 1 Then
                        ratio = (1 - .Rbar0) / (.validRowsCount - 1)
                        If ratio <> 0 Then
                            ratio = (.Rbar0 - .Cos0) / ratio
                            If ratio > 0 Then
                                .CHT.Value = ratio
                                .CHT.Prob = 1 - MathHelper2.ProbF(.CHT.Value, 1, .validRowsCount - 1)
                            End If
                        End If
                    End If

                    'Quadrapole Test
                    .QPT.Value = -1.7E+308
                    .QPT.Prob = -1.7E+308

                    ' The form depends on Cos0. Up to 2/3 the statistic is 4n(Rbar0² - Cos0²)/(2 -
                    ' Cos0²). Above it the statistic is scale·ln((1 - Cos0²)/(1 - Rbar0²)), with
                    ' scale = 2n³/(n² + 3n + n²·Cos0²). Both forms are scored on one degree of
                    ' freedom.
                    If .Cos0 <= 0.6666666666666666 Then
                        ratio = 2 - .Cos0 * .Cos0
                        If ratio <> 0 Then
                            .QPT.Value = 4 * .validRowsCount * (.Rbar0 * .Rbar0 - .Cos0 * .Cos0) / ratio
                            .QPT.Prob = 1 - MathHelper2.Evaluate(.QPT.Value, 1)
                        End If
                    Else
                        ratio = 1 - .Rbar0 * .Rbar0
                        If ratio <> 0 Then
                            ratio = (1 - .Cos0 * .Cos0) / ratio
                            If ratio > 0 Then
                                scale = .validRowsCount * .validRowsCount + 3 * .validRowsCount + .validRowsCount * .Cos0 * (.validRowsCount * .Cos0)
                                scale = 2 * .validRowsCount * .validRowsCount * .validRowsCount / scale
                                .QPT.Value = scale * Math.Log(ratio)
                                .QPT.Prob = 1 - MathHelper2.Evaluate(.QPT.Value, 1)
                            End If
                        End If
                    End If

                    .Raylt.Value = -1.7E+308
                    .Raylt.Prob = -1.7E+308

                    ' The statistic is the square of sin(MeanAngle - Theta0R)·√(n·KappaHat·Rbar0).
                    ' It is formed only when the product under the root is positive and the sine
                    ' is nonzero, so a mean exactly at Theta0R keeps the markers.
                    ratio = .validRowsCount * .KappaHat * .Rbar0

                    If ratio > 0 Then
                        ratio = Math.Sin(.MeanAngle - RoseInfo.Theta0R) * Math.Sqrt(ratio)
                        If ratio <> 0 Then
                            .Raylt.Value = ratio * ratio
                            .Raylt.Prob = 1 - MathHelper2.Evaluate(.Raylt.Value, 1)
                        End If
                    End If

                    'von Mises Test for Kappa = Kappa0
                    .KappaTest.Value = -1.7E+308
                    .KappaTest.Prob1 = -1.7E+308
                    .KappaTest.Prob2 = -1.7E+308

                    ' Skipped unless a positive Kappa0 is given. The statistic is 2n(1 -
                    ' Rbar)/(1/κ0 + 3/(8κ0²)); Prob1 is MathHelper2.Evaluate with n - 1 degrees of
                    ' freedom and Prob2 is its complement, giving both tails.
                    If RoseInfo.Kappa0 > 0 Then
                        ratio = 1 / RoseInfo.Kappa0 + 0.375 / RoseInfo.Kappa0 / RoseInfo.Kappa0
                        .KappaTest.Value = 2 * .validRowsCount * (1 - .Rbar) / ratio
                        .KappaTest.Prob1 = MathHelper2.Evaluate(.KappaTest.Value, .validRowsCount - 1)
                        .KappaTest.Prob2 = 1 - .KappaTest.Prob1
                    End If

                End If

            End With

        Next

        ' There is one slot per pair of groups with data, plus slot 0 for the test of all of them.
        ' Three used groups give NumPairs 3 and slots 0..3; zero or one used group gives NumPairs
        ' 0, leaving only slot 0.
        RoseInfo.NumPairs = CInt(numUsed * (numUsed - 1) / 2)
        ReDim RoseInfo.USProb(RoseInfo.NumPairs)
        ReDim RoseInfo.USValue(RoseInfo.NumPairs)
        ReDim RoseInfo.KappaTest(RoseInfo.NumPairs)
        ReDim RoseInfo.KappaProb(RoseInfo.NumPairs)
        ReDim RoseInfo.FTest(RoseInfo.NumPairs)
        ReDim RoseInfo.FTestProb(RoseInfo.NumPairs)

        ' sizes and sorted are sized by the group count and indexed by group number. groupList
        ' holds only the groups with data.
        ReDim sizes(RoseInfo.NumGroups)
        ReDim sorted(RoseInfo.NumGroups, maxSize)

        ' sizes counts rows rather than the Count-weighted validRowsCount, so the rank test sees
        ' each row once; sizes(0) is the row total. Each group's radians fill its row of sorted
        ' from column 1.
        For j = 1 To RoseInfo.N
            i = Data(j).Group
            sizes(i) += 1
            sizes(0) += 1
            sorted(i, sizes(i)) = Data(j).Radian
        Next

        MatrixPrinter.SortRowsAscending(RoseInfo.NumGroups, sizes, sorted)

        ' usedList keeps the full list of groups with data. groupList is the argument passed to
        ' each test and the pair loop overwrites its first two entries, so that loop reads group
        ' numbers from usedList.
        ReDim groupList(numUsed)
        ReDim usedList(numUsed)
        k = 0
        For i = 1 To RoseInfo.NumGroups
            If GroupStats(i).validRowsCount > 0 Then
                k += 1
                usedList(k) = i
                groupList(k) = i
            End If
        Next

        'Test of all the Groups
        ComputeCircularRankTest(numUsed, groupList, sizes, sorted, RoseInfo.USValue(0), RoseInfo.USProb(0))
        ' testIndex 0 routes the all-groups results into slot 0, matching the rank test's
        ' USValue(0) and USProb(0).
        testIndex = 0
        ComputeGroupTests(testIndex, numUsed, groupList, GroupStats, RoseInfo)

        'Two-Sample Tests
        pairIndex = 0
        ' Pairs run in the order (1,2), (1,3), ..., (2,3), ... and pairIndex counts from 1, so
        ' with three used groups the pairs fill slots 1, 2 and 3. Only groupList(1) and (2) are
        ' rewritten, and both tests receive 2 as their group count, so the later entries are
        ' ignored.
        For k = 1 To numUsed - 1
            For l = k + 1 To numUsed
                pairIndex += 1
                groupList(1) = usedList(k)
                groupList(2) = usedList(l)
                testIndex = 2
                ComputeCircularRankTest(testIndex, groupList, sizes, sorted, RoseInfo.USValue(pairIndex), RoseInfo.USProb(pairIndex))
                testIndex = 2
                ComputeGroupTests(pairIndex, testIndex, groupList, GroupStats, RoseInfo)
            Next
        Next

        '--------------------------
        'Hodges Test for Unimodality
        '--------------------------

        For i = 1 To RoseInfo.NumGroups

            ' For each group, angles are turned into fractions of a turn, sorted and compared with
            ' the uniform steps. HodgesValue is the spread of the deviations from i/n;
            ' HodgesModValue is a sum of squared centred deviations. Each is adjusted for n and
            ' passed to its probability routine.
            groupSize = GroupStats(i).validRowsCount

            GroupStats(i).HodgesValue = -1.7E+308
            GroupStats(i).HodgesProb = -1.7E+308
            GroupStats(i).HodgesModValue = -1.7E+308
            GroupStats(i).HodgesModProb = -1.7E+308

            If groupSize > 0 Then

                meanAngle = GroupStats(i).MeanAngle
                kappa = GroupStats(i).Kappa

                ReDim CD(CInt(groupSize))
                NR = 0
                meanCD = 0

                'Gather & Convert Group's Data
                For j = 1 To RoseInfo.N
                    If i = Data(j).Group Then
                        NR += 1
                        ' Dividing by 2π gives the fraction of a full turn, so angles in 0..2π
                        ' give fractions in 0..1. meanCD sums them here and is divided by n after
                        ' the sort, which leaves the sum unchanged.
                        CD(NR) = Data(j).Radian / 6.28318530717958
                        meanCD += CD(NR)
                    End If
                Next

                'Sort Values
                RankUtilities.SortValues2(CInt(groupSize), CD)

                meanCD /= groupSize

                maxDiff = -1.7E+308
                minDiff = 1.7E+308
                SumW = 0

                ' Example with one row at fraction 0.25: the deviation 0.25 - 1 = -0.75 is both
                ' the maximum and the minimum, so HodgesValue is (0 + 1)·(1 + 0.155 + 0.24) =
                ' 1.395.
                For NR = 1 To CInt(groupSize)
                    tempW = CD(NR) - NR / groupSize
                    If maxDiff < tempW Then maxDiff = tempW
                    If minDiff > tempW Then minDiff = tempW
                    ' The second deviation uses the midpoint (i - 0.5)/n and removes the mean's
                    ' offset from 0.5. A common shift of every fraction, as long as none wraps
                    ' past 1, therefore cancels out of SumW.
                    tempW = CD(NR) - (NR - 0.5) / groupSize - meanCD + 0.5
                    SumW += tempW * tempW
                Next

                GroupStats(i).HodgesValue = (maxDiff - minDiff + 1 / groupSize) * (Math.Sqrt(groupSize) + 0.155 + 0.24 / Math.Sqrt(groupSize))
                GroupStats(i).HodgesProb = MathHelper2.ProbHod(GroupStats(i).HodgesValue)

                ' Example: n 4 adds 1/48, then multiplies (SumW - 0.025 + 0.00625) by 1.2.
                SumW += 1 / (12 * groupSize)
                SumW = (SumW - 0.1 / groupSize + 0.1 / (groupSize * groupSize)) * (1 + 0.8 / groupSize)
                GroupStats(i).HodgesModValue = SumW
                GroupStats(i).HodgesModProb = MathHelper2.ProbW2(SumW)

            End If

        Next

        '------------------------------------------
        'Goodness of fit to the von Mises distribution
        '------------------------------------------

        For i = 1 To RoseInfo.NumGroups

            ' Fit to a von Mises shape: each angle is measured from the group's mean angle, sorted
            ' and passed through MathHelper2.CIRC_CDF with centre 0 and the group's Kappa (not
            ' KappaHat). The statistic compares those values with the midpoints (2i - 1)/(2n),
            ' removes n times the squared offset of their mean from 0.5 and adds 1/(12n).
            groupSize = GroupStats(i).validRowsCount

            GroupStats(i).KuiperValue = -1.7E+308
            GroupStats(i).KuiperProb = -1.7E+308

            If groupSize > 0 Then

                meanAngle = GroupStats(i).MeanAngle
                kappa = GroupStats(i).Kappa

                ReDim CD(CInt(groupSize))
                NR = 0

                'Gather & Convert this group's data
                For j = 1 To RoseInfo.N
                    If i = Data(j).Group Then
                        NR += 1
                        ' The differences are not folded into any range, so they are sorted by raw
                        ' difference.
                        CD(NR) = Data(j).Radian - meanAngle
                    End If
                Next

                'Sort Values
                RankUtilities.SortValues2(CInt(groupSize), CD)

                SumW = 0
                sumCdf = 0

                For NR = 1 To CInt(groupSize)
                    cdfAlpha = (2 * NR - 1) / (2 * groupSize)
                    compare = MathHelper2.CIRC_CDF(0, CD(NR), 0, kappa)
                    sumCdf += compare
                    SumW += (compare - cdfAlpha) * (compare - cdfAlpha)
                Next

                sumCdf /= groupSize
                GroupStats(i).KuiperValue = SumW - groupSize * (sumCdf - 0.5) * (sumCdf - 0.5) + 1 / (12 * groupSize)
                ' ProbK also receives kappa, so the probability depends on the fitted
                ' concentration as well as on the statistic.
                GroupStats(i).KuiperProb = MathHelper2.ProbK(GroupStats(i).KuiperValue, kappa)

            End If

        Next

        '----------------------------------------------
        'Test using the second trigonometric moments
        '----------------------------------------------

        For i = 1 To RoseInfo.NumGroups

            ' Compares the second moments about the mean direction with their von Mises
            ' expectations. The ratios a_p set the expected value and variances, the cosine and
            ' sine sums become z-scores, and their squared sum is scored on two degrees of
            ' freedom.
            groupSize = GroupStats(i).validRowsCount

            GroupStats(i).VMSTValue = -1.7E+308
            GroupStats(i).VMSTProb = -1.7E+308

            If groupSize > 0 Then

                meanAngle = GroupStats(i).MeanAngle
                kappa = GroupStats(i).Kappa

                sumCos2 = 0
                sumSin2 = 0

                For j = 1 To RoseInfo.N
                    If i = Data(j).Group Then
                        ' twoAngle doubles the deviation from the mean, so sumCos2 and sumSin2 are
                        ' n times the mean cosine and sine of 2(θ - mean).
                        twoAngle = (Data(j).Radian - meanAngle) * 2
                        sumCos2 += Math.Cos(twoAngle)
                        sumSin2 += Math.Sin(twoAngle)
                    End If
                Next

                i0 = MathHelper2.BesselI(0, kappa)

                If i0 <> 0 Then
                    ' a_p is BesselI(p, kappa) / BesselI(0, kappa) for p = 1..4. Each divisor is
                    ' checked for zero before use.
                    a1 = MathHelper2.BesselI(1, kappa) / i0
                    a2 = MathHelper2.BesselI(2, kappa) / i0
                    a3 = MathHelper2.BesselI(3, kappa) / i0
                    a4 = MathHelper2.BesselI(4, kappa) / i0

                    ' covar and varCos describe cos(θ - mean) and cos 2(θ - mean) jointly; varCos2
                    ' removes the part of the second-cosine variance explained by the first. The
                    ' guards keep varCos and 1 - a2 from being used as zero divisors.
                    covar = (a3 + a1) / 2 - a1 * a2
                    varCos = (a2 + 1) / 2 - a1 * a1

                    If varCos <> 0 And a2 <> 1 Then
                        varCos2 = (1 + a4) / 2 - a2 * a2 - covar / varCos * covar
                        varSin2 = (a1 - a4) / 2 - (a1 - a3) * (a1 - a3) / (1 - a2)

                        If varSin2 <> 0 And varCos2 <> 0 Then
                            ' zCos centres the cosine sum at its expected value n·a2, while zSin
                            ' is not centred. Math.Abs takes the root of each variance's
                            ' magnitude, so a negative value does not yield NaN.
                            zCos = (sumCos2 - groupSize * a2) / Math.Sqrt(Math.Abs(varCos2 * groupSize))
                            zSin = sumSin2 / Math.Sqrt(Math.Abs(varSin2 * groupSize))
                            GroupStats(i).VMSTValue = zCos * zCos + zSin * zSin
                            GroupStats(i).VMSTProb = 1 - MathHelper2.Evaluate(GroupStats(i).VMSTValue, 2)
                        End If
                    End If
                End If

            End If

        Next

        '------------------------------------------------------
        'Uniformity Tests
        '------------------------------------------------------

        For i = 1 To RoseInfo.NumGroups

            ' Both uniformity statistics use the group's Rbar and are scored on two degrees of
            ' freedom: WAG is 2n·Rbar², and NHST is WAG·(1 - 1/(2n)) + n·Rbar⁴/2. Example: n 10
            ' and Rbar 0.5 give WAG 5 and NHST 4.75 + 0.3125 = 5.0625.
            groupSize = GroupStats(i).validRowsCount

            GroupStats(i).WAGValue = -1.7E+308
            GroupStats(i).WAGProb = -1.7E+308
            GroupStats(i).NHSTValue = -1.7E+308
            GroupStats(i).NHSTProb = -1.7E+308

            If groupSize > 0 Then

                rbarTemp = GroupStats(i).Rbar

                GroupStats(i).WAGValue = 2 * groupSize * rbarTemp * rbarTemp
                GroupStats(i).WAGProb = 1 - MathHelper2.Evaluate(GroupStats(i).WAGValue, 2)

                GroupStats(i).NHSTValue = GroupStats(i).WAGValue * (1 - 1 / (groupSize + groupSize)) + rbarTemp * rbarTemp * rbarTemp * rbarTemp * groupSize / 2
                GroupStats(i).NHSTProb = 1 - MathHelper2.Evaluate(GroupStats(i).NHSTValue, 2)

            End If

        Next

        'Circular Correlations

        If RoseInfo.NRowsAll > 0 And RoseInfo.ShowCorr Then

            ' USCorr is filled for every (j, l) with j in 1..NumYs - 1 and l in 2..NumYs. There
            ' are four passes: count rows and sum sines and cosines, turn the sums into mean
            ' directions, sum products of sine deviations from those means, then form the
            ' correlation and its test. Y(j, k) is variable j's angle in radians for row k, and
            ' -1.7E+308 marks a missing value.
            ReDim USCorr(RoseInfo.NumYs, RoseInfo.NumYs)

            For k = 1 To RoseInfo.NRowsAll

                For j = 1 To RoseInfo.NumYs - 1

                    ' A row counts for a pair only when both of its values are present, so each
                    ' pair has its own count and means.
                    If Y(j, k) <> -1.7E+308 Then

                        tempSin = Math.Sin(Y(j, k))
                        tempCos = Math.Cos(Y(j, k))

                        For l = 2 To RoseInfo.NumYs

                            If Y(l, k) <> -1.7E+308 Then
                                UC = Math.Sin(Y(l, k))
                                NU0 = Math.Cos(Y(l, k))

                                With USCorr(j, l)
                                    .validRowsCount += 1
                                    .SinMean1 += tempSin
                                    .SinMean2 += UC
                                    .CosMean1 += tempCos
                                    .CosMean2 += NU0
                                End With

                            End If
                        Next
                    End If
                Next
            Next

            For j = 1 To RoseInfo.NumYs - 1
                For l = 2 To RoseInfo.NumYs
                    'Find Means
                    With USCorr(j, l)
                        ' A pair with fewer than two shared rows gets no means and is skipped in
                        ' the later passes.
                        If .validRowsCount >= 2 Then
                            .CosMean1 /= .validRowsCount
                            .CosMean2 /= .validRowsCount
                            .SinMean1 /= .validRowsCount
                            .SinMean2 /= .validRowsCount

                            .rad1 = CDbl(MathHelper.atan2(.SinMean1, .CosMean1))
                            .rad2 = CDbl(MathHelper.atan2(.SinMean2, .CosMean2))
                        End If
                    End With
                Next
            Next

            For k = 1 To RoseInfo.NRowsAll

                For j = 1 To RoseInfo.NumYs - 1

                    If Y(j, k) <> -1.7E+308 Then

                        For l = 2 To RoseInfo.NumYs

                            With USCorr(j, l)
                                If Y(l, k) <> -1.7E+308 And .validRowsCount >= 2 Then

                                    ' R1 and R2 are the sines of each angle's deviation from that
                                    ' variable's mean direction for this pair.
                                    R1 = Math.Sin(Y(j, k) - .rad1)
                                    R2 = Math.Sin(Y(l, k) - .rad2)

                                    .SinJSinK += R1 * R2
                                    .SinJSinJ += R1 * R1
                                    .SinKSinK += R2 * R2
                                    .SinJSinJK2 += R1 * R1 * R2 * R2
                                End If
                            End With
                        Next
                    End If
                Next
            Next

            For j = 1 To RoseInfo.NumYs - 1
                For l = 2 To RoseInfo.NumYs
                    With USCorr(j, l)
                        ' The correlation is Σ R1·R2 / √(Σ R1² · Σ R2²), taken after the sums
                        ' become means. TScore multiplies it by √(n · mean R1² · mean R2² / mean
                        ' R1²R2²), and PValue is the two-sided value 2(1 - ProbZ(|TScore|)).
                        If .validRowsCount >= 2 And .SinJSinJK2 > 0 Then

                            .CorVal = .SinJSinK / Math.Sqrt(.SinJSinJK2)
                            .SinKSinK /= .validRowsCount
                            .SinJSinJ /= .validRowsCount
                            .SinJSinJK2 /= .validRowsCount
                            .SinJSinK /= .validRowsCount
                            .CorVal = .SinJSinK / Math.Sqrt(.SinKSinK * .SinJSinJ)
                            R1 = .SinKSinK * .SinJSinJ / .SinJSinJK2 * .validRowsCount
                            R1 = Math.Sqrt(Math.Abs(R1))
                            .TScore = R1 * .CorVal

                            .PValue = 2 * (1 - MathHelper2.ProbZ(Math.Abs(.TScore)))

                        Else

                            ' Pairs with too few rows or a zero fourth-moment sum get the marker
                            ' in all three results.
                            .CorVal = -1.7E+308
                            .TScore = -1.7E+308
                            .PValue = -1.7E+308

                        End If
                    End With
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies axis settings from cAxis into AxisParms. Each index argument picks a cAxis entry, and
    ''' an index of 0 or below leaves that setting unchanged. For the width and grid-color entries,
    ''' Value(1) supplies the width and Value(0) the color.
    ''' </summary>
    Public Sub LoadAxisParms(ByRef AxisParms As ChartStructures.AxisParmsType, ByRef cAxis() As PlotData.VariableInfo, _
    ByRef IWidth As Integer, ByRef IAxisColor As Integer, _
    ByRef IMajorColor As Integer, ByRef IMajor As Integer, _
    ByRef IMinor As Integer, ByRef IMinorColor As Integer)

        If IWidth > 0 Then
            AxisParms.Width = cAxis(IWidth).Value(1)
            AxisParms.Color = cAxis(IWidth).Value(0)
        End If

        If IAxisColor > 0 Then
            AxisParms.Active = cAxis(IAxisColor).Value(0)
            AxisParms.Line.Active = cAxis(IAxisColor).Value(0)
        End If

        ' Any nonzero Active is normalized to 1.
        If AxisParms.Active Then
            AxisParms.Active = 1
        End If

        If IMajorColor > 0 Then
            AxisParms.GridMajor.Color = cAxis(IMajorColor).Value(0)
            AxisParms.GridMajor.Width = cAxis(IMajorColor).Value(1)
        End If

        If IMajor > 0 Then
            AxisParms.GridMajor.Active = cAxis(IMajor).Value(0)
        End If

        If IMinor > 0 Then
        End If

        If IMinorColor > 0 Then
            AxisParms.GridMinor.Color = cAxis(IMinorColor).Value(0)
            AxisParms.GridMinor.Width = cAxis(IMinorColor).Value(1)
        End If

    End Sub

    Public Sub ApplyScatterPlotSetting(ByRef I As Integer, ByRef Legend As ChartStructures.ScatterPlotType, ByRef IFontLeg As Integer, ByRef Symbols() As ChartStructures.SymType, ByRef FontLeg As ChartStructures.FontType, ByRef FontNum As Integer, ByRef FontName As String, ByRef FPanel As ChartStructures.SPSubsType)

        Dim k As Integer
        Dim legendStyle As Integer

        Select Case I
            Case 1
                With Legend
                    'Update Meta Data
                    .Legend.NumGroups = .PlotData.NumGroups

                    ' Title1(2) is styled first and then copied into the other three title slots,
                    ' so it must be set before the copies.
                    .Labs.Title1(2).Color = ColorTranslator.ToOle(ReportSettings.clrBlack(0))
                    .Labs.Title1(2).Font = ReportSettings.PlotFontDefaults
                    .Labs.Title2(2) = .Labs.Title1(2)
                    .Labs.Title2(3) = .Labs.Title1(2)
                    .Labs.Title1(3) = .Labs.Title1(2)
                    .Legend.Label.Font.FontName = ReportSettings.PlotFontDefaults.FontName
                End With
            Case 2
                With Legend
                    ' Axis 3 is paired with axis 2, and axis 0 with axis 1, for both the label fix
                    ' and the double-line adjustment.
                    ChartAxisHelpers.FixAxis(.Axis(3).PositionLabel, .Axis(2).Label.Text, .Axis(3).Label.Text)
                    ChartAxisHelpers.FixAxis(.Axis(0).PositionLabel, .Axis(1).Label.Text, .Axis(0).Label.Text)
                    ChartAxisHelpers.DoubleLineAxisAdj(.Axis(3).Line.Active, .Axis(3).Ref.Active, .Meta.ShowAxis(3), .Meta.ShowAxis(2))
                    ChartAxisHelpers.DoubleLineAxisAdj(.Axis(0).Line.Active, .Axis(0).Ref.Active, .Meta.ShowAxis(0), .Meta.ShowAxis(1))
                End With
            Case 3
                With Legend
                    ' The legend width is computed only when DPass is 0 and groups exist. It takes
                    ' the longest of the legend label and group symbol texts, caps it at 6
                    ' characters, adds 2, and multiplies by the font size and 39. Example: a
                    ' longest text of 9 characters at font size 10 gives (6 + 2)·10·39 = 3120.
                    If ReportSettings.DPass = 0 Then
                        If .Legend.NumGroups > 0 Then
                            .Meta.LegendLength = Len(.Legend.Label.Text)
                            For k = 1 To .Legend.NumGroups
                                If .Meta.LegendLength < Len(Symbols(k).Text) Then .Meta.LegendLength = Len(Symbols(k).Text)
                            Next
                            If .Meta.LegendLength > 6 Then .Meta.LegendLength = 6
                            .Meta.LegendLength = (.Meta.LegendLength + 2) * .Legend.Label.Font.Size * 39
                        End If
                    End If

                End With
            Case 4
                With Legend
                    Call ChartAxisHelpers.PrintLegendText(0, IFontLeg, legendStyle, .Meta.RightEdge, .Meta.Bottom, FontName)
                    Call AxisGeometry.SetLegendFont(IFontLeg, Legend)

                    FontLeg.FontName = ReportSettings.PlotFontDefaults.FontName
                    ' The legend font size follows the first symbol's radius: a radius of 84 gives
                    ' 84/42·3 = 6.
                    FontLeg.Size = CInt(Symbols(1).Radius / 42 * 3)
                    Call ChartAxisHelpers.GetFontColor(FontLeg, FontNum)

                    ' The three shared text settings are cleared after the legend is set up.
                    ReportSettings.TitleL = ""
                    ReportSettings.TextX = ""
                    ReportSettings.TextY = ""
                End With
            Case 5

                ' Each group's symbol gets the font number and has its pen and brush passed to the
                ' font helpers.
                For k = 1 To Legend.PlotData.NumGroups
                    With Symbols(k)

                        .Fontnum = FontNum
                        Call ChartAxisHelpers.cmdSymSlashFont(.PN)

                        Call AxisGeometry.GenFillSymFont(.Brsh)

                    End With
                Next k

            Case 6

            Case 7
                Call ChartAxisHelpers.ApplyLegendFont(IFontLeg, Legend)
        End Select
    End Sub

    ''' <summary>
    ''' Draws a rose diagram in the chart frame: an optional outer circle and spokes with angle
    ''' labels, then dots, petals or outer bars as chosen by Rose.PlotObjects, then optional
    ''' mean-direction lines and the frame. Each point takes an angle through degree2theta, scales
    ''' CosOff and SinOff by a radius in data units, and maps the result to pixels with Xfactor,
    ''' Yfactor and the axis locations.
    ''' </summary>
    Public Sub DrawRosePlot(ByRef N As Integer, ByRef RoseData(,) As StatisticalRecords.RoseDataType, ByRef RoseCount(,) As StatisticalRecords.RoseDataType, ByRef Rose As StatisticalRecords.RoseType, ByRef Legend As ChartStructures.ScatterPlotType, ByRef SPSym() As ChartStructures.SymType, ByRef SPPanel As BRAVATRO.PanelFrm)

        'Set Scales for X and Y

        Legend.PlotData.XMin = Legend.Axis(3).Ref.Minimum
        Legend.PlotData.XMax = Legend.Axis(3).Ref.Maximum
        Legend.PlotData.YMin = Legend.Axis(0).Ref.Minimum
        Legend.PlotData.YMax = Legend.Axis(0).Ref.Maximum

        Dim i, j, k, m As Integer
        Dim stackCount As Integer
        Dim pen As Integer
        Dim x0, y0, x1, y1, x2, y2 As Integer
        Dim dx1, dx2, dy1, dy2 As Integer
        Dim fontY, fontX As Integer
        Dim alignH, alignV As Integer
        Dim textAngle As Integer
        Dim formatY, formatX, labelText As String
        Dim tempX As Double, tempY As Double, tempV1 As Double, tempAngle As Double
        Dim tempSin, tempCos, tempSinOff, tempCosOff As Double
        Dim tempRadius, tempSpace, tempLoc, radiusStep As Double
        Dim halfWidth, petalWidth, startAngle, endAngle As Double
        Dim CirPoints() As ChartStructures.PointApiType

        With Legend

            ' Xfactor and Yfactor are pixels per data unit. A span below ReportSettings.Tolerance
            ' is treated as 1 to avoid dividing by zero; X pixels start at AxisLoc(0) and Y pixels
            ' at AxisLoc(3).
            tempX = .PlotData.XMax - .PlotData.XMin
            If Math.Abs(tempX) < ReportSettings.Tolerance Then tempX = 1
            tempY = .PlotData.YMax - .PlotData.YMin
            If Math.Abs(tempY) < ReportSettings.Tolerance Then tempY = 1

            .Xfactor = 1 / tempX * (.Meta.AxisLoc(1) - .Meta.AxisLoc(0))
            .Yfactor = 1 / tempY * (.Meta.AxisLoc(2) - .Meta.AxisLoc(3))

        End With

        ReportSettings.GridPass = 0

        AppHelpers.Tick()

        ' The major grid is a 600-sided polygon at RoseRadius. Point i is at angle 2πi/600, so the
        ' last point closes the circle at a full turn.
        If Legend.Axis(0).GridMajor.Active Then

            j = 600

            ReDim CirPoints(j)
            tempV1 = 1 / j * 2 * 3.14159265358979
            For i = 1 To j
                tempAngle = i * tempV1
                degree2theta(tempAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                CirPoints(i).X = CInt((tempCosOff * Rose.RoseRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                CirPoints(i).Y = CInt((tempSinOff * Rose.RoseRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
            Next

            'Draw Circle
            pen = ChartAxisHelpers.GetPen(Legend.Axis(0).GridMajor.Color, 0, Legend.Axis(0).GridMajor.Width)

            ChartAxisHelpers.d_APIPolygon(N, CirPoints, j, 0, pen, 0)

        End If

        If Legend.Axis(0).GridMinor.Active Then

            j = 600
            ReDim CirPoints(j)

            Select Case Rose.PlotObjects
                Case 2, 4
                    tempRadius = Rose.RoseRadius - Rose.HistoRadius
                    tempSpace = Rose.HistoRadius
                Case Else
                    tempRadius = Rose.RoseRadius
                    tempSpace = 0
            End Select

            tempV1 = 1 / j * 2 * 3.14159265358979
            pen = ChartAxisHelpers.GetPen(Legend.Axis(0).GridMinor.Color, 0, Legend.Axis(0).GridMinor.Width)

        End If

        ' Line.Active also serves as the spoke count: 4 draws a spoke every quarter turn. Spokes
        ' start at i·2π/j, so the spoke at angle 0 is drawn last.
        If Legend.Axis(0).Line.Active > 0 Then

            j = Legend.Axis(0).Line.Active
            ReDim CirPoints(j)

            tempV1 = 1 / j * 2 * 3.14159265358979

            pen = ChartAxisHelpers.GetPen(Legend.Axis(0).Color, 0, Legend.Axis(0).Width)

            Call ChartAxisHelpers.GetFontColor(Legend.Axis(0).Ref.Label.Font, fontY)
            Call ChartAxisHelpers.GetFontColor(Legend.Axis(1).Ref.Label.Font, fontX)

            formatY = PlotCalculations.BuildNumberFormatFromDigits(Legend.Axis(0).Ref.DecimalsIn, Legend.Axis(0).Ref.Characters, True)
            formatX = PlotCalculations.BuildNumberFormatFromDigits(Legend.Axis(1).Ref.DecimalsIn, Legend.Axis(1).Ref.Characters, True)

            ' When bars stand outside an inner ring (PlotObjects 2 or 4), spokes start at
            ' HistoRadius; otherwise they start at the centre.
            Select Case Rose.PlotObjects
                Case 2, 4
                    tempRadius = Rose.RoseRadius - Rose.HistoRadius
                    tempSpace = Rose.HistoRadius
                Case Else
                    tempRadius = Rose.RoseRadius
                    tempSpace = 0
            End Select

            For i = 1 To j
                tempAngle = i * tempV1
                degree2theta(tempAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                Select Case Rose.PlotObjects
                    Case 2, 4
                        x0 = CInt((tempCosOff * Rose.HistoRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        y0 = CInt((tempSinOff * Rose.HistoRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                    Case Else
                        x0 = CInt(-Legend.PlotData.XMin * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        y0 = CInt(-Legend.PlotData.YMin * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                End Select
                x1 = CInt((tempCosOff * Rose.RoseRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                y1 = CInt((tempSinOff * Rose.RoseRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                Call ChartAxisHelpers.d_APIlgline(N, x0, y0, x1, y1, pen, Legend.Axis(0).Color)

                'Draw Labels Around Circle
                tempAngle = i * tempV1
                degree2theta(tempAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                ' Labels sit at RoseRadius·CircleRefPosition and step from Deg0 to Deg360 by i/j.
                ' The last spoke lies at the starting angle and is labeled Deg0, so four spokes
                ' from 0 to 360 read 90, 180, 270 and 0.
                x1 = CInt((tempCosOff * Rose.RoseRadius * Rose.CircleRefPosition - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                y1 = CInt((tempSinOff * Rose.RoseRadius * Rose.CircleRefPosition - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                If i < j Then
                    labelText = FormatHelpers.FormatNumber(Rose.Deg0 + (Rose.Deg360 - Rose.Deg0) * i / j, formatY)
                Else
                    labelText = FormatHelpers.FormatNumber(Rose.Deg0, formatY)
                End If

                ' alignH is 0 for raw spoke angles between about 181.8 and 356.4 degrees and 2
                ' otherwise. alignV is 1 from about 85.7 up to 270 degrees and 0 otherwise. The
                ' angle tested is the raw spoke angle, before degree2theta.
                If tempAngle > 3.1730085801256878 And tempAngle < 6.2203534541077845 Then alignH = 0 Else alignH = 2
                If tempAngle > 1.4959965017094237 And tempAngle <= 4.712388980384685 Then alignV = 1 Else alignV = 0
                Call ChartAxisHelpers.d_APIlgtext(N, labelText, x1, y1, Legend.Axis(0).Ref.Label.Color, textAngle, fontY, alignV, alignH)

            Next i
        End If

        ' Dot plot: each observation is one symbol, stacked outward from RoseRadius along its
        ' bin's angle, with groups following one another in the same stack. Example: RoseRadius
        ' 0.6 and MaxCount 20 give steps of 0.02, so the fifth symbol in a bin sits at 0.7.
        If Rose.PlotObjects = 0 Or Rose.PlotObjects = 3 Or Rose.PlotObjects = 4 Then

            radiusStep = (1 - Rose.RoseRadius) / Rose.MaxCount

            For i = 1 To Rose.NumPositions
                stackCount = 0
                For k = 1 To Rose.NumGroups
                    For m = 1 To RoseData(k, i).Count
                        stackCount += 1
                        tempRadius = stackCount * radiusStep + Rose.RoseRadius
                        x0 = CInt((RoseData(k, i).CosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        y0 = CInt((RoseData(k, i).SinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                        'Draw Symbol on Rose Diagram
                        Call AxisGeometry.DrawSymbol(N, x0, y0, SPSym(k), 60)
                    Next m
                Next k
            Next i

        End If

        ' Petal plot. Each slice is a four-point polygon whose first and last points are the
        ' centre, or the previous group's outer edge when groups stack.
        If Rose.PlotObjects = 1 Or Rose.PlotObjects = 3 Then

            j = 4

            ReDim CirPoints(j)

            x0 = CInt(-Legend.PlotData.XMin * Legend.Xfactor + Legend.Meta.AxisLoc(0))
            y0 = CInt(-Legend.PlotData.YMin * Legend.Yfactor + Legend.Meta.AxisLoc(3))

            If Rose.GroupType = 1 Then

                ' With GroupType 1, each sector of 2π/NumPetals is split into NumGroups
                ' side-by-side slices of radius count·RoseRadius/MaxPGCount, so a count equal to
                ' MaxPGCount reaches RoseRadius. Example: 8 petals and 2 groups give a half-width
                ' of π/8 and two slices π/8 wide, covering the whole 45-degree sector.
                radiusStep = Rose.RoseRadius / Rose.MaxPGCount
                halfWidth = 3.14159265358979 / Rose.NumPetals
                petalWidth = halfWidth / Rose.NumGroups * 2
                For i = 1 To Rose.NumPetals

                    startAngle = RoseCount(1, i).Radian - halfWidth

                    For k = 1 To Rose.NumGroups
                        tempRadius = RoseCount(k, i).Count * radiusStep
                        endAngle = startAngle + petalWidth
                        CirPoints(1).X = x0
                        CirPoints(1).Y = y0
                        CirPoints(4).X = x0
                        CirPoints(4).Y = y0
                        degree2theta(startAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                        CirPoints(2).X = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        CirPoints(2).Y = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                        degree2theta(endAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                        CirPoints(3).X = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        CirPoints(3).Y = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                        startAngle = endAngle
                        ChartAxisHelpers.d_APIPolygon(N, CirPoints, j, 1, SPSym(k).PN.Pen, SPSym(k).Brsh.Brush)
                    Next k
                Next i
            Else
                ' Otherwise the groups stack outward in one petal whose width is scaled by
                ' PetalSpace. Stacking uses cumulative counts, so group k's band runs from the
                ' previous group's outer edge out to the total through k.
                radiusStep = Rose.RoseRadius / Rose.MaxPCount
                halfWidth = 3.14159265358979 / Rose.NumPetals * Rose.PetalSpace

                For i = 1 To Rose.NumPetals
                    stackCount = 0
                    For k = 1 To Rose.NumGroups
                        stackCount += RoseCount(k, i).Count
                        tempRadius = stackCount * radiusStep
                        startAngle = RoseCount(k, i).Radian + halfWidth
                        endAngle = RoseCount(k, i).Radian - halfWidth
                        ' For k > 1 the band's inner corners are the previous band's outer corners
                        ' (points 2 and 3), so the bands meet without gaps.
                        If k > 1 Then
                            CirPoints(1).X = CirPoints(2).X
                            CirPoints(1).Y = CirPoints(2).Y
                            CirPoints(4).X = CirPoints(3).X
                            CirPoints(4).Y = CirPoints(3).Y
                        Else
                            CirPoints(1).X = x0
                            CirPoints(1).Y = y0
                            CirPoints(4).X = x0
                            CirPoints(4).Y = y0

                        End If

                        degree2theta(startAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)

                        CirPoints(2).X = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        CirPoints(2).Y = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                        degree2theta(endAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)

                        CirPoints(3).X = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        CirPoints(3).Y = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                        ChartAxisHelpers.d_APIPolygon(N, CirPoints, j, 1, SPSym(k).PN.Pen, SPSym(k).Brsh.Brush)
                    Next k
                Next i
            End If
        End If

        ' Bar plot on an inner ring of radius HistoRadius. Each bar keeps a constant width equal
        ' to the chord its sector cuts on that ring, and groups stack outward.
        If Rose.PlotObjects = 2 Or Rose.PlotObjects = 4 Then

            j = 5

            ReDim CirPoints(j)

            x0 = CInt(-Legend.PlotData.XMin * Legend.Xfactor + Legend.Meta.AxisLoc(0))
            y0 = CInt(-Legend.PlotData.YMin * Legend.Yfactor + Legend.Meta.AxisLoc(3))
            ' radiusStep divides the band between HistoRadius and RoseRadius by MaxPCount, so a
            ' bin total equal to MaxPCount reaches RoseRadius.
            radiusStep = (Rose.RoseRadius - Rose.HistoRadius) / Rose.MaxPCount
            tempLoc = Rose.HistoRadius
            halfWidth = 3.14159265358979 / Rose.NumPetals

            For i = 1 To Rose.NumPetals
                stackCount = 0
                For k = 1 To Rose.NumGroups

                    'Count Number Within Each Petal
                    stackCount += RoseCount(k, i).Count

                    ' The ring corners and the ring's centre point are recomputed for every group,
                    ' so dx and dy always describe the ring chord even when a stacked band starts
                    ' from earlier outer corners.
                    tempRadius = tempLoc
                    startAngle = RoseCount(k, i).Radian + halfWidth
                    endAngle = RoseCount(k, i).Radian - halfWidth

                    degree2theta(startAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)

                    CirPoints(1).X = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                    CirPoints(1).Y = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                    degree2theta(endAngle, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)

                    CirPoints(2).X = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                    CirPoints(2).Y = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                    'Find Center Point on X and Y
                    degree2theta(RoseCount(k, i).Radian, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)

                    x2 = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                    y2 = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))

                    dx1 = CirPoints(1).X - x2
                    dx2 = CirPoints(2).X - x2
                    dy1 = CirPoints(1).Y - y2
                    dy2 = CirPoints(2).Y - y2

                    ' For k > 1 the band starts from the previous band's outer corners, points 4
                    ' and 3.
                    If k > 1 Then
                        CirPoints(1) = CirPoints(4)
                        CirPoints(2) = CirPoints(3)
                    End If

                    tempRadius = radiusStep * stackCount + tempLoc

                    degree2theta(RoseCount(k, i).Radian, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                    x2 = CInt((tempCosOff * tempRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                    y2 = CInt((tempSinOff * tempRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                    ' The inner corners lie on either side of the ring's centre point, so
                    ' subtracting an offset places each outer corner on the side of the opposite
                    ' inner corner. Point 3 lines up with point 2 and point 4 with point 1, so
                    ' points 1 to 4 go round the bar, and point 5 repeats point 1 to close it.
                    CirPoints(3).X = x2 - dx1
                    CirPoints(3).Y = y2 - dy1
                    CirPoints(4).X = x2 - dx2
                    CirPoints(4).Y = y2 - dy2
                    CirPoints(5).X = CirPoints(1).X
                    CirPoints(5).Y = CirPoints(1).Y
                    ChartAxisHelpers.d_APIPolygon(N, CirPoints, j, 1, SPSym(k).PN.Pen, SPSym(k).Brsh.Brush)
                Next k
            Next i
        End If

        'Draw Mean
        If Rose.ShowMeans > 0 Then
            ' Each group's mean line runs from the centre, or from the HistoRadius ring for bar
            ' plots, out to 95% of RoseRadius. Its angle comes from column 0 of that group's
            ' RoseData row, and the symbol at the outer end is sized by ShowMeans.
            x1 = 0
            y1 = 0
            For k = 1 To Rose.NumGroups
                degree2theta(RoseData(k, 0).Radian, Rose.ClockWise, Rose.Offset, tempSin, tempCos, tempSinOff, tempCosOff)
                Select Case Rose.PlotObjects
                    Case 2, 4
                        x0 = CInt((tempCosOff * Rose.HistoRadius - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        y0 = CInt((tempSinOff * Rose.HistoRadius - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                    Case Else
                        x0 = CInt(-Legend.PlotData.XMin * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                        y0 = CInt(-Legend.PlotData.YMin * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                End Select

                x1 = CInt((tempCosOff * Rose.RoseRadius * 0.95 - Legend.PlotData.XMin) * Legend.Xfactor + Legend.Meta.AxisLoc(0))
                y1 = CInt((tempSinOff * Rose.RoseRadius * 0.95 - Legend.PlotData.YMin) * Legend.Yfactor + Legend.Meta.AxisLoc(3))
                Call AxisGeometry.DrawSymbol(N, x1, y1, SPSym(k), Rose.ShowMeans)
                Call ChartAxisHelpers.d_APIlgline(N, x0, y0, x1, y1, SPSym(k).PN.Pen, Legend.Axis(0).Color)

            Next k
        End If

        ' The frame is drawn last, on top of everything else in the plot.
        Call ChartAxisHelpers.DrawFrame(N, Legend)

    End Sub

End Module
End Namespace
