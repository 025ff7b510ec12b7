' Fits a seasonal ARIMA model's fitted values and forecasts, with confidence limits, after
' optional mean or trend removal and differencing. RunIterations differences InitialValues in
' place through DifferenceSeries. ComputeRegression supplies SeriesMean, TrendSlope and
' TrendIntercept for ComputeResiduals, and RunDeconvolution adds them back to the forecasts.
' RunDeconvolution expands the seasonal and differencing factors into plain AR and MA coefficient
' arrays. It then passes over a padded copy of the series and builds one-step fits and multi-step
' forecasts, widening the limits with cumulative psi weights.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

    Private Sub RunDeconvolution()
        ' Differencing and seasonal lags are folded into one flat order; for example ArOrder 1,
        ' SeasonalArOrder 1, SeasonalPeriod 12 and DiffOrder 1 give an expanded AR order of 14.
        ExpandedArOrder = ArOrder + SeasonalArOrder * SeasonalPeriod + DiffOrder + SeasonalDiffOrder * SeasonalPeriod
        ExpandedMaOrder = MaOrder + SeasonalMaOrder * SeasonalPeriod + DiffOrder + SeasonalDiffOrder * SeasonalPeriod
        ExpandedAr = New Double(ExpandedArOrder) {}
        ExpandedMa = New Double(ExpandedMaOrder) {}
        ' At least one lag is kept so that index 1 of PsiWeights and ForecastStdErrors always
        ' exists.
        Dim lagCount As Integer = MathHelper.Larger(ExtraCount, 1)
        Row = lagCount
        PsiWeights = New Double(Row) {}

        ' Fills PsiWeights, ExpandedAr and ExpandedMa from the seasonal and nonseasonal
        ' coefficients; the expanded arrays are read by the forecast loop below.
        Call ArimaModule.ComputeMaPolynomial(Row, ArOrder, SeasonalArOrder, DiffOrder, SeasonalDiffOrder, SeasonalPeriod, MaOrder, SeasonalMaOrder, ExpandedArOrder, ExpandedMaOrder, ArCoefficients, SeasonalArCoefficients, MaCoefficients, SeasonalMaCoefficients, PsiWeights, ExpandedAr, ExpandedMa)


        ' Must run before the copy below, because that copy reads InitialValues when the mean or
        ' trend is removed.
        Call ComputeResiduals()

        Cell = Marker
        BandWidth = ExpandedArOrder + ExpandedMaOrder + 4
        ' The series sits between zero padding of BandWidth+1 slots before and BandWidth+2 after;
        ' with expanded orders 2 and 1 and 100 points, BandWidth is 7, the array ends at 117, and
        ' points occupy 9 to 108.
        Flag = BandWidth + 1 + Cell + BandWidth + 2
        Predictions = New Double(Flag) {}
        ScratchA = New Double(Flag) {}
        Lower = New Double(Flag) {}
        Offset2 = BandWidth + 1

        ' AppHelpers.Tick is called every 100 points during the copy.
        For Me.Count = 1 To Cell
            If (Me.Count Mod 100) = 0 Then

                Call AppHelpers.Tick()

            End If
            Bucket = Me.Count + Offset2
            If (RemoveMean = 1 Or RemoveTrend = 1) Then
                Predictions(Bucket) = InitialValues(Me.Count)
            Else
                Predictions(Bucket) = Samples(Me.Count)
            End If

        Next Me.Count
        Call ArimaModule.ForwardBackwardPass(ScratchA, Predictions, Lower, ExpandedAr, SeasonalArCoefficients, ExpandedMa, SeasonalMaCoefficients, 1, Offset2, Cell, Flag, BandWidth, ExpandedArOrder, ExpandedMaOrder, 0, 0, ResultValue)
        ' A ResultValue of -100 signals failure; the failure handler runs and no forecasts are
        ' built.
        If (ResultValue = -100.0#) Then

            Call HandleEstimationFailure()

            Exit Sub

        End If
        ' Forecasts cover every observed point plus ExtraCount steps beyond the data.
        Position2 = Cell + ExtraCount
        Forecasts = New Double(Position2) {}

        For Me.Count = 1 To Position2
            Bucket = Me.Count + Offset2

            For Me.InnerIndex = 1 To ExpandedArOrder
                [Step] = Bucket - Me.InnerIndex
                ' Lags that fall inside the observed span use the padded series. Later lags use
                ' earlier forecasts, so with Cell 100 the forecast at 102 uses Forecasts(101) for
                ' lag 1.
                If ([Step] <= Cell + Offset2) Then
                    Forecasts(Me.Count) = Forecasts(Me.Count) + ExpandedAr(Me.InnerIndex) * Predictions([Step])
                Else
                    Forecasts(Me.Count) = Forecasts(Me.Count) + ExpandedAr(Me.InnerIndex) * Forecasts(Me.Count - Me.InnerIndex)
                End If

            Next Me.InnerIndex

            For Me.InnerIndex = 1 To ExpandedMaOrder
                [Step] = Bucket - Me.InnerIndex
                ' MA terms beyond the data are dropped, so future ScratchA values count as zero.
                If ([Step] <= Cell + Offset2) Then
                    Forecasts(Me.Count) = Forecasts(Me.Count) - ExpandedMa(Me.InnerIndex) * ScratchA([Step])
                End If

            Next Me.InnerIndex

        Next Me.Count

        Call AppHelpers.Tick()

        ' Trend takes precedence over mean, matching ComputeResiduals; RankValues must reach index
        ' Position2 here.
        If (RemoveTrend = 1) Then

            For Me.Bucket = 1 To Position2
                Forecasts(Bucket) = Forecasts(Bucket) + TrendIntercept + TrendSlope * RankValues(Bucket)
            Next

        Else
            If (RemoveMean = 1) Then

                For Me.Bucket = 1 To Position2
                    Forecasts(Bucket) = Forecasts(Bucket) + SeriesMean
                Next

            End If
        End If
        UpperLimits = New Double(Position2) {}
        LowerLimits = New Double(Position2) {}
        ForecastStdErrors = New Double(lagCount) {}
        ForecastStdErrors(1) = ResidualVariance

        For Me.Bucket = 2 To lagCount
            ' This is a running sum of ResidualVariance times squared weights, square-rooted below. With
            ' ResidualVariance 2 and PsiWeights(1) 0.5, entry 1 is 2 and entry 2 is 2.5, which becomes about 1.58.
            ForecastStdErrors(Me.Bucket) = ForecastStdErrors(Me.Bucket - 1) + ResidualVariance * PsiWeights(Me.Bucket - 1) * PsiWeights(Me.Bucket - 1)
        Next

        Call AppHelpers.Tick()

        ' The loop above built variances; each entry is turned into a standard error here.
        For Me.Bucket = 1 To lagCount
            ForecastStdErrors(Me.Bucket) = Math.Sqrt(ForecastStdErrors(Me.Bucket))
        Next

        ' A two-sided limit: Beta 0.05 gives probability 0.975 and a z near 1.96.
        CriticalProbability = 1.0# - Beta / 2.0#
        CriticalZ = MathHelper2.NormalQuantile(CriticalProbability)
        Residuals = New Double(SeriesLength) {}
        Mean = 0.0#

        For Me.Count = 1 To Position2
            ' In-sample points use the one-step standard error, while forecast step h beyond the
            ' data uses entry h.
            If (Me.Count <= Cell) Then
                UpperLimits(Me.Count) = Forecasts(Me.Count) + CriticalZ * ForecastStdErrors(1)
                LowerLimits(Me.Count) = Forecasts(Me.Count) - CriticalZ * ForecastStdErrors(1)
            Else
                ' ForecastStdErrors is read up to index ExtraCount here, so lagCount must be at least
                ' ExtraCount.
                UpperLimits(Me.Count) = Forecasts(Me.Count) + CriticalZ * ForecastStdErrors(Me.Count - Cell)
                LowerLimits(Me.Count) = Forecasts(Me.Count) - CriticalZ * ForecastStdErrors(Me.Count - Cell)
            End If
            ' With UseLog set the model works in base-10 logs, so forecasts and limits are raised
            ' back to the original scale after the limits are formed.
            If (UseLog = 1) Then
                Forecasts(Me.Count) = 10.0# ^ Forecasts(Me.Count)
                LowerLimits(Me.Count) = 10.0# ^ LowerLimits(Me.Count)
                UpperLimits(Me.Count) = 10.0# ^ UpperLimits(Me.Count)
            End If

            ' Residuals are taken only over the observed SeriesLength points, in the original
            ' scale, and summed into Mean.
            If (Me.Count <= SeriesLength) Then
                If (UseLog = 1) Then
                    Residuals(Me.Count) = 10.0# ^ Samples(Me.Count) - Forecasts(Me.Count)
                Else
                    Residuals(Me.Count) = Samples(Me.Count) - Forecasts(Me.Count)
                End If
                Mean = Mean + Residuals(Me.Count)
            End If

        Next

        Call AppHelpers.Tick()

        ' Guards the division when there are no observed points, leaving Mean at 0.
        If (SeriesLength > 0) Then
            Mean = Mean / SeriesLength
        End If

        Sequence = 1

    End Sub

    ''' <summary>
    ''' Least-squares fit of InitialValues against time index 1 to ObservationCount, computed in two
    ''' passes: one for the means, one for the centred cross products.
    ''' </summary>
    Private Sub ComputeRegression()
        TimeMean = 0.0#
        SeriesSum = 0.0#

        For Me.LastIndex = 1 To ObservationCount
            SeriesTerm = InitialValues(Me.LastIndex)
            TimeTerm = Me.LastIndex
            TimeMean = TimeMean + TimeTerm

            SeriesSum = SeriesSum + SeriesTerm

        Next

        Call AppHelpers.Tick()

        SeriesMean = SeriesSum / ObservationCount
        TimeMean = TimeMean / ObservationCount
        CrossProductSum = 0.0#
        TimeSumOfSquares = 0.0#
        SeriesSumOfSquares = 0.0#

        For Me.LastIndex = 1 To ObservationCount
            SeriesTerm = InitialValues(Me.LastIndex) - SeriesMean
            TimeTerm = Me.LastIndex - TimeMean
            CrossProductSum = CrossProductSum + TimeTerm * SeriesTerm

            TimeSumOfSquares = TimeSumOfSquares + TimeTerm * TimeTerm

            SeriesSumOfSquares = SeriesSumOfSquares + SeriesTerm * SeriesTerm

        Next

        TrendSlope = 0.0#

        If (TimeSumOfSquares > 0.000000001) Then
            ' With ObservationCount 1, TimeSumOfSquares is 0 and the slope stays 0. For values 2, 4, 6, the slope
            ' is 2 and the intercept 0.
            TrendSlope = CrossProductSum / TimeSumOfSquares
        End If

        ' The intercept makes the line pass through the point of both means.
        TrendIntercept = SeriesMean - TrendSlope * TimeMean

    End Sub

    Private Sub ComputeResiduals()
        ' Trend removal uses RankValues as the time axis rather than the loop index. With neither
        ' flag set, InitialValues is left unchanged.
        For Me.LastIndex = 1 To Marker
            If (RemoveTrend = 1) Then
                InitialValues(Me.LastIndex) = Samples(Me.LastIndex) - (TrendIntercept + TrendSlope * RankValues(Me.LastIndex))
            ElseIf (RemoveMean = 1) Then

                InitialValues(Me.LastIndex) = Samples(Me.LastIndex) - SeriesMean
            End If

        Next
    End Sub

    Private Sub RunIterations()
        DiffLag = 1

        For Me.Cycle = 1 To DiffOrder
            DifferenceSeries()

            ' Stops at the first pass that sets ErrorMessage, leaving the series partly
            ' differenced.
            If (Len(ErrorMessage) > 0) Then Exit Sub

        Next

        Call AppHelpers.Tick()

        DiffLag = SeasonalPeriod

        ' The DiffOrder passes at lag 1 run first, then the SeasonalDiffOrder passes at lag SeasonalPeriod.
        For Me.Cycle = 1 To SeasonalDiffOrder
            DifferenceSeries()

            If (Len(ErrorMessage) > 0) Then Exit Sub

        Next

    End Sub

    Private Sub DifferenceSeries()
        ' ObservationCount shrinks before the length check and stays reduced if the check fails.
        ObservationCount = ObservationCount - DiffLag
        ' Differencing must leave at least as many points as the total ARMA order; for example,
        ' total order 4 with 5 points at lag 1 leaves 4, which still passes.
        If (ObservationCount < ArOrder + MaOrder + SeasonalArOrder + SeasonalMaOrder) Then
            ErrorMessage = StringTable2.GetText(807484)
            Exit Sub
        End If

        For Me.LastIndex = 1 To ObservationCount
            ' An ascending in-place update is safe because each step reads index LastIndex +
            ' DiffLag, which has not yet been overwritten. For example, 3, 5, 9 at lag 1 becomes 2,
            ' 4, and ObservationCount drops to 2.
            InitialValues(Me.LastIndex) = InitialValues(Me.LastIndex + DiffLag) - InitialValues(Me.LastIndex)

        Next

    End Sub

End Class
End Namespace
