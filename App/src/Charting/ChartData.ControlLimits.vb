' Computes per-subgroup control limits for the mean chart and for the range or standard-deviation
' chart, writes each subgroup's statistics to result cells, fills the report page title, and
' builds the EWMA plot from limits and centers held on each subgroup. ComputeControlLimits writes
' the X and R limits into _subgroups and widens shared running bounds; BuildChartData reads
' EwmaRbar, ErLimits and rcenter from the same subgroups and hands ten plot lines to
' AxisLayoutModule.EditQCPlot. Loop counters such as _pointIndex are class fields, and
' _parameters.Mean is overwritten for each point, so these methods share and change that state.
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ChartData

    Private Sub BuildChartData()
        Dim nwv, sdi As Integer
        Dim Labels As ChartStructures.LabelSubstitutesType
        Dim j As Integer

        ' With no observations nothing is built and the labels stay unset.
        If _parameters.obscount < 1 Then Exit Sub
        Try

            Dim Plotlines(9) As AxisLayoutModule.QCPlotLineDataType
            For j = 0 To 9
                Plotlines(j).Reset(1)
            Next
            nwv = 84
            sdi = 85


            For _pointIndex = 1 To _parameters.obscount
                If _parameters.PrimaryFlag = 0 Then
                    ' When PrimaryFlag is 0 the flag argument is always True; the other branch
                    ' passes a computed flag instead.
                    AxisLayoutModule.AddLimitLine(_pointIndex, _subgroups(_pointIndex).EwmaRbar, -1.7E+308, -1.7E+308, True, Plotlines(1).Groups(1), _subgroups(_pointIndex).Rruns, _pointCodes(_pointIndex), _axisNames(_pointIndex))
                Else
                    ' The flag is True only when EwmaRbar lies strictly outside ErLimits: with
                    ' Upper 5, a value of 5.2 gives True and exactly 5 gives False.
                    AxisLayoutModule.AddLimitLine(_pointIndex, _subgroups(_pointIndex).EwmaRbar, -1.7E+308, -1.7E+308, (_subgroups(_pointIndex).EwmaRbar > _subgroups(_pointIndex).ErLimits.Upper) Or (_subgroups(_pointIndex).EwmaRbar < _subgroups(_pointIndex).ErLimits.Lower), Plotlines(1).Groups(1), _subgroups(_pointIndex).Rruns, _pointCodes(_pointIndex), _axisNames(_pointIndex))
                End If
                If _parameters.PrimaryFlag <> 0 Then
                    AxisLayoutModule.AddDataPoint(_pointIndex, _subgroups(_pointIndex).ErLimits.Lower, _subgroups(_pointIndex).ErLimits.Upper, Plotlines(4).Groups(1))
                End If
                ' The center comes from rcenter at the absolute segment, so a negative segment
                ' uses the same center as its positive counterpart.
                AxisLayoutModule.AddDataPoint(_pointIndex, _parameters.rcenter(Abs(_subgroups(_pointIndex).Segment)), Plotlines(2).Groups(1))

            Next

            'Label plot line
            If _parameters.RangeChart = 0 Then
                ' The Y label text depends on whether the chart is a range or a standard-deviation
                ' chart.
                Labels.Y = StringTable2.GetText(434112)
            Else
                Labels.Y = StringTable2.GetText(874729)
            End If


            If _parameters.LabelVar > 0 Then
                Labels.X = _labelNames2(_labelIndex)
            Else
                Labels.X = StringTable2.GetText(83544)
            End If

            ' The title reuses the Y label with a fixed suffix appended.
            Labels.T = Labels.Y & StringTable2.GetText(358464)
            Labels.G = StringTable2.GetText(24170)
            Labels.XVarDataType = _parameters.LabelVarDataType

            Call AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.Ewma, _parameters.obscount, Plotlines, Labels, nwv, sdi, _chartIndexes(_chartIndex), _labelTexts, _errorCount, _noteText, _axisSets, _panel, 0)


        Catch em As Exception
            ' Any exception while building, including an out-of-range subgroup or code index,
            ' leaves only this message; the partly filled plot lines are dropped.
            _errorMessage = StringTable2.GetText(874750)
        End Try

    End Sub

    ''' <summary>
    ''' Writes each subgroup's mean to result column 1 and, in column 2, its range or its standard
    ''' deviation depending on RangeChart, placed at the subgroup's Row.
    ''' </summary>
    Private Sub UpdateSubgroupValues()

        ' Nothing is written when _finalCount is zero.
        If _finalCount = 0 Then Exit Sub

        Call RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(49))
        ' _mapIndices is passed to every StoreResultValue call below, so its first entry is set
        ' before the loop.
        _mapIndices(1) = 1

        For _convergenceCount = 1 To _parameters.obscount
            ' A progress note is added every 1000 subgroups: 2500 observations give notes at 1000
            ' and 2000.
            If _convergenceCount Mod 1000 = 0 Then
                AppHelpers.Tick()
                Call RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_convergenceCount))
            End If

            ExportHelpers.StoreResultValue(_subgroups(_convergenceCount).xbar, 1, 1, _subgroups(_convergenceCount).Row, _mapIndices, _cellIndices)
            If _parameters.RangeChart = 0 Then
                ExportHelpers.StoreResultValue(_subgroups(_convergenceCount).Range, 2, 1, _subgroups(_convergenceCount).Row, _mapIndices, _cellIndices)
            Else
                ExportHelpers.StoreResultValue(_subgroups(_convergenceCount).StandardDeviation, 2, 1, _subgroups(_convergenceCount).Row, _mapIndices, _cellIndices)
            End If
        Next
    End Sub

    Private Sub SetReportTitles()

        _heType.PageTitle.Title = _messages(1)
        _heType.PageTitle.Line1a = _messages(19)
        _heType.PageTitle.Line1b = _outputPath

        If _parameters.ReportSubTitle > "" Then
            _heType.PageTitle.Line2a = _messages(122)
            _heType.PageTitle.Line2b = _parameters.ReportSubTitle
        End If

        _heType.PageTitle.Line3a = ""
        _heType.PageTitle.Line3b = ""

    End Sub

    Private Sub ComputeControlLimits()

        ' With both flags zero nothing is recomputed, and the four running bounds keep their
        ' earlier values.
        If _parameters.PrimaryFlag + _parameters.SecondaryFlag = 0 Then Exit Sub

        ' Each minimum starts at +1.7E+308 and each maximum at -1.7E+308, so any limit of ordinary
        ' size lies inside them.
        _xLimitsMax = -1.7E+308
        _xLimitsMin = -_xLimitsMax
        _rLimitsMax = -1.7E+308
        _rLimitsMin = -_rLimitsMax

        For _pointIndex = 1 To _parameters.obscount
            If _pointIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                Call RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
            End If

            'if xbarr().segment is negative then in one treatment of combined treatments
            _chartIndex2 = Abs(_subgroups(_pointIndex).Segment)
            ' Subgroups with no members or segment 0 are skipped and keep whatever limits they
            ' held.
            If _subgroups(_pointIndex).Count > 0 And _chartIndex2 > 0 Then
                ' The spread is sigma over root n: sigma 2 with 4 members gives 1.
                _ellipseSize = _crossTabulation(_chartIndex2, _chartType) / Sqrt(_subgroups(_pointIndex).Count)
                If _parameters.FixedMeanInt = 0 Then
                    _parameters.Mean(_chartIndex2) = _centerMatrix(_chartIndex2, 1)
                Else
                    _parameters.Mean(_chartIndex2) = _centerMatrix(_chartIndex2, 0)
                End If
                ' The flags are tested against 1 here but against non-zero above, so a flag of 2
                ' passes the exit test and produces no limits.
                If _parameters.PrimaryFlag = 1 Then
                    ' With Mean 10, PrimaryMult 3 and spread 1 the limits are 13 and 7.
                    _limitWidth = _parameters.PrimaryMult * _ellipseSize
                    _subgroups(_pointIndex).XPriLimits.Upper = _parameters.Mean(_chartIndex2) + _limitWidth
                    _subgroups(_pointIndex).XPriLimits.Lower = _parameters.Mean(_chartIndex2) - _limitWidth
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).XPriLimits.Upper, _xLimitsMin, _xLimitsMax)
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).XPriLimits.Lower, _xLimitsMin, _xLimitsMax)
                End If
                If _parameters.SecondaryFlag = 1 Then
                    'Calculate the secondary limits
                    _limitWidth = _parameters.SecondaryMult * _ellipseSize
                    _subgroups(_pointIndex).XSecLimits.Upper = _parameters.Mean(_chartIndex2) + _limitWidth
                    _subgroups(_pointIndex).XSecLimits.Lower = _parameters.Mean(_chartIndex2) - _limitWidth
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).XSecLimits.Upper, _xLimitsMin, _xLimitsMax)
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).XSecLimits.Lower, _xLimitsMin, _xLimitsMax)
                End If
                'Adjust the Rbar chart parameters as implied by d3mc.
                If _parameters.RangeChart = 0 Then
                    ' For a range chart the center comes from _controlLimits, and the factor is
                    ' ThirdMeanConstant for full-size subgroups and a count-based range factor for
                    ' the others.
                    _parameters.Mean(_chartIndex2) = _controlLimits(_chartIndex2, _chartType)
                    If _subgroups(_pointIndex).Count = _parameters.MaxCount Then
                        _centerLine = _parameters.ThirdMeanConstant
                    Else
                        _centerLine = MathHelper2.GetRangeFactor(_subgroups(_pointIndex).Count, _countFactors)
                    End If
                    _ellipseSize = _centerLine * _crossTabulation(_chartIndex2, _chartType)
                Else
                    ' For a standard-deviation chart the factor is FirstMeanConstant at MaxCount
                    ' and a sigma factor derived from the count otherwise.
                    If _subgroups(_pointIndex).Count = _parameters.MaxCount Then
                        _combinedSigmaR = _parameters.FirstMeanConstant
                    Else
                        _averageCount = MathHelper2.GetCountFactor(_subgroups(_pointIndex).Count)
                        _combinedSigmaR = MathHelper2.GetSigmaFactor(_subgroups(_pointIndex).Count, _averageCount)
                    End If
                    _parameters.Mean(_chartIndex2) = _altCenterMatrix(_chartIndex2, _chartType)
                    _ellipseSize = _combinedSigmaR * _crossTabulation(_chartIndex2, _chartType)
                End If
                If _parameters.PrimaryFlag = 1 Then
                    _limitWidth = _parameters.PrimaryMult * _ellipseSize
                    _subgroups(_pointIndex).Rprilimits.Upper = _parameters.Mean(_chartIndex2) + _limitWidth
                    ' A range cannot be negative, so the lower limit is floored at zero: mean 4
                    ' with width 6 gives 0, not -2.
                    If _parameters.Mean(_chartIndex2) - _limitWidth < 0.0 Then
                        _subgroups(_pointIndex).Rprilimits.Lower = 0.0
                    Else
                        _subgroups(_pointIndex).Rprilimits.Lower = _parameters.Mean(_chartIndex2) - _limitWidth
                    End If
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).Rprilimits.Upper, _rLimitsMin, _rLimitsMax)
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).Rprilimits.Lower, _rLimitsMin, _rLimitsMax)
                End If
                If _parameters.SecondaryFlag = 1 Then
                    _limitWidth = _parameters.SecondaryMult * _ellipseSize
                    _subgroups(_pointIndex).RSecLimits.Upper = _parameters.Mean(_chartIndex2) + _limitWidth
                    If _parameters.Mean(_chartIndex2) - _limitWidth < 0.0 Then
                        _subgroups(_pointIndex).RSecLimits.Lower = 0.0
                    Else
                        _subgroups(_pointIndex).RSecLimits.Lower = _parameters.Mean(_chartIndex2) - _limitWidth
                    End If
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).RSecLimits.Upper, _rLimitsMin, _rLimitsMax)
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).RSecLimits.Lower, _rLimitsMin, _rLimitsMax)
                End If
            End If
        Next

        ' A final tick runs after the loop, whatever the point count.
        AppHelpers.Tick()
    End Sub
End Class
End Namespace
