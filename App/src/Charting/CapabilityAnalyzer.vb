' Runs one charting procedure over the records a panel supplies, keeping its intermediate results
' in the fields below, since the steps Run calls take no arguments. Run stores the records and the
' panel, passes the procedure code and caption array to LookupTables.RouteByCode, sizes the ruler
' and plot-count arrays, and writes the report header. It then makes two passes. Each pass
' computes chart data, runs the limit step once per segment with _segmentIndex set, and renders
' the report, and a last recalculation follows both passes. Because the steps pass data only
' through shared fields, the order of calls in Run is what gives each step valid inputs.
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer
    Dim _tailTestZ As Double
    Dim _tailTestProb As Double
    Dim _breakParams As PlotData.BreakParmType
    Dim _breakCount As Integer
    Dim _biasCorrection As Double
    Dim _yAxisMax As Double
    Dim _plotLeft As Double
    Dim _plotRight As Double
    Dim _countCorrection As Double
    Dim _pointIndex As Integer
    Dim _chartCenter As Double
    Dim _labelCount As Integer
    Dim _lowerQuantile As Double
    Dim _lineWidth As Double
    Dim _gridStep As Double
    Dim _originX As Double
    Dim _alpha As Double
    Dim _seriesNames() As String
    Dim _seriesCount As Integer
    Dim _rowCount As Integer
    Dim _countSum As Double
    Dim _cpkVariance As Double
    Dim _sigmaValue As Double
    Dim _degreesOfFreedom As Double
    Dim _dataTitle As String
    Dim _maxValue As Double
    Dim _rangeValue As Double
    Dim _centerValue As Double
    Dim _upperLimit As Double
    Dim _cusumHLimit As Double
    Dim _negativeCusumHLimit As Double
    Dim _valuesArray() As Double
    Dim _cursorX As Double
    Dim _cursorY As Double
    Dim _tickOffset As Double
    Dim _labelOffset As Double
    Dim _sigmaFactors() As Double
    Dim _d3Constant As Double
    Dim _totalCount As Double
    Dim _d3Factor As Double
    Dim _valueMax As Double
    Dim _valueMin As Double
    Dim _decimalDigits As Integer
    Dim _lastIndex As Integer
    Dim _indexMap() As Integer
    Dim _stdDeviation As Double
    Dim _sortOrder() As Integer
    Dim _groupIds() As Integer
    Dim _minPosition As Double
    Dim _f1Factor As Double
    Dim _barWidth As Double
    Dim _barHeight As Double
    Dim _combinedSpread As Double
    Dim _spreadSigma As Double
    Dim _dotRadius As Double
    Dim _sampleSize As Integer
    Dim _errorMessage As String
    ''' <summary>
    ''' Set at the start of Run from the caller's panel and handed on to the exceptions helper, so
    ''' any step that reads it must run after that assignment.
    ''' </summary>
    Dim _panelForm As BRAVATRO.PanelFrm
    Dim _heType As PlotData.HeType
    Dim _colorIndex As Integer
    Dim _symbolIndex As Integer
    Dim _binIndex As Integer
    Dim _fontIndex As Integer
    Dim _segmentSizes() As Double
    Dim _segmentSumSquares() As Double
    Dim _segmentMeans() As Double
    Dim _scatPlotInput As PlotData.ScatPlotInType
    Dim _rankArray() As Integer
    Dim _histogramBins As Integer
    Dim _cellCount As Integer
    Dim _obsIndex As Integer
    Dim _columnIndex As Integer
    Dim _tableRows As Integer
    Dim _lowerLimit As Double
    Dim _previousXbar As Double
    Dim _factorsA() As StatisticalTypes.FactorType
    Dim _factorsB() As StatisticalTypes.FactorType
    Dim _factorsC() As StatisticalTypes.FactorType
    Dim _factorsD() As StatisticalTypes.FactorType
    Dim _factorsE() As StatisticalTypes.FactorType
    Dim _factorsF() As StatisticalTypes.FactorType
    Dim _factorsG() As StatisticalTypes.FactorType
    Dim _factorsH() As StatisticalTypes.FactorType
    Dim _factorsI() As StatisticalTypes.FactorType
    Dim _factorsJ() As StatisticalTypes.FactorType
    Dim _factorsK() As StatisticalTypes.FactorType
    Dim _factorsL() As StatisticalTypes.FactorType
    Dim _factorsM() As StatisticalTypes.FactorType
    Dim _factorsN() As StatisticalTypes.FactorType
    Dim _scratchA As Double
    Dim _scratchB As Double
    ''' <summary>
    ''' Loop variable of Run's outer loop. Once that loop completes, it holds 3 rather than 2, and
    ''' that value is what code running after the loop sees.
    ''' </summary>
    Dim _levelCount As Integer
    Dim _residualArray() As Double
    Dim _fittedArray() As Double
    Dim _headerRow As Integer
    Dim _footerRow As Integer
    Dim _leftMargin As Integer
    Dim _topMargin As Integer
    Dim _captionText As String
    Dim _selectedIndices() As Integer
    Dim _excludedIndices() As Integer
    Dim _decimalPlaces As Integer
    Dim _capacity As Integer
    Dim _pageWidth As Integer
    Dim _pageHeight As Integer
    Dim _averageMovingRange As Double
    Dim _mode As Integer
    Dim _matPrintSetting As MatrixPrinter.MatPrintType
    Dim _gridRows As Integer
    Dim _gridColumns As Integer
    Dim _iterationCount As Integer
    Dim _maxIterations As Integer
    Dim _startRow As Integer
    Dim _endRow As Integer
    Dim _legendLabels() As String
    Dim _groupCount As Integer
    Dim _footnoteText As String
    Dim _lowerBound As Double
    Dim _upperBound As Double
    Dim _dataSetId As Integer
    Dim _groupCount2 As Integer
    Dim _visibleCount As Integer
    Dim _zoomLevel As Integer
    Dim _gridLineCount As Integer
    Dim _tickCount As Integer
    Dim _labelDigits As Integer
    Dim _minTickIndex As Integer
    Dim _maxTickIndex As Integer
    Dim _cycleCount As Integer
    Dim _smoothedArray() As Double
    Dim _chartState As Integer
    ''' <summary>
    ''' Upper bound of Run's per-segment loop, read after each ComputeChartData call, so the number
    ''' of segments handled can differ between the two levels. When it is zero or negative, the
    ''' limit step is skipped for that level.
    ''' </summary>
    Dim _segmentCount2 As Integer
    Dim _lineCount As Integer
    Dim _bandCount As Integer
    Dim _ruleCount As Integer
    Dim _segmentCount As Integer
    Dim _slotIndex As Integer
    Dim _stageIndex As Integer
    Dim _partIndex As Integer
    Dim _regionIndex As Integer
    Dim _groupIndex As Integer
    Dim _passCount As Integer
    Dim _batchSize As Integer
    Dim _stepCount As Integer
    Dim _phaseIndex As Integer
    Dim _rankCount As Integer
    Dim _limitCount As Integer
    Dim _subsetCount As Integer
    Dim _itemCount As Integer
    Dim _entryCount As Integer
    Dim _recordCount As Integer
    Dim _fieldCount As Integer
    Dim _isReady As Boolean
    ''' <summary>
    ''' Re-created by Run with indices 0 to 2. A ReDim without Preserve resets every element to
    ''' zero, so counts never carry over from an earlier call of Run.
    ''' </summary>
    Dim _codeArray() As Integer
    Dim _codeIndex As Integer
    Dim _codeOffset As Integer
    Dim _pairIndices() As Integer
    Dim _pairCounts() As Integer
    Dim _pairOrder() As Integer
    Dim _pairTotal As Integer
    Dim _labelIndex As Integer
    Dim _chartRecords() As PlotData.VariableInfo
    ''' <summary>
    ''' One of the fields BuildSegmentReport passes to ControlChartHelpers.WriteRunExceptions,
    ''' together with the chart parameters, group ids, sort order, header names and section list.
    ''' Each of these must hold the current segment's data before that call.
    ''' </summary>
    Dim _observations() As ChartDataModule.Xbartype
    Dim _headerNames() As String
    Dim _footerNames() As String
    Dim _cellValues() As Object
    Dim _columnOrder() As Integer
    Dim _meanXbar As Double
    Dim _sigmaLower As Double
    Dim _limitLower As Double
    Dim _sampleCounts() As Integer
    Dim _meanShift As Double
    Dim _varianceValue As Double
    Dim _skewValue As Double
    Dim _limitUpper As Double
    Dim _chartParams As ChartDataModule.QCXbarParmsType
    Dim _controlLimitCount As Integer
    Dim _isDirty As Boolean
    Dim _cells(,) As Object
    Dim _flagArray() As Boolean
    Dim _movingRangeCount As Integer
    Dim _thresholdHigh As Double
    Dim _rangePlotMax As Double
    Dim _rangePlotMin As Double
    Dim _shiftCount As Integer
    Dim _offsetArray() As Double
    Dim _centerFactorTable(,) As Double
    Dim _initialRangeLimits(,) As Double
    Dim _rangeSum As Double
    Dim _matrixC(,) As Double
    Dim _maxRangeLimit As Double
    Dim _gammaValue As Double
    Dim _histogramCount As Integer
    Dim _epsilonValue As Double
    Dim _bucketCount As Integer
    Dim _sqrtMaxCount As Double
    Dim _currentRow As Integer
    Dim _currentLabel As String
    Dim _chartRangeLabel As String
    Dim _movingRangeSum As Double
    ''' <summary>
    ''' Passed with the procedure code to LookupTables.RouteByCode before any step runs, and later
    ''' handed to the exceptions helper, so the lookup must come first.
    ''' </summary>
    Dim _captions() As String
    ''' <summary>
    ''' Run sizes this to indices 0 through 11, which makes 11 the highest ruler index a step can
    ''' use without an IndexOutOfRangeException.
    ''' </summary>
    Dim _rulers() As PlotData.RulerType
    Dim _rulerCount2 As Integer
    Dim _rulerIndex As Integer
    Dim _tolerance As Double
    Dim _toleranceArray() As Double
    Dim _covarianceMatrix(,) As Double
    Dim _sdPlotMax As Double
    Dim _sdPlotMin As Double
    Dim _correlationMatrix(,) As Double
    Dim _pivotValue As Double
    Dim _inverseMatrix(,) As Double
    Dim _determinant As Double
    Dim _traceValue As Double
    Dim _secondaryLower As Double
    Dim _secondaryUpper As Double
    ''' <summary>
    ''' This count, not _rulerCount2, is the one passed to the exceptions helper alongside _rulers.
    ''' </summary>
    Dim _rulerCount As Integer
    Dim _sectionList() As PlotData.SectionListType
    ''' <summary>
    ''' Loop variable of Run's inner loop, and BuildSegmentReport reads it. That report therefore
    ''' describes whichever segment this names at the time of the call. After the loop it is one
    ''' past that level's bound.
    ''' </summary>
    Dim _segmentIndex As Integer
    Dim _sectionOffset As Integer
    Dim _sectionTotal As Integer
    Dim _segmentSigmas(,) As Double
    Dim _initialSigmas(,) As Double
    Dim _trimmedSigmas(,) As Double
    Dim _sigmaEstimate As Double
    Dim _scatterPlots() As ChartStructures.ScatterPlotType
    Dim _plotCaption As String
    Dim _scatPlotMaker As PlotData.ScatPlotMakeType
    Dim _interceptValue As Double
    Dim _upperArray() As Double
    Dim _lowerArray() As Double
    Dim _midArray() As Double
    Dim _rawArray() As Double
    Dim _binIndices() As Integer
    Dim _ssCountSum As Double
    Dim _ssTotalSum As Double
    Dim _chartType As Integer
    Dim _sampleSd As Double
    Dim _cellIndices(,) As Integer
    Dim _cellIndexCount As Integer
    Dim _pooledExpected As Double
    Dim _pooledObserved As Double
    Dim _upperCusum As Double
    Dim _lowerCusum As Double
    Dim _angleArray() As Double
    Dim _pooledVariance As Double
    Dim _shapiroW As Double
    Dim _shapiroProb As Double
    Dim _limitWidth As Double
    Dim _trimSigma As Double
    Dim _trimCenter As Double
    Dim _offsetIndices() As Integer
    Dim _upperTrimLimit As Double
    Dim _iterationLimit As Integer
    Dim _currentXbar As Double
    Dim _groupLimit As Integer
    Dim _factorsExtra() As StatisticalTypes.FactorType
    Dim _varInfo As ImportSettings.VarInfoType
    Dim _valueItems() As ValueModule.ValueType
    Dim _valueItemsAlt() As ValueModule.ValueType
    Dim _axisLabels() As String
    Dim _segmentNames() As String
    Dim _rawValue As Double
    Dim _binBoundary As Double
    Dim _binUpperBoundary As Double
    Dim _medianValue As Double
    Dim _meanPlotMax As Double
    Dim _meanPlotMin As Double
    Dim _initialMeans(,) As Double
    Dim _segmentCenters(,) As Double
    Dim _trimmedCenters(,) As Double
    Dim _matrixRank As Integer
    Dim _baselineValues() As Double
    Dim _limitHalfWidth As Double
    Dim _dataCells() As Object
    Dim _bucket As Integer
    Dim _limitsMax As Double
    Dim _limitsMin As Double
    Dim _subgroupMax As Double
    Dim _subgroupMin As Double
    Dim _coefficientArray() As Double
    Dim _residualSeries() As Double
    Dim _labelNames() As String
    Dim _tickLabels() As String
    Dim _exportPath As String
    Dim _baselineValue As Double
    Dim _extraCells() As Object
    Dim _spreadAxisMax As Double
    Dim _spreadAxisMin As Double
    Dim _weightSeries() As Double
    Dim _expectedArray() As Double
    Dim _observedValue As Double
    ' The inner edges of the capability bins (ControlChartHelpers.CapabilityBinEdges).
    Dim _deviationArray() As Double = ControlChartHelpers.CapabilityBinEdges()
    Dim _lowerZ As Double
    Dim _upperZ As Double
    Dim _zValue As Double
    Dim _outputIndex As Integer
    Dim _outputName As String

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold:
    ''' set-up first, then the computation, then the report and the plots.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Only the array reference is stored, so element changes made through _chartRecords reach
        ' the caller's array. A ReDim of the field, however, would leave the caller's array in
        ' place.
        _chartRecords = Records
        ' Must be assigned before any step runs, because BuildSegmentReport forwards this panel to
        ' the helper.
        _panelForm = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _captions)
        ReDim _rulers(11)
        ' The counts of plots written, by kind (1 control charts, 2 histograms).
        ReDim _codeArray(2)
        ' Called once, before the level loop, so the header is written a single time even though
        ' RenderReport runs on both levels.
        FillReportHeader()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables (_initialSigmas,
        ' _initialMeans) to draw the charts (its report holds the plots) and report the segments.
        For _levelCount = 1 To 2
            ' Runs at the start of each level, before the segment loop's bound is read. Any value
            ' it leaves in _segmentCount2 therefore decides how many segments this level handles.
            ComputeChartData()
            ' The trimming passes work on one segment (_segmentIndex) at a time.
            For _segmentIndex = 1 To _segmentCount2
                ' Called once per segment with _segmentIndex already set. VB evaluates a For bound
                ' only once, on entry, so a change to _segmentCount2 inside this call does not
                ' change the number of passes. For example, with a bound of 3 the step runs for
                ' segments 1, 2 and 3 whatever it sets.
                ComputeLimits()
            Next
            ' Runs only after every segment of the level has been processed, so the level's report
            ' covers all of them.
            RenderReport()
        Next
        ' Runs once after both levels. At that point _levelCount holds 3 and _segmentIndex is one
        ' past the second level's segment bound.
        RecalculateXbarAndRange()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub BuildSegmentReport()
        ' Every argument is a class field, so the section reflects the segment _segmentIndex names
        ' at the moment of the call, and the panel is the one Run stored.
        ControlChartHelpers.WriteRunExceptions(_segmentIndex, _chartParams, _observations, _groupIds, _sortOrder, _headerNames, _captions, _rulers, _rulerCount, _sectionList, _decimalDigits, _heType, _panelForm)
    End Sub
End Class
End Namespace
