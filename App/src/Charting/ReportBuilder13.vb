' Holds the working state of one report procedure in a large set of private instance fields, with
' Run as the entry point. The step methods that Run calls take no arguments, so the records, the
' panel, the label table and the pass number reach them through these fields. Run first stores the
' panel's records and the panel and fills the label table for the procedure number. It then gives
' the ruler and plot-count arrays fresh storage and sets the titles once. Next it calls the chart
' calculation and the note building twice, with _passMode at 1 and then 2, and ends with the
' subgroup statistics. Because every step works on shared fields, the order of these calls decides
' what each step finds.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder13

#Region "Declarations"

    ''' <summary>
    ''' Run itself stores _channels and _panel, hands _columnLabels to RouteByCode, and replaces
    ''' only _rulers and _colorIndices with new arrays. Every other field keeps whatever the
    ''' declarations or an earlier call left. A second Run on the same instance therefore starts
    ''' from the first run's leftovers unless the step methods reset them.
    ''' </summary>
    Private MinX As Double
    Private MaxX As Double
    Private _breakParms As PlotData.BreakParmType
    Private _pointCount As Integer
    Private _c4Individuals As Double
    Private _xScale As Double
    Private _c4 As Double
    Private _xOffset As Double
    Private AdjustedSigma As Double
    Private _sampleCount As Integer
    Private _gridSpacing As Double
    Private _labelCount As Integer
    Private _chiSquareLow As Double
    Private _chiSquareHigh As Double
    Private _meanValue As Double
    Private _balance As Double
    Private _alpha As Double
    Private _sampleNames() As String
    Private _rowCount As Integer
    Private _columnCount As Integer

    Private _leftMargin As Double
    Private _cpkMargin As Double
    Private _normalQuantile As Double
    Private _cpDf As Double
    Private _rowMark As String
    Private _remainder As Double
    Private _thresholdValue As Double
    Private _baselineValue As Double
    Private _peakValue As Double
    Private _troughValue As Double
    Private _offsetValue As Double
    Private _coefficients() As Double
    Private _ratio As Double
    Private _d2 As Double
    Private _minimumStep As Double
    Private _d2Factor As Double
    Private ControlFactorTable() As Double

    Private _deltaX As Double
    Private _deltaY As Double
    Private _d3Factor As Double
    Private _dataHigh As Double
    Private _dataLow As Double
    Private _decimalPlaces2 As Integer
    Private _endIndex As Integer
    Private _groupIndices() As Integer
    Private _sigma As Double
    Private _orderIndices() As Integer
    Private _rankIndices() As Integer

    Private _tickInterval As Double
    Private CurrentFactor As Double
    Private _axisMax As Double
    Private _cornerX As Double
    Private _cornerY As Double
    Private _pivotValue As Double
    Private _gain As Double
    Private _isCompact As Integer

    Private _titleText As String
    ''' <summary>
    ''' Set to the calling panel at the start of each Run. It keeps pointing at that panel after Run
    ''' returns, until the next Run replaces it.
    ''' </summary>
    Private _panel As BRAVATRO.PanelFrm
    Private Report As PlotData.HeType
    Private _itemIndex As Integer
    Private _lineWidth As Integer
    Private _markerSize As Integer
    Private _decimalPlaces As Integer

    Private _xValues() As Double
    Private _yValues() As Double
    Private _zValues() As Double
    Private _scatterInput As PlotData.ScatPlotInType

    Private _categoryIndices() As Integer
    Private _iterationCount As Integer
    Private _maxIterations As Integer
    Private _observationIndex As Integer
    Private _processedCount As Integer
    Private _skippedCount As Integer
    Private _lowerBound As Double
    Private _previousMean As Double

    Private _primaryFactors() As StatisticalTypes.FactorType
    Private _secondaryFactors() As StatisticalTypes.FactorType
    Private _interactionFactors() As StatisticalTypes.FactorType
    Private _blockFactors() As StatisticalTypes.FactorType
    Private _treatmentFactors() As StatisticalTypes.FactorType
    Private _errorFactors() As StatisticalTypes.FactorType
    Private _residualFactors() As StatisticalTypes.FactorType
    Private _nestedFactors() As StatisticalTypes.FactorType
    Private _crossFactors() As StatisticalTypes.FactorType
    Private _randomFactors() As StatisticalTypes.FactorType
    Private _fixedFactors() As StatisticalTypes.FactorType
    Private _pooledFactors() As StatisticalTypes.FactorType
    Private _allFactors() As StatisticalTypes.FactorType
    Private _selectedFactors() As StatisticalTypes.FactorType

    Private _meanShift As Double
    Private _spreadValue As Double
    ''' <summary>
    ''' Run uses this field directly as its For counter, so the step methods see 1 on the first pass
    ''' and 2 on the second without being passed a value. When the loop finishes, the counter holds
    ''' the end value plus the step, 2 + 1 = 3. That is the value CalculateSubgroupStatistics and
    ''' any later code find here.
    ''' </summary>
    Private _passMode As Integer
    Private _leftSeries() As Double
    Private _rightSeries() As Double
    Private _levelCount As Integer
    Private _groupCount As Integer

    Private _blockCount As Integer
    Private _replicateCount As Integer
    Private _baseLabel As String
    Private _rowOrder() As Integer
    Private _columnOrder() As Integer
    Private _dataStart As Integer
    Private _dataEnd As Integer
    Private _tableIndex As Integer
    Private _recordCount As Integer

    Private _averageMovingRange As Double
    Private _printMode As Integer
    Private _matPrint As MatrixPrinter.MatPrintType
    Private _precision As Integer
    Private _widthFactor As Integer
    Private _heightFactor As Integer
    Private _pageIndex As Integer
    Private _pageCount As Integer
    Private _copyCount As Integer
    Private _headerLabels() As String
    Private _footerLines As Integer
    Private _fileName As String
    Private _leftPadding As Double
    Private _rightPadding As Double

    Private _topRow As Integer
    Private _bottomRow As Integer
    Private _leftColumn As Integer
    Private _rightColumn As Integer
    Private _selectedRow As Integer
    Private _selectedColumn As Integer
    Private _highlightIndex As Integer
    Private _hoverIndex As Integer
    Private _dragIndex As Integer
    Private _dropIndex As Integer

    Private _scaleTable() As Double
    Private _bufferIndex As Integer
    Private _segmentCount As Integer
    Private _labelStep As Integer
    Private _labelOffset As Integer
    Private _columnWidth As Integer
    Private _rowHeight As Integer
    Private _headerHeight As Integer
    Private _footerHeight As Integer
    Private _gutterWidth As Integer
    Private _indentLevel As Integer
    Private _visibleCount As Integer
    Private _hiddenCount As Integer
    Private _totalCount As Integer
    Private _pendingCount As Integer
    Private _failedCount As Integer
    Private _retryCount As Integer
    Private _timeoutMs As Integer
    Private _delayMs As Integer
    Private _batchSize As Integer
    Private _chunkSize As Integer
    Private _queueLength As Integer
    Private _bufferLength As Integer

    Private _isRowIncluded As Boolean

    ''' <summary>
    ''' Run's ReDim gives indices 0 to 2, all zero, so the plot counts start from zero on every Run.
    ''' Counts from an earlier run on the same instance are not carried over.
    ''' </summary>
    Private _colorIndices() As Integer
    Private _shapeIndex As Integer
    Private _styleIndex As Integer
    Private _symbolIndices() As Integer
    Private _groupSizes() As Integer
    Private _fillIndices() As Integer
    Private _anchorIndex As Integer
    Private _focusIndex As Integer

    ''' <summary>
    ''' The assignment in Run copies the array reference, not the elements, so _channels and the
    ''' caller's Records name the same array. A change to an element made through either one shows
    ''' in the other.
    ''' </summary>
    Private _channels() As PlotData.VariableInfo
    Private _bars() As ChartDataModule.Xbartype


    Private _commandNames() As String
    Private _optionNames() As String
    Private _cells() As Object
    Private _rawParams() As Object
    Private _segmentValueCounts() As Integer
    Private _alphaLevel As Double
    Private _betaLevel As Double
    Private _gammaLevel As Double
    Private _ranks() As Integer
    Private _lowerFence As Double
    Private _upperFence As Double
    Private _centerLine As Double
    Private _limitValue As Double

    Private _chartParams As ChartDataModule.QCXbarParmsType

    Private _groupCount2 As Integer

    Private _isDirty As Boolean
    Private _flags() As Boolean
    Private _movingRangeCount As Integer
    Private _sigmaX As Double
    Private _maxRange As Double
    Private _minRange As Double
    Private _countLimit As Integer
    Private _rangeSum() As Double
    Private _rangeTable(,) As Double
    Private _rangeWork(,) As Double
    Private _constant As Double
    Private _matrixC(,) As Double
    Private _rUpperExtreme As Double
    Private _intercept As Double
    Private _sampleSize As Integer
    Private _correlation As Double
    Private _degreesOfFreedom As Integer
    Private _chiSquare As Double
    Private _dataRow As Integer
    Private _segmentLabel As String
    Private _chartLabel As String
    Private _movingRangeSum As Double
    ''' <summary>
    ''' Passed to LookupTables.RouteByCode with the procedure number before SetReportTitles and both
    ''' passes run. Whatever that call leaves in it is in place for every step.
    ''' </summary>
    Private _columnLabels() As String
    Private _rulers() As PlotData.RulerType
    Private _minRows As Integer
    Private _maxRows As Integer
    Private _squaredDeviation As Double
    Private _sdSum() As Double
    Private _sdTable(,) As Double

    Private _kappa As Double
    Private _theta As Double
    Private _sdWork(,) As Double
    Private _phi As Double
    Private _designMatrix(,) As Double
    Private _maxSubgroupSd As Double
    Private _minSubgroupSd As Double
    Private _sigmaZ As Double
    Private _rho As Double

    Private _sectionIndex As Integer
    Private _sections() As PlotData.SectionListType
    Private _segmentNumber As Integer
    Private _lastSection As Integer

    Private _sigmaTable(,) As Double
    Private _sigmaWork(,) As Double
    Private _residualGrid(,) As Double
    Private _aspectRatio As Double
    Private _scatterPlots() As ChartStructures.ScatterPlotType

    Private _plotTitle As String
    Private _scatterMaker As PlotData.ScatPlotMakeType
    Private _jitter As Double
    Private _pooledSumSquares() As Double
    Private _pooledDf() As Double
    Private _sumVariances() As Double
    Private _sumSubgroupDf() As Double

    Private _pointGroups() As Integer
    Private _markerAlpha As Double
    Private _markerBeta As Double
    Private _sigmaColumn As Integer
    Private _seriesOffset As Double
    Private _cellMatrix(,) As Integer

    Private _cellCount As Integer
    Private _exponent As Double
    Private _logBase As Double
    Private _curvature As Double
    Private _torsion As Double
    Private _pooledVariance() As Double

    Private _splineTension As Double
    Private _dampingFactor As Double
    Private _height As Double
    Private _limitWidth As Double
    Private _forceValue As Double
    Private _pressureValue As Double
    Private _mergeIndices() As Integer

    Private _tempValue As Double

    Private _displayMode As Integer
    Private _currentMean As Double
    Private _lagCount As Integer

    Private _factorBuffer() As StatisticalTypes.FactorType
    Private _varInfo As ImportSettings.VarInfoType
    Private _valueItems() As ValueModule.ValueType
    Private _valueCache() As ValueModule.ValueType
    Private _rowLabelTable() As String
    Private _keyNames() As String
    Private _rawValue As Double

    Private _factorB As Double
    Private _factorC As Double
    Private _subgroupMean As Double
    Private _factorE As Double
    Private _factorF As Double
    Private _centerWork(,) As Double
    Private _centerTable(,) As Double
    Private _quadMatrix(,) As Double
    Private _stepIndex As Integer
    Private _cumulative() As Double
    Private _sampleMean As Double
    Private _cellValues() As Object
    Private _cursorIndex As Integer
    Private _errorBound As Double
    Private _confidence As Double
    Private _subgroupHigh As Double
    Private _subgroupLow As Double
    Private _pendingValues() As Object
    Private _histogram() As Double
    Private _subgroupValues() As Double
    Private _formulaNames() As String
    Private _unitNames() As String
    Private _sourceName As String
    Private _observedValue As Double
    Private _argumentValues() As Object
    Private _minValue As Double
    Private _maxValue As Double

    Private _lowerBounds() As Double
    Private _upperBounds() As Double
    Private _medianValue As Double
    ' The inner edges of the capability bins (ControlChartHelpers.CapabilityBinEdges).
    Private _sortedValues() As Double = ControlChartHelpers.CapabilityBinEdges()
    Private _rangeLow As Double
    Private _rangeHigh As Double
    Private _bandwidth As Double
    Private _recordOffset As Integer
    Private _labelPrefix As String
    Private _sequenceNumber As Integer
    Private _frameCount As Integer
    Private _statusText As String

    Private _errorText As String
    Private _sortKeys() As Integer
    Private _sortOrders() As Integer
    Private _cpm As Double
    Private _cpkm As Double
    Private _lowerFiveSigma As Double
    Private _upperFiveSigma As Double
    Private _lowerSixSigma As Double
    Private _upperSixSigma As Double
    Private _lastIndex As Integer

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' The steps are called with no arguments, so these two fields are how Run passes on the
        ' records and the panel. Both must be set before the first step call, or the steps would
        ' see the previous run's values, or Nothing on a fresh instance.
        _channels = Records
        ' Frm is taken ByVal, so this copies the panel reference. The panel object itself is
        ' shared with the caller, not duplicated.
        _panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 19)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _columnLabels)
        ' ReDim without Preserve builds a new array with upper bound 19, that is twenty elements
        ' (0 to 19) holding default values. Any rulers from an earlier Run are dropped rather than
        ' carried into this report.
        ReDim _rulers(19)
        ' The counts of plots written, by kind (1 charts, 2 histograms), read by level 2's notes.
        ReDim _colorIndices(2)
        ' Called once, before the two passes, so the titles are set a single time. The second pass
        ' does not redo them.
        SetReportTitles()
        ' Level 1 estimates the limits and reports the segments; level 2 reuses its tables
        ' (_sigmaWork, _centerWork) to draw the histograms (its notes hold them) and write the
        ' sections.
        For _passMode = 1 To 2
            ' Within each pass, CalculateXbarChart finishes before BuildChartNotes starts, and
            ' pass 1 completes before pass 2 begins. The full order is chart(1), notes(1),
            ' chart(2), notes(2). So the pass-2 chart step runs after pass 1's notes and sees
            ' whatever they left in the shared fields.
            CalculateXbarChart()
            ' Follows CalculateXbarChart within the same pass, so the notes are built from that
            ' pass's chart results. With the two calls swapped, each pass's notes would instead
            ' read the state left by the previous pass, or the initial state on pass 1.
            BuildChartNotes()
        Next
        ' Runs once, after both passes, with _passMode left at 3 by the finished loop. It
        ' therefore works from the state that the pass-2 chart and note steps produced.
        CalculateSubgroupStatistics()
    End Sub
End Class
End Namespace
