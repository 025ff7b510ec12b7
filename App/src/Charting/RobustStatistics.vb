' Computes interval bounds for a spec record, resets a large results record, derives biweight
' location and scale bounds with optional bootstrap percentile bounds, and formats a stem-and-leaf
' display. ComputeIntervalBounds dispatches on IntervalType and, for the rank types 5, 8 and 9,
' calls FindRankBounds to search the probabilities returned by
' ProbabilityFunctions.BinomialProbability. ComputeBootstrapStatistics fills a BiweightState from
' the results record and calls ComputeBiweightEstimate once on the data and once per resample, and
' each of those calls uses MedianAbsoluteDeviation. Data arrays are read from position 1, with
' slot 0 unused. The value -1.7E+308 marks a result as not computed; InitializeResults writes it
' over inputs too, so it must run before callers fill those inputs.
Namespace Charting
Partial Module RobustStatistics
    ''' <summary>
    ''' Scans ranks for the last one whose BinomialProbability value, with n = validRowsCount and p
    ''' = Proportion, still reaches 1 - Alpha, storing it in RankIndex and that rank's probability
    ''' in AchievedConfidence. Types 5 and 8 scan upward and report rank - 1 at the first failure;
    ''' type 9 scans downward and reports the failing rank itself. If no rank fails, RankIndex keeps
    ''' the value the caller left in it; if the first rank fails, AchievedConfidence stays at the
    ''' sentinel.
    ''' </summary>
    Public Sub FindRankBounds(ByRef spec As NormalityTests.NormSpecType)
        Dim rank As Integer
        Dim target As Double
        Dim limit As Integer
        Dim probability As Double
        Dim successes As Double
        Dim lowerTail As Integer
        ' The sentinel survives only when the very first rank tested already falls below the
        ' target.
        spec.AchievedConfidence = -1.7E+308
        Select Case spec.IntervalType
            Case 5
                ' Two-sided type: rank r trims r values from each end, so the count passed is n -
                ' 2r and about n/2 + 1 ranks are tried. CInt rounds half to even, so n = 9 gives
                ' 5.5 → 6 and n = 11 gives 6.5 → 6.
                limit = CInt(spec.validRowsCount / 2.0# + 1.0#)
                target = 1.0# - spec.Alpha
                For rank = 1 To limit
                    ' Example n = 20: ranks 1, 2 and 3 pass counts 18, 16 and 14.
                    successes = spec.validRowsCount - rank - rank
                    lowerTail = 0
                    probability = ProbabilityFunctions.BinomialProbability(lowerTail, successes, spec.validRowsCount, spec.Proportion)
                    If probability < target Then
                        ' rank is the first failing rank, so rank - 1 is the last one that met the
                        ' target; it is 0 when rank 1 already fails.
                        spec.RankIndex = rank - 1
                        Exit For
                    End If
                    ' Updated only on passing ranks, so after Exit For it holds the probability
                    ' that belongs to RankIndex.
                    spec.AchievedConfidence = probability
                Next rank
            Case 8
                ' One-sided from the low end: rank r leaves n - r values, so n = 20 passes 19, 18,
                ' and so on for r = 1, 2, and so on.
                limit = CInt(spec.validRowsCount)
                target = 1.0# - spec.Alpha
                For rank = 1 To limit
                    successes = spec.validRowsCount - rank
                    lowerTail = 0
                    probability = ProbabilityFunctions.BinomialProbability(lowerTail, successes, spec.validRowsCount, spec.Proportion)
                    If probability < target Then
                        spec.RankIndex = rank - 1
                        Exit For
                    End If
                    spec.AchievedConfidence = probability
                Next rank
            Case 9
                limit = CInt(spec.validRowsCount)
                target = 1.0# - spec.Alpha
                ' Scans from the top rank down, passing rank - 1, so n = 20 passes 19, 18, and so
                ' on; this mirrors case 8 from the other end.
                For rank = limit To 1 Step -1
                    successes = rank - 1
                    lowerTail = 0
                    probability = ProbabilityFunctions.BinomialProbability(lowerTail, successes, spec.validRowsCount, spec.Proportion)
                    If probability < target Then
                        ' Unlike cases 5 and 8, the failing rank itself is stored here, not rank -
                        ' 1.
                        spec.RankIndex = rank
                        Exit For
                    End If
                    spec.AchievedConfidence = probability
                Next rank
        End Select
    End Sub
    ''' <summary>
    ''' Fills LowerLimit and UpperLimit, or LowerRank and UpperRank for the rank types, according to
    ''' IntervalType, then sets PercentileEstimate = Mean + z·StdDev, where z is the normal quantile
    ''' of Proportion. Types 1–3, 6 and 7 take InverseNoncentralT quantiles with df = n − 1 and
    ''' noncentrality z·√n, and divide them by √n to get a multiplier of StdDev. Type 4 uses a
    ''' closed-form factor built on a chi-square quantile. Any limit that a type does not set keeps
    ''' the sentinel assigned at the start.
    ''' </summary>
    Public Sub ComputeIntervalBounds(ByRef spec As NormalityTests.NormSpecType)
        Const missingValue As Double = -1.7E+308
        Dim chiValue As Double
        Dim factor As Double
        Dim lowerFactor As Double
        Dim upperFactor As Double
        Dim zScaled As Double
        Dim ratio As Double
        Dim degreesOfFreedom As Double
        Dim zValue As Double
        Dim rootN As Double
        Dim noncentrality As Double
        ' Both limits start at the sentinel, so one-sided and rank-based types leave the unused
        ' side marked as not computed.
        spec.LowerLimit = missingValue
        spec.UpperLimit = missingValue
        ' Rejects proportions outside the open interval (0, 1), fewer than two rows, and Alpha
        ' outside (0, 0.5); on this exit PercentileEstimate is left untouched.
        If spec.Proportion <= 0.0# Or _
           spec.Proportion >= 1.0# Or _
           spec.validRowsCount <= 1.0# Or _
           spec.Alpha <= 0.0# Or _
           spec.Alpha >= 0.5 Then
            Exit Sub
        End If
        If spec.StdDev < 0.0# Then Exit Sub
        ' Example: Proportion 0.9 gives z ≈ 1.2816; with n = 25, rootN = 5 and the noncentrality
        ' is about 6.41.
        zValue = MathHelper2.NormalQuantile(spec.Proportion)
        rootN = Math.Sqrt(spec.validRowsCount)
        noncentrality = zValue * rootN
        degreesOfFreedom = spec.validRowsCount - 1.0#
        Select Case spec.IntervalType
            ' Two-sided split at Alpha/2 on each side, of which case 1 keeps only the lower limit.
            Case 1
                lowerFactor = MathHelper2.InverseNoncentralT( _
                            spec.Alpha / 2.0#, _
                            degreesOfFreedom, noncentrality) / rootN
                spec.LowerLimit = spec.Mean + _
                        lowerFactor * spec.StdDev
            ' Upper side only, at probability 1 − Alpha/2.
            Case 2
                upperFactor = MathHelper2.InverseNoncentralT( _
                    1.0# - spec.Alpha / 2.0#, _
                    degreesOfFreedom, noncentrality) / rootN
                spec.UpperLimit = spec.Mean + _
                    upperFactor * spec.StdDev
            ' Both sides, at Alpha/2 and 1 − Alpha/2. Each factor is added to Mean, so the lower
            ' factor is the smaller multiplier and may be negative.
            Case 3
                lowerFactor = MathHelper2.InverseNoncentralT( _
                        spec.Alpha / 2.0#, _
                        degreesOfFreedom, noncentrality) / rootN
                spec.LowerLimit = spec.Mean + _
                    lowerFactor * spec.StdDev
                upperFactor = MathHelper2.InverseNoncentralT( _
                        1.0# - spec.Alpha / 2.0#, _
                        degreesOfFreedom, noncentrality) / rootN
                spec.UpperLimit = spec.Mean + _
                        upperFactor * spec.StdDev
            ' Symmetric limits Mean ± factor·StdDev, with factor =
            ' z((1+P)/2)·√(1+1/n)·√(df/χ²)·√(1 + (n−3−χ²)/(2(n+1)²)), where χ² is the chi-square
            ' quantile at Alpha with df = n − 1.
            Case 4
                If spec.validRowsCount > 1.0# Then
                    chiValue = MathHelper2.InverseChiSquare( _
                        spec.Alpha, degreesOfFreedom)
                    zScaled = Math.Abs(MathHelper2.NormalQuantile( _
                        (1.0# + spec.Proportion) / 2.0#)) * _
                        Math.Sqrt(1.0# + 1.0# / spec.validRowsCount)
                    ' A smaller chi-square quantile, from a small Alpha or a small n, makes this
                    ' ratio larger and the interval wider.
                    ratio = Math.Sqrt(degreesOfFreedom / chiValue)
                    factor = zScaled * ratio
                    factor = factor * Math.Sqrt(1.0# + (spec.validRowsCount - 3.0# - chiValue) _
                    / (2.0# * (spec.validRowsCount + 1.0#) _
                    * (spec.validRowsCount + 1.0#)))
                    spec.LowerLimit = _
                        spec.Mean - factor * spec.StdDev
                    spec.UpperLimit = _
                        spec.Mean + factor * spec.StdDev
                Else
                    spec.LowerLimit = missingValue
                    spec.UpperLimit = missingValue
                End If
            ' Rank types leave LowerLimit and UpperLimit at the sentinel and report ranks instead.
            Case 5
                FindRankBounds(spec)
                ' RankIndex 0 means even the most extreme rank failed; it is reported as rank 0.
                If spec.RankIndex = 0 Then
                    spec.LowerRank = 0.0#
                    spec.UpperRank = 0.0#
                Else
                    spec.LowerRank = spec.RankIndex
                    ' The ranks are symmetric: n = 20 and RankIndex 6 give ranks 6 and 15.
                    spec.UpperRank = spec.validRowsCount - _
                                spec.RankIndex + 1.0#
                End If
            ' One-sided lower bound: the factor is the 1 − Alpha quantile, and it is subtracted
            ' from Mean.
            Case 6
                upperFactor = MathHelper2.InverseNoncentralT( _
                        1.0# - spec.Alpha, degreesOfFreedom, noncentrality) / rootN
                spec.LowerLimit = spec.Mean - upperFactor * spec.StdDev
            ' One-sided upper bound that mirrors case 6, adding the same factor to Mean.
            Case 7
                upperFactor = MathHelper2.InverseNoncentralT( _
                        1.0# - spec.Alpha, degreesOfFreedom, noncentrality) / rootN
                spec.UpperLimit = spec.Mean + upperFactor * spec.StdDev
            ' One-sided rank type: only LowerRank is set, and UpperRank keeps its earlier value.
            Case 8
                FindRankBounds(spec)
                If spec.RankIndex = 0 Then
                    spec.LowerRank = 0.0#
                Else
                    spec.LowerRank = spec.RankIndex
                End If
            ' Only UpperRank is set, taken directly from the descending search.
            Case 9
                FindRankBounds(spec)
                If spec.RankIndex = 0 Then
                    spec.UpperRank = 0.0#
                Else
                    spec.UpperRank = spec.RankIndex
                End If
        End Select
        ' Computed for every type that passes the checks above, including IntervalType values that
        ' match no case.
        spec.PercentileEstimate = _
            spec.Mean + zValue * spec.StdDev
    End Sub
    ''' <summary>
    ''' Resets every statistic in the record to the sentinel and every count to zero, and recreates
    ''' Ranges with indices 0 to 6, discarding its earlier contents. Coverage, LowerProbability and
    ''' UpperProbability, which ComputeBootstrapStatistics reads as inputs, are reset too, so they
    ''' must be assigned after this call. Tuning inputs such as LocationTuning, MaxIterations and
    ''' TuningSpecified are not touched.
    ''' </summary>
    Public Sub InitializeResults(ByRef results As NormalityTests.NormBoundType)
        Const missingValue As Double = -1.7E+308
        Dim rangeIndex As Integer
        ' ReDim without Preserve gives seven fresh elements, so the loop below has to cover all of
        ' 0 to 6.
        ReDim results.Ranges(6)
        results.Minimum = missingValue
        results.Maximum = missingValue
        results.Range = missingValue
        results.Count = 0.0#
        results.Sum = missingValue
        results.SumOfSquares = missingValue
        results.Median = missingValue
        results.Mode = missingValue
        results.GeometricMean = missingValue
        results.HarmonicMean = missingValue
        results.TrimmedMean = missingValue
        results.Skewness = missingValue
        results.Kurtosis = missingValue
        results.CoefficientOfVariation = missingValue
        results.StandardError = missingValue
        results.InterquartileRange = missingValue
        results.LowerQuartile = missingValue
        results.UpperQuartile = missingValue
        results.MeanAbsoluteDeviation = missingValue
        results.MedianDeviation = missingValue
        results.Variance = missingValue
        results.SampleStdDev = missingValue
        results.MeanLower = missingValue
        results.MeanUpper = missingValue
        results.StdDevLower = missingValue
        results.StdDevUpper = missingValue
        results.MedianLower = missingValue
        results.MedianUpper = missingValue
        results.SkewnessTest = missingValue
        results.KurtosisTest = missingValue
        results.OmnibusTest = missingValue
        results.ShapiroWilk = missingValue
        results.AndersonDarling = missingValue
        results.StartLocation = missingValue
        results.KolmogorovSmirnov = missingValue
        results.Mean = missingValue
        results.SecondMoment = missingValue
        results.ThirdMoment = missingValue
        results.FourthMoment = missingValue
        results.MissingCount = 0.0#
        results.DistinctCount = 0
        results.SumOfWeights = 0.0#
        results.Percentile5 = missingValue
        results.Percentile10 = missingValue
        results.Percentile90 = missingValue
        results.Percentile95 = missingValue
        results.Percentile1 = missingValue
        results.Dispersion = missingValue
        results.Percentile99 = missingValue
        results.LowerFence = missingValue
        results.UpperFence = missingValue
        results.LowerOuterFence = missingValue
        results.UpperOuterFence = missingValue
        results.Midrange = missingValue
        results.Trimean = missingValue
        ' Each group gets the sentinel for its two statistics and a row count of zero.
        For rangeIndex = 0 To 6
            results.Ranges(rangeIndex).Mean = missingValue
            results.Ranges(rangeIndex).Dispersion = missingValue
            results.Ranges(rangeIndex).validRowsCount = 0.0#
        Next rangeIndex
        results.ToleranceLower = missingValue
        results.ToleranceUpper = missingValue
        results.PredictionLower = missingValue
        results.PredictionUpper = missingValue
        results.VarianceLower = missingValue
        results.VarianceUpper = missingValue
        results.MeanTestValue = missingValue
        results.MeanTestProbability = missingValue
        results.MedianTestValue = missingValue
        results.MedianTestProbability = missingValue
        results.VarianceTestValue = missingValue
        results.VarianceTestProbability = missingValue
        results.SignTestValue = missingValue
        results.SignTestProbability = missingValue
        results.RankTestValue = missingValue
        results.RankTestProbability = missingValue
        results.BiweightLocation = missingValue
        results.BiweightScale = missingValue
        results.BiweightLower = missingValue
        results.BootstrapLowerLow = missingValue
        results.BootstrapLowerHigh = missingValue
        results.BiweightUpper = missingValue
        results.BootstrapUpperLow = missingValue
        results.BootstrapUpperHigh = missingValue
        results.LowerProbability = missingValue
        results.UpperProbability = missingValue
        results.Coverage = missingValue
        results.Iterations = 0
        results.PercentChange = missingValue
    End Sub
    ''' <summary>
    ''' Reads values from positions 1 to validRowsCount. The start location is StartLocation or the
    ''' median, and the MAD about it, divided by MadDivisor, sets the scale unit. A first pass forms
    ''' biweight-type scale estimates with LocationTuning and ScaleTuning. The location is then
    ''' refined with iterated (1 − d²)² weights, and a final pass rescales around the refined
    ''' location. The two scales, combined in quadrature and multiplied by LowerMultiplier and
    ''' UpperMultiplier, give BiweightLower and BiweightUpper; Iterations and PercentChange report
    ''' the refinement loop.
    ''' </summary>
    Public Sub ComputeBiweightEstimate( _
        ByVal values() As Double, _
        ByRef state As NormalityTests.BiweightState _
        )
        Dim standardized As Double
        Dim oneMinus As Double
        Dim uSquared As Double
        Dim locationDenominator As Double
        Dim madValue As Double
        Dim u As Double
        Dim location As Double
        Dim scaleDenominator As Double
        ' Zero selects the fixed start; any other value takes the median of the rows.
        If state.UseMedianStart = 0 Then
            location = state.StartLocation
        Else
            location = StatisticsFunctions.CalculateMedian( _
                    state.validRowsCount, values)
        End If
        Dim v As Double
        Dim scaleUnit As Double
        Dim currentLocation As Double = location
        ' The MAD is taken once about the start location and is reused by the iterations below; it
        ' is not updated as the location moves.
        madValue = MedianAbsoluteDeviation( _
            state.validRowsCount, location, values)
        scaleUnit = _
            madValue / state.MadDivisor
        locationDenominator = 0.0#
        scaleDenominator = 0.0#
        Dim locationNumerator As Double = 0.0#
        Dim scaleNumerator As Double = 0.0#
        ' Each row is standardized once and tested against both tuning constants; a row with |u| >
        ' 1 adds nothing to that constant's sums.
        For index As Integer = 1 To state.validRowsCount
            standardized = (values(index) - location) / scaleUnit
            u = standardized / state.LocationTuning
            If Math.Abs(u) <= 1.0# Then
                uSquared = u * u
                oneMinus = 1.0# - uSquared
                ' Numerator term u²(1 − u²)⁴; at u = 0.5 it is 0.25 · 0.75⁴ ≈ 0.079.
                locationNumerator = _
                    locationNumerator + uSquared * oneMinus ^ 4.0#
                ' Denominator term (1 − u²)(1 − 5u²), which is negative for |u| > 1/√5 ≈ 0.447.
                locationDenominator = locationDenominator + oneMinus * (1.0# - 5.0# * uSquared)
            End If
            v = standardized / state.ScaleTuning
            If Math.Abs(v) <= 1.0# Then
                uSquared = v * v
                oneMinus = 1.0# - uSquared
                scaleNumerator = _
                    scaleNumerator + uSquared * oneMinus ^ 4.0#
                scaleDenominator = scaleDenominator + oneMinus * (1.0# - 5.0# * uSquared)
            End If
        Next index
        ' Scale estimate = tuning · scaleUnit · √(n·Σnum / (Σden · max(1, Σden − 1))). The max
        ' keeps the second factor at 1 or more when few rows fall inside the window.
        locationNumerator = _
            locationNumerator * state.SampleSize
        locationDenominator = locationDenominator * MathHelper.Larger( _
                1.0#, locationDenominator - 1.0#)
        Dim locationScale As Double = state.LocationTuning _
            * scaleUnit * Math.Sqrt(locationNumerator / locationDenominator)
        scaleNumerator = _
            scaleNumerator * state.SampleSize
        scaleDenominator = scaleDenominator * MathHelper.Larger( _
                1.0#, scaleDenominator - 1.0#)
        Dim scaleEstimate As Double = state.ScaleTuning _
            * scaleUnit * Math.Sqrt(scaleNumerator / scaleDenominator)
        Dim passCount As Integer = 0
        passCount = passCount + 1
        ' Counts the refinement passes actually run.
        state.Iterations = 0
        ' Runs at most MaxIterations passes; with MaxIterations below 1 the location stays at the
        ' start and PercentChange is not updated.
        For iteration As Integer = 1 To state.MaxIterations
            state.Iterations = state.Iterations + 1
            Dim previousLocation As Double = currentLocation
            ' Window half-width in data units. It falls back to 1 when the MAD is zero, so the
            ' distance division stays finite.
            Dim tuningWidth As Double = _
                state.LocationTuning * madValue / state.MadDivisor
            If tuningWidth <= 0.0# Then _
                tuningWidth = 1.0#
            Dim weightSum As Double = 0.0#
            Dim weightedSum As Double = 0.0#
            For k As Integer = 1 To state.validRowsCount
                Dim distance As Double = (values(k) - currentLocation) / tuningWidth
                Dim weight As Double
                ' Biweight weight (1 − d²)²: 1 at the centre and 0 beyond the window edge; d = 0.5
                ' gives 0.5625.
                If Math.Abs(distance) <= 1.0# Then
                    Dim oneMinusDistance As Double = 1.0# - distance * distance
                    weight = oneMinusDistance * oneMinusDistance
                Else
                    weight = 0.0#
                End If
                weightSum = weightSum + weight
                weightedSum = weightedSum + _
                    weight * values(k)
            Next k
            ' When every row lies outside the window, the location is kept.
            If weightSum > 0 Then
                currentLocation = weightedSum / weightSum
            Else
                currentLocation = currentLocation
            End If
            Dim percentChange As Double
            ' Relative change in percent: previous 50 and current 50.5 give 1.0. When both values
            ' are within ReportSettings.Tolerance of zero, or the previous value is exactly zero,
            ' 100 times the absolute current location is used instead, avoiding a division by
            ' zero.
            If Math.Abs(currentLocation) > ReportSettings.Tolerance Then
                If Math.Abs(previousLocation) <> 0.0# Then
                    percentChange = _
                        100.0# * Math.Abs((currentLocation / previousLocation - 1.0#))
                Else
                    percentChange = _
                        100.0# * Math.Abs(currentLocation)
                End If
            Else
                If Math.Abs(previousLocation) > ReportSettings.Tolerance Then
                    percentChange = _
                            100.0# * Math.Abs((currentLocation / previousLocation - 1.0#))
                Else
                    percentChange = _
                            100.0# * Math.Abs(currentLocation)
                End If
            End If
            state.PercentChange = percentChange
            ' Stops once the change drops below ConvergenceLimit; otherwise the loop runs to
            ' MaxIterations.
            If percentChange < state.ConvergenceLimit Then Exit For
        Next iteration
        Dim finalNumerator As Double = 0.0#
        Dim finalDenominator As Double = 0.0#
        ' Second pass around the refined location, with the window scaled by the first-pass
        ' location scale instead of the MAD unit.
        For index As Integer = 1 To state.validRowsCount
            u = _
                (values(index) - currentLocation) / (state.LocationTuning _
                * locationScale)
            If Math.Abs(u) <= 1.0# Then
                uSquared = _
                    u * u
                oneMinus = _
                    1.0# - uSquared
                finalNumerator = _
                    finalNumerator + uSquared * oneMinus ^ 4.0#
                finalDenominator = _
                        finalDenominator + oneMinus * (1.0# - 5.0# * uSquared)
            End If
        Next index
        ' Same max(1, Σden − 1) guard as above; unlike the first pass, the numerator here is not
        ' multiplied by SampleSize.
        finalDenominator = finalDenominator * MathHelper.Larger(1.0#, finalDenominator - 1.0#)
        Dim finalScale As Double = _
                state.LocationTuning * locationScale * Math.Sqrt(finalNumerator / finalDenominator)
        ' The scales add in quadrature: 3 and 4 give 5.
        Dim combinedVariance As Double = finalScale * finalScale _
                + scaleEstimate * scaleEstimate
        Dim combinedScale As Double = Math.Sqrt(combinedVariance)
        ' The multipliers come from the caller; a t quantile below 0.5 makes LowerMultiplier
        ' negative, which puts BiweightLower below the location.
        state.BiweightLower = currentLocation + _
            state.LowerMultiplier * combinedScale
        state.BiweightUpper = currentLocation + _
            state.UpperMultiplier * combinedScale
    End Sub
    ''' <summary>
    ''' Needs at least five rows. Chooses ScaleTuning from Coverage unless TuningSpecified is
    ''' nonzero, builds a BiweightState from results and stores the biweight bounds of the data.
    ''' When RunBootstrap is nonzero, it repeats the estimate on BootstrapSamples resamples started
    ''' at their medians. It then takes percentile bounds of the resampled lower and upper bounds.
    ''' </summary>
    Public Sub ComputeBootstrapStatistics( _
    ByVal count As Integer, _
    ByVal values() As Double, _
    ByRef results As NormalityTests.NormBoundType _
    )
        Dim scaleTuning As Double
        Dim adjustedCoverage As Double
        ' With fewer than five rows, every output keeps its earlier value.
        If count < 5 Then Exit Sub
        If results.TuningSpecified = 0 Then
            Select Case results.IntervalSides
                Case 0
                    If 0.5 <= results.Coverage And _
                      results.Coverage <= 0.95 Then
                        ' Example: Coverage 0.9 gives 0.581734 − 0.607227·0.9 = 0.0352297, so the
                        ' tuning is about 28.385. Coverage outside [0.5, 0.95] uses the fixed
                        ' value 205.4.
                        scaleTuning = 0.581734 - 0.607227 * results.Coverage
                        scaleTuning = 1.0# / scaleTuning
                    Else
                        scaleTuning = 205.4
                    End If
                Case 1
                    If 0.75 <= results.Coverage And _
                      results.Coverage <= 0.975 Then
                        ' Maps coverage in [0.75, 0.975] to 2C − 1, so 0.95 becomes 0.9 and gives
                        ' the same tuning as case 0 does at 0.9.
                        adjustedCoverage = 2.0# * results.Coverage - 1.0#
                        scaleTuning = 0.581734 - 0.607227 * adjustedCoverage
                        scaleTuning = 1.0# / scaleTuning
                    Else
                        scaleTuning = 205.4
                    End If
                ' Applies the same mapping as case 1 for any other IntervalSides value.
                Case Else
                    If 0.75 <= results.Coverage And _
                      results.Coverage <= 0.975 Then
                        adjustedCoverage = 2.0# * results.Coverage - 1.0#
                        scaleTuning = 0.581734 - 0.607227 * adjustedCoverage
                        scaleTuning = 1.0# / scaleTuning
                    Else
                        scaleTuning = 205.4
                    End If
            End Select
            ' Written back so the results record shows the tuning actually used.
            results.ScaleTuning = scaleTuning
        Else
            scaleTuning = results.ScaleTuning
        End If
        Dim state As New NormalityTests.BiweightState
        state.SampleSize = count
        Dim degreesOfFreedom As Double = _
            state.SampleSize - 1.0#
        state.validRowsCount = count
        state.LocationTuning = results.LocationTuning
        state.ScaleTuning = scaleTuning
        ' The t quantiles with n − 1 degrees of freedom at LowerProbability and UpperProbability
        ' become the multipliers of the combined scale.
        state.LowerMultiplier = _
            MathHelper2.InverseT(results.LowerProbability, degreesOfFreedom)
        state.UpperMultiplier = _
            MathHelper2.InverseT(results.UpperProbability, degreesOfFreedom)
        state.MaxIterations = results.MaxIterations
        state.ConvergenceLimit = results.ConvergenceLimit
        state.MadDivisor = results.MadDivisor
        state.StartLocation = results.InitialLocation
        ' The first estimate starts from InitialLocation, not the median, and uses the data in the
        ' order given.
        state.UseMedianStart = 0
        Call ComputeBiweightEstimate(values, state)
        results.BiweightLower = state.BiweightLower
        results.BiweightUpper = state.BiweightUpper
        Dim lowerBounds() As Double
        Dim upperBounds() As Double
        Dim sampleCount As Integer
        If results.RunBootstrap <> 0 Then
            ' Index 0 stays unused; the bounds for sample s go to slot s.
            ReDim lowerBounds(0 To results.BootstrapSamples)
            ReDim upperBounds(0 To results.BootstrapSamples)
            ' The same state is reused for every resample, and each call overwrites Iterations,
            ' PercentChange and the bounds.
            state.UseMedianStart = 1
            For sample As Integer = 1 To results.BootstrapSamples
                Dim indexes(0 To count) As Integer
                ' Positions 1 to count of indexes are read as row numbers into values.
                AppHelpers.ResampleIndexes(count, indexes)
                Dim resampled(0 To count) As Double
                For k As Integer = 1 To count
                    resampled(k) = values(indexes(k))
                Next k
                ' Each resample is sorted ascending before the median-started estimate.
                RankUtilities.SortValues2(count, resampled)
                sampleCount = sampleCount + 1
                Call ComputeBiweightEstimate(resampled, state)
                lowerBounds(sample) = state.BiweightLower
                upperBounds(sample) = state.BiweightUpper
            Next sample
            Dim halfAlpha As Double
            ' Example: BootstrapAlpha 0.1 takes the 0.05 and 0.95 quantiles of each set of bounds.
            halfAlpha = results.BootstrapAlpha / 2.0#
            ' Sorted in place so ComputeQuantileDirect reads ordered values; sampleCount equals
            ' BootstrapSamples once the loop completes.
            Call RankUtilities.SortValues2( _
                results.BootstrapSamples, lowerBounds)
            Call RankUtilities.SortValues2( _
                results.BootstrapSamples, upperBounds)
            results.BootstrapLowerLow = Percentiles2.ComputeQuantileDirect(results.PercentileMethod, _
                halfAlpha, sampleCount, lowerBounds)
            results.BootstrapLowerHigh = Percentiles2.ComputeQuantileDirect(results.PercentileMethod, _
                1.0# - halfAlpha, sampleCount, lowerBounds)
            results.BootstrapUpperLow = Percentiles2.ComputeQuantileDirect(results.PercentileMethod, _
                halfAlpha, sampleCount, upperBounds)
            results.BootstrapUpperHigh = Percentiles2.ComputeQuantileDirect(results.PercentileMethod, _
                1.0# - halfAlpha, sampleCount, upperBounds)
        End If
    End Sub
    ''' <summary>
    ''' Takes the median of |values(i) − center| over positions 1 to count, using a sorted copy so
    ''' the caller's array keeps its order. An odd count takes the middle element and an even count
    ''' averages the two middle ones; deviations 0.5, 1, 2 and 3 give 1.5.
    ''' </summary>
    Public Function MedianAbsoluteDeviation( _
        ByVal count As Integer, _
        ByVal center As Double, _
        ByVal values() As Double _
        ) As Double
        Dim deviations() As Double
        ReDim deviations(0 To count)
        Dim x As Integer
        For x = 1 To count
            deviations(x) = Math.Abs(values(x) - center)
        Next x
        Call RankUtilities.SortValues2(count, deviations)
        Dim result As Double
        result = 0.0#
        ' The clamps keep positions within 1 to count; count 2 averages positions 1 and 2.
        If MathHelper.IsOdd(count) Then
            Dim middle As Integer
            ' count is odd here, so (count + 1)/2 is a whole number: count 5 gives 3.
            middle = (count + 1) / 2.0#
            If middle < 1 Then middle = 1
            If middle > count Then middle = count
            result = deviations(middle)
        Else
            Dim lowerIndex As Integer
            lowerIndex = count / 2.0#
            If lowerIndex < 1 Then lowerIndex = 1
            If lowerIndex > count Then lowerIndex = count
            Dim upperIndex As Integer
            upperIndex = lowerIndex + 1
            If upperIndex > count Then upperIndex = count
            Dim lowerValue As Double
            Dim upperValue As Double
            lowerValue = deviations(lowerIndex)
            upperValue = deviations(upperIndex)
            result = (lowerValue + upperValue) / 2.0#
        End If
        MedianAbsoluteDeviation = result
    End Function
    ''' <summary>
    ''' Turns weighted rows into an unweighted array by repeating each value weights(i) times,
    ''' starting at position 1, then sets done to 1 so later calls return at once. Example: values 3
    ''' and 7 with weights 2 and 1 and total 3 give expanded 3, 3, 7. Nothing happens when done is
    ''' already 1, when count is below 1, or when totalWeight is outside [1, 2000000].
    ''' </summary>
    Public Sub ExpandWeightedSamples( _
        ByRef count As Integer, _
        ByRef totalWeight As Double, _
        ByRef expandedCount As Integer, _
        ByRef position As Integer, _
         ByRef values() As Double, _
         ByRef weights() As Double, _
         ByRef expanded() As Double, _
         ByRef done As Integer _
         )
        Dim repeats As Integer
        Dim sourceIndex As Integer
        Dim targetIndex As Integer
        Dim copyIndex As Integer
        If done = 1 Or count < 1 Or totalWeight < 1.0# Or totalWeight > 2000000 Then Exit Sub
        ' Double-to-Integer assignment rounds, so totalWeight 3.0 gives 3 slots after the unused
        ' slot 0.
        expandedCount = totalWeight
        ReDim expanded(expandedCount)
        targetIndex = 0
        For sourceIndex = 1 To count
            ' Weights are rounded to whole repeat counts, and a zero or negative weight adds no
            ' copies.
            repeats = weights(sourceIndex)
            Dim value As Double = values(sourceIndex)
            For copyIndex = 1 To repeats
                targetIndex = targetIndex + 1
                expanded(targetIndex) = value
            Next copyIndex
        Next sourceIndex
        done = 1
    End Sub
    ''' <summary>
    ''' Reads data at positions 1 to dataCount, taken as sorted ascending. It finds hinges and inner
    ''' fences, picks a step from 1, 2, 5 or 10 times a power of ten so the rows fit, and scales
    ''' values to whole units. It then writes one row per step with depth, stem and leaves, plus
    ''' rows for values beyond each fence. Output goes into lines from row 3 on, and on return lines
    ''' is trimmed to end at lineIndex.
    ''' </summary>
    Public Sub BuildStemAndLeafPlot( _
        ByRef dataCount As Integer, _
        ByRef data() As Double, _
        ByRef titles() As String, _
        ByRef lineIndex As Integer, _
        ByRef lines() As StatisticalTypes.FactorLevelType _
        )
        Dim wrapCount As Integer
        Dim piece As String
        Dim stepValue As Double
        Dim lineCount As Integer
        Dim eps As Double
        Dim fiveFlag As Integer
        Dim index As Integer, partIndex As Integer, stepIndex As Integer
        Dim overflow As Integer, roundedQuarter As Integer
        Dim quarterPos As Single
        Dim dataIndex As Integer, stepStart As Integer
        Dim lastStem As Double, lowerHinge As Double, lowerFence As Double
        Dim answer As String, leafLine As String
        Dim digitShift As Integer, firstIndex As Integer
        Dim firstValue As Double, stepWidth As Double, stemWidth As Double
        Dim stemText As String
        Dim stemLimit As Double
        Dim limitText As String
        Dim ratio As Double, highValue As Double
        Dim pastMedian As Integer
        Dim lowValue As Double
        Dim negativeStart As Integer
        Dim stepFactors() As Integer
        Dim stepSize As Double
        Dim total As Integer
        Dim inStep As Integer
        Dim rawStep As Double
        Dim linesNeeded As Integer, leafCount As Integer
        Dim exponent As Integer, cumulative As Integer
        Dim heading As String
        Dim upperHinge As Double, upperFence As Double
        Dim lineWidth As Integer, reserved As Integer, leafWidth As Integer
        Dim stemNumber As Double
        Dim stemColumnWidth As Integer
        Dim stemStart As Double
        Dim lineText As String
        Dim unit As Double
        Dim unitText As String
        Dim lastIndex As Integer
        Dim lastValue As Double, rounded As Double, roundedLow As Double, spread As Double
        Dim values() As Double
        Dim zeroIndex As Integer
        Dim temp As Double
        Dim found As Boolean
        Dim medianRow As Boolean
        Dim pastEnd As Boolean

        ' Builds a stem-and-leaf plot of the sorted data.
        ' Values outside the inner fences are listed on separate lines.

        total = dataCount
        ' Rows 1 and 2 are reserved, and the plot proper starts at row 3.
        lineIndex = 2
        ReDim lines(200)
        ' With fewer than three values the array stays at 201 rows and nothing is written.
        If total < 3 Then Exit Sub
        lines(1).DepthText = StringTable2.GetText(728907)
        ReDim stepFactors(4)
        ' The three extra slots after the data later count values that scale to zero, from
        ' negative, zero and positive originals.
        ReDim values(total + 3)

        eps = 0.000001  ' Rounding error
        digitShift = 0
        lineWidth = 65     ' Number of spaces available for the stem and leaf.
        stepFactors(1) = 1
        stepFactors(2) = 2
        stepFactors(3) = 5
        stepFactors(4) = 10

        ' Leaf room is 65 − 11 − 1 = 53 characters.
        reserved = digitShift + 11
        leafWidth = lineWidth - reserved - 1

        roundedQuarter = total + 3

        For index = 1 To total
            values(index) = data(index)
        Next index

        ' Compute the first and third fourths of the data.

        quarterPos = Int((total + 1) / 2.0F + 1.0F) / 2.0F
        ' quarterPos is Int((n + 1) / 2 + 1) / 2. For n = 10 it is 3, so the lower hinge is
        ' values(3) and the upper hinge is values(8). For n = 11 it is 3.5, so the lower hinge
        ' averages values(3) and values(4). Rounding 3.5 up gives 4, which differs from dataIndex 3,
        ' so the upper hinge averages values(9) and values(8).
        dataIndex = CInt(Int(quarterPos))
        lowerHinge = (values(CInt(Int(quarterPos))) + values(CInt(Int(quarterPos + 0.5)))) / 2.0#
        roundedQuarter = CInt(Int(quarterPos + 0.5))
        upperHinge = values(total - dataIndex + 1)
        If dataIndex <> roundedQuarter Then
            upperHinge = (upperHinge + values(total - dataIndex)) / 2.0#
        End If

        ' Compute INNER FENCES.

        lowerFence = lowerHinge - 1.5 * (upperHinge - lowerHinge)
        ' Example: hinges 10 and 20 give a spread of 10 and fences at −5 and 35.
        upperFence = upperHinge + 1.5 * (upperHinge - lowerHinge)

        ' Find the first value inside the lower inner fence.
        firstIndex = dataIndex
        ' Setting the loop variable past the end stops the For after the first hit; if no value in
        ' the lower fourth reaches the fence, firstIndex stays at the hinge position.
        For index = 1 To dataIndex
            If lowerFence <= values(index) Then
                firstIndex = index
                index = dataIndex + 1
            End If
        Next index

        ' Find the last value inside the upper inner fence.
        lastIndex = total - dataIndex + 1
        ' Setting index to −1 ends the downward scan at the first value within the upper fence.
        For index = total To total - dataIndex + 1 Step -1
            If upperFence >= values(index) Then
                lastIndex = index
                index = -1
            End If
        Next index

        ' Test if the data has degenerated into one value.

        firstValue = values(firstIndex)
        lastValue = values(lastIndex)
        ' When all in-fence values are equal, the whole data range is plotted instead, so the step
        ' below is not zero.
        If firstValue = lastValue Then
            lastIndex = total
            firstIndex = 1
            firstValue = values(1)
            lastValue = values(total)
        End If

        spread = lastIndex - firstIndex + 1
        ' Replaces a zero count with eps so the logarithm stays finite; nonzero counts pass
        ' unchanged.
        temp = Math.Abs(spread) + (1 - Math.Abs(Math.Sign(spread))) * eps
        ' About 10·log10 of the in-fence count: 50 values give 16.99 before TruncateValue, and the
        ' result is capped at 20 below.
        spread = 10.0# * MathHelper.Log10Value(temp)
        lineCount = CInt(TruncateValue(spread, eps))

        If lineCount > 20 Then lineCount = 20

        ' Now, determine the minimum partition necessary to divide the data
        '   into plotting steps.
        lowValue = firstValue
        highValue = lastValue
        rawStep = (highValue - lowValue) / lineCount
        ' A zero range gives a single message row at index 5 and no stems.
        If rawStep <= 0.0# Then
            lineIndex = lineIndex + 3
            lines(lineIndex).DepthText = StringTable2.GetText(1210227)
        Else
            temp = Math.Abs(rawStep) + (1 - Math.Abs(Math.Sign(rawStep))) * eps
            spread = MathHelper.Log10Value(temp)
            ' Decade and mantissa of the raw step: rawStep 0.37 gives exponent −1, unit 0.1 and
            ' ratio 3.7, so factor 5 (index 3) is tried first.
            exponent = CInt(Int(spread + eps))
            unit = 10.0# ^ exponent
            ratio = rawStep / unit

            ' Falls back to the largest factor when none of the four reaches the ratio.
            index = 4

            For partIndex = 1 To 4
                If ratio <= stepFactors(partIndex) Then
                    index = partIndex
                    Exit For
                End If
            Next partIndex

            linesNeeded = lineCount + 1
            ' Tries factors 1, 2, 5 and 10 of unit in turn, moving up a decade after 10, until the
            ' number of stem rows fits lineCount; ratio ends up holding the chosen factor.
            While linesNeeded > lineCount
                ratio = stepFactors(index)
                stepSize = ratio * unit
                rounded = highValue / stepSize
                roundedLow = lowValue / stepSize
                rounded = TruncateValue(rounded, eps)
                roundedLow = TruncateValue(roundedLow, eps)
                ' Rows = truncated high/step − truncated low/step + 1. A range that crosses zero,
                ' or a high value at zero, needs one extra row for the separate negative-zero
                ' stem.
                linesNeeded = CInt(rounded - roundedLow + 1.0#)
                If highValue = 0.0# Or highValue * (lowValue / unit) < 0.0# Then
                    If lineCount <> 1 Then linesNeeded = linesNeeded + 1
                End If
                If linesNeeded > lineCount Then
                    index = index + 1
                    If index > 4 Then
                        index = 1
                        unit = unit * 10.0#
                        exponent = exponent + 1
                    End If
                End If
            End While

            ' The factor has been determined.  Scale the data by the unit.

            values(total + 1) = 0.0#
            values(total + 2) = 0.0#
            values(total + 3) = 0.0#
            ' values(zeroIndex + sign) counts the values that truncate to zero: slot total+1 for
            ' negative originals, total+2 for exact zeros and total+3 for positive ones.
            zeroIndex = total + 2
            For index = 1 To total
                temp = values(index) / unit
                rounded = TruncateValue(temp, eps)
                If rounded = 0.0# Then
                    values(zeroIndex + Math.Sign(values(index))) = values(zeroIndex + Math.Sign(values(index))) + 1.0#
                End If
                ' From here on, values hold scaled, truncated numbers: with unit 0.1, a value of
                ' 2.37 is scaled to 23.7 before TruncateValue.
                values(index) = rounded
            Next index

            ' The plotted bounds are read again, now in scaled units.
            lowValue = values(firstIndex)
            highValue = values(lastIndex)

            stepWidth = ratio
            lineText = StringTable2.GetText(1210266) & CStr(unit) & StringTable2.GetText(1210279)
            ' The heading's unit label takes one of three forms: unit 1 or more, exactly 0.1, or
            ' smaller. In the last case a piece is repeated Abs(exponent) − 2 times, so exponent
            ' −4 repeats it twice.
            If unit >= 1.0# Then
                temp = 12.0# * unit
                rounded = TruncateValue(temp, eps)
                unitText = CStr(rounded)
            ElseIf unit = 0.1 Then
                unitText = StringTable2.GetText(670815)
            Else
                unitText = StringTable2.GetText(381671)
                If Math.Abs(exponent) > 2 Then
                    For index = 1 To Math.Abs(exponent) - 2
                        unitText = unitText & StringTable2.GetText(5584)
                    Next index
                End If
                unitText = unitText & StringTable2.GetText(93576)
            End If
            heading = lineText & unitText
            lineText = ""
            ' Values below the lower fence are counted before the first stem row and are listed on
            ' a row of their own.
            cumulative = firstIndex - 1

            ' Determine the starting stem and the width of the stem column.
            spread = Int((1.0# + eps) * lowValue / stepWidth + eps)
            stepValue = spread * stepWidth
            negativeStart = 1
            stemStart = stepValue
            ' For non-negative data the stem lags stepValue by one step, since each row adds
            ' stepWidth to both before using them; negative data start with stemStart equal to
            ' stepValue.
            If lowValue >= 0.0# Then
                negativeStart = 0
                stemStart = stepValue - stepWidth
            End If
            pastMedian = 0
            dataIndex = firstIndex
            stepStart = dataIndex
            temp = stemStart / 10.0#
            rounded = TruncateValue(temp, eps)
            ' The stem column width comes from the digit counts of the first stem and of that stem
            ' plus ten, with a minimum of 4 characters.
            stemWidth = rounded + 1.0#
            stemLimit = stemWidth + 10.0#
            stemText = Format(stemWidth, "")
            stemWidth = Len(Format(stemWidth, ""))
            limitText = Format(stemLimit, "")
            If Len(limitText) > stemWidth Then stemWidth = Len(limitText)
            stemColumnWidth = CInt(stemWidth + 2.0#)
            If stemColumnWidth < 4 Then stemColumnWidth = 4
            leafLine = ""

            ' OK.  Now construct the stem part of the plot.

            lineIndex = lineIndex + 1
            lines(lineIndex).DepthText = StringTable2.GetText(1200174)
            lines(lineIndex).LeafText = StringTable2.GetText(1200185)
            lines(lineIndex).StemText = StringTable2.GetText(1199872)
            ' Low outliers are listed by their scaled values, separated by a fixed text.
            If cumulative <> 0 Then
                lineIndex = lineIndex + 1
                lineText = Space(7) & StringTable2.GetText(1210338)
                lineText = lineText & Space(stemColumnWidth - 2) & StringTable2.GetText(272517)
                lines(lineIndex).LeafText = ""
                For index = 1 To cumulative
                    piece = Format(values(index), "")
                    lines(lineIndex).LeafText = lines(lineIndex).LeafText & piece
                    If index <> cumulative Then lines(lineIndex).LeafText = lines(lineIndex).LeafText & StringTable2.GetText(37146)
                Next index
                lines(lineIndex).DepthText = StringTable2.GetText(1210338)
                lineText = ""
            End If
            fiveFlag = 0
            lastStem = -1.7E+308
            pastEnd = False
            ' One row per step. dataIndex and stepStart bracket the values in the current step,
            ' and cumulative counts the values up to and including it.
            For stepIndex = 1 To linesNeeded
                lineIndex = lineIndex + 1
                lineText = ""
                stepValue = stepValue + stepWidth
                ' When negative data reach stem zero, the first pass only clears negativeStart
                ' without advancing, so zero gets a negative-zero row followed by a positive-zero
                ' row.
                If stemStart = 0.0# Then
                    If negativeStart <> 0 Then
                        negativeStart = 0
                    Else
                        stemStart = stemStart + stepWidth
                    End If
                Else
                    stemStart = stemStart + stepWidth
                End If
                leafCount = 0
                inStep = 0
                medianRow = False

                '*** See if there are data in this step ***
                found = False
                ' Advances to the first value past this step. At a non-negative boundary, a value
                ' equal to it starts the next row; at a negative boundary, it stays in this one.
                For dataIndex = dataIndex To lastIndex
                    If values(dataIndex) > stepValue Then
                        found = True
                        Exit For
                    End If
                    If stepValue >= 0.0# AndAlso values(dataIndex) = stepValue Then
                        found = True
                        Exit For
                    End If
                Next dataIndex
                If Not found Then
                    dataIndex = lastIndex + 1
                ElseIf stepValue = 0.0# Then
                    If highValue <= 0.0# Then
                        dataIndex = lastIndex + 1
                    Else
                        temp = values(zeroIndex) / 2.0#
                        rounded = TruncateValue(temp, eps)
                        dataIndex = CInt(dataIndex + values(zeroIndex - 1) + rounded)
                    End If
                End If

                '*** Output the (cumulative) number of elements in this step ***
                inStep = dataIndex - stepStart
                cumulative = cumulative + inStep
                If pastMedian <> 0 Then
                    ' Total minus the values below this row: total 20, cumulative 14 and inStep 4
                    ' give 10.
                    lines(lineIndex).DepthText = _
                        Format(total - (cumulative - inStep), "")
                    piece = StringTable2.GetText(50052) & _
                                        Format(total - (cumulative - inStep), "")
                Else
                    ' A running count of exactly half the data puts the median between rows, so
                    ' this row still shows its running count; total 20 reaching 10 does this.
                    If cumulative = total / 2.0# Then
                        pastMedian = 1
                    ElseIf cumulative >= (total + 1) / 2.0# Then
                        lines(lineIndex).DepthText = _
                            StringTable2.GetText(37187) & _
                            Format(inStep, "") & _
                            StringTable2.GetText(36886)
                        lineText = lineText & _
                            StringTable2.GetText(37187) & _
                            Format(inStep, "") & _
                            StringTable2.GetText(36886)
                        pastMedian = 1
                        medianRow = True
                    End If
                    If Not medianRow Then
                        lines(lineIndex).DepthText = _
                            Format(cumulative, "")
                        piece = CStr(cumulative)
                    End If
                End If

                If Not medianRow Then
                    lineText = lineText & piece
                End If
                If Len(lineText) < 7 Then
                    lineText = lineText & Space(7 - Len(lineText))
                End If

                '*** Form the digits of the stem ***
                temp = stemStart / 10.0#
                stemNumber = TruncateValue(temp, eps)
                ' Units digit of the stem start, used to pick the row marker; the hinge variable
                ' is reused to hold it.
                lowerHinge = Math.Abs(stemStart - stemNumber * 10.0#)
                piece = Format(stemNumber, "")
                If negativeStart = 0 Then piece = StringTable2.GetText(50052) & piece
                ' Step 5 gives two rows per stem, split by digits below 5 and the rest. A stem
                ' number already written, or zero, shows only the marker.
                If stepWidth = 5.0# Then
                    If negativeStart = 1 Then fiveFlag = 1
                    '***  write the stem ...steps of 5 ***
                    If lowerHinge < 5.0# Then
                        If stemNumber = 0.0# And negativeStart = 1 Then
                            piece = StringTable2.GetText(171998) & piece
                        End If
                        piece = piece & StringTable2.GetText(181313)
                        lastStem = stemNumber
                    ElseIf lastStem <> stemNumber And stemNumber <> 0.0# Then
                        piece = piece & StringTable2.GetText(172067)
                        lastStem = stemNumber
                    Else
                        piece = StringTable2.GetText(172067)
                    End If
                ElseIf stepWidth = 10.0# Then
                    If stemNumber = 0.0# And negativeStart = 1 Then
                        piece = StringTable2.GetText(523403)
                    End If
                Else
                    '*** Normal write of the stem ***
                    piece = Trim(piece)
                    If negativeStart = 1 And stemNumber = 0.0# Then
                        piece = StringTable2.GetText(171998) & piece
                    End If
                    temp = lowerHinge / 2.0#
                    rounded = TruncateValue(temp, eps)
                    ' Steps 1 and 2 split a stem into five rows by digit pairs: digit 6 gives 6/2
                    ' = 3, plus 1, so marker 4.
                    index = CInt(rounded + 1.0#)

                    Select Case index
                        Case 1
                            piece = piece & StringTable2.GetText(181313)
                            lastStem = stemNumber
                        Case 2
                            If lastStem <> stemNumber And stemNumber <> 0.0# Then
                                piece = piece & StringTable2.GetText(171788)
                                lastStem = stemNumber
                            Else
                                piece = StringTable2.GetText(171788)
                            End If
                        Case 3
                            If lastStem <> stemNumber And stemNumber <> 0.0# Then
                                piece = piece & StringTable2.GetText(171800)
                                lastStem = stemNumber
                            Else
                                piece = StringTable2.GetText(171800)
                            End If
                        Case 4
                            If lastStem <> stemNumber And stemNumber <> 0.0# Then
                                piece = piece & StringTable2.GetText(166492)
                                lastStem = stemNumber
                            Else
                                piece = StringTable2.GetText(166492)
                            End If
                        Case 5
                            If lastStem <> stemNumber And stemNumber <> 0.0# Then
                                piece = piece & StringTable2.GetText(172067)
                                lastStem = stemNumber
                            Else
                                piece = StringTable2.GetText(172067)
                            End If
                    End Select
                End If
                ' Stems are right-aligned in the stem column.
                If Len(piece) < stemColumnWidth Then
                    piece = Space(stemColumnWidth - Len(piece)) & piece
                End If
                lines(lineIndex).StemText = piece
                lineText = lineText & piece & StringTable2.GetText(1037055)

                '*** Write the leaves of this step ***
                If stepStart <> dataIndex Then
                    Do
                        temp = values(stepStart) / 10.0#
                        rounded = TruncateValue(temp, eps)
                        piece = Format(Math.Abs(values(stepStart) - rounded * 10.0#), "")
                        lineText = lineText & piece
                        lines(lineIndex).LeafText = lines(lineIndex).LeafText & piece
                        leafCount = leafCount + 1
                        ' Once a row fills its leaf room, a marker is appended and the rest of the
                        ' step's leaves are skipped by jumping stepStart to the next step.
                        If leafCount >= leafWidth - 1 Then
                            lineText = lineText & StringTable2.GetText(1210345)
                            stepStart = dataIndex
                        Else
                            stepStart = stepStart + 1
                        End If
                        ' Passing the last value ends the whole plot, including the high-outlier
                        ' row.
                        If stepStart > total Then
                            pastEnd = True
                            Exit Do
                        End If
                    Loop While stepStart < dataIndex
                    If pastEnd Then Exit For
                End If
            Next stepIndex

            ' Are there data remaining beyond the upper fence?  If so, make another line.

            If Not pastEnd AndAlso dataIndex <= total Then
                lineIndex = lineIndex + 1
                lines(lineIndex).DepthText = StringTable2.GetText(1210352)
                lineText = Space(6) & StringTable2.GetText(1210352)
                lineText = lineText & Space(stemColumnWidth - 2) & StringTable2.GetText(272517)
                lines(lineIndex).LeafText = ""
                For index = dataIndex To total
                    piece = Format(values(index), "")
                    lines(lineIndex).LeafText = lines(lineIndex).LeafText & piece
                    If index <> total Then
                        lines(lineIndex).LeafText = lines(lineIndex).LeafText & StringTable2.GetText(280137)
                    End If
                Next index

                '*** Format the output ***
                If Len(lineText) > 67 Then
                    overflow = Len(lineText) - 67
                    Do
                        overflow = overflow - 79
                        wrapCount = wrapCount + 1
                    Loop While overflow > 0
                End If
            End If
            ' One blank row is left before the heading that carries the unit.
            lineIndex = lineIndex + 2
            lines(lineIndex).DepthText = heading
        End If

        answer = ""
        lineText = ""
        heading = ""
        overflow = 1
        ' Trims lines to the rows used, so its upper bound equals lineIndex.
        ReDim Preserve lines(lineIndex)
        ' Clears the local work copy; data itself is never changed.
        Array.Clear(values, 0, values.Length)
    End Sub

End Module
End Namespace
