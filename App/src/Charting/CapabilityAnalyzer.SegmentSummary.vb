' Writes one segment's capability summary into the report through ReportPrinter, reading limits
' and estimates from the class's shared per-segment tables at _segmentIndex. It first picks the
' range or S chart limits and keeps them in fields. It then writes a header with the pair count,
' the center estimates, a sigma row chosen by _iterationLimit, and a limits table that uses those
' stored bounds. After that come a three-row estimate table that marks the active chart type, an
' optional row for _iterationLimit 2 or 3, and a closing note.
Namespace Charting

    Partial Friend NotInheritable Class CapabilityAnalyzer

        ''' <summary>
        ''' Besides writing to the report, this leaves _footnoteText, _lowerBound, _upperBound and
        ''' _dataTitle set in fields, so later readers see the values from the last segment
        ''' summarized.
        ''' </summary>
        Private Sub WriteSegmentSummary()

            'Limits of the range or S chart
            If _chartParams.RangeChart = 0 Then
                _footnoteText = StringTable2.GetText(179036)
                _lowerBound = _chartParams.rbarLow(_segmentIndex)
                _upperBound = _chartParams.rbarUp(_segmentIndex)
            Else
                _footnoteText = StringTable2.GetText(413402)
                _lowerBound = _chartParams.sbarLow(_segmentIndex)
                _upperBound = _chartParams.sbarUp(_segmentIndex)
            End If
            ' A negative lower limit is reported as zero, e.g. an rbarLow of -0.42 prints as 0
            ' while the upper limit stays as computed.
            If _lowerBound < 0 Then
                _lowerBound = 0
            End If

            ' The style is set before the note is appended and the report printed, so PrintReport
            ' runs with style 25 in effect.
            ReportSettings.LayoutSettings.ReportStyle = 25
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(20))
            _heType.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(_heType)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)
            AppHelpers.Tick()
            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ' The same text, the fixed prefix plus _currentLabel, is passed for both label
            ' arguments.
            ReportPrinter.WriteLabel(StringTable2.GetText(972129) & _currentLabel, StringTable2.GetText(972129) & _currentLabel, 0, _heType)
            ReportPrinter.AddSection(124, 20, _rulerCount, _sectionList)
            ReportPrinter.ApplyTabsToSelection(_rulers(2), _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)
            ' Writes this segment's entry from _pairCounts at the report's decimal precision.
            ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, _pairCounts(_segmentIndex), _decimalDigits, _heType)
            ReportPrinter.Commit(_heType)

            ReportPrinter.ApplyTabsToSelection(_rulers(10), _heType)
            ReportPrinter.SetPosition(_heType, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(972213), 0, StringTable2.GetText(725179), 0, _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)
            ReportPrinter.WriteCell(StringTable2.GetText(1210728), 0, _segmentCenters(_segmentIndex, 1), _decimalDigits, _heType)
            ' Column 1 of _segmentCenters is always written; column 0 gets its own row only when
            ' FixedMeanInt is nonzero.
            If _chartParams.FixedMeanInt <> 0 Then
                ReportPrinter.WriteCell(StringTable2.GetText(820311), 0, _segmentCenters(_segmentIndex, 0), _decimalDigits, _heType)
            End If

            ' A value of 0 picks the row from _chartType and 1 picks it from RangeChart. Any other
            ' value writes the _segmentSigmas estimate plus the range or S estimate.
            Select Case _iterationLimit
                ' For example, with _chartType 2 this writes column 1 of _centerFactorTable, and
                ' with _chartType 1 or 3 it writes column 3 of _covarianceMatrix.
                Case 0
                    If _chartType = 2 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, _centerFactorTable(_segmentIndex, 1), _decimalDigits, _heType)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(875196), 0, _covarianceMatrix(_segmentIndex, 3), _decimalDigits, _heType)
                    End If
                Case 1
                    If _chartParams.RangeChart = 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, _centerFactorTable(_segmentIndex, 1), _decimalDigits, _heType)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(972236), 0, _covarianceMatrix(_segmentIndex, 1), _decimalDigits, _heType)
                    End If
                Case Else
                    ReportPrinter.WriteCell(StringTable2.GetText(972283), 0, _segmentSigmas(_segmentIndex, 0), _decimalDigits, _heType)
                    If _chartParams.RangeChart = 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(972342), 0, _centerFactorTable(_segmentIndex, 0), _decimalDigits, _heType)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(972381), 0, _covarianceMatrix(_segmentIndex, 0), _decimalDigits, _heType)
                    End If
            End Select
            ReportPrinter.Commit(_heType)

            'Center line and control limits
            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(972420) & _currentLabel, StringTable2.GetText(972420) & _currentLabel, 0, _heType)
            ReportPrinter.AddSection(124, 20, _rulerCount, _sectionList)
            ReportPrinter.ApplyTabsToSelection(_rulers(9), _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)
            ' The segment's bin index is placed between two fixed texts to form the section
            ' heading.
            ReportPrinter.WriteCell(StringTable2.GetText(1132165) & _binIndices(_segmentIndex) & StringTable2.GetText(172067), 0, _heType)
            ReportPrinter.SetPosition(_heType, 1, 1)
            ReportPrinter.Commit(_heType)
            ' -1 is the VB True value, so the two header rows that follow are underlined before
            ' SetPosition(0, 0) switches to the value row.
            _heType.Underline = -1
            ReportPrinter.WriteCell("", 0, StringTable2.GetText(972479), 0, _heType)
            ReportPrinter.WriteCell(StringTable2.GetText(972530), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)
            ' Each row carries a lower and an upper value; the second row reuses the bounds chosen
            ' at the top of the method.
            ReportPrinter.WriteCell(StringTable2.GetText(433012), 0, _chartParams.xbarLow(_segmentIndex), _decimalDigits, _chartParams.xbarUp(_segmentIndex), _decimalDigits, _heType)
            ReportPrinter.WriteCell(_footnoteText, 0, _lowerBound, _decimalDigits, _upperBound, _decimalDigits, _heType)
            ReportPrinter.Commit(_heType)
            AppHelpers.Tick()

            ReportPrinter.ApplyTabsToSelection(_rulers(11), _heType)
            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(820368) & _currentLabel, StringTable2.GetText(820368) & _currentLabel, 0, _heType)
            ReportPrinter.AddSection(125, 25, _rulerCount, _sectionList)
            ReportPrinter.Commit(_heType)
            _heType.Underline = -1
            ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, _heType)
            ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)

            ' Each of the three rows gets the suffix text only when its chart type is active: type
            ' 2 marks the first row, type 3 the second and type 1 the third. With _chartType 3,
            ' only the row showing _covarianceMatrix column 3 is marked.
            If _chartType = 2 Then
                _dataTitle = StringTable2.GetText(181313)
            Else
                _dataTitle = ""
            End If
            ReportPrinter.WriteCell(StringTable2.GetText(820417) & _dataTitle, 0, _centerFactorTable(_segmentIndex, 2), _decimalDigits, _segmentSigmas(_segmentIndex, 2), _decimalDigits, _heType)

            If _chartType = 3 Then
                _dataTitle = StringTable2.GetText(181313)
            Else
                _dataTitle = ""
            End If
            ReportPrinter.WriteCell(StringTable2.GetText(820446) & _dataTitle, 0, _covarianceMatrix(_segmentIndex, 3), _decimalDigits, _segmentSigmas(_segmentIndex, 3), _decimalDigits, _heType)

            If _chartType = 1 Then
                _dataTitle = StringTable2.GetText(181313)
            Else
                _dataTitle = ""
            End If
            ReportPrinter.WriteCell(StringTable2.GetText(820501) & _dataTitle, 0, _covarianceMatrix(_segmentIndex, 1), _decimalDigits, _segmentSigmas(_segmentIndex, 1), _decimalDigits, _heType)
            ReportPrinter.Commit(_heType)

            ' _dataTitle still holds the value set by the _chartType = 1 test, so the header
            ' suffixes in this block appear only when _chartType is 1. The value row uses column 0
            ' of the sigma, center-factor and covariance tables.
            If _iterationLimit = 2 Or _iterationLimit = 3 Then
                ReportPrinter.SetPosition(_heType, 1, 1)
                ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, StringTable2.GetText(820887), 0, StringTable2.GetText(820887), 0, _heType)
                ReportPrinter.WriteCell(StringTable2.GetText(972594), 0, StringTable2.GetText(875185) & _dataTitle, 0, StringTable2.GetText(875196) & _dataTitle, 0, _heType)
                ReportPrinter.SetPosition(_heType, 0, 0)
                ReportPrinter.WriteCell(_segmentSigmas(_segmentIndex, 0), _decimalDigits, _centerFactorTable(_segmentIndex, 0), _decimalDigits, _covarianceMatrix(_segmentIndex, 0), _decimalDigits, _heType)
                ReportPrinter.Commit(_heType)
            End If

            ' Closes the summary with a fixed text line, followed by two Commit calls in a row.
            ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, _heType)
            ReportPrinter.Commit(_heType)
            ReportPrinter.Commit(_heType)
        End Sub

    End Class

End Namespace
