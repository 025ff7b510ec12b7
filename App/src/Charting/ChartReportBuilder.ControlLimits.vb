' Writes each row's xbar and its range or standard deviation into a result table, sets the report
' page titles, computes per-bar control limits for both the mean chart and the range or
' standard-deviation chart, and counts run-rule exceptions. All the methods work on shared class
' state: the Bars array indexed 1 to Parameters.obscount, Parameters, SigmaTable, the center and
' factor tables, and ColumnIndex. ComputeControlLimits writes the primary and secondary limits
' into each bar and widens the min/max trackers. CountRunExceptions records the run flags and
' exception totals. Long loops tick and post a progress note every 1000 rows.
Namespace Charting
    Partial Friend NotInheritable Class ChartReportBuilder

        Private Sub FillXbarValues()
            'Sets the xbar of each row and its range or standard deviation
            If NotesEnabled = 0 Then Return
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(49))
            ' RowFlags(1) is set once before the loop and then passed to every StoreResultValue
            ' call.
            RowFlags(1) = 1
            For XbarIndex = 1 To Parameters.obscount
                ' This fires at rows 1000, 2000 and so on, so a run of fewer than 1000 rows posts
                ' no progress note.
                If XbarIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(XbarIndex))
                End If

                'Set xbar(i)
                ExportHelpers.StoreResultValue(Bars(XbarIndex).xbar, 1, 1, Bars(XbarIndex).Row, RowFlags, RunTable)

                ' Result column 2 holds the range when RangeChart is 0 and the standard deviation
                ' for any other value, matching the branch in ComputeControlLimits.
                If Parameters.RangeChart = 0 Then
                    ExportHelpers.StoreResultValue(Bars(XbarIndex).Range, 2, 1, Bars(XbarIndex).Row, RowFlags, RunTable)
                Else
                    ExportHelpers.StoreResultValue(Bars(XbarIndex).StandardDeviation, 2, 1, Bars(XbarIndex).Row, RowFlags, RunTable)
                End If
            Next 'XbarIndex
        End Sub

        Private Sub SetReportTitles()
            Report.PageTitle.Title = Messages(1) '"Quality Control X-Bar Chart"
            Report.PageTitle.Line1a = Messages(19)
            Report.PageTitle.Line1b = ReportSubject
            ' The second title line is only set when a subtitle is given; otherwise Line2a and
            ' Line2b keep whatever they already held.
            If Parameters.ReportSubTitle > "" Then
                Report.PageTitle.Line2a = Messages(122) 'categories
                Report.PageTitle.Line2b = Parameters.ReportSubTitle
            End If
            ' The third title line is always cleared.
            Report.PageTitle.Line3a = ""
            Report.PageTitle.Line3b = ""
        End Sub

        Private Sub ComputeControlLimits()
            'Sets control limits
            If Parameters.PrimaryFlag + Parameters.SecondaryFlag = 0 Then Return 'no control limits computed.

            ' The max trackers start near the most negative double and the min trackers near the
            ' most positive, so they begin at opposite extremes before any limit is tracked.
            XbarMaxValue = -1.7E+308
            XbarMinValue = -XbarMaxValue
            RangeMaxValue = -1.7E+308
            RangeMinValue = -RangeMaxValue
            For CurrentIndex = 1 To Parameters.obscount
                If CurrentIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentIndex))
                End If

                ' Segment may be negative; only its magnitude selects the group. Bars with a zero
                ' count or group 0 get no new limits.
                GroupIndex = Math.Abs(Bars(CurrentIndex).Segment)
                If Bars(CurrentIndex).Count > 0 And GroupIndex > 0 Then

                    ' This is the standard error of the bar mean, sigma over the square root of
                    ' the count. For example, a sigma of 2.0 with a count of 4 gives 1.0, and a
                    ' PrimaryMult of 3 then gives limits of mean ± 3.
                    SigmaValue = SigmaTable(GroupIndex, ColumnIndex) / Math.Sqrt(Bars(CurrentIndex).Count)
                    'Compute mean
                    If Parameters.FixedMeanInt = 0 Then
                        ' Parameters.Mean(GroupIndex) is overwritten again below with the range or
                        ' standard-deviation center. After the loop it therefore holds that
                        ' center, not the xbar center.
                        Parameters.Mean(GroupIndex) = _centerTable(GroupIndex, 1)
                    Else
                        Parameters.Mean(GroupIndex) = _centerTable(GroupIndex, 0)
                    End If

                    'compute xprilimits
                    If Parameters.PrimaryFlag = 1 Then
                        LimitWidth = Parameters.PrimaryMult * SigmaValue
                        Bars(CurrentIndex).XPriLimits.Upper = Parameters.Mean(GroupIndex) + LimitWidth
                        Bars(CurrentIndex).XPriLimits.Lower = Parameters.Mean(GroupIndex) - LimitWidth
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).XPriLimits.Upper, XbarMinValue, XbarMaxValue)
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).XPriLimits.Lower, XbarMinValue, XbarMaxValue)
                    End If

                    'compute xseclimits
                    If Parameters.SecondaryFlag = 1 Then
                        LimitWidth = Parameters.SecondaryMult * SigmaValue
                        Bars(CurrentIndex).XSecLimits.Upper = Parameters.Mean(GroupIndex) + LimitWidth
                        Bars(CurrentIndex).XSecLimits.Lower = Parameters.Mean(GroupIndex) - LimitWidth
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).XSecLimits.Upper, XbarMinValue, XbarMaxValue)
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).XSecLimits.Lower, XbarMinValue, XbarMaxValue)
                    End If

                    If Parameters.RangeChart = 0 Then
                        ' From here SigmaValue and Mean describe the dispersion chart, and the
                        ' limit code below reuses them.
                        Parameters.Mean(GroupIndex) = RangeFactors(GroupIndex, ColumnIndex)

                        'Determine d3
                        If Bars(CurrentIndex).Count = Parameters.MaxCount Then
                            D3Factor = Parameters.ThirdMeanConstant
                        Else
                            D3Factor = MathHelper2.D3Constant(Bars(CurrentIndex).Count, CountTable)
                        End If

                        SigmaValue = D3Factor * SigmaTable(GroupIndex, ColumnIndex)
                    Else
                        'use sdbar
                        If Bars(CurrentIndex).Count = Parameters.MaxCount Then
                            F1Factor = Parameters.FirstMeanConstant
                        Else
                            ' The standard-deviation factor for a short subgroup is built in two
                            ' steps: an argument is first computed from the count and then passed
                            ' on.
                            CountSigma = MathHelper2.SigmaArgument(Bars(CurrentIndex).Count)
                            F1Factor = MathHelper2.F1Constant(Bars(CurrentIndex).Count, CountSigma)
                        End If

                        Parameters.Mean(GroupIndex) = AltMeanTable(GroupIndex, ColumnIndex)
                        SigmaValue = F1Factor * SigmaTable(GroupIndex, ColumnIndex)
                    End If

                    'compute rprilimits
                    If Parameters.PrimaryFlag = 1 Then
                        LimitWidth = Parameters.PrimaryMult * SigmaValue
                        Bars(CurrentIndex).Rprilimits.Upper = Parameters.Mean(GroupIndex) + LimitWidth
                        ' A range or standard deviation cannot be negative, so the lower limit is
                        ' clamped at 0. For example, a center of 2 with a width of 3 gives −1,
                        ' which becomes 0.
                        If Parameters.Mean(GroupIndex) - LimitWidth < 0 Then
                            Bars(CurrentIndex).Rprilimits.Lower = 0
                        Else
                            Bars(CurrentIndex).Rprilimits.Lower = Parameters.Mean(GroupIndex) - LimitWidth
                        End If
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).Rprilimits.Upper, RangeMinValue, RangeMaxValue)
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).Rprilimits.Lower, RangeMinValue, RangeMaxValue)
                    End If

                    'compute rseclimits
                    If Parameters.SecondaryFlag = 1 Then
                        LimitWidth = Parameters.SecondaryMult * SigmaValue
                        Bars(CurrentIndex).RSecLimits.Upper = Parameters.Mean(GroupIndex) + LimitWidth
                        ' This applies the same zero clamp to the secondary dispersion limits.
                        If Parameters.Mean(GroupIndex) - LimitWidth < 0 Then
                            Bars(CurrentIndex).RSecLimits.Lower = 0
                        Else
                            Bars(CurrentIndex).RSecLimits.Lower = Parameters.Mean(GroupIndex) - LimitWidth
                        End If
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).RSecLimits.Upper, RangeMinValue, RangeMaxValue)
                        MathHelper.TrackLimitRange(Bars(CurrentIndex).RSecLimits.Lower, RangeMinValue, RangeMaxValue)
                    End If
                End If
            Next 'CurrentIndex
            ' This final tick also covers runs of fewer than 1000 rows.
            AppHelpers.Tick()
        End Sub

        Private Sub CountRunExceptions()
            'Determines runs and the number of exceptions
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(136))
            Parameters.NumExceptions = 0
            If Parameters.UseRuns = 0 Then
                ' With runs disabled only RunFlags(1) is checked; otherwise flags 1 to 7 are
                ' checked.
                RunLimit = 1
            Else
                RunLimit = 7
            End If
            For GroupIndex = 1 To GroupCount2
                ' The moving-average state is reset at the start of each group, so each segment's
                ' evaluation starts fresh.
                Parameters.EwmaFirstFlag = 0
                Parameters.Newma = 0
                Parameters.NewmaR = 0
                Parameters.Nma = 0

                For CurrentIndex = 1 To Parameters.obscount
                    If CurrentIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentIndex))
                    End If
                    ' Every row is scanned once per group, so the cost is GroupCount2 × obscount.
                    ' Each bar is handled only in the pass for its own group.
                    If GroupIndex <> Math.Abs(Bars(CurrentIndex).Segment) Then Continue For

                    ControlChartHelpers.EvaluateRunRules(GroupIndex, CurrentIndex, ColumnIndex, Parameters, _centerTable, SigmaTable, RangeFactors, AltMeanTable, Bars, RunFlags, Panel)

                    ' The lowest-numbered nonzero flag wins and is stored in Xruns or Rruns,
                    ' depending on ChartType.
                    For RunIndex = 1 To RunLimit
                        If RunFlags(RunIndex) <> 0 Then
                            If Parameters.ChartType = 1 Then
                                Bars(CurrentIndex).Xruns = RunIndex
                            Else
                                Bars(CurrentIndex).Rruns = RunIndex
                            End If
                            Exit For
                        End If
                    Next 'RunIndex

                    ' A bar adds one exception if either run field is nonzero, including a value
                    ' stored in the field this pass did not write.
                    If Bars(CurrentIndex).Xruns <> 0 Or Bars(CurrentIndex).Rruns <> 0 Then
                        Parameters.NumExceptions += 1
                    End If
                Next 'CurrentIndex
                AppHelpers.Tick()
            Next 'GroupIndex
        End Sub
    End Class
End Namespace
