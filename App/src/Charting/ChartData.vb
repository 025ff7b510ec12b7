' Keeps the working state of one charting run in a large set of private fields and drives the run
' from Run. Run stores the caller's records and panel in fields and looks up the message table by
' procedure id. It then sizes the ruler and chart-count arrays, sets the report titles, and calls
' BuildChart and BuildReport once with _chartType2 at 1 and again at 2. It ends with
' UpdateSubgroupValues. None of those calls takes arguments, so what they use from this call is
' the state Run leaves in the fields, which is why the assignments and ReDims come first. Option
' Strict Off lets the file use implicit narrowing conversions and late binding, while Option
' Explicit On still requires every variable to be declared.
#Region " Imports "

Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System


#End Region

Namespace Charting
Partial Friend NotInheritable Class ChartData

#Region " Variables "

    ''' <summary>
    ''' A class-level Dim is Private, so these fields are seen only inside ChartData. Numeric and
    ''' Boolean fields start at zero or False, and strings and unsized arrays start as Nothing until
    ''' something assigns them.
    ''' </summary>
    Dim _xAxisMin As Double
    Dim _yAxisMin As Double
    Dim _breakParms As PlotData.BreakParmType
    Dim _sampleCount As Integer
    Dim _meanValue As Double
    Dim _previousCenter As Double
    Dim _lastCenter As Double
    Dim _rangeStdDev As Double
    Dim _averageCount As Double
    Dim _pointIndex2 As Integer
    Dim _center As Double
    Dim _rowCount As Integer
    Dim _marginLeft As Double
    Dim _marginRight As Double
    Dim _marginTop As Double
    Dim _marginBottom As Double
    Dim _plotWidth As Double
    Dim _labelNames() As String
    Dim _firstIndex As Integer
    Dim _lastIndex As Integer
    Dim _minRange As Double
    Dim _maxRange As Double
    Dim _axisStep As Double
    Dim _tickSpacing As Double
    Dim _rangeLabel As String
    Dim _fontSize As Double
    Dim _lineWidth As Double
    Dim _pointRadius As Double
    Dim _barWidth As Double
    Dim _barGap As Double
    Dim _groupSpacing As Double
    Dim _dataValues() As Double
    Dim _dispersion As Double
    Dim _fixedMean As Double
    Dim _kurtosis As Double
    Dim _pooledSigma As Double
    Dim _countFactors() As Double
    Dim _d3Constant As Double
    Dim _lowerBound As Double
    Dim _centerLine As Double
    Dim _valueMax As Double
    Dim _valueMin As Double
    Dim _subgroupSize As Integer
    Dim _sampleTotal As Integer
    Dim _groupIndices() As Integer
    Dim _processSigma As Double
    Dim _outlierIndices() As Integer
    Dim _ruleViolations() As Integer
    Dim _controlUpper As Double
    Dim _combinedSigmaR As Double
    Dim _cpkValue As Double
    Dim _cpValue As Double
    Dim _ppkValue As Double
    Dim _ppValue As Double
    Dim _sampleMedian As Double
    Dim _decimalPlaces As Integer
    Dim _errorMessage As String
    ''' <summary>
    ''' Refers to the same form object passed to Run and is replaced on each call, so the steps Run
    ''' calls work against the panel of the latest run.
    ''' </summary>
    Dim _panel As BRAVATRO.PanelFrm
    Dim _heType As PlotData.HeType
    Dim _columnCount As Integer
    Dim _rowIndex As Integer
    Dim _colIndex As Integer
    Dim _groupCount As Integer
    Dim _xValues() As Double
    Dim _yValues() As Double
    Dim _zValues() As Double
    Dim _scatPlotInput As PlotData.ScatPlotInType
    Dim _sortedIndices() As Integer
    Dim _seedValue As Integer
    Dim _iterationCount As Integer
    Dim _pointIndex As Integer
    Dim _convergenceCount As Integer
    Dim _linesOnPage As Integer
    Dim _lambdaValue As Double
    Dim _previousXbar As Double
    ''' <summary>
    ''' These fourteen arrays, _factorsA through _factorsN, and _factorsO further down share the
    ''' element type StatisticalTypes.FactorType. None is given bounds here, so each is Nothing
    ''' until it is assigned or ReDim'd.
    ''' </summary>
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
    Dim _upperSpec As Double
    Dim _lowerSpec As Double
    ''' <summary>
    ''' Run's For loop uses this field as its counter, so the steps it calls can read which pass is
    ''' running. When the loop ends normally, Visual Basic leaves the counter one step past the
    ''' limit, so it holds 3, not 2, by the time UpdateSubgroupValues runs.
    ''' </summary>
    Dim _chartType2 As Integer
    Dim _histogramBins() As Double
    Dim _histogramCounts() As Double
    Dim _leftPadding As Integer
    Dim _rightPadding As Integer
    Dim _topPadding As Integer
    Dim _bottomPadding As Integer
    Dim _dataFilePath As String
    Dim _caseIndices() As Integer
    Dim _rankIndices() As Integer
    Dim _binCount As Integer
    Dim _minCount As Integer
    Dim _maxCount As Integer
    Dim _trialCount As Integer
    Dim _averageMovingRange As Double
    Dim _decimalDigits As Integer
    Dim _matPrintFormat As MatrixPrinter.MatPrintType
    Dim _pageWidth As Integer
    Dim _pageHeight As Integer
    Dim _fontIndex As Integer
    Dim _printCopies As Integer
    Dim _marginCode As Integer
    Dim _printFlags As Integer
    Dim _headerLines() As String
    Dim _footerLineCount As Integer
    Dim _chartCaption As String
    Dim _lowerLimit As Double
    Dim _scaleY As Double
    Dim _gridRows As Integer
    Dim _gridColumns As Integer
    Dim _tickCount As Integer
    Dim _labelCount As Integer
    Dim _precisionDigits As Integer
    Dim _legendIndex As Integer
    Dim _titleLength As Integer
    Dim _symbolCode As Integer
    Dim _colorIndex As Integer
    Dim _lineStyle As Integer
    Dim _axisTicks() As Double
    Dim _chartIndex As Integer
    Dim _focusIndex As Integer
    Dim _anchorIndex As Integer
    Dim _zoomLevel As Integer
    Dim _offsetX As Integer
    Dim _offsetY As Integer
    Dim _frameCount As Integer
    Dim _tolerance As Integer
    Dim _maxRetries As Integer
    Dim _pollInterval As Integer
    Dim _bufferSize As Integer
    Dim _timeoutMs As Integer
    Dim _retryDelay As Integer
    Dim _maxWidth As Integer
    Dim _minWidth As Integer
    Dim _pixelRatio As Integer
    Dim _dpi As Integer
    Dim _startOffset As Integer
    Dim _endOffset As Integer
    Dim _windowSize As Integer
    Dim _stepSize As Integer
    Dim _batchSize As Integer
    ''' <summary>
    ''' Run does not reset this flag, so on a reused instance it keeps whatever value the previous
    ''' run left.
    ''' </summary>
    Dim _isCalculated As Boolean
    ''' <summary>
    ''' ReDim(2) makes three Integer entries, indices 0 to 2, each zero. Because Preserve is not
    ''' used, every Run starts these counts from zero again.
    ''' </summary>
    Dim _chartIndexes() As Integer
    Dim _lastCount As Integer
    Dim _currentIndex As Integer
    Dim _markerIndices() As Integer
    Dim _groupOrder() As Integer
    Dim _mapIndices() As Integer
    Dim _itemCount As Integer
    Dim _labelIndex As Integer
    ''' <summary>
    ''' Array assignment copies the reference, not the elements, so this field and the caller's
    ''' Records point to one array. Any element changed through this field is seen by the caller
    ''' after Run returns.
    ''' </summary>
    Dim _axisSets() As PlotData.VariableInfo
    Dim _subgroups() As ChartDataModule.Xbartype
    Dim _pointCodes() As String
    Dim _axisNames() As String
    Dim _countsPerGroup() As Integer
    Dim _zeroOffset As Double
    Dim _gainRatio As Double
    Dim _limitLower As Double
    Dim _orderedIds() As Integer
    Dim _rawMean As Double
    Dim _rawSigma As Double
    Dim _rawMin As Double
    Dim _limitUpper As Double
    Dim _parameters As ChartDataModule.QCXbarParmsType
    Dim _maxSubgroupCount As Integer
    Dim _firstRow As Boolean
    ''' <summary>
    ''' A two-dimensional array of Object. Under Option Strict Off, reading its cells into typed
    ''' variables converts them at run time, so a cell holding an incompatible value fails there
    ''' rather than at compile time.
    ''' </summary>
    Dim _cellValues(,) As Object
    Dim _flags() As Boolean
    Dim _movingRangeCount As Integer
    Dim _meanSpread As Double
    Dim _rangePlotMax As Double
    Dim _rangePlotMin As Double
    Dim _digitCount As Integer
    Dim _columnWidths() As Double
    Dim _controlLimits(,) As Double
    Dim _matrixB(,) As Double
    Dim _roundingFactor As Double
    Dim _matrixC(,) As Double
    Dim _rLimitsMax As Double
    Dim _rLimitsMin As Double
    Dim _colorCount As Integer
    Dim _baselineValue As Double
    Dim _levelCount As Integer
    Dim _sqrtMaxCount As Double
    Dim _rowCursor As Integer
    Dim _currentLabel As String
    Dim _exceptionText As String
    Dim _movingRangeSum As Double
    ''' <summary>
    ''' Handed to LookupTables.RouteByCode together with the procedure id before any build step
    ''' runs, so whatever that call leaves here is in place for both passes.
    ''' </summary>
    Dim _messages() As String
    ''' <summary>
    ''' ReDim(11) gives twelve entries, indices 0 to 11, each holding the default value of
    ''' RulerType.
    ''' </summary>
    Dim _rulers() As PlotData.RulerType
    Dim _rulerCount As Integer
    Dim _runRuleCount As Integer
    Dim _yMaxValue As Double
    Dim _stdDevs() As Double
    Dim _altCenterMatrix(,) As Double
    Dim _sdPlotMax As Double
    Dim _sdPlotMin As Double
    Dim _correlationMatrix(,) As Double
    Dim _tickWidth As Double
    Dim _residualMatrix(,) As Double
    Dim _sdMax As Double
    Dim _sdMin As Double
    Dim _secondaryLower As Double
    Dim _secondaryUpper As Double
    Dim _pointSize As Integer
    Dim _sectionList() As PlotData.SectionListType
    Dim _chartIndex2 As Integer
    Dim _columnSpan As Integer
    Dim _hasEwmaROption As Integer
    Dim _crossTabulation(,) As Double
    Dim _residualTable(,) As Double
    Dim _jacobianMatrix(,) As Double
    Dim _ellipseSize As Double
    Dim _scatterPlots() As ChartStructures.ScatterPlotType
    Dim _scatterLabel As String
    Dim _scatPlotMaker As PlotData.ScatPlotMakeType
    Dim _kurtosisLimit As Double
    Dim _lowerBounds() As Double
    Dim _upperBounds() As Double
    Dim _startValues() As Double
    Dim _endValues() As Double
    Dim _stepIndices() As Integer
    Dim _gradientX As Double
    Dim _gradientY As Double
    Dim _chartType As Integer
    Dim _ruleTolerance As Double
    Dim _cellIndices(,) As Integer
    Dim _finalCount As Integer
    Dim _scalingFactor As Double
    Dim _skewFactor As Double
    Dim _lowerFence As Double
    Dim _upperFence As Double
    Dim _knotPoints() As Double
    Dim _meanDelta As Double
    Dim _varianceValue As Double
    Dim _stdDevValue As Double
    Dim _limitWidth As Double
    Dim _modeValue As Double
    Dim _rangeValue As Double
    Dim _runFlags() As Integer
    Dim _totalSum As Double
    Dim _groupTotal As Integer
    Dim _currentXbar As Double
    Dim _maxLag As Integer
    Dim _factorsO() As StatisticalTypes.FactorType
    Dim _varInfo As ImportSettings.VarInfoType
    Dim _valueEntries() As ValueModule.ValueType
    Dim _defaultValues() As ValueModule.ValueType
    Dim _labelTexts() As String
    Dim _sectionNames() As String
    Dim _cellValue As Double
    Dim _stdScale As Double
    Dim _minValue As Double
    Dim _maxValue As Double
    Dim _meanPlotMax As Double
    Dim _meanPlotMin As Double
    Dim _coefficientMatrix(,) As Double
    Dim _centerMatrix(,) As Double
    Dim _transformMatrix(,) As Double
    Dim _dimensionCount As Integer
    Dim _sampleWeights() As Double
    Dim _axisLimitWidth As Double
    Dim _metaValues() As Object
    Dim _fieldCount As Integer
    Dim _xLimitsMax As Double
    Dim _xLimitsMin As Double
    Dim _subgroupMax As Double
    Dim _subgroupMin As Double
    Dim _rawValues() As Object
    Dim _histogramEdges() As Double
    Dim _binEdges() As Double
    Dim _labelNames2() As String
    Dim _columnNames() As String
    Dim _outputPath As String
    Dim _pValue As Double
    Dim _tagValues() As Object
    Dim _spreadAxisMax As Double
    Dim _spreadAxisMin As Double
    Dim _initialGuess() As Double
    Dim _finalEstimates() As Double
    Dim _logLikelihood As Double
    Dim _residuals() As Double
    Dim _sigmaSquared As Double
    Dim _alphaLevel As Double
    Dim _betaLevel As Double
    Dim _errorCount As Integer
    Dim _noteText As String
    Dim _pageNumber As Integer
    Dim _lineNumber As Integer

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' This must precede SetReportTitles and the two passes, since they take no arguments and
        ' reach this run's records through _axisSets.
        _axisSets = Records
        ' Set before any step runs, so each of them sees this run's panel rather than one left by
        ' an earlier call on the same instance.
        _panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        ' Sized before the titles and the passes so all twelve entries exist when they are used. A
        ' fresh ReDim also discards rulers left by an earlier Run on the same instance.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim _chartIndexes(2)
        ' Runs once before the loop, not once per pass, so whatever it sets applies to both
        ' passes.
        SetReportTitles()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables to draw the
        ' charts and report the exceptions.
        For _chartType2 = 1 To 2
            ' Within a pass, BuildChart always runs before BuildReport, so each report step sees
            ' what the chart step of the same pass left in the fields. Pass 2's chart step also
            ' sees everything pass 1 left behind.
            BuildChart()
            ' With _chartType2 unchanged since the matching BuildChart call, the report step of
            ' each pass reads the same pass number as its chart step.
            BuildReport()
        Next
        ' Runs once after both passes. By then _chartType2 holds 3, so any test of that field for
        ' 1 or 2 made here does not match.
        UpdateSubgroupValues()
    End Sub
End Class
End Namespace
