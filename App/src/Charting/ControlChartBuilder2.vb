' Runs a charting procedure over a panel's records: it saves the records and the panel, loads the
' procedure's label texts and resets its rulers and plot counts. It then sets the title lines and
' makes two passes, each building a chart and then its report, before a final step fills in Xbar
' values. The steps take no arguments and share all their inputs and results through the instance
' fields below. The fields must therefore be assigned in the order Run uses, and each step sees
' whatever the steps before it left behind.
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder2
	''' <summary>
	''' None of these fields has an initializer, so until a step assigns them, numbers are zero,
	''' Booleans are False, and strings and arrays are Nothing; a step that runs before its inputs
	''' are set sees those defaults.
	''' </summary>
	Private _xMin As Double
	Private _xMax As Double
	Private _breakParms As PlotData.BreakParmType
	Private _pointCount As Integer
	Private _yMin As Double
	Private _previousCenter As Double
	Private _barWidth As Double
	Private _barGap As Double
	Private _axisOffset As Double
	Private _gridLines As Integer
	Private _centerLine As Double
	Private _labelCount As Integer
	Private _leftMargin As Double
	Private _rightMargin As Double
	Private _topMargin As Double
	Private _bottomMargin As Double
	Private _scaleFactor As Double
	Private _labels() As String
	Private _selectedIndex As Integer
	Private _rowCount As Integer
	Private _originX As Double
	Private _originY As Double
	Private _cursorX As Double
	Private _cursorY As Double
	Private _rangeHeading As String
	Private _lineWidth As Double
	Private _dashLength As Double
	Private _alpha As Double
	Private _beta As Double
	Private _gamma As Double
	Private _delta As Double
	Private _sampleSums() As Double
	Private _meanSeed As Double
	Private _fallbackMean As Double
	Private _rangeSpan As Double
	Private _combinedSigma As Double
	Private _sampleMeans() As Double
	Private _meanValue As Double
	Private _meanAverage As Double
	Private _d3Value As Double
	Private _tolerance As Double
	Private _threshold As Double
	Private _alignment As Integer
	Private _startIndex As Integer
	Private _rowIndices() As Integer
	Private _scaleX As Double
	Private _colIndices() As Integer
	Private _groupIndices() As Integer
	Private _offsetX As Double
	Private _f1Value As Double
	Private _firstSample As Double
	Private _secondSample As Double
	Private _intercept As Double
	Private _residual As Double
	Private _correlation As Double
	Private _seriesCount As Integer
	Private _errorMessage As String
	''' <summary>
	''' Run assigns this from its Frm argument before any step runs, so the steps can read the panel
	''' from here.
	''' </summary>
	Private _panelForm As BRAVATRO.PanelFrm
	Private _heParms As PlotData.HeType
	Private _dataRows As Integer
	Private _dataCols As Integer
	Private _fitOrder As Integer
	Private _iterations As Integer
	Private _xValues() As Double
	Private _yValues() As Double
	Private _residuals() As Double
	Private _scatPlotIn As PlotData.ScatPlotInType
	Private _sortOrder() As Integer
	Private _pageIndex As Integer
	Private _pageCount As Integer
	Private _currentRow As Integer
	Private _loopIndex As Integer
	Private _colorIndex As Integer
	Private _minX As Double
	Private _previousXbar As Double
	Private _factorsA() As StatisticalTypes.FactorType
	Private _factorsB() As StatisticalTypes.FactorType
	Private _factorsC() As StatisticalTypes.FactorType
	Private _factorsD() As StatisticalTypes.FactorType
	Private _factorsE() As StatisticalTypes.FactorType
	Private _factorsF() As StatisticalTypes.FactorType
	Private _factorsG() As StatisticalTypes.FactorType
	Private _factorsH() As StatisticalTypes.FactorType
	Private _factorsI() As StatisticalTypes.FactorType
	Private _factorsJ() As StatisticalTypes.FactorType
	Private _factorsK() As StatisticalTypes.FactorType
	Private _factorsL() As StatisticalTypes.FactorType
	Private _factorsM() As StatisticalTypes.FactorType
	Private _factorsN() As StatisticalTypes.FactorType
	Private _shiftX As Double
	Private _shiftY As Double
	''' <summary>
	''' Run uses this field as its For counter, not a local, so the steps can read the current level
	''' from it: 1 in the first pass and 2 in the second. After the loop it holds 3, the value in
	''' place when FillXbarValues runs.
	''' </summary>
	Private _modeIndex As Integer
	Private _bufferA() As Double
	Private _bufferB() As Double
	Private _level As Integer
	Private _depth As Integer
	Private _hitCount As Integer
	Private _missCount As Integer
	Private _defaultText As String
	Private _ranks() As Integer
	Private _tieCounts() As Integer
	Private _sampleSize As Integer
	Private _sampleOffset As Integer
	Private _binCount As Integer
	Private _binWidthIndex As Integer
	Private _averageMovingRange As Double
	Private _printWidth As Integer
	Private _matPrint As MatrixPrinter.MatPrintType
	Private _rowHeight As Integer
	Private _colWidth As Integer
	Private _headerRows As Integer
	Private _footerRows As Integer
	Private _pageMargin As Integer
	Private _lineCount As Integer
	Private _columnTitles() As String
	Private _decimals As Integer
	Private _chartHeading As String
	Private _baseValue As Double
	Private _topValue As Double
	Private _flagA As Integer
	Private _flagB As Integer
	Private _flagC As Integer
	Private _flagD As Integer
	Private _flagE As Integer
	Private _flagF As Integer
	Private _flagG As Integer
	Private _flagH As Integer
	Private _flagI As Integer
	Private _flagJ As Integer
	Private _coefficients() As Double
	Private _currentLabelIndex As Integer
	Private _pointCount2 As Integer
	Private _retryCount As Integer
	Private _maxRetries As Integer
	Private _fontSize As Integer
	Private _lineSpacing As Integer
	Private _pageWidth As Integer
	Private _pageHeight As Integer
	Private _colorCount As Integer
	Private _symbolCount As Integer
	Private _styleIndex As Integer
	Private _patternIndex As Integer
	Private _axisIndex As Integer
	Private _tickIndex As Integer
	Private _gridIndex As Integer
	Private _labelIndex As Integer
	Private _legendIndex As Integer
	Private _titleIndex As Integer
	Private _sectionIndex As Integer
	Private _listIndex As Integer
	Private _itemIndex As Integer
	Private _groupCount As Integer
	Private _isDirty As Boolean
	''' <summary>
	''' Run re-creates this array with three slots, indexes 0 to 2, each time it is called.
	''' </summary>
	Private _dataIndices() As Integer
	Private _selectionStart As Integer
	Private _selectionEnd As Integer
	Private _orderMap() As Integer
	Private _columnIndexes() As Integer
	Private _resultCodes() As Integer
	Private _anchorRow As Integer
	Private _anchorCol As Integer
	''' <summary>
	''' Run points this at the caller's Records array. The field and the caller then share one
	''' array, so changes a step makes to its elements are visible to the caller after Run returns.
	''' </summary>
	Private _dataItems() As PlotData.VariableInfo
	Private _points() As ChartDataModule.Xbartype
	Private _names() As String
	Private _categories() As String
	Private _cellValues() As Object
	Private _pivotOrder() As Integer
	Private _scaleMin As Double
	Private _scaleMax As Double
	Private _limitLower As Double
	Private _binCounts() As Integer
	Private _offsetZ As Double
	Private _sigma As Double
	Private _mu As Double
	Private _limitUpper As Double
	Private _barParams As ChartDataModule.QCXbarParmsType
	Private _columnCount As Integer
	Private _isFirstRow As Boolean
	Private _cellGrid(,) As Object
	Private _flags() As Boolean
	Private _movingRangeCount As Integer
	Private _marginTop As Double
	Private _rangePlotMax As Double
	Private _rangePlotMin As Double
	Private _decimalPlaces As Integer
	Private _gridValues() As Double
	Private _centerFactors(,) As Double
	Private _matrixB(,) As Double
	Private _varianceSum As Double
	Private _covariance(,) As Double
	Private _maxRangeLimit As Double
	Private _maxRange As Double
	Private _sampleWindow As Integer
	Private _smoothing As Double
	Private _rowsPerPage As Integer
	Private _sqrtMaxCount As Double
	Private _decimalIndex As Integer
	Private _formatString As String
	Private _chartText As String
	Private _movingRangeSum As Double
	Private _messages() As String
	''' <summary>
	''' Run re-creates this array with indexes 0 to 11, twelve slots, so rulers from an earlier run
	''' are discarded.
	''' </summary>
	Private _rulers() As PlotData.RulerType
	Private _tickCount As Integer
	Private _minorTicks As Integer
	Private _rulerSpacing As Double
	Private _xCoords() As Double
	Private _altCenterTable(,) As Double
	Private _sdPlotMax As Double
	Private _sdPlotMin As Double
	Private _normalMatrix(,) As Double
	Private _dfValue As Double
	Private _projection(,) As Double
	Private _rawScore As Double
	Private _zScore As Double
	Private _secondLowerBand As Double
	Private _fStat As Double
	Private _sectionCount As Integer
	Private _sections() As PlotData.SectionListType
	Private _chartIndex As Integer
	Private _hasDetailRows As Integer
	Private _hasExtraRows As Integer
	Private _sampleSizes(,) As Double
	Private _tableB(,) As Double
	Private _tableC(,) As Double
	Private _ratio As Double
	Private _scatterPlots() As ChartStructures.ScatterPlotType
	Private _plotTitle As String
	Private _scatPlotMake As PlotData.ScatPlotMakeType
	Private _gridSpacing As Double
	Private _leftSeries() As Double
	Private _rightSeries() As Double
	Private _upperBounds() As Double
	Private _lowerBounds() As Double
	Private _rankOrder() As Integer
	Private _eigenValue As Double
	Private _eigenTol As Double
	Private _columnIndex As Integer
	Private _dampingFactor As Double
	Private _pairIndices(,) As Integer
	Private _noteCount As Integer
	Private _weightA As Double
	Private _weightB As Double
	Private _weightC As Double
	Private _weightD As Double
	Private _rowWeights() As Double
	Private _biasTerm As Double
	Private _loadingA As Double
	Private _loadingB As Double
	Private _limitWidth As Double
	Private _sumSquares As Double
	Private _meanSquare As Double
	Private _groupSizes() As Integer
	Private _stepSize As Double
	Private _blockSize As Integer
	Private _currentXbar As Double
	Private _windowSize As Integer
	Private _factorsO() As StatisticalTypes.FactorType
	Private _varInfo As ImportSettings.VarInfoType
	Private _valueSetA() As ValueModule.ValueType
	Private _valueSetB() As ValueModule.ValueType
	Private _labelTexts() As String
	Private _sectionNames() As String
	Private _axisMin As Double
	Private _axisMax As Double
	Private _pointSpacing As Double
	Private _lineOffset As Double
	Private _meanPlotMax As Double
	Private _meanPlotMin As Double
	Private _matrixC(,) As Double
	Private _centerTable(,) As Double
	Private _matrixE(,) As Double
	Private _rowOffset As Integer
	Private _bufferC() As Double
	Private _halfWidth As Double
	Private _rawValues() As Object
	Private _checksum As Integer
	Private _maxXLimit As Double
	Private _lowerLimit As Double
	Private _targetValue As Double
	Private _deviation As Double
	Private _rowValues() As Object
	Private _scaleValues() As Double
	Private _offsetValues() As Double
	Private _dataLabels() As String
	Private _seriesLabels() As String
	Private _line1bText As String
	Private _rotationAngle As Double
	Private _extraValues() As Object
	Private _spreadAxisMax As Double
	Private _spreadAxisMin As Double
	Private _gradient() As Double
	Private _intercepts() As Double
	Private _bandWidth As Double
	Private _predictions() As Double
	Private _lambda As Double
	Private _kernelWidth As Double
	Private _priorWeight As Double
	Private _histogramBins As Integer
	Private _caption As String
	Private _printCopies As Integer
	Private _exportFormat As Integer

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' These two assignments must come before every step call, because the steps take no
        ' parameters and read the records and the panel only from these fields. If they moved
        ' later, the steps would see Nothing or the previous run's objects.
        _dataItems = Records
        _panelForm = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        ' ReDim without Preserve throws away the old array and allocates a new one with default
        ' elements, so each run starts with fresh rulers.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim _dataIndices(2)
        ' Runs once, before either pass, so both levels work with the title lines set here rather
        ' than setting their own.
        SetTitleLines()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables to draw the
        ' charts and report the exceptions.
        For _modeIndex = 1 To 2
            ' Within each level the chart is built first and the report second, so the report can
            ' use what the chart step left in the fields.
            BuildChart()
            BuildReport()
        Next
        ' Runs once after both levels, when _modeIndex holds 3 and every field reflects the second
        ' pass.
        FillXbarValues()
    End Sub
End Class
End Namespace
