' Loads the report's options into the shared fields of ReportWriter; each setting is read from
' ApplicationContexts under a numbered key, with the value in Values(0). ReadSettings runs top to
' bottom: it reads the scalar options and format strings first, then the column variables. Each
' column variable is registered in _valueList through BoundsParser.AddValue and given a caption
' through ExportHelpers.BuildLabel. Repeated groups read keys in pairs two apart and are packed
' into arrays from index 1, with a running count. When a check fails, it puts a StringTable2
' message in _comment and returns at once, so every field after that point keeps whatever value it
' held before.
Namespace Charting
Partial Friend NotInheritable Class ReportWriter

    Private Sub ReadSettings()
        SummaryIndex = ApplicationContexts(97).Values(0)
        If SummaryIndex = 3 Then
            ' A summary choice of 3 needs a positive distance; zero or a negative value stops the
            ' whole read with a message.
            ScaleDistance = MathHelper.ReadDouble(ApplicationContexts(314).Values(0))
            If ScaleDistance <= 0 Then
                _comment = StringTable2.GetText(1179968)
                Exit Sub
            End If
        Else
            ' The distance-method step further down assigns BaseValue again, and that later
            ' assignment is the value that stays.
            BaseValue = 3
        End If
        _componentCount = ApplicationContexts(337).Values(0)
        ClampedCount = ApplicationContexts(83).Values(0)
        IncludedCount = ApplicationContexts(86).Values(0)
        _sectionRank = ApplicationContexts(87).Values(0)
        _sectionSlot = ApplicationContexts(88).Values(0)
        _pageFlag = ApplicationContexts(89).Values(0)
        _pageMark = ApplicationContexts(301).Values(0)
        _sectionGroup = ApplicationContexts(302).Values(0)
        _flagMask = ApplicationContexts(90).Values(0)
        DistanceFormatIndex = ApplicationContexts(91).Values(0)
        _percentFormatIndex = ApplicationContexts(92).Values(0)
        FirstFormatIndex = ApplicationContexts(93).Values(0)
        SecondFormatIndex = ApplicationContexts(333).Values(0)
        ThirdFormatIndex = ApplicationContexts(334).Values(0)
        PercentFormatIndex = ApplicationContexts(335).Values(0)
        ShowGroup = ApplicationContexts(315).Values(0)
        _sectionOrder = ApplicationContexts(94).Values(0)
        _sectionLimit = ApplicationContexts(95).Values(0)
        UseAlternateLayout = ApplicationContexts(96).Values(0)
        _sectionTag = ApplicationContexts(321).Values(0)
        _maxIterations = ApplicationContexts(320).Values(0)
        _sectionFlag = ApplicationContexts(339).Values(0)
        _pageStep = ApplicationContexts(342).Values(0)
        _pageLimit = ApplicationContexts(345).Values(0)
        ' Each _maxIterations value from 0 to 2 picks its own date format and label pair; 3 or any
        ' other value falls to the last pair.
        Select Case _maxIterations
            Case 0
                DateFormat = StringTable2.GetText(516208)
                Label = StringTable2.GetText(1180128)

            Case 1
                DateFormat = StringTable2.GetText(516546)
                Label = StringTable2.GetText(1180145)

            Case 2
                DateFormat = StringTable2.GetText(516238)
                Label = StringTable2.GetText(533639)

            Case Else
                DateFormat = StringTable2.GetText(516559)
                Label = StringTable2.GetText(533660)

        End Select
        DistanceMethod = ApplicationContexts(312).Values(0)
        ' Only method 2 takes its base value from settings, and it must be positive. Every other
        ' method uses 3.
        If DistanceMethod = 2 Then
            BaseValue = MathHelper.ReadDouble(ApplicationContexts(313).Values(0))
            If BaseValue <= 0 Then
                _comment = StringTable2.GetText(1180162)
                Exit Sub
            End If
        Else
            BaseValue = 3
        End If
        If UseAlternateLayout = 0 Then
            EmptyValue = ""
        Else
            EmptyValue = StringTable2.GetText(843703)
        End If
        ' The price format depends on two settings. _flagMask picks the entry (0, 1, or anything
        ' else as 2), and _sectionLimit picks the source: a zero limit uses the matching
        ' ReportSettings.PriceFormats entry, otherwise a fixed table text.
        Select Case _flagMask
            Case 0
                If _sectionLimit = 0 Then
                    PriceFormat = ReportSettings.PriceFormats(0)
                Else
                    PriceFormat = StringTable2.GetText(843708)
                End If

            Case 1
                If _sectionLimit = 0 Then
                    PriceFormat = ReportSettings.PriceFormats(1)
                Else
                    PriceFormat = StringTable2.GetText(843739)
                End If

            Case Else
                If _sectionLimit = 0 Then
                    PriceFormat = ReportSettings.PriceFormats(2)
                Else
                    PriceFormat = StringTable2.GetText(843774)
                End If

        End Select
        ' The prefix here is the same StringTable2 text that the adjustment loop later passes to
        ' NormalizeText.
        If _sectionOrder = 1 Then
            PriceFormat = StringTable2.GetText(172031) + PriceFormat
        End If
        ' _peakStep holds the last data row and serves as the upper row bound for the
        ' FindLastFilledRow calls further down.
        _peakStep = ExportHelpers.GetLastDataRow()
        _varSlot = 1
        _sectionStep = 0
        _sectionCount = 50
        ReDim _valueList(_sectionCount)
        _sampleGroup = ApplicationContexts(130).Values(0)
        ' The sample source has three cases. Case 0 is a single variable whose slot is kept in
        ' _componentIndex. Case 1 is a variable plus either a bounds text from key 129 or a second
        ' variable scanned up to _peakStep. Any other value is a bounds text from key 131 only.
        Select Case _sampleGroup
            Case 0
                AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(1).Values(0))
                _componentD.VarNumber = AdjustmentPass
                _componentD.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
                _componentIndex = _sectionStep

            Case 1
                AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(127).Values(0))
                _componentB.VarNumber = AdjustmentPass
                _componentB.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                _sampleTag = ApplicationContexts(126).Values(0)
                If _sampleTag = 0 Then
                    _gridTitle = Trim(ApplicationContexts(129).Values(0))
                    BoundsParser.ParseBoundsDirect(_gridTitle, _gridRows, _altLabelGrid, _altValueGrid, _comment)
                    ' A bounds text that cannot be parsed leaves a message in _comment, and the
                    ' method returns without reading further settings.
                    If Len(_comment) > 0 Then Exit Sub
                Else
                    AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(128).Values(0))
                    _componentH.VarNumber = AdjustmentPass
                    _componentH.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                    _peakLimit = ExportHelpers.FindLastFilledRow(AdjustmentPass, _peakStep)
                End If

            Case Else
                _dataLabel = Trim(ApplicationContexts(131).Values(0))
                BoundsParser.ParseBoundsDirect(_dataLabel, _dataCount, _textGrid, _numberGrid, _comment)
                If Len(_comment) > 0 Then Exit Sub

        End Select
        ' The total and options columns are always registered, whatever their variable numbers
        ' are. Later blocks test Options.VarNumber > 0 before reading their dependent settings.
        AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(23).Values(0))
        Total.VarNumber = AdjustmentPass
        Total.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
        BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
        AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(82).Values(0))
        Options.VarNumber = AdjustmentPass
        Options.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
        BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
        ' The precision settings are read only when this section is switched on, an options column
        ' exists and the precision flag itself is non-zero. Otherwise these fields keep their
        ' prior values.
        If _sectionRank <> 0 AndAlso Options.VarNumber > 0 Then
            Precision = ApplicationContexts(322).Values(0)
            If Precision <> 0 Then
                SalePriceColumnIndex = ApplicationContexts(323).Values(0)
                DistanceColumnIndex = ApplicationContexts(325).Values(0)
                WriteDetails = ApplicationContexts(324).Values(0)
            End If
        End If
        If _sectionSlot <> 0 AndAlso Options.VarNumber > 0 Then
            AdjustmentA = ApplicationContexts(326).Values(0)
            If AdjustmentA <> 0 Then
                AdjustmentB = ApplicationContexts(327).Values(0)
                Sequence = ApplicationContexts(328).Values(0)
                StyleIdA = ApplicationContexts(330).Values(0)
                ShowDetails = ApplicationContexts(329).Values(0)
            End If
        End If
        ' There can be up to nine bounded components. Component c reads its variable from key 2c
        ' and its bounds text from key 2c+1; for example, c = 4 uses keys 8 and 9. Variables that
        ' are zero or less are skipped without leaving a gap, so _momentIndex ends as the number
        ' filled, starting from index 1.
        ReDim _componentListB(9)
        _momentIndex = 0
        For ColumnIndex = 1 To 9
            AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(ColumnIndex + ColumnIndex).Values(0))
            If AdjustmentPass > 0 Then
                BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
                _momentIndex = _momentIndex + 1
                _componentListB(_momentIndex).VarNumber = AdjustmentPass
                _componentListB(_momentIndex).Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                _componentListB(_momentIndex).BoundsText = Trim(ApplicationContexts(ColumnIndex + ColumnIndex + 1).Values(0))
                BoundsParser.ParseBoundsSplitFirst(_componentListB(_momentIndex).BoundsText, _componentListB(_momentIndex).validRowsCount, _componentListB(_momentIndex).BoundLabels, _componentListB(_momentIndex).BoundValues, _comment)
                ' A failed bounds parse on any component stops the read at that component.
                If Len(_comment) > 0 Then Exit Sub
            End If
        Next ColumnIndex
        AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(20).Values(0))
        PrimaryRecord.VarNumber = AdjustmentPass
        PrimaryRecord.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
        BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
        ' Marks the slot just added for key 20 as a date. _dateItem parses the same key again
        ' and is marked the same way.
        _valueList(_sectionStep).InternalType = BRAVATRO.Enums._InternalType.Date
        _dateItem.VarNo = ParserHelpers.ParseVariable(0, ApplicationContexts(20).Values(0))
        _dateItem.InternalType = BRAVATRO.Enums._InternalType.Date
        ' ShowDates is cleared first so that it is non-zero only when a date variable exists, the
        ' report date passes the check, and the distance method is not 1.
        ShowDates = 0
        ' Every date-related field depends on the key 20 variable. Without it, the start, finish
        ' and footer flags are all forced to 0.
        If _dateItem.VarNo > 0 Then
            _cellStep = ApplicationContexts(121).Values(0)
            _cellLimit = ApplicationContexts(123).Values(0)
            If _cellStep = 1 Then
                _startDateSetting = ApplicationContexts(122).Values(0)
                ' Date.FromOADate raises an exception for serials outside its range, so only an
                ' in-range serial reaches the flag assignment.
                If IsDate(Date.FromOADate(_startDateSetting)) Then
                    _hasStartDate = 1
                    _startDate = _startDateSetting
                End If
            End If
            If _cellLimit = 1 Then
                _finishDateSetting = ApplicationContexts(124).Values(0)
                If IsDate(Date.FromOADate(_finishDateSetting)) Then
                    _hasFinishDate = 1
                    _finishDate = _finishDateSetting
                End If
            End If
            ReportDate = ApplicationContexts(24).Values(0)
            If IsDate(Date.FromOADate(ReportDate)) Then
                OaDate = ReportDate
                If DistanceMethod <> 1 Then
                    ShowDates = ApplicationContexts(317).Values(0)
                End If
            Else
                OaDate = 0
            End If
            FooterEnabled = ApplicationContexts(119).Values(0)
            ' The footer stays on only if its setting is 1, the completion ratio from key 22 is
            ' non-zero, and the report date converts. Any other combination turns it off.
            If FooterEnabled = 1 Then
                CompletionRatio = MathHelper.ReadDouble(ApplicationContexts(22).Values(0))
                If CompletionRatio <> 0 Then
                    If IsDate(Date.FromOADate(ReportDate)) Then
                        OaDate = ReportDate
                    Else
                        FooterEnabled = 0
                    End If
                Else
                    FooterEnabled = 0
                End If
            End If
        Else
            _hasStartDate = 0
            _hasFinishDate = 0
            FooterEnabled = 0
        End If
        ' Features 1 to 17 read their variable from key 23+2c and their weight text from key
        ' 24+2c; for example, c = 1 uses keys 25 and 26. The array has 18 slots so that the
        ' optional date feature added below still fits after all 17.
        ReDim FeatureRules(18)
        DateColumnIndex = 0
        DistanceDivisor = 0.0#
        For ColumnIndex = 1 To 17
            AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(23 + ColumnIndex +
                                                                                  ColumnIndex).Values(0))
            If AdjustmentPass > 0 Then
                BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
                DateColumnIndex = DateColumnIndex + 1
                FeatureRules(DateColumnIndex).VarNumber = AdjustmentPass
                FeatureRules(DateColumnIndex).Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                _sectionTitle = Trim(ApplicationContexts(24 + ColumnIndex +
                                                         ColumnIndex).Values(0))
                ' A non-numeric weight counts as 0, and a negative weight counts by its size. For
                ' example, weight texts "2" and "-3" give weights 2 and 3, and DistanceDivisor
                ' becomes 5.
                If IsNumeric(_sectionTitle) Then
                    FeatureRules(DateColumnIndex).Weight = Math.Abs(CDbl(_sectionTitle))
                Else
                    FeatureRules(DateColumnIndex).Weight = 0.0#
                End If
                DistanceDivisor = DistanceDivisor +
                                  Math.Abs(FeatureRules(DateColumnIndex).Weight)
            End If
        Next ColumnIndex
        ' The date column from key 20 can join as one more weighted feature, with its weight text
        ' taken from key 318, and it adds to the same DistanceDivisor.
        If ShowDates <> 0 Then
            AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(20).Values(0))
            If AdjustmentPass > 0 Then
                BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
                DateColumnIndex = DateColumnIndex + 1
                FeatureRules(DateColumnIndex).VarNumber = AdjustmentPass
                FeatureRules(DateColumnIndex).Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                _sectionTitle = Trim(ApplicationContexts(318).Values(0))
                If IsNumeric(_sectionTitle) Then
                    FeatureRules(DateColumnIndex).Weight = Math.Abs(CDbl(_sectionTitle))
                Else
                    FeatureRules(DateColumnIndex).Weight = 0.0#
                End If
                DistanceDivisor = DistanceDivisor +
                                  Math.Abs(FeatureRules(DateColumnIndex).Weight)
            End If
        End If
        ' At least one feature with a positive variable number is required. A feature whose
        ' weights are all zero still passes this check, but it leaves DistanceDivisor at 0.
        If DateColumnIndex = 0 Then
            _comment = StringTable2.GetText(1180259)
            Exit Sub
        End If
        AdjustmentMode = ApplicationContexts(304).Values(0)
        ' Mode 0 reads only an end index. Mode 1 registers a variable and keeps its slot in
        ' _componentStep. Mode 2 sizes _peakUnits either from a parsed bounds text or from the
        ' last filled row of a second variable. Any other mode parses a bounds text from key 310.
        Select Case AdjustmentMode
            Case 0
                EndIndex = ApplicationContexts(84).Values(0)

            Case 1
                AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(305).Values(0))
                _componentE.VarNumber = AdjustmentPass
                _componentE.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
                _componentStep = _sectionStep

            Case 2
                AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(306).Values(0))
                _componentC.VarNumber = AdjustmentPass
                _componentC.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                _lineCount = ApplicationContexts(307).Values(0)
                If _lineCount = 0 Then
                    _rulerLabel = Trim(ApplicationContexts(308).Values(0))
                    BoundsParser.ParseBoundsDirect(_rulerLabel, _rulerCount, _labelGrid, _valueGrid, _comment)
                    If Len(_comment) > 0 Then Exit Sub
                    ReDim _peakUnits(_rulerCount)
                Else
                    AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(309).Values(0))
                    _component.VarNumber = AdjustmentPass
                    _component.Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                    _peakFlag = ExportHelpers.FindLastFilledRow(AdjustmentPass, _peakStep)
                    ReDim _peakUnits(_peakFlag)
                End If

            Case Else
                _cellLabel = Trim(ApplicationContexts(310).Values(0))
                BoundsParser.ParseBoundsDirect(_cellLabel, _cellFlag, _nameGrid, _dataGrid, _comment)
                If Len(_comment) > 0 Then Exit Sub

        End Select
        ' Adjustment c reads its variable from key 199+2c, its amount text from key 200+2c and its
        ' factor from key 399+2c; for example, c = 3 uses keys 205, 206 and 405. Entries whose
        ' variable is zero or less are skipped, and the rest are packed from slot 1.
        ReDim Adjustments(40)
        AdjustmentSlots = 0
        For ColumnIndex = 1 To 40
            AdjustmentPass = ParserHelpers.ParseVariable(0, ApplicationContexts(199 + ColumnIndex +
                                                                                  ColumnIndex).Values(0))
            If AdjustmentPass > 0 Then
                _sectionTitle = Trim(ApplicationContexts(200 + ColumnIndex +
                                                         ColumnIndex).Values(0))
                FormatHelpers.NormalizeText(_sectionTitle, StringTable2.GetText(172031))
                ' The amount text is normalized first, then tested for the marker text from
                ' StringTable2. Without the marker, the entry gets ModeFlag 0 when its amount is
                ' numeric, and its factor is read.
                If InStr(_sectionTitle, StringTable2.GetText(29083)) = 0 Then
                    BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount,
                                          _varSlot, 2, _valueList)
                    AdjustmentSlots = AdjustmentSlots + 1
                    Adjustments(AdjustmentSlots).VarNumber =
                        AdjustmentPass
                    Adjustments(AdjustmentSlots).Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                    If IsNumeric(_sectionTitle) Then
                        Adjustments(AdjustmentSlots).Amount = CDbl(_sectionTitle)
                        Adjustments(AdjustmentSlots).ModeFlag = 0
                    Else
                        Adjustments(AdjustmentSlots).Amount = 0.0#
                    End If
                    Adjustments(AdjustmentSlots).Factor =
                        ApplicationContexts(399 + ColumnIndex +
                                            ColumnIndex).Values(0)
                Else
                    ' With the marker, the text is normalized against the marker and the entry
                    ' gets ModeFlag 1. Its Factor is not read from settings in this branch.
                    FormatHelpers.NormalizeText(_sectionTitle, StringTable2.GetText(29083))
                    BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount,
                                          _varSlot, 2, _valueList)
                    AdjustmentSlots = AdjustmentSlots + 1
                    Adjustments(AdjustmentSlots).VarNumber =
                        AdjustmentPass
                    Adjustments(AdjustmentSlots).Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
                    Adjustments(AdjustmentSlots).ModeFlag = 1
                    If IsNumeric(_sectionTitle) Then
                        Adjustments(AdjustmentSlots).Amount = CDbl(_sectionTitle)
                    Else
                        Adjustments(AdjustmentSlots).Amount = 0.0#
                    End If
                End If
            End If
        Next ColumnIndex
        ' At least one adjustment variable must be set; otherwise the read stops with a message.
        If AdjustmentSlots = 0 Then
            _comment = StringTable2.GetText(1180358)
            Exit Sub
        End If
        ' The index list from key 81 sets BaseOffset to the number of comparison columns and fills
        ' _compIndices from 1. A count of zero leaves _componentList as it was.
        ParserHelpers.ParseIndexList(0, ApplicationContexts(81).Values(0), ReportSettings.SortColumnIndex, BaseOffset, _compIndices, False, "")
        If BaseOffset > 0 Then
            ReDim _componentList(BaseOffset)
            For ColumnIndex = 1 To BaseOffset
                AdjustmentPass = _compIndices(ColumnIndex)
                BoundsParser.AddValue(_sectionStep, AdjustmentPass, _sectionCount, _varSlot, 2, _valueList)
                _componentList(ColumnIndex).VarNumber = AdjustmentPass
                _componentList(ColumnIndex).Caption = ExportHelpers.BuildLabel(_componentCount, 0, 0, AdjustmentPass)
            Next ColumnIndex
        End If
        ' These four settings go through ParseVariable like the column variables, but unlike them
        ' they are not registered in _valueList.
        RoundingMode = ParserHelpers.ParseVariable(0, ApplicationContexts(349).Values(0))
        PrecisionSummary = ParserHelpers.ParseVariable(0, ApplicationContexts(350).Values(0))
        PrecisionA = ParserHelpers.ParseVariable(0, ApplicationContexts(351).Values(0))
        PrecisionB = ParserHelpers.ParseVariable(0, ApplicationContexts(352).Values(0))
    End Sub

End Class
End Namespace
