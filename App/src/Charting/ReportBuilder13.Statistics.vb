' Turns the per-observation subgroup records in _bars into histogram dialogs, stored result cells,
' report page titles and per-observation control limits. Segment numbers on each bar decide
' grouping: histograms pool or split the raw data by segment, and ComputeControlLimits uses the
' absolute segment number as the row into the sigma, center, range and sd tables.
' ComputeControlLimits overwrites _chartParams.Mean per segment as scratch, first with the mean
' center and then with the range or sd center. It also fills two pairs of bound fields, one pair
' for the mean-chart limits and one for the range or sd limits.
Namespace Charting

Partial Friend NotInheritable Class ReportBuilder13

#Region " Locals "

#End Region

    ''' <summary>
    ''' Builds histograms from every raw value of the bars, either pooled into one histogram or one
    ''' histogram per segment. It does nothing beyond the note when ShowHistogram is zero.
    ''' </summary>
    Private Sub RunHistogramCalculation()
        Dim allValues() As Double
        Dim allCount As Integer
        Dim segmentValues() As Double
        Dim segmentCount As Integer
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(723028))
        If _chartParams.ShowHistogram <> 0 Then
            ' Colour slot 2 is the one passed to ShowHistogram as the bar colour index.
            _bufferIndex = 2
            Select Case _chartParams.CalcRows.NumSegments
                Case 0, 1
                    ' Sized for NumVars values per observation and filled from index 1, so element
                    ' 0 stays unused.
                    ReDim allValues(_chartParams.NumVars * _chartParams.obscount)
                    allCount = 0
                    For _observationIndex = 1 To _chartParams.obscount
                        ' Only bars with a positive segment are pooled; bars with zero or negative
                        ' segment are left out of the histogram.
                        If _bars(_observationIndex).Segment > 0 Then
                            For _itemIndex = 1 To _bars(_observationIndex).NumRawData
                                allCount = allCount + 1
                                allValues(allCount) = _bars(_observationIndex).RawData(_itemIndex)
                            Next
                        End If
                    Next
                    ' Trims the array to the values actually collected; with no qualifying bars
                    ' allCount is 0 and only element 0 remains.
                    ReDim Preserve allValues(allCount)
                    PlotDialogs.ShowHistogram("", _channels(20).Values(0), CInt(_channels(21).Values(0)), _channels(20).Number, _colorIndices(_bufferIndex), _rowLabelTable, allCount, allValues, StringTable2.GetText(39110), StringTable2.GetText(173078), _panel)
                Case Else
                    ' Each segment gets a freshly sized buffer, so values from earlier segments
                    ' never carry over.
                    For _segmentNumber = 1 To _chartParams.CalcRows.NumSegments
                        ReDim segmentValues(_chartParams.NumVars * _chartParams.obscount)
                        ' The title suffix depends on input type first: when InputType is 1 it
                        ' shows the segment's first and last row numbers, and StageType is
                        ' consulted only otherwise.
                        If _chartParams.InputType = 1 Then
                            _segmentLabel = StringTable2.GetText(819999) & _errorText & StringTable2.GetText(50052) & CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) & StringTable2.GetText(819697) & CStr(_chartParams.CalcRows.RLast(_segmentNumber)) & _baseLabel
                        ElseIf _chartParams.StageType = 1 Then
                            _segmentLabel = _baseLabel & StringTable2.GetText(820110) & CStr(_segmentNumber)
                        Else
                            _segmentLabel = _baseLabel
                        End If
                        segmentCount = 0
                        For _observationIndex = 1 To _chartParams.obscount
                            ' Matches the segment exactly, so bars with negative segment numbers
                            ' never appear in any per-segment histogram.
                            If _bars(_observationIndex).Segment = _segmentNumber Then
                                For _itemIndex = 1 To _bars(_observationIndex).NumRawData
                                    segmentCount = segmentCount + 1
                                    segmentValues(segmentCount) = _bars(_observationIndex).RawData(_itemIndex)
                                Next
                            End If
                        Next
                        ReDim Preserve segmentValues(segmentCount)
                        PlotDialogs.ShowHistogram("", _channels(20).Values(0), CInt(_channels(21).Values(0)), _channels(20).Number, _colorIndices(_bufferIndex), _rowLabelTable, segmentCount, segmentValues, StringTable2.GetText(39110) & _segmentLabel, StringTable2.GetText(173078), _panel)
                    Next
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Writes each observation's subgroup results into _cellMatrix at the bar's Row, with the mean
    ''' first and then a spread value. Skipped entirely when there are no cells.
    ''' </summary>
    Private Sub CalculateSubgroupStatistics()
        If _cellCount = 0 Then
            Exit Sub
        End If
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _columnLabels(49))
        ' The first entry of _fillIndices is set to 1 before any StoreResultValue call that
        ' receives it.
        _fillIndices(1) = 1
        For _processedCount = 1 To _chartParams.obscount
            ' Every 1000th observation ticks the application and logs the running count, e.g. at
            ' 1000, 2000, 3000.
            If _processedCount Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_processedCount))
            End If
            ExportHelpers.StoreResultValue(_bars(_processedCount).xbar, 1, 1, _bars(_processedCount).Row, _fillIndices, _cellMatrix)
            ' RangeChart 0 stores the subgroup range as the second value; any other value stores
            ' the standard deviation instead.
            If _chartParams.RangeChart = 0 Then
                ExportHelpers.StoreResultValue(_bars(_processedCount).Range, 2, 1, _bars(_processedCount).Row, _fillIndices, _cellMatrix)
            Else
                ExportHelpers.StoreResultValue(_bars(_processedCount).StandardDeviation, 2, 1, _bars(_processedCount).Row, _fillIndices, _cellMatrix)
            End If
        Next
    End Sub

    Private Sub SetReportTitles()
        Report.PageTitle.Title = _columnLabels(1)
        Report.PageTitle.Line1a = _columnLabels(19)
        Report.PageTitle.Line1b = _sourceName
        ' A non-empty subtitle compares greater than the empty string, so the second title line is
        ' filled only when a subtitle exists; otherwise Line2 keeps whatever it held.
        If _chartParams.ReportSubTitle > "" Then
            Report.PageTitle.Line2a = _columnLabels(122)
            Report.PageTitle.Line2b = _chartParams.ReportSubTitle
        End If
        ' The third title line is always cleared.
        Report.PageTitle.Line3a = ""
        Report.PageTitle.Line3b = ""
    End Sub

    ''' <summary>
    ''' Computes primary and secondary limits for the mean chart and for the range or sd chart on
    ''' every bar with data. It returns at once when the primary and secondary flags sum to zero.
    ''' </summary>
    Private Sub ComputeControlLimits()
        If _chartParams.PrimaryFlag + _chartParams.SecondaryFlag = 0 Then
            Exit Sub
        End If
        ' Each pair is seeded at opposite ends of the Double range, _errorBound low and
        ' _confidence high, before every limit is passed to TrackExtremes with them.
        _errorBound = -1.7E+308
        _confidence = -_errorBound
        _rUpperExtreme = -1.7E+308
        _intercept = -_rUpperExtreme
        For _observationIndex = 1 To _chartParams.obscount
            If _observationIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_observationIndex))
            End If
            ' Negative segment numbers use the same table row as their positive value, e.g.
            ' segment -2 reads row 2.
            _segmentNumber = Math.Abs(_bars(_observationIndex).Segment)
            ' Bars with zero count or segment 0 get no limits, which also avoids dividing by the
            ' square root of zero below.
            If _bars(_observationIndex).Count > 0 And _segmentNumber > 0 Then
                ' Spread of the subgroup mean: sigma 2 with count 4 gives 2 / 2 = 1, so
                ' PrimaryMult 3 yields limits at mean ± 3.
                _aspectRatio = _sigmaTable(_segmentNumber, _sigmaColumn) / Math.Sqrt(_bars(_observationIndex).Count)
                ' FixedMeanInt chooses column 1 of _centerTable when zero and column 0 otherwise.
                If _chartParams.FixedMeanInt = 0 Then
                    _chartParams.Mean(_segmentNumber) = _centerTable(_segmentNumber, 1)
                Else
                    _chartParams.Mean(_segmentNumber) = _centerTable(_segmentNumber, 0)
                End If
                If _chartParams.PrimaryFlag = 1 Then
                    _limitWidth = _chartParams.PrimaryMult * _aspectRatio
                    _bars(_observationIndex).XPriLimits.Upper = _chartParams.Mean(_segmentNumber) + _limitWidth
                    _bars(_observationIndex).XPriLimits.Lower = _chartParams.Mean(_segmentNumber) - _limitWidth
                    MathHelper.TrackExtremes(_bars(_observationIndex).XPriLimits.Upper, _confidence, _errorBound)
                    MathHelper.TrackExtremes(_bars(_observationIndex).XPriLimits.Lower, _confidence, _errorBound)
                End If
                If _chartParams.SecondaryFlag = 1 Then
                    _limitWidth = _chartParams.SecondaryMult * _aspectRatio
                    _bars(_observationIndex).XSecLimits.Upper = _chartParams.Mean(_segmentNumber) + _limitWidth
                    _bars(_observationIndex).XSecLimits.Lower = _chartParams.Mean(_segmentNumber) - _limitWidth
                    MathHelper.TrackExtremes(_bars(_observationIndex).XSecLimits.Upper, _confidence, _errorBound)
                    MathHelper.TrackExtremes(_bars(_observationIndex).XSecLimits.Lower, _confidence, _errorBound)
                End If
                ' Mean(segment) is overwritten here with the range-chart center; the mean-chart
                ' value is no longer needed because the X limits are already stored.
                If _chartParams.RangeChart = 0 Then
                    _chartParams.Mean(_segmentNumber) = _rangeTable(_segmentNumber, _sigmaColumn)
                    ' A full-size subgroup uses the precomputed constant; smaller subgroups look
                    ' their factor up by count in ControlFactorTable.
                    If _bars(_observationIndex).Count = _chartParams.MaxCount Then
                        _d3Factor = _chartParams.ThirdMeanConstant
                    Else
                        _d3Factor = MathHelper2.LookupFactor(_bars(_observationIndex).Count, ControlFactorTable)
                    End If
                    _aspectRatio = _d3Factor * _sigmaTable(_segmentNumber, _sigmaColumn)
                Else
                    ' Same full-size shortcut for the sd chart; other counts derive the factor
                    ' from AdjustCount and SigmaFactor.
                    If _bars(_observationIndex).Count = _chartParams.MaxCount Then
                        CurrentFactor = _chartParams.FirstMeanConstant
                    Else
                        AdjustedSigma = MathHelper2.AdjustCount(_bars(_observationIndex).Count)
                        CurrentFactor = MathHelper2.SigmaFactor(_bars(_observationIndex).Count, AdjustedSigma)
                    End If
                    _chartParams.Mean(_segmentNumber) = _sdTable(_segmentNumber, _sigmaColumn)
                    _aspectRatio = CurrentFactor * _sigmaTable(_segmentNumber, _sigmaColumn)
                End If
                If _chartParams.PrimaryFlag = 1 Then
                    _limitWidth = _chartParams.PrimaryMult * _aspectRatio
                    _bars(_observationIndex).Rprilimits.Upper = _chartParams.Mean(_segmentNumber) + _limitWidth
                    ' Range and sd limits cannot go below zero: center 4 with width 6 gives upper
                    ' 10 and lower clamped to 0.
                    If _chartParams.Mean(_segmentNumber) - _limitWidth < 0 Then
                        _bars(_observationIndex).Rprilimits.Lower = 0
                    Else
                        _bars(_observationIndex).Rprilimits.Lower = _chartParams.Mean(_segmentNumber) - _limitWidth
                    End If
                    MathHelper.TrackExtremes(_bars(_observationIndex).Rprilimits.Upper, _intercept, _rUpperExtreme)
                    MathHelper.TrackExtremes(_bars(_observationIndex).Rprilimits.Lower, _intercept, _rUpperExtreme)
                End If
                If _chartParams.SecondaryFlag = 1 Then
                    _limitWidth = _chartParams.SecondaryMult * _aspectRatio
                    _bars(_observationIndex).RSecLimits.Upper = _chartParams.Mean(_segmentNumber) + _limitWidth
                    If _chartParams.Mean(_segmentNumber) - _limitWidth < 0 Then
                        _bars(_observationIndex).RSecLimits.Lower = 0
                    Else
                        _bars(_observationIndex).RSecLimits.Lower = _chartParams.Mean(_segmentNumber) - _limitWidth
                    End If
                    MathHelper.TrackExtremes(_bars(_observationIndex).RSecLimits.Upper, _intercept, _rUpperExtreme)
                    MathHelper.TrackExtremes(_bars(_observationIndex).RSecLimits.Lower, _intercept, _rUpperExtreme)
                End If
            End If
        Next
        ' Final tick after the loop, since the in-loop tick only fires on multiples of 1000.
        AppHelpers.Tick()
    End Sub

End Class

End Namespace
