' Builds a two-pass charting report for one procedure, with all intermediate results held in the
' private fields below. Run stores the caller's records and panel in fields and passes the
' procedure number with Messages to LookupTables.RouteByCode. It then sizes the ruler and
' plot-count arrays, calls SetReportTitles, and runs BuildXbarChartData followed by BuildReport
' once for each value of _batchNumber before a final FillXbarValues. The steps pass almost nothing
' as parameters, so the call order in Run decides which values each field holds when the next step
' reads it. WriteSecondChartSection forwards part of that shared state to
' ControlChartHelpers.WriteRunExceptions.
Namespace Charting
    Friend NotInheritable Partial Class ChartReportBuilder

        ''' <summary>
        ''' None of these fields has an initializer, so each starts at its type's default (0, False
        ''' or Nothing) until a step assigns it; array fields such as _rowLabels stay Nothing until
        ''' a ReDim or an assignment gives them storage.
        ''' </summary>
        Private _meanValue As Double
        Private _stdDeviation As Double
        Private _breakParameters As PlotData.BreakParmType
        Private _breakCount As Integer
        Private _upperControlLimit As Double
        Private _lowerControlLimit As Double
        Private _centerLine As Double
        Private _groupSigma As Double
        Private CountSigma As Double
        Private _sampleSize As Integer
        Private _centerValue As Double
        Private _pointCount As Integer
        Private _maximumValue As Double
        Private _xAxisMin As Double
        Private _xAxisMax As Double
        Private _yAxisMin As Double
        Private _yAxisMax As Double
        Private _rowLabels() As String
        Private _startIndex As Integer
        Private _endIndex As Integer
        Private _slopeValue As Double
        Private _interceptValue As Double
        Private _correlationValue As Double
        Private _residualValue As Double
        Private _chartLabelSuffix As String
        Private _thresholdLow As Double
        Private _thresholdHigh As Double
        Private _marginTop As Double
        Private _marginBottom As Double
        Private _marginLeft As Double
        Private _marginRight As Double
        Private _dataSeries() As Double
        Private _centerSum As Double
        Private _baseCenter As Double
        Private _rangeSigma As Double
        Private _combinedSigma As Double
        Private CountTable() As Double
        Private _meanScale As Double
        Private _stdDevScale As Double
        Private D3Factor As Double
        Private _valueMax As Double
        Private _valueMin As Double
        Private _groupCount As Integer
        Private _rowCount As Integer
        Private _groupIndexes() As Integer
        Private _cutoffValue As Double
        Private _columnIndexes() As Integer
        Private _rowIndexes() As Integer
        Private _minRange As Double
        Private F1Factor As Double
        Private _lastMean As Double
        Private _averageLength As Double
        Private _sigmaBand As Double
        Private _sigmaDeviation As Double
        Private _heightValue As Double
        Private FirstRowIndex As Integer
        Private _fontSize As Integer
        Private ErrorMessage As String
        ''' <summary>
        ''' Assigned from Run's Frm argument and handed to WriteRunExceptions as its last argument;
        ''' it is Nothing until Run has been called.
        ''' </summary>
        Private Panel As BRAVATRO.PanelFrm
        Private Report As PlotData.HeType
        Private RunIndex As Integer
        Private _firstPage As Integer
        Private _lastPage As Integer
        Private _printCopies As Integer
        Private _pointsX() As Double
        Private _pointsY() As Double
        Private _pointsZ() As Double
        Private _scatterInput As PlotData.ScatPlotInType
        Private _selectedIndexes() As Integer
        Private _selectedCount As Integer
        Private _rulerCount As Integer
        Private CurrentIndex As Integer
        Private XbarIndex As Integer
        Private LastRowIndex As Integer
        Private _columnCount As Integer
        Private _scatterMinimum As Double
        Private _previousXbar As Double
        ''' <summary>
        ''' Fourteen FactorType arrays, primary through fourteenth, with _factorsExtra declared
        ''' further down; none is sized in the code shown, so each is Nothing until some step
        ''' assigns it.
        ''' </summary>
        Private _factorsPrimary() As StatisticalTypes.FactorType
        Private _factorsSecondary() As StatisticalTypes.FactorType
        Private _factorsTertiary() As StatisticalTypes.FactorType
        Private _factorsQuaternary() As StatisticalTypes.FactorType
        Private _factorsFifth() As StatisticalTypes.FactorType
        Private _factorsSixth() As StatisticalTypes.FactorType
        Private _factorsSeventh() As StatisticalTypes.FactorType
        Private _factorsEighth() As StatisticalTypes.FactorType
        Private _factorsNinth() As StatisticalTypes.FactorType
        Private _factorsTenth() As StatisticalTypes.FactorType
        Private _factorsEleventh() As StatisticalTypes.FactorType
        Private _factorsTwelfth() As StatisticalTypes.FactorType
        Private _factorsThirteenth() As StatisticalTypes.FactorType
        Private _factorsFourteenth() As StatisticalTypes.FactorType
        Private _intervalValue As Double
        Private _sigmaLimit As Double
        ''' <summary>
        ''' Also the loop counter in Run: it holds 1 during the first BuildXbarChartData/BuildReport
        ''' pair and 2 during the second, and it is left at 3 after the loop ends, which is its
        ''' value when FillXbarValues runs.
        ''' </summary>
        Private _batchNumber As Integer
        Private _cumulativeValues() As Double
        Private _deltaValues() As Double
        Private _columnOffset As Integer
        Private _rowOffset As Integer
        Private _dataPointCount As Integer
        Private _resultCount As Integer
        Private _currentLabel As String
        Private _alarmFlags() As Integer
        Private _outlierFlags() As Integer
        Private _zoneIndex As Integer
        Private _zoneCount As Integer
        Private _subgroupCount As Integer
        Private _subgroupSize As Integer
        Private _averageMovingRange As Double
        Private _chartWidth As Integer
        Private _printSettings As MatrixPrinter.MatPrintType
        Private _printMargin As Integer
        Private _decimalPlaces As Integer
        Private _precisionDigits As Integer
        Private _exportFormat As Integer
        Private _exportQuality As Integer
        Private _exportDpi As Integer
        Private _exportNames() As String
        Private RowCounter As Integer
        Private _legendTitle As String
        Private _axisScale As Double
        Private _axisOffset As Double
        Private _gridLines As Integer
        Private _tickCount As Integer
        Private _majorTickInterval As Integer
        Private _minorTickInterval As Integer
        Private _labelFrequency As Integer
        Private _labelRotation As Integer
        Private _labelPadding As Integer
        Private _titleSize As Integer
        Private _subtitleSize As Integer
        Private _legendColumns As Integer
        Private _trendCoefficients() As Double
        Private CurrentGroup As Integer
        Private GroupCount2 As Integer
        Private _seriesCount As Integer
        Private _seriesIndex As Integer
        Private _highlightIndex As Integer
        Private _markerSize As Integer
        Private _markerStyle As Integer
        Private _lineWidth As Integer
        Private _lineStyle As Integer
        Private _fillMode As Integer
        Private _opacityLevel As Integer
        Private _shadowDepth As Integer
        Private _borderWidth As Integer
        Private _cornerRadius As Integer
        Private _zoomLevel As Integer
        Private _panOffset As Integer
        Private _scrollPosition As Integer
        Private _viewportWidth As Integer
        Private _viewportHeight As Integer
        Private _anchorX As Integer
        Private _anchorY As Integer
        Private _rotationAngle As Integer
        Private RowIncluded As Boolean
        ''' <summary>
        ''' Each Run re-creates this array with three slots (indexes 0 to 2); because the ReDim has
        ''' no Preserve, every count restarts at zero for each run.
        ''' </summary>
        Private GroupCounts() As Integer
        Private _minSampleCount As Integer
        Private _maxSampleCount As Integer
        Private _signalIndexes() As Integer
        Private _noiseIndexes() As Integer
        Private RowFlags() As Integer
        Private _retryCount As Integer
        Private LabelVarIndex As Integer
        ''' <summary>
        ''' Holds the same array object that the caller passed to Run, not a copy, so element
        ''' changes made through this field and through the caller's variable are visible to both.
        ''' </summary>
        Private SubgroupRecords() As PlotData.VariableInfo
        Private Bars() As ChartDataModule.Xbartype
        Private PointNotes() As String
        Private PointComments() As String
        Private _rawValues() As Object
        Private _binCounts() As Integer
        Private _lowerBound2 As Double
        Private _upperBound As Double
        Private _lowerBound As Double
        Private _bucketIndexes() As Integer
        Private _gapValue As Double
        Private _ratioValue As Double
        Private _varianceRatio As Double
        Private _maxDeviation As Double
        Private Parameters As ChartDataModule.QCXbarParmsType
        Private GroupCount As Integer
        Private IsFirstRow As Boolean
        Private OutputGrid(,) As Object
        Private _flagStates() As Boolean
        Private _movingRangeCount As Integer
        Private _xbarBeforeFirst As Double
        Private _upperSpecLimit As Double
        Private _maxUpperBound As Double
        Private _minLowerBound As Double
        Private _sequenceNumber As Integer
        Private _weightVector() As Double
        Private RangeFactors(,) As Double
        Private _matrixB(,) As Double
        Private _cornerValue As Double
        Private _matrixC(,) As Double
        Private RangeMaxValue As Double
        Private RangeMinValue As Double
        Private _iterationCount As Integer
        Private _convergenceTolerance As Double
        Private _maxIterations As Integer
        Private _sqrtMaxCount As Double
        Private CurrentRow As Integer
        Private _inputPath As String
        Private _chartText As String
        Private _movingRangeSum As Double
        ''' <summary>
        ''' Filled or replaced only by whatever LookupTables.RouteByCode does with it at the start
        ''' of Run, and later passed to WriteRunExceptions, so any step that reads it must run after
        ''' that call.
        ''' </summary>
        Private Messages() As String
        ''' <summary>
        ''' Passed to WriteRunExceptions as an array reference, so anything the helper stores in its
        ''' elements remains in this builder's array for the steps that run afterwards.
        ''' </summary>
        Private _rulers() As PlotData.RulerType
        Private _majorRulerIndex As Integer
        Private RunLimit As Integer
        Private _referenceValue As Double
        Private _referenceVector() As Double
        Private AltMeanTable(,) As Double
        Private _lineOffset As Double
        Private _rangeLowerMin As Double
        Private _rotationMatrix(,) As Double
        Private _scaleY As Double
        Private _projectionMatrix(,) As Double
        Private _sdMax As Double
        Private _sdMin As Double
        Private _centroidX As Double
        Private _centroidY As Double
        Private _bandCount As Integer
        Private _sectionLists() As PlotData.SectionListType
        ''' <summary>
        ''' Passed first to WriteRunExceptions; Run never assigns it, so it must already name the
        ''' segment to report when WriteSecondChartSection is called.
        ''' </summary>
        Private GroupIndex As Integer
        Private _sectionEnd As Integer
        Private _sectionStep As Integer
        Private SigmaTable(,) As Double
        Private _correlationMatrix(,) As Double
        Private _eigenMatrix(,) As Double
        Private SigmaValue As Double
        Private _scatterPlots() As ChartStructures.ScatterPlotType
        Private _plotTitle As String
        Private _scatterMaker As PlotData.ScatPlotMakeType
        Private _plotScale As Double
        Private _xCoordinates() As Double
        Private _yCoordinates() As Double
        Private _zCoordinates() As Double
        Private _wCoordinates() As Double
        Private _groupIds() As Integer
        Private _leftBound As Double
        Private _rightBound As Double
        Private ColumnIndex As Integer
        Private _weightSum As Double
        Private RunTable(,) As Integer
        Private NotesEnabled As Integer
        Private _gridSpacing As Double
        Private _gridOriginX As Double
        Private _gridOriginY As Double
        Private _gridAngle As Double
        Private _gridValues() As Double
        Private _gridWeight As Double
        Private _gridFactor As Double
        Private _gridOffset As Double
        Private _gridStep As Integer
        Private LimitWidth As Double
        Private _gridMinimum As Double
        Private _gridMaximum As Double
        Private RunFlags() As Integer
        Private _gridScale As Double
        Private _chartKind As Integer
        Private _currentXbar As Double
        Private _gridIndexCount As Integer
        Private _factorsExtra() As StatisticalTypes.FactorType
        Private _varInfo As ImportSettings.VarInfoType
        Private _valueTypesPrimary() As ValueModule.ValueType
        Private _valueTypesSecondary() As ValueModule.ValueType
        Private SegmentLabels() As String
        Private _labelsSecondary() As String
        Private _cellValue As Double
        Private _sumValue As Double
        Private _sumSquares As Double
        Private _productValue As Double
        Private _meanPlotMax As Double
        Private _meanPlotMin As Double
        Private _matrixD(,) As Double
        Private _centerTable(,) As Double
        Private _matrixF(,) As Double
        Private _tableCount As Integer
        Private _tableValues() As Double
        Private _bandWidth As Double
        Private _objectCache() As Object
        Private _cacheCount As Integer
        Private XbarMaxValue As Double
        Private XbarMinValue As Double
        Private _subgroupMax As Double
        Private _subgroupMin As Double
        Private _objectSlots() As Object
        Private _objectBuffer() As Object
        Private _bufferValues() As Double
        Private _bufferWeights() As Double
        Private VarLabels() As String
        Private _bufferNames() As String
        Private ReportSubject As String
        Private _bufferScale As Double
        Private _objectPool() As Object
        Private _poolScale As Double
        Private _lowerLimitMin As Double
        Private _poolValues() As Double
        Private _poolWeights() As Double
        Private _poolFactor As Double
        Private _poolVector() As Double
        Private _poolLimit As Double
        Private _poolBase As Double
        Private _poolRatio As Double
        Private PlotRowCount As Integer
        Private ChartTitle As String
        Private _sourceIndex As Integer
        Private _sourceCount As Integer


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Only the array reference is stored; every later step reaches the records through this
        ' field instead of receiving them as a parameter.
        SubgroupRecords = Records
        Panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, Messages)
        ' ReDim without Preserve creates twelve default RulerType slots, indexes 0 to 11, and
        ' discards any rulers left by an earlier Run on the same instance.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim GroupCounts(2)
        ' Called once before both passes, not once per pass.
        SetReportTitles()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables
        ' (_correlationMatrix, _matrixD) to draw the charts and report the exceptions.
        For _batchNumber = 1 To 2
            ' In each pass the chart-data step runs before BuildReport, so the report step reads
            ' the fields that the same pass has just filled; swapping the two calls would make the
            ' first pass report fields that have not been built yet.
            BuildXbarChartData()
            BuildReport()
        Next
        ' Runs once, after both passes have finished, with _batchNumber at 3.
        FillXbarValues()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub WriteSecondChartSection()
        ' Every argument is a field of this builder. Arrays such as Bars, _rowIndexes,
        ' _columnIndexes, PointNotes and _sectionLists are passed as references to the builder's
        ' own arrays, while GroupIndex, _bandCount, _groupCount, Parameters and Report are read as
        ' they stand at the moment of the call.
        ControlChartHelpers.WriteRunExceptions(GroupIndex, Parameters, Bars, _rowIndexes, _columnIndexes, PointNotes, Messages, _rulers, _bandCount, _sectionLists, _groupCount, Report, Panel)
    End Sub
    End Class
End Namespace
