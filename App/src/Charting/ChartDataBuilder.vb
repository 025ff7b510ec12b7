' Builds a procedure's chart data and report from one large set of private fields that the methods
' of this partial class share, since the helper methods take no arguments of their own. Run stores
' the caller's records and panel in fields and loads the label table. It resets the rulers and
' plot counters, sets the titles once, and then makes two passes in which BuildChartData is
' followed by BuildReport2. UpdateXbarValues runs after both passes. BuildRowReport forwards the
' current segment's fields to ControlChartHelpers.WriteRunExceptions, so those fields must be
' filled before it is called.
Imports System.Math
Imports System.Windows.Forms
Imports BRAVATRO.MainModule

Namespace Charting
    Partial Friend NotInheritable Class ChartDataBuilder
#Region "Class Variables"
        Private _xAxisMinimum As Double
        Private _yAxisMinimum As Double
        Private _breakParameters As PlotData.BreakParmType
        Private _pointCount As Integer
        Private _lowerLimit As Double
        Private PreviousCenter As Double
        Private CenterHistory As Double
        Private EstimatedSigma As Double
        Private CenterSigmaTerm As Double
        Private _sampleSize As Integer
        Private CenterValue As Double
        Private _subgroupCount As Integer
        Private _plotLeft As Double
        Private _plotTop As Double
        Private _plotRight As Double
        Private _plotBottom As Double
        Private _scaleFactor As Double
        Private _labelNames() As String
        Private _labelCount As Integer
        Private _decimalPlaces2 As Integer
        Private _markerSize As Double
        Private _lineWidth As Double
        Private _axisOffset As Double
        Private _tickSpacing As Double
        Private _titleText As String
        Private _titleX As Double
        Private _titleY As Double
        Private _legendX As Double
        Private _legendY As Double
        Private _gridSpacing As Double
        Private _maxDeviation As Double
        Private DivisorTable() As Double
        Private ScaleFactor As Double
        Private BaseScale As Double
        Private SigmaFactorA As Double
        Private CombinedFactor As Double
        Private CoefficientTable() As Double
        Private MeanTarget As Double
        Private SigmaLimitFactor As Double
        Private _d3Constant As Double
        Private _valueMax As Double
        Private _valueMin As Double
        ''' <summary>
        ''' Decimal places that BuildRowReport passes to WriteRunExceptions; Run does not set it, so
        ''' it keeps whatever value the class's other methods last gave it.
        ''' </summary>
        Private _decimalPlaces As Integer
        Private _columnIndex As Integer
        Private _sampleIndexes() As Integer
        Private _lastValue As Double
        ''' <summary>
        ''' Group sizes that BuildRowReport forwards to WriteRunExceptions together with the
        ''' violation flags and point labels.
        ''' </summary>
        Private _groupSizes() As Integer
        ''' <summary>
        ''' Violation flags that BuildRowReport forwards to WriteRunExceptions; Run does not reset
        ''' them, so a second Run call starts with whatever the previous call left.
        ''' </summary>
        Private _violationFlags() As Integer
        Private _controlMean As Double
        Private UpperCenterTerm As Double
        Private RangeMeanValue As Double
        Private RangeSigmaValue As Double
        Private SigmaValue As Double
        Private UpperSpread As Double
        Private LowerSpread As Double
        Private _dataRowCount As Integer
        Private _dataColumnCount As Integer
        Private _errorMessage As String
        ''' <summary>
        ''' Panel given to Run; it is also the last argument BuildRowReport hands to
        ''' WriteRunExceptions.
        ''' </summary>
        Private _panel As BRAVATRO.PanelFrm
        ''' <summary>
        ''' Entry kind passed unchanged to WriteRunExceptions; Run never assigns it, so until
        ''' another method does, it holds the type's default value.
        ''' </summary>
        Private _entryType As PlotData.HeType
        Private _lineCount As Integer
        Private _pageNumber As Integer
        Private _sectionCount As Integer
        Private _sectionIndex As Integer
        Private _sectionMeans() As Double
        Private _sectionRanges() As Double
        Private _sectionSigmas() As Double
        Private _scatterInput As PlotData.ScatPlotInType
        Private _outlierIndexes() As Integer
        Private _outlierCount As Integer
        Private _trendDirection As Integer
        Private _pointIndex As Integer
        Private _xbarIndex As Integer
        Private _rowEnd As Integer
        Private _pointsInZone As Integer
        Private _minimumValue As Double
        Private _previousXbar As Double
        Private _factorTableA() As StatisticalTypes.FactorType
        Private _factorTableB() As StatisticalTypes.FactorType
        Private _factorTableC() As StatisticalTypes.FactorType
        Private _factorTableD() As StatisticalTypes.FactorType
        Private _factorTableE() As StatisticalTypes.FactorType
        Private _factorTableF() As StatisticalTypes.FactorType
        Private _factorTableG() As StatisticalTypes.FactorType
        Private _factorTableH() As StatisticalTypes.FactorType
        Private _factorTableI() As StatisticalTypes.FactorType
        Private _factorTableJ() As StatisticalTypes.FactorType
        Private _factorTableK() As StatisticalTypes.FactorType
        Private _factorTableL() As StatisticalTypes.FactorType
        Private _factorTableM() As StatisticalTypes.FactorType
        Private _factorTableN() As StatisticalTypes.FactorType
        Private _tableScaleX As Double
        Private _tableScaleY As Double
        ''' <summary>
        ''' Loop variable of Run's pass loop; it is 1 during the first pass and 2 during the second,
        ''' and it is left at 3 when the loop ends, which is the value UpdateXbarValues sees.
        ''' </summary>
        Private _reportMode As Integer
        Private _upperBoundSeries() As Double
        Private _lowerBoundSeries() As Double
        Private _sampleStart As Integer
        Private _sampleEnd As Integer
        Private _windowSize As Integer
        Private _stepSize As Integer
        Private _exportFileName As String
        Private _ruleHitIndexes() As Integer
        Private _ruleHitCounts() As Integer
        Private _ruleNumber As Integer
        Private _minRunSize As Integer
        Private _maxRunSize As Integer
        Private _tickCount As Integer
        Private _averageMovingRange As Double
        Private _printWidth As Integer
        Private _printOptions As MatrixPrinter.MatPrintType
        Private _printRow As Integer
        Private _printColumn As Integer
        Private _pageRows As Integer
        Private _pageColumns As Integer
        Private _headerRowCount As Integer
        Private _footerRowCount As Integer
        Private _columnHeaders() As String
        Private _resultCount As Integer
        Private _fontName As String
        Private _fontSize As Double
        Private _marginLeft As Double
        Private _marginTop As Integer
        Private _marginRight As Integer
        Private _marginBottom As Integer
        Private _dpi As Integer
        Private _pageIndex As Integer
        Private _pageCount As Integer
        Private _colorIndex As Integer
        Private _lineStyle As Integer
        Private _fillStyle As Integer
        Private _alignment As Integer
        Private _gridPositions() As Double
        Private _groupIndex As Integer
        Private SampleCount As Integer
        Private _highlightIndex As Integer
        Private _selectedIndex As Integer
        Private _hoverIndex As Integer
        Private _dragStartIndex As Integer
        Private _dragEndIndex As Integer
        Private _zoomLevel As Integer
        Private _scrollOffset As Integer
        Private _viewportWidth As Integer
        Private _viewportHeight As Integer
        Private _gridDivisions As Integer
        Private _minorTickCount As Integer
        Private _majorTickCount As Integer
        Private _labelPrecision As Integer
        Private _labelStep As Integer
        Private _labelOffset As Integer
        Private _legendColumns As Integer
        Private _legendRows As Integer
        Private _axisIndex As Integer
        Private _colorPaletteSize As Integer
        Private _exportFormat As Integer
        Private _isDirty As Boolean
        ''' <summary>
        ''' Run redimensions this to indexes 0 to 2, so each call starts with three zeroed counters.
        ''' </summary>
        Private _groupIndices() As Integer
        Private _rulerPosition As Integer
        Private _rulerStep As Integer
        Private _sortedIndexes() As Integer
        Private _rankIndexes() As Integer
        Private _errorFlags() As Integer
        Private _minimumRunLength As Integer
        Private _labelIndex As Integer
        ''' <summary>
        ''' Holds the same array object as the caller's Records, so writes to its elements are seen
        ''' by the caller; if the array is redimensioned later, that link is broken.
        ''' </summary>
        Private _chartSegments() As PlotData.VariableInfo
        ''' <summary>
        ''' Xbar entries that BuildRowReport forwards to WriteRunExceptions for the current segment.
        ''' </summary>
        Private XbarTypes() As ChartDataModule.Xbartype
        ''' <summary>
        ''' Point labels that BuildRowReport forwards to WriteRunExceptions.
        ''' </summary>
        Private _pointLabels() As String
        Private _axisNames() As String
        Private _cellValues() As Object
        Private _cellIndexes() As Integer
        Private _targetMean As Double
        Private _targetSigma As Double
        Private LowerLimitTemp As Double
        Private _counterArray() As Integer
        Private _scaleMinimum As Double
        Private _scaleMaximum As Double
        Private _dataLowerBound As Double
        Private UpperLimitTemp As Double
        ''' <summary>
        ''' Chart parameters that BuildRowReport forwards to WriteRunExceptions.
        ''' </summary>
        Private _parameters As ChartDataModule.QCXbarParmsType
        Private _qcRowCount As Integer
        Private _isFirstRow As Boolean
        Private _cellGrid(,) As Object
        Private _visibleSeries() As Boolean
        Private _movingRangeCount As Integer
        Private _xbarBeforeFirst As Double
        Private _offsetY As Double
        Private UpperEnvelope As Double
        Private LowerEnvelope As Double
        Private _pointIndex2 As Integer
        Private _rawValues() As Double
        Private SubgroupTable(,) As Double
        Private _correlationMatrix(,) As Double
        Private _slope As Double
        Private _transformMatrix(,) As Double
        Private _intercept As Double
        Private _rMaximum As Double
        Private _regressionDegree As Integer
        Private _residualSum As Double
        Private _iterationCount As Integer
        Private SqrtCount As Double
        Private _currentRow As Integer
        Private _leftLabel As String
        Private _chartLabel As String
        Private _movingRangeSum As Double
        ''' <summary>
        ''' Label table: Run passes it to LookupTables.RouteByCode with the procedure number, and
        ''' BuildRowReport later passes it to WriteRunExceptions.
        ''' </summary>
        Private _messages() As String
        ''' <summary>
        ''' Ruler array that Run redimensions to 0 to 11; only elements 1 to 11 are meant as rulers,
        ''' so element 0 is spare.
        ''' </summary>
        Private _rulers() As PlotData.RulerType
        Private _rulerCount2 As Integer
        Private _maxRuns As Integer
        Private _baseline As Double
        Private _baselineSeries() As Double
        Private AltCenterTable(,) As Double
        Private UpperEnvelopeRange As Double
        Private LowerEnvelopeRange As Double
        Private _blendMatrix(,) As Double
        Private _blendFactor As Double
        Private _scatterMatrix(,) As Double
        Private _sdMax As Double
        Private _sdMin As Double
        Private LowerSecondaryLimit As Double
        Private UpperSecondaryLimit As Double
        ''' <summary>
        ''' Ruler count that BuildRowReport passes to WriteRunExceptions beside the rulers
        ''' themselves.
        ''' </summary>
        Private _rulerCount As Integer
        ''' <summary>
        ''' Section lists that BuildRowReport forwards to WriteRunExceptions.
        ''' </summary>
        Private _sectionLists() As PlotData.SectionListType
        ''' <summary>
        ''' Segment position that BuildRowReport passes first to WriteRunExceptions; it must be set
        ''' before each call because BuildRowReport takes no parameter.
        ''' </summary>
        Private Index As Integer
        Private _layoutColumns As Integer
        Private _layoutRows As Integer
        Private SigmaTable(,) As Double
        Private _gridOffsets(,) As Double
        Private _gridScales(,) As Double
        Private _plotRatio As Double
        Private _scatterPlots() As ChartStructures.ScatterPlotType
        Private _scatterLabel As String
        Private _scatterBuilder As PlotData.ScatPlotMakeType
        Private _jitterAmount As Double
        Private _jitterValues() As Double
        Private _xCoordinates() As Double
        Private _yCoordinates() As Double
        Private _colorValues() As Double
        Private _groupIds() As Integer
        Private _outlierThreshold As Double
        Private _outlierRatio As Double
        Private ColumnIndex As Integer
        Private _bandWidth As Double
        Private _cellCounts(,) As Integer
        Private _cellTotal As Integer
        Private _ellipseRadius As Double
        Private _ellipseAngle As Double
        Private _ellipseCenterX As Double
        Private _ellipseCenterY As Double
        Private _ellipseAngles() As Double
        Private _meanShift As Double
        Private _sigmaShift As Double
        Private _driftRate As Double
        Private _driftSteps As Integer
        Private _driftLimit As Double
        Private _trendSlope As Double
        Private _trendIntercept As Double
        Private _runFlags() As Integer
        Private _confidenceLevel As Double
        Private _chartKind As Integer
        Private _currentXbar As Double
        Private _percentileIndex As Integer
        Private _factorsSelected() As StatisticalTypes.FactorType
        Private _variableInfo As ImportSettings.VarInfoType
        Private _valueRecords() As ValueModule.ValueType
        Private _previousValueRecords() As ValueModule.ValueType
        Private _columnNames() As String
        Private _sectionNames() As String
        Private _cellValue As Double
        Private _upperWarning As Double
        Private _lowerControl As Double
        Private _upperControl As Double
        Private UpperSpecEnvelope As Double
        Private LowerSpecEnvelope As Double
        Private _leftMatrix(,) As Double
        Private CenterTable(,) As Double
        Private _diffMatrix(,) As Double
        Private _pairCount As Integer
        Private _pairValues() As Double
        Private SigmaWidth As Double
        Private _rawCells() As Object
        Private _rawCount As Integer
        Private _lowerSigma As Double
        Private _upperSigma As Double
        Private _subgroupMax As Double
        Private _subgroupMin As Double
        Private _headerCells() As Object
        Private _footerCells() As Object
        Private _histogramCounts() As Double
        Private _histogramEdges() As Double
        Private _groupLabels() As String
        Private _seriesLabels() As String
        Private _caption As String
        Private _captionAngle As Double
        Private _extraCells() As Object
        Private RangeUpperTemp As Double
        Private RangeLowerTemp As Double
        Private _extraValues() As Double
        Private _extraSeries() As Double
        Private _extraSigma As Double
        Private _extraRanges() As Double
        Private _extraMean As Double
        Private _extraShift As Double
        Private _extraScale As Double
        Private _extraCount As Integer
        Private _extraLabel As String
        Private _extraIndex As Integer
        Private _extraLimit As Integer
#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' The steps called below take no arguments, so the records must reach them through this
        ' field before any step runs.
        _chartSegments = Records
        ' Stored before the titles and passes run, since they reach the panel only through this
        ' field.
        _panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        ' ReDim without Preserve discards any rulers left by an earlier Run call and gives twelve
        ' empty elements, 0 to 11.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim _groupIndices(2)
        ' Called once ahead of the loop, so both passes work with the same titles.
        SetPresentationTitles()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables to draw the
        ' charts and report the exceptions.
        For _reportMode = 1 To 2
            ' Within each pass the data is built before the report, so BuildReport2 reads the
            ' tables this call has just filled for the same _reportMode value.
            BuildChartData()
            ' Runs twice in all: first with _reportMode 1 after level 1's data is built, then with
            ' _reportMode 2 after level 2's data is built.
            BuildReport2()
        Next
        ' Runs only once, after both passes have finished and with _reportMode at 3, so it sees
        ' the fields as level 2 left them.
        UpdateXbarValues()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub BuildRowReport()
        ' Every argument comes from a field, so the caller must set Index, the Xbar entries, the
        ' flags and the section lists for the segment before calling.
        ControlChartHelpers.WriteRunExceptions(Index, _parameters, XbarTypes, _violationFlags, _groupSizes, _pointLabels, _messages, _rulers, _rulerCount, _sectionLists, _decimalPlaces, _entryType, _panel)
    End Sub
    End Class
End Namespace
