' Runs one multi-factor procedure for a panel as a fixed chain of steps. The steps share state
' only through this class's fields and report failure by leaving text in _errorMessage, which Run
' and AdvanceDesign test to stop early. Run stores the panel's records and the panel, loads the
' message table for the procedure code, and then calls data preparation, the design step, table
' building, analysis and reporting in that order. The design step validates input and labels every
' bit-mask combination of factors with its product of (levels − 1). It then adds one summary slot
' and writes the reports that the flag fields select.
Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer
    Private FirstChar As String
    Private _loadValues() As Double
    Private _collision As Integer
    Private _logValue As Double
    Private _resultStage As Integer
    Private _columnIndex As Integer
    Private Threshold As Double
    Private _levelIndices() As Integer
    Private _runCount As Integer
    Private _rowValues() As Double
    Private _factorCount As Integer
    Private _labels() As String
    Private _lastRow As Integer
    Private _secondaryValues() As Double
    Private _layoutMode As Integer
    Private _factorToken As String
    Private OuterIndex As Integer
    Private SecondChar As String
    Private CurrentWord As String
    Private ParentIndex As Integer
    Private BestIndex As Integer
    Private LastChar As String
    Private _combinationSizes() As Integer
    Private _matchCount As Integer
    Private _bitLimit As Integer
    Private _moments() As Double
    Private _currentValue As Double
    Private HasPrefix As Integer
    Private _matrixIndex(,) As Integer
    Private _counts() As Integer
    Private _startRow As Integer
    Private _endRow As Integer
    Private _resetIndex As Integer
    Private _groupCount As Integer
    Private _rowIndex As Integer
    Private _cycleCount As Integer
    Private _cellSpacing As Integer
    Private _excludeNonPositive As Double
    Private _passChanges() As Double
    Private _productValue As Integer
    ''' <summary>
    ''' Holds the product of (levels − 1) over the factors set in each mask. Slot 0 is fixed at 1,
    ''' and slot _lastIndex holds 1 plus the sum of the per-mask products.
    ''' </summary>
    Private _cellWidths() As Integer
    Private _sizeTable() As Integer
    Private _roundedValue As Integer
    Private _recordCount As Integer
    Private _cost As Double
    Private _cachedResult As Object
    Private _limitState As Double
    Private _totalCombinations As Integer
    Private _index As Integer
    Private _dimensionCount As Integer
    Private _factors() As StatisticalTypes.FactorType
    Private _factorName As String
    Private _ruleText As String
    Private _unitText As String
    Private _noteText As String
    Private _flagValue As Integer
    Private _baseValues2() As Double
    ''' <summary>
    ''' A step signals failure only by making this non-empty, and the callers check its length
    ''' before going on.
    ''' </summary>
    Private _errorMessage As String
    Private _momentLimit As Double
    Private _gradients() As Double
    Private _stepIndex As Integer
    Private _panel As BRAVATRO.PanelFrm
    ''' <summary>
    ''' Holds the term labels, indexed by factor bit mask. Entry c lists the letters of the factors
    ''' whose bits are set in c, and entries 0 and _lastIndex take message texts 54 and 55.
    ''' </summary>
    Private Vocabulary() As String
    Private _likelihoodRatioChiSquare As Double
    Private _document As PlotData.HeType
    Private _spacing As Double
    Private _tolerance As Double
    Private Column As Integer
    Private _columnCursor As Integer
    Private _selectorIndex As Integer
    Private _selectorOrder() As Integer
    Private _fitErrorCode As Integer
    Private _columnMap() As Integer
    Private _levelStep As Integer
    Private _levelOffset As Integer
    Private _groupIndex As Integer
    Private _groupSize As Integer
    Private _rowIndex2 As Integer
    Private _caseIndex As Integer
    Private _rightCount As Integer
    Private _levelIndex As Integer
    Private _displayName As String
    Private _maxIndex As Integer
    Private _activeFlags() As Integer
    Private _columnSizes() As Integer
    Private _cellValues2(,) As Object
    Private _bandCount As Integer
    Private MatchPosition As Integer
    Private TokenLength As Integer
    Private _bandSizes() As Integer
    Private PassMode As Integer
    Private LikelihoodRatioStats() As Double
    Private _cellValue As Double
    Private LastWidth As Double
    Private _patternLength As Integer
    Private _altPatternLength As Integer
    Private CurrentToken As String
    Private _indexValues() As Double
    Private ColumnIndex As Integer
    Private _flags() As Integer
    Private _altFlags() As Integer
    Private _maxLetter As String
    Private _cursorLimit As Integer
    Private _convergenceTolerance As Double
    Private _maxPasses As Integer
    Private _maxLevelCount As Integer
    Private _startIndex As Integer
    Private _columnCount As Integer
    Private _boundaryIndices() As Integer
    Private _boundaryOrder() As Integer
    Private Labels() As String
    Private Counts() As Integer
    Private _average As Double
    Private _means() As Double
    Private _previousText As String
    Private BestScore As Double
    Private InitialWord As String
    Private StartWord As String
    Private Combined As String
    ''' <summary>
    ''' Counts the fitted models so far. AdvanceDesign raises it by one and resizes PearsonStats,
    ''' LikelihoodRatioStats, Labels and Counts to match.
    ''' </summary>
    Private PendingCount As Integer
    Private _iterationCount As Integer
    Private _residual As Double
    Private _cellCount As Integer
    Private _levelCount As Integer
    Private MaxWordLength As Integer
    Private _shapeLimit As Integer
    Private _passesUsed As Integer
    Private BlockIndex As Integer
    Private _lowIndex As Integer
    Private _highIndex As Integer
    Private _interactionWeights() As Integer
    Private _highTable() As Integer
    Private WordLength As Integer
    ''' <summary>
    ''' Gives the number of factors. BuildLevelTable tests bits 1 to InputSize of each mask and sets
    ''' _shapeLimit to one more than this.
    ''' </summary>
    Private InputSize As Integer
    Private _combinationCount As Integer
    ''' <summary>
    ''' Holds the level count for each factor, read 1-based by factor number.
    ''' </summary>
    Private _levels() As Integer
    Private _innerIndex As Integer
    Private _comboCount2 As Integer
    Private _altComboCount As Integer
    Private _offsetIndex As Integer
    Private TotalCount As Integer
    Private _caseCount As Integer
    Private ItemCount As Integer
    Private _lastIndex As Integer
    Private VocabSize As Integer
    Private _designSize As Integer
    Private _sectionEntries() As PlotData.VariableInfo
    Private _cachedObjects() As Object
    Private _alignIndex As Integer
    Private _alignOffset As Double
    Private _alignCount As Integer
    Private Positions() As Integer
    Private Completed2 As Integer
    Private Costs() As Double
    Private MaxOrder As Integer
    Private Words() As String
    Private OutputIndex As Integer
    Private LastOutputIndex As Integer
    Private LineWidths() As Double
    Private _dataOffset As Integer
    Private _dataRatio As Double
    Private _dataScale As Double
    Private PearsonStats() As Double
    Private _dataRowCount As Integer
    Private Phase As Integer
    Private ImprovedCount As Integer
    ''' <summary>
    ''' Run loads these texts for the procedure code before any step, and BuildLevelTable reads
    ''' entries 54 and 55 from them.
    ''' </summary>
    Private _messages() As String
    Private _rulers() As PlotData.RulerType
    Private _currentCombo As String
    Private _comboCount As Integer
    Private _comboWeight As Double
    Private _baseValues() As Double
    Private Levels() As Integer
    Private Offsets() As Integer
    Private Deltas() As Integer
    Private Completed As Integer
    Private Gains() As Double
    Private MaxDepth As Integer
    Private Paths() As String
    Private CurrentStep As Integer
    Private Values() As Double
    Private Residuals() As Double
    Private Distances() As Double
    Private Sequence() As String
    Private _sectionCount As Integer
    Private _sectionLists() As PlotData.SectionListType
    Private RoundCount As Integer
    Private _columnSpan As Integer
    ''' <summary>
    ''' AdvanceDesign writes a report for each of these flags only when the flag equals exactly 1;
    ''' any other value skips that report.
    ''' </summary>
    Private _stepFlag As Integer
    Private _extraFlag As Integer
    Private _mainFlag As Integer
    Private _subFlag As Integer
    Private _checkFlag As Integer
    Private _reserveIndex As Integer
    Private _tableCellCount As Integer
    Private _reserveValue As Double
    Private _reserveOffset As Integer
    Private _offset As Double
    Private Index As Integer
    Private _maskIndex As Integer
    Private _cellValues() As Double
    Private _cellMap() As Integer
    Private _dataGrid(,) As Object
    Private _currentLabel As String
    Private _altLabel As String
    Private Inputs() As String
    Private MatchedIndex As Integer
    Private _countB As Integer
    Private _sigma As Double
    Private _logValues() As Double
    Private _runningTotal As Integer
    Private _sigmaCount As Integer
    Private _loadCase As PlotData.AnalysisRow
    Private _loadNames() As String
    Private Fragment As String
    Private _innerIndex2 As Integer
    Private _loadFactors() As Double
    Private Mask() As Integer
    Private _loadOffset As Integer
    Private _loadLimit As Integer
    Private _loadStart As Integer
    Private _valueItems() As ValueModule.ValueType
    Private _loadScale As Double
    Private _pearsonChiSquare As Double
    Private _passChange As Double
    Private _rawValues() As Object
    Private _expectedTotal As Double
    Private _includeFlags() As Integer
    Private _loadSource As String
    Private _pendingItems() As Object
    Private _loadCurve() As Double
    Private _loadDelta As Double

    ''' <summary>
    ''' Carries out the design step in order: validation, term table, a new summary slot, then the
    ''' optional reports. Each early Return leaves _errorMessage set so that Run stops.
    ''' </summary>
    Private Sub AdvanceDesign()
        'This subroutine prints the output report.


        ValidateInput()
        ' ValidateInput can only signal a problem through _errorMessage, so for bad input nothing
        ' is built or counted.
        If Len(_errorMessage) > 0 Then Return

        BuildLevelTable()

        PendingCount = PendingCount + 1
        ' One more fitted model in the summary (WriteSummaryReport lists 1 to PendingCount).
        ReDim Preserve PearsonStats(PendingCount), LikelihoodRatioStats(PendingCount), Labels(PendingCount), Counts(PendingCount)
        ' Runs after the slot is added and can also end the step through _errorMessage.
        UpdateNotesPanel()
        If Len(_errorMessage) > 0 Then Return

        ' Reports run in the fixed order detail, summary, check, extra. Only the check report is
        ' followed by an error test, so a failure there skips the extra report.
        If _mainFlag = 1 Then WriteDetailReport()
        If _stepFlag = 1 Then WriteSummaryReport()
        If _checkFlag = 1 Then
            WriteCheckReport()
            If Len(_errorMessage) > 0 Then Return
        End If
        If _extraFlag = 1 Then WriteExtraReport()
    End Sub

    Private Sub BuildLevelTable()
        'This subroutine generates all of the groups.
        'THIS ROUTINE ACTUALLY NUMBERS THEM TO THE WAY THEY ARE ENTERED


        _shapeLimit = InputSize + 1

        'Compute the total number of groups
        _totalCombinations = 1
        ' Both arrays run from 0 to _lastIndex, so _lastIndex must be at least VocabSize or the
        ' loop indexes past their end.
        ReDim Vocabulary(_lastIndex)
        ReDim _cellWidths(_lastIndex)
        _currentCombo = ""
        AppHelpers.Tick()

        ' Treats each Column as a bit mask over the factors, where bit i − 1 set means factor i
        ' belongs to the term.
        For Column = 1 To VocabSize
            _productValue = 1
            For _rowIndex2 = 1 To InputSize
                ' A nonzero And result counts as True, so only the factors in the mask are used.
                ' Chr(64 + i) gives A for factor 1 and B for factor 2, so mask 5 yields "AC".
                If Column And (2 ^ (_rowIndex2 - 1)) Then
                    ' A factor with a single level contributes 0, which makes the whole term's
                    ' product 0.
                    _productValue = _productValue * (_levels(_rowIndex2) - 1)
                    _currentCombo = _currentCombo & Chr(64 + _rowIndex2)
                End If
            Next _rowIndex2

            _totalCombinations = _totalCombinations + _productValue

            _cellWidths(Column) = _productValue

            Vocabulary(Column) = _currentCombo
            ' The label is built by appending, so without this reset each mask's letters would run
            ' on into the next label.
            _currentCombo = ""

        Next Column

        ' Set after the loop so the final total, not a per-mask product, sits in the last slot.
        ' When _lastIndex equals VocabSize, this replaces the last mask's own value.
        _cellWidths(_lastIndex) = _totalCombinations
        _cellWidths(0) = 1
        ' The empty mask and the last slot take their labels from the message table, so _messages
        ' must be loaded first, as Run does.
        Vocabulary(0) = _messages(54)
        Vocabulary(_lastIndex) = _messages(55)
        'assign the length of the title to _patternLength.
        For Column = 1 To VocabSize
            _currentLabel = Vocabulary(Column)
            _patternLength = Len(_currentLabel)
        Next Column

    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Records is passed ByRef and arrays are reference types, so _sectionEntries refers to the
        ' caller's array itself.
        _sectionEntries = Records
        _panel = Frm
        ' Gives seven fresh ruler entries, 0 to 6, and drops any left from an earlier run.
        ReDim _rulers(6)
        ' Loads the message table for this procedure code before any step reads from it.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        ' Each step reports failure only through _errorMessage, so the run stops at the first
        ' step that leaves one. RunAnalysis estimates the effects from the last fit, so it follows
        ' the fits by order while Combined holds the highest order (for up to four factors the
        ' saturated model, whose fitted counts are the observed ones), before the term fits change
        ' it. WriteItemRow writes one row of a step-wise search that no file holds: not a step here.
        PrepareData()
        If Len(_errorMessage) > 0 Then Return
        AdvanceDesign()
        If Len(_errorMessage) > 0 Then Return
        BuildTables()
        If Len(_errorMessage) > 0 Then Return
        RunAnalysis()
        If Len(_errorMessage) > 0 Then Return
        ' No error test sits between these two calls, so the layout step runs whenever the earlier
        ' steps succeeded.
        WriteReport()
        BuildLayout2()
    End Sub
End Class
End Namespace
