' Builds the per-point data for X-bar charts paired with a range or standard-deviation chart: it
' stores each point's values for export, sets the page titles, computes primary and secondary
' control limits, and marks points that break run rules. Each point belongs to the segment given
' by the absolute value of its Segment, and that segment's sigma and centre values come from
' OffsetMatrix, Mesh, Matrix and Transform. _chartParams.Mean is shared scratch: within one point
' it first holds the X-bar centre, then the range or deviation centre. Long loops report progress
' every 1000 points through AppHelpers.Tick and a note.
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ChartReportBuilder3

    '-------------------------------------------------------------------------------------------
    '-                                                                                         -
    '-   Run of X-Bar and Range (R or S) Charts
    '-                                                                                         -
    '-------------------------------------------------------------------------------------------

    Private Sub FillChartColumns()
        '******************************************************************
        '* Purpose: Run of X-Bar and Range (R or S) Charts            *
        '******************************************************************

        If Multiplier = 0 Then Exit Sub

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(49))
        ' Frequencies(1) is set once here, and every StoreResultValue call below receives the same
        ' Frequencies and Indices arrays.
        Frequencies(1) = 1

        ' ChartType serves only as the point index here, running from 1 to obscount.
        For ChartType = 1 To _chartParams.obscount
            If ChartType Mod 1000 = 0 Then
                Call AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & ChartType)
            End If

            ' Column 1 takes the subgroup mean, and column 2 takes the range when RangeChart is 0
            ' or the standard deviation otherwise; both are keyed by the point's Row.
            Call ExportHelpers.StoreResultValue(_xbarRecords(ChartType).xbar, 1, 1, _xbarRecords(ChartType).Row, Frequencies, Indices)
            If _chartParams.RangeChart = 0 Then Call ExportHelpers.StoreResultValue(_xbarRecords(ChartType).Range, 2, 1, _xbarRecords(ChartType).Row, Frequencies, Indices) Else Call ExportHelpers.StoreResultValue(_xbarRecords(ChartType).StandardDeviation, 2, 1, _xbarRecords(ChartType).Row, Frequencies, Indices)
        Next

    End Sub

    ''' <summary>
    ''' Fills the page title, the first caption line and, when a sub-title exists, the second line,
    ''' then clears the third.
    ''' </summary>
    Private Sub SetPttTitleLines()
        '******************************************************************
        '* Purpose: Get Titles for X-Bar and Range (R or S) Charts    *
        '******************************************************************

        HeKind.PageTitle.Title = AxisLabels(1)
        HeKind.PageTitle.Line1a = AxisLabels(19)
        HeKind.PageTitle.Line1b = Description
        ' With an empty sub-title, Line2a and Line2b keep whatever they held before.
        If _chartParams.ReportSubTitle > "" Then
            HeKind.PageTitle.Line2a = AxisLabels(122)
            HeKind.PageTitle.Line2b = _chartParams.ReportSubTitle
        End If
        HeKind.PageTitle.Line3a = ""
        HeKind.PageTitle.Line3b = ""

    End Sub

    ''' <summary>
    ''' Does nothing unless the primary or the secondary flag is set; a flag counts only when it
    ''' equals 1.
    ''' </summary>
    Private Sub ComputeControlLimits()
        '******************************************************************
        '* Purpose: Compute Limits for X-Bar chart              *
        '******************************************************************

        If _chartParams.PrimaryFlag + _chartParams.SecondaryFlag = 0 Then Exit Sub
        ' compute Limits for XBARs
        XLimitsMax = -1.7E+308
        ' Each minimum starts at +1.7E308 and each maximum at -1.7E308, so every real limit value
        ' lies between the starting minimum and maximum.
        XLimitsMin = -XLimitsMax
        RLimitsMax = -1.7E+308
        RLimitsMin = -RLimitsMax

        For _pointIndex = 1 To _chartParams.obscount
            If _pointIndex Mod 1000 = 0 Then
                Call AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
            End If

            ' A point with a Count of 0 or a segment of 0 gets no limits and keeps the values it
            ' already held.
            _currentIndex = System.Math.Abs(_xbarRecords(_pointIndex).Segment)
            If _xbarRecords(_pointIndex).Count > 0 And _currentIndex > 0 Then
                ' The sigma of a subgroup mean is the segment sigma divided by the square root of
                ' the subgroup size; for example, sigma 2 with Count 4 gives 1.
                LimitSigma = OffsetMatrix(_currentIndex, SigmaColumn) / Sqrt(_xbarRecords(_pointIndex).Count)
                ' The centre comes from Mesh column 1 when FixedMeanInt is 0, and from column 0
                ' otherwise.
                If _chartParams.FixedMeanInt = 0 Then _chartParams.Mean(_currentIndex) = Mesh(_currentIndex, 1) Else _chartParams.Mean(_currentIndex) = Mesh(_currentIndex, 0)

                If _chartParams.PrimaryFlag = 1 Then
                    ' For example, mean 10, PrimaryMult 3 and LimitSigma 1 give limits of 13 and 7.
                    Dispersion = _chartParams.PrimaryMult * LimitSigma
                    _xbarRecords(_pointIndex).XPriLimits.Upper = _chartParams.Mean(_currentIndex) + Dispersion
                    _xbarRecords(_pointIndex).XPriLimits.Lower = _chartParams.Mean(_currentIndex) - Dispersion
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).XPriLimits.Upper, XLimitsMin, XLimitsMax)
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).XPriLimits.Lower, XLimitsMin, XLimitsMax)
                End If

                If _chartParams.SecondaryFlag = 1 Then
                    Dispersion = _chartParams.SecondaryMult * LimitSigma
                    _xbarRecords(_pointIndex).XSecLimits.Upper = _chartParams.Mean(_currentIndex) + Dispersion
                    _xbarRecords(_pointIndex).XSecLimits.Lower = _chartParams.Mean(_currentIndex) - Dispersion
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).XSecLimits.Upper, XLimitsMin, XLimitsMax)
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).XSecLimits.Lower, XLimitsMin, XLimitsMax)
                End If

                ' Now compute limits for ranges (or std deviations)
                If _chartParams.RangeChart = 0 Then ' range

                    ' For a range chart the centre comes from Matrix. A full subgroup (Count =
                    ' MaxCount) uses the stored constant, and any other size gets its factor from
                    ' d3Compute; that factor scales the segment sigma.
                    _chartParams.Mean(_currentIndex) = Matrix(_currentIndex, SigmaColumn)
                    If _xbarRecords(_pointIndex).Count = _chartParams.MaxCount Then Gamma = _chartParams.ThirdMeanConstant Else Gamma = MathHelper2.d3Compute(_xbarRecords(_pointIndex).Count, Samples)
                    LimitSigma = Gamma * OffsetMatrix(_currentIndex, SigmaColumn)

                Else ' standard deviation

                    ' For an S chart a full subgroup uses the stored constant, while a smaller one
                    ' derives its factor from SubgroupC4 and SubgroupSdOfStdDev for that Count.
                    If _xbarRecords(_pointIndex).Count = _chartParams.MaxCount Then
                        Maximum = _chartParams.FirstMeanConstant
                    Else
                        StepX = MathHelper2.SubgroupC4(_xbarRecords(_pointIndex).Count)
                        Maximum = MathHelper2.SubgroupSdOfStdDev(_xbarRecords(_pointIndex).Count, StepX)
                    End If

                    _chartParams.Mean(_currentIndex) = Transform(_currentIndex, SigmaColumn)
                    LimitSigma = Maximum * OffsetMatrix(_currentIndex, SigmaColumn)
                End If

                If _chartParams.PrimaryFlag = 1 Then
                    Dispersion = _chartParams.PrimaryMult * LimitSigma
                    _xbarRecords(_pointIndex).Rprilimits.Upper = _chartParams.Mean(_currentIndex) + Dispersion
                    ' A range or standard deviation cannot be negative, so the lower limit is
                    ' clipped at zero; for example, centre 1 and dispersion 1.5 give a lower limit
                    ' of 0, not -0.5.
                    If _chartParams.Mean(_currentIndex) - Dispersion < 0 Then _xbarRecords(_pointIndex).Rprilimits.Lower = 0 Else _xbarRecords(_pointIndex).Rprilimits.Lower = _chartParams.Mean(_currentIndex) - Dispersion
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).Rprilimits.Upper, RLimitsMin, RLimitsMax)
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).Rprilimits.Lower, RLimitsMin, RLimitsMax)
                End If

                If _chartParams.SecondaryFlag = 1 Then
                    Dispersion = _chartParams.SecondaryMult * LimitSigma
                    _xbarRecords(_pointIndex).RSecLimits.Upper = _chartParams.Mean(_currentIndex) + Dispersion
                    If _chartParams.Mean(_currentIndex) - Dispersion < 0 Then _xbarRecords(_pointIndex).RSecLimits.Lower = 0 Else _xbarRecords(_pointIndex).RSecLimits.Lower = _chartParams.Mean(_currentIndex) - Dispersion
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).RSecLimits.Upper, RLimitsMin, RLimitsMax)
                    Call MathHelper.TestMaxMin(_xbarRecords(_pointIndex).RSecLimits.Lower, RLimitsMin, RLimitsMax)
                End If

            End If

        Next

        ' A final tick follows the loop, since the in-loop ticks only fire on multiples of 1000.
        Call AppHelpers.Tick()
    End Sub

    Private Sub CountRunExceptions()
        '******************************************************************
        '* Purpose:  Determine Runs for X-Bar and Range (R or S) Charts  *
        '******************************************************************

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(136))

        ' The count is reset here and then gains at most one per point on each pass.
        _chartParams.NumExceptions = 0

        ' TickIndex is the number of rule slots in Permutation to inspect: only the first when
        ' UseRuns is 0, and seven otherwise.
        If _chartParams.UseRuns = 0 Then TickIndex = 1 Else TickIndex = 7

        ' Segments are scanned one at a time, and the EWMA and moving-average state is reset
        ' before each one, so those accumulators never carry across segments.
        For _currentIndex = 1 To Iterations
            _chartParams.EwmaFirstFlag = 0
            _chartParams.Newma = 0
            _chartParams.NewmaR = 0
            _chartParams.Nma = 0

            For _pointIndex = 1 To _chartParams.obscount
                If _pointIndex Mod 1000 = 0 Then
                    Call AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                End If
                ' Only points in the current segment are evaluated, so on each pass the inner loop
                ' skips points from other segments.
                If _currentIndex = System.Math.Abs(_xbarRecords(_pointIndex).Segment) Then
                    Call ControlChartHelpers.EvaluateRunRules(_currentIndex, _pointIndex, SigmaColumn, _chartParams, Mesh, OffsetMatrix, Matrix, Transform, _xbarRecords, Permutation, _panel)

                    ' Only the lowest-numbered rule that fired is recorded, in Xruns when
                    ' ChartType is 1 and in Rruns otherwise.
                    For ItemIndex = 1 To TickIndex
                        If Permutation(ItemIndex) <> 0 Then
                            If _chartParams.ChartType = 1 Then _xbarRecords(_pointIndex).Xruns = ItemIndex Else _xbarRecords(_pointIndex).Rruns = ItemIndex
                            Exit For
                        End If
                    Next

                    ' A point counts as an exception when either run field is nonzero, including a
                    ' value the field held before this pass.
                    If _xbarRecords(_pointIndex).Xruns <> 0 Or _xbarRecords(_pointIndex).Rruns <> 0 Then
                        _chartParams.NumExceptions += 1
                    End If

                End If

            Next

            ' A tick follows each segment pass regardless of how many points it held.
            Call AppHelpers.Tick()
        Next

    End Sub

End Class
End Namespace
