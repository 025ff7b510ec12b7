' Reads each data row up to _peakStep, sorts accepted rows into group entries and comparable
' records, and labels each one. It then computes, for every X and XSim column, the mean, the
' sample standard deviation and the percentage spread across the comparables. A row passes through
' TryAdvance, then ApplyRowValues fills the shared _compValues, then EvaluateRowMatch sends it
' either to Groups or to the date-limited Comparables path. Both paths add through
' AddValidSampleWithSimulation and share _compValues and _missingCount. Sums of X and XSim build
' up during the read, so the statistics must follow it. Early exits set _comment and skip the
' statistics.
Namespace Charting
Partial Friend NotInheritable Class ReportWriter


    Private Sub ComputeStatistics()

        ' _compValues holds one row's values and is refilled by ApplyRowValues for every row, so
        ' anything needed later is copied into Groups or Comparables.
        ReDim _compValues(_varSlot)
        ' These starting capacities are passed with the arrays and their counts into
        ' AddValidSampleWithSimulation.
        _groupCapacity = 10
        _comparableCapacity = 50
        ReDim Comparables(_comparableCapacity)
        ReDim Groups(_groupCapacity)
        LabelCount = 0
        RecordCount = 0
        ' Each row adds at most one record index, so lists sized to _peakStep cannot overflow.
        ' Both lists are filled from slot 1.
        If AdjustmentMode <> 0 Then
            ReDim OriginalIndices(_peakStep)
            SourceCount = 0
            ReDim ExtraIndices(_peakStep)
            ExtraCount = 0
        End If

        For CurrentIndex = 1 To _peakStep 'Read data
            ' Writes a progress note to the notes box every 50 rows, at rows 50, 100, 150 and so
            ' on.
            If CurrentIndex Mod 50 = 0 Then RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(844726) + CStr(CurrentIndex))
            ' Rows rejected by TryAdvance are skipped entirely and never read.
            If ConditionChecker.TryAdvance(CurrentIndex) Then
                ExportHelpers.ApplyRowValues(CurrentIndex, _sectionStep, _valueList, _compValues, _resultStep)
                ' A non-zero result makes the row a group entry. Zero sends it to the comparable
                ' path, which also applies the date limits.
                If EvaluateRowMatch(CurrentIndex, _sampleGroup, _compValues, _componentD, _dataLabel, _dataCount, _textGrid, _numberGrid, _
                       _gridTitle, _gridRows, _altLabelGrid, _altValueGrid, _sampleTag, _componentB, _componentH) <> 0 Then
                    ' _sampleOffset is 1 for group entries and 0 for comparables, and it is passed
                    ' into the add call.
                    _sampleOffset = 1
                    BoundsParser.AddValidSampleWithSimulation(AdjustmentSlots, Adjustments, DateColumnIndex, FeatureRules, _compValues, _
                        LabelCount, _groupCapacity, Groups, _missingCount, ShowDates, _sampleOffset)
                    ' The entry at LabelCount is labelled only when _missingCount is still zero
                    ' after the add.
                    If _missingCount = 0 Then
                        With Groups(LabelCount)
                            .Row = CurrentIndex
                            ReDim .Label(BaseOffset)
                            ' Label(0) uses the Options column value. It falls back to the trimmed
                            ' row number when no Options column is set, or when that value is
                            ' numeric and equals -1.7E+308. With no Options column, row 12 is
                            ' labelled "12".
                            If Options.Column > 0 Then
                                If IsNumeric(_compValues(Options.Column)) Then
                                    If _compValues(Options.Column) <> -1.7E+308 Then
                                        .Label(0) = CStr(_compValues(Options.Column))
                                    Else
                                        .Label(0) = Trim(CStr(CurrentIndex))
                                    End If
                                Else
                                    .Label(0) = CStr(_compValues(Options.Column))
                                End If
                            Else
                                .Label(0) = Trim(CStr(CurrentIndex))
                            End If
                            ' Labels 1 to BaseOffset come from _componentList columns. A numeric
                            ' value equal to -1.7E+308 leaves that label unset instead of falling
                            ' back.
                            For ColumnIndex = 1 To BaseOffset
                                If IsNumeric(_compValues(_componentList(ColumnIndex).Column)) Then
                                    If _compValues(_componentList(ColumnIndex).Column) <> -1.7E+308 Then
                                        .Label(ColumnIndex) = CStr(_compValues(_componentList(ColumnIndex).Column))
                                    End If
                                Else
                                    .Label(ColumnIndex) = CStr(_compValues(_componentList(ColumnIndex).Column))
                                End If
                            Next ColumnIndex
                        End With
                    End If
                Else
                    ' Comparable path. Here _sampleOffset is 0 for the add call.
                    _sampleOffset = 0
                    ' The date column is read only when a start or finish limit is set. Otherwise
                    ' _dateValue keeps its last value.
                    If _hasStartDate <> 0 Or _hasFinishDate <> 0 Then
                        _dateItem.Row = CurrentIndex
                        _dateValue = CDbl(ExportHelpers.GetRowValue(_dateItem))
                    End If
                    ' A non-zero result means the row is within the start and finish limits, and
                    ' it is added to Comparables.
                    If BoundsParser.CheckDateRange(_momentIndex, _componentListB, _compValues, _hasStartDate, _hasFinishDate, _
                           _startDate, _finishDate, _dateValue) <> 0 Then
                        BoundsParser.AddValidSampleWithSimulation(AdjustmentSlots, Adjustments, DateColumnIndex, FeatureRules, _compValues, _
                            RecordCount, _comparableCapacity, Comparables, _missingCount, ShowDates, _sampleOffset)
                        ' A non-numeric total bumps _missingCount, which skips the labels, price and
                        ' days below for this row.
                        If IsNumeric(_compValues(Total.Column)) Then
                            _scaleOffset = CDbl(_compValues(Total.Column))
                        Else
                            _missingCount = _missingCount + 1
                        End If
                        If _missingCount = 0 Then
                            ' These labels follow the same rules as the group entries above.
                            With Comparables(RecordCount)
                                .Row = CurrentIndex
                                ReDim .Label(BaseOffset)
                                If Options.Column > 0 Then
                                    If IsNumeric(_compValues(Options.Column)) Then
                                        If _compValues(Options.Column) <> -1.7E+308 Then
                                            .Label(0) = CStr(_compValues(Options.Column))
                                        Else
                                            .Label(0) = Trim(CStr(CurrentIndex))
                                        End If
                                    Else
                                        .Label(0) = CStr(_compValues(Options.Column))
                                    End If
                                Else
                                    .Label(0) = Trim(CStr(CurrentIndex))
                                End If
                                For ColumnIndex = 1 To BaseOffset
                                    If IsNumeric(_compValues(_componentList(ColumnIndex).Column)) Then
                                        If _compValues(_componentList(ColumnIndex).Column) <> -1.7E+308 Then
                                            .Label(ColumnIndex) = CStr(_compValues(_componentList(ColumnIndex).Column))
                                        End If
                                    Else
                                        .Label(ColumnIndex) = CStr(_compValues(_componentList(ColumnIndex).Column))
                                    End If
                                Next ColumnIndex
                                ' When FooterEnabled is 1, the date column is read again for this
                                ' row. Days is set only if the value is present, non-zero and not
                                ' -1.7E+308, and CompletionRatio is non-zero. Otherwise Days is
                                ' left as it was.
                                If FooterEnabled = 1 Then
                                    _dateItem.Row = CurrentIndex
                                    _dateValue = CDbl(ExportHelpers.GetRowValue(_dateItem))
                                    If Not _dateItem.IsMissing AndAlso (CompletionRatio <> 0 And _dateValue <> 0 And _dateValue <> -1.7E+308) Then
                                        .Days = _dateValue
                                    End If
                                End If
                                ' For example, _years 2 and _months 3 give 27.
                                .Months = CInt(_years * 12 + _months)
                                ' SalePrice takes the numeric total read from Total.Column for
                                ' this row.
                                .SalePrice = _scaleOffset
                                ' Adds this record's X values into FirstValues. After the read
                                ' loop they are divided by RecordCount to give the means.
                                For ColumnIndex = 1 To AdjustmentSlots
                                    Adjustments(ColumnIndex).FirstValues = Adjustments(ColumnIndex).FirstValues + .X(ColumnIndex)
                                Next ColumnIndex
                                ' Does the same for the XSim values, over DateColumnIndex columns.
                                For ColumnIndex = 1 To DateColumnIndex
                                    FeatureRules(ColumnIndex).FirstValues = FeatureRules(ColumnIndex).FirstValues + .XSim(ColumnIndex)
                                Next ColumnIndex
                            End With
                            ' The record's index goes to OriginalIndices when AssignOrderLabels
                            ' returns non-zero, otherwise to ExtraIndices.
                            If AdjustmentMode <> 0 Then
                                If AssignOrderLabels(CurrentIndex, AdjustmentMode, _compValues, _componentE, _cellLabel, _cellFlag, _nameGrid, _
                                       _dataGrid, _rulerLabel, _rulerCount, _labelGrid, _valueGrid, _lineCount, _componentC, _component, _
                                       RecordCount, Comparables) <> 0 Then
                                    SourceCount = SourceCount + 1
                                    OriginalIndices(SourceCount) = RecordCount
                                Else
                                    ExtraCount = ExtraCount + 1
                                    ExtraIndices(ExtraCount) = RecordCount
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next CurrentIndex 'next data row

        ' Stops before any statistics when adjustment mode finds no source records.
        If AdjustmentMode <> 0 AndAlso SourceCount < 1 Then
            _comment = StringTable2.GetText(1180457)
            Exit Sub
        End If

        ' Mode 2 collects the non-empty _peakUnits entries into OrderLabels. It scans up to
        ' _rulerCount when _lineCount is 0, otherwise up to _peakFlag. It then cuts the array down
        ' to LabelLimit.
        If AdjustmentMode = 2 Then
            If _lineCount = 0 Then
                ReDim OrderLabels(_rulerCount)
                For ColumnIndex = 1 To _rulerCount
                    ' Starting from LabelLimit 0, units "a", "", "b" give OrderLabels(1) = "a" and
                    ' OrderLabels(2) = "b", with an upper bound of 2.
                    If _peakUnits(ColumnIndex) <> "" Then
                        LabelLimit = LabelLimit + 1
                        OrderLabels(LabelLimit) = _peakUnits(ColumnIndex)
                    End If
                Next ColumnIndex
                ReDim Preserve OrderLabels(LabelLimit)
            Else
                ReDim OrderLabels(_peakFlag)
                For ColumnIndex = 1 To _peakFlag
                    If _peakUnits(ColumnIndex) <> "" Then
                        LabelLimit = LabelLimit + 1
                        OrderLabels(LabelLimit) = _peakUnits(ColumnIndex)
                    End If
                Next ColumnIndex
                ReDim Preserve OrderLabels(LabelLimit)
            End If
        End If

        ' Without any group entry there is nothing to report, so the method stops.
        If LabelCount = 0 Then
            _comment = StringTable2.GetText(844753)
            Exit Sub
        End If

        ' At least two comparables are needed because the deviation below divides by RecordCount -
        ' 1.
        If RecordCount <= 1 Then
            _comment = StringTable2.GetText(844858)
            Exit Sub
        End If

        ' _resultValue is the divisor for both the means and the n - 1 deviation.
        _resultValue = RecordCount

        For ColumnIndex = 1 To AdjustmentSlots
            Adjustments(ColumnIndex).FirstValues = Adjustments(ColumnIndex).FirstValues / _resultValue
        Next ColumnIndex
        ' Second pass over the stored records, measured against the means just computed.
        For CurrentIndex = 1 To RecordCount 'Sum the squared deviations from the mean
            For ColumnIndex = 1 To AdjustmentSlots
                _compScale = Comparables(CurrentIndex).X(ColumnIndex) - Adjustments(ColumnIndex).FirstValues
                Adjustments(ColumnIndex).SecondValues = Adjustments(ColumnIndex).SecondValues + _compScale * _compScale
            Next ColumnIndex
        Next CurrentIndex
        For ColumnIndex = 1 To AdjustmentSlots
            With Adjustments(ColumnIndex)
                ' Sample standard deviation. For X values 100, 200 and 300, the mean is 200 and
                ' the squared deviations sum to 20000. Dividing by 2 gives 10000, so the deviation
                ' is 100. Abs keeps the Sqrt argument non-negative.
                .SecondValues = System.Math.Sqrt(System.Math.Abs(.SecondValues / (_resultValue - 1)))
                ' Spread as a percentage of the mean. In the example above it is 100 / 200 * 100 =
                ' 50. This is skipped when the mean is zero, which leaves TableMetrics unchanged.
                If .FirstValues <> 0 Then .TableMetrics = .SecondValues / .FirstValues * 100
            End With
        Next ColumnIndex

        'Repeat for simulated X's
        _resultValue = RecordCount

        ' Same mean, deviation and spread steps, applied to the XSim columns in FeatureRules.
        For ColumnIndex = 1 To DateColumnIndex
            FeatureRules(ColumnIndex).FirstValues = FeatureRules(ColumnIndex).FirstValues / _resultValue
        Next ColumnIndex
        For CurrentIndex = 1 To RecordCount 'Sum the squared deviations from the mean
            For ColumnIndex = 1 To DateColumnIndex
                _compScale = Comparables(CurrentIndex).XSim(ColumnIndex) - FeatureRules(ColumnIndex).FirstValues
                FeatureRules(ColumnIndex).SecondValues = FeatureRules(ColumnIndex).SecondValues + _compScale * _compScale
            Next ColumnIndex
        Next CurrentIndex
        For ColumnIndex = 1 To DateColumnIndex
            With FeatureRules(ColumnIndex)
                ' Uses the same n - 1 divisor as the X columns. RecordCount is at least 2 here, so
                ' the divisor is never zero.
                .SecondValues = System.Math.Sqrt(System.Math.Abs(.SecondValues / (_resultValue - 1)))
                If .FirstValues <> 0 Then .TableMetrics = .SecondValues / .FirstValues * 100
            End With
        Next ColumnIndex

    End Sub
End Class
End Namespace
