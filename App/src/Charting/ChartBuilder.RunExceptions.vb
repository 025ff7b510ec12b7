' Computes per-point chart statistics, builds the report page title, derives control limits, and
' counts points that break run rules, all through state shared in class fields.
' ComputeXbarStatistics stores each point's mean in result slot 1, and its range or standard
' deviation in slot 2. ComputeControlLimits2 gives each point primary and secondary limits for the
' mean chart and for the range or deviation chart, and tracks the overall extremes of each chart.
' CountRunExceptions walks the points segment by segment, has EvaluateRunRules fill _runFlags,
' records the first rule that fires, and keeps a running exception count. Loop counters such as
' _pointIndex and Index are class fields rather than locals, so other members can see their
' values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Namespace Charting
Friend NotInheritable Partial Class ChartBuilder

    ''' <summary>
    ''' Does nothing when the result grid has no rows.
    ''' </summary>
    Private Sub ComputeXbarStatistics()
        If _gridRows = 0 Then
            Exit Sub
        End If

        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(49))
        ' Set once before the loop and passed unchanged to every StoreResultValue call.
        _rankOrder(1) = 1

        ' The class field _ticksPerAxis serves as the loop counter. Progress is reported every
        ' 1000 points.
        For _ticksPerAxis = 1 To _chartParams.obscount
            If _ticksPerAxis Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _ticksPerAxis)
            End If

            ExportHelpers.StoreResultValue(RuleFlags(_ticksPerAxis).xbar, 1, 1, RuleFlags(_ticksPerAxis).Row, _rankOrder, _gridIndices)

            ' RangeChart 0 stores the range in slot 2; any other value stores the standard
            ' deviation there.
            If _chartParams.RangeChart = 0 Then
                ExportHelpers.StoreResultValue(RuleFlags(_ticksPerAxis).Range, 2, 1, RuleFlags(_ticksPerAxis).Row, _rankOrder, _gridIndices)
            Else
                ExportHelpers.StoreResultValue(RuleFlags(_ticksPerAxis).StandardDeviation, 2, 1, RuleFlags(_ticksPerAxis).Row, _rankOrder, _gridIndices)
            End If
        Next
    End Sub

    Private Sub SetReportHeader()
        _currentCell.PageTitle.Title = _captionTexts(1)
        _currentCell.PageTitle.Line1a = _captionTexts(19)
        _currentCell.PageTitle.Line1b = _formulaText
        ' A string comparison with "" is true for any non-empty subtitle. Without a subtitle,
        ' Line2a and Line2b keep whatever they held before.
        If _chartParams.ReportSubTitle > "" Then
            _currentCell.PageTitle.Line2a = _captionTexts(122)
            _currentCell.PageTitle.Line2b = _chartParams.ReportSubTitle
        End If
        _currentCell.PageTitle.Line3a = ""
        _currentCell.PageTitle.Line3b = ""
    End Sub

    Private Sub ComputeControlLimits2()
        ' Skips all limit work when neither primary nor secondary limits are enabled.
        If _chartParams.PrimaryFlag + _chartParams.SecondaryFlag = 0 Then
            Exit Sub
        End If

        ' The max is seeded with the most negative value and the min with the most positive, so
        ' any real limit lies above the max seed and below the min seed.
        _xLimitsMax = -1.7E+308
        _xLimitsMin = -_xLimitsMax
        _rLimitsMax = -1.7E+308
        _rLimitsMin = -_rLimitsMax

        For _pointIndex = 1 To _chartParams.obscount
            If _pointIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
            End If

            ' The segment's sign is ignored. Index selects the segment's row in Sigmas,
            ' ReferenceCenters, Constants and Means. Points with a zero count or segment 0 get no
            ' limits.
            Index = System.Math.Abs(RuleFlags(_pointIndex).Segment)
            If RuleFlags(_pointIndex).Count > 0 And Index > 0 Then
                ' Standard error of the subgroup mean, for example sigma 2 and count 4 give 1.
                ' With PrimaryMult 3 and mean 10, the X limits become 7 and 13.
                _extraScale = Sigmas(Index, ColumnIndex) / System.Math.Sqrt(RuleFlags(_pointIndex).Count)

                ' FixedMeanInt 0 takes the center from column 1 of ReferenceCenters; any other
                ' value takes it from column 0.
                If _chartParams.FixedMeanInt = 0 Then
                    _chartParams.Mean(Index) = ReferenceCenters(Index, 1)
                Else
                    _chartParams.Mean(Index) = ReferenceCenters(Index, 0)
                End If

                If _chartParams.PrimaryFlag = 1 Then
                    _limitWidth = _chartParams.PrimaryMult * _extraScale
                    RuleFlags(_pointIndex).XPriLimits.Upper = _chartParams.Mean(Index) + _limitWidth
                    RuleFlags(_pointIndex).XPriLimits.Lower = _chartParams.Mean(Index) - _limitWidth
                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).XPriLimits.Upper, _xLimitsMin, _xLimitsMax)
                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).XPriLimits.Lower, _xLimitsMin, _xLimitsMax)
                End If

                If _chartParams.SecondaryFlag = 1 Then
                    _limitWidth = _chartParams.SecondaryMult * _extraScale
                    RuleFlags(_pointIndex).XSecLimits.Upper = _chartParams.Mean(Index) + _limitWidth
                    RuleFlags(_pointIndex).XSecLimits.Lower = _chartParams.Mean(Index) - _limitWidth
                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).XSecLimits.Upper, _xLimitsMin, _xLimitsMax)
                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).XSecLimits.Lower, _xLimitsMin, _xLimitsMax)
                End If

                ' From here on, Mean(Index) and _extraScale are overwritten for the second chart,
                ' so the X limits above must be computed first.
                If _chartParams.RangeChart = 0 Then
                    _chartParams.Mean(Index) = Constants(Index, ColumnIndex)

                    ' A point at MaxCount reuses the stored ThirdMeanConstant. Any other size has
                    ' D3Rout derive the factor from its own count.
                    If RuleFlags(_pointIndex).Count = _chartParams.MaxCount Then
                        _d3Value = _chartParams.ThirdMeanConstant
                    Else
                        _d3Value = MathHelper2.D3Rout(RuleFlags(_pointIndex).Count, CountFactors)
                    End If

                    ' Limit scale for the range chart is the factor times the segment sigma.
                    _extraScale = _d3Value * Sigmas(Index, ColumnIndex)
                Else
                    ' At MaxCount the stored constant is used. Other sizes derive the factor from
                    ' their own count.
                    If RuleFlags(_pointIndex).Count = _chartParams.MaxCount Then
                        CombinedSigma = _chartParams.FirstMeanConstant
                    Else
                        ' Spread comes from SubgroupSizeC4 for this count and is fed to F1Rout to
                        ' get the multiplier.
                        Spread = MathHelper2.SubgroupSizeC4(RuleFlags(_pointIndex).Count)
                        CombinedSigma = MathHelper2.F1Rout(RuleFlags(_pointIndex).Count, Spread)
                    End If
                    _chartParams.Mean(Index) = Means(Index, ColumnIndex)
                    _extraScale = CombinedSigma * Sigmas(Index, ColumnIndex)
                End If

                If _chartParams.PrimaryFlag = 1 Then
                    'update primary limits
                    _limitWidth = _chartParams.PrimaryMult * _extraScale
                    RuleFlags(_pointIndex).Rprilimits.Upper = _chartParams.Mean(Index) + _limitWidth
                    ' A range or deviation cannot be negative, so the lower limit is clipped, for
                    ' example mean 2 and width 3 give lower 0 and upper 5.
                    If _chartParams.Mean(Index) - _limitWidth < 0 Then
                        RuleFlags(_pointIndex).Rprilimits.Lower = 0
                    Else
                        RuleFlags(_pointIndex).Rprilimits.Lower = _chartParams.Mean(Index) - _limitWidth
                    End If

                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).Rprilimits.Upper, _rLimitsMin, _rLimitsMax)
                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).Rprilimits.Lower, _rLimitsMin, _rLimitsMax)
                End If

                If _chartParams.SecondaryFlag = 1 Then
                    'update secondary limits
                    _limitWidth = _chartParams.SecondaryMult * _extraScale
                    RuleFlags(_pointIndex).RSecLimits.Upper = _chartParams.Mean(Index) + _limitWidth
                    ' Same zero clipping as for the primary limits.
                    If _chartParams.Mean(Index) - _limitWidth < 0 Then
                        RuleFlags(_pointIndex).RSecLimits.Lower = 0
                    Else
                        RuleFlags(_pointIndex).RSecLimits.Lower = _chartParams.Mean(Index) - _limitWidth
                    End If

                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).RSecLimits.Upper, _rLimitsMin, _rLimitsMax)
                    MathHelper.StrikeArrayMinMax(RuleFlags(_pointIndex).RSecLimits.Lower, _rLimitsMin, _rLimitsMax)
                End If
            End If
        Next
        ' Final progress tick after the last point.
        AppHelpers.Tick()
    End Sub

    Private Sub CountRunExceptions()
        ' detect runs of points for first type of run
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(136))
        ' The count is reset here and accumulates across every segment pass.
        _chartParams.NumExceptions = 0
        ' UseRuns 0 checks only rule 1; otherwise rules 1 through 7 are checked in order.
        If _chartParams.UseRuns = 0 Then
            _rulerIndex = 1
        Else
            _rulerIndex = 7
        End If

        For Index = 1 To SampleCount
            ' The EWMA and moving-average state is cleared for each segment, so one segment's
            ' history does not carry into the next.
            _chartParams.EwmaFirstFlag = 0
            _chartParams.Newma = 0
            _chartParams.NewmaR = 0
            _chartParams.Nma = 0

            For _pointIndex = 1 To _chartParams.obscount

                If _pointIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                End If

                ' Every point is scanned on each segment pass, but only points in the current
                ' segment are evaluated, giving SampleCount times obscount iterations.
                If Index = System.Math.Abs(RuleFlags(_pointIndex).Segment) Then

                    ControlChartHelpers.EvaluateRunRules(Index, _pointIndex, ColumnIndex, _chartParams, ReferenceCenters, Sigmas, Constants, Means, RuleFlags, _runFlags, _panelForm)

                    For _runIndex = 1 To _rulerIndex
                        ' The lowest-numbered rule that fires wins. Its number goes to Xruns when
                        ' ChartType is 1, otherwise to Rruns.
                        If _runFlags(_runIndex) <> 0 Then 'rule applies?
                            If _chartParams.ChartType = 1 Then
                                RuleFlags(_pointIndex).Xruns = _runIndex
                            Else
                                RuleFlags(_pointIndex).Rruns = _runIndex
                            End If
                            Exit For
                        End If
                    Next _runIndex

                    ' A point flagged on either chart counts once.
                    If RuleFlags(_pointIndex).Xruns <> 0 Or RuleFlags(_pointIndex).Rruns <> 0 Then
                        _chartParams.NumExceptions = _chartParams.NumExceptions + 1
                    End If
                End If

            Next _pointIndex
            AppHelpers.Tick()
        Next Index
    End Sub
End Class

End Namespace
