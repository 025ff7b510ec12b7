' Runs a fixed sequence of report steps for one procedure code against a panel form and its
' variable records. Every intermediate value lives in the class's private fields rather than being
' passed between methods. Run stores the records and form, fills the caption table for the code,
' resets the ruler and counter arrays and writes the header. It then calls the limit step and the
' report step twice, with _iterationLimit at 1 and then at 2, and ends with the mean statistics
' step. DoTrimLims hands a large slice of that shared field state to
' ControlChartHelpers.WriteRunExceptions, so a step called outside this order sees whatever the
' fields last held. With Option Strict Off, late binding and implicit narrowing conversions are
' allowed throughout.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Friend NotInheritable Class ChartBuilder
	Private _minValueX As Double
	Private _maxValueX As Double
	Private _breakParms As PlotData.BreakParmType
	Private _breakCount As Integer
	Private _lowerBound As Double
	Private PreviousMean As Double
	Private LastMean As Double
	Private Deviation As Double
	Private Spread As Double
	Private _pointCount As Integer
	Private Center As Double
	Private _seriesIndex As Integer
	Private _leftMargin As Double
	Private _rightMargin As Double
	Private _topMargin As Double
	Private _bottomMargin As Double
	Private _plotWidth As Double
	Private _labelTexts() As String
	Private _labelCount As Integer
	Private _gridLineCount As Integer
	Private _scaleFactor As Double
	Private _meanValue As Double
	Private _slopeValue As Double
	Private _minimumSlope As Double
	Private _titleText As String
	Private _rangeStart As Double
	Private _rangeEnd As Double
	Private _histogramWidth As Double
	Private _residualSum As Double
	Private _correlationCoeff As Double
	Private _intercept As Double
	Private RangeFactors() As Double
	Private Mean As Double
	Private FixedMean As Double
	Private SigmaFactor As Double
	Private Bound As Double
	Private CountFactors() As Double
	Private MeanFactor As Double
	Private SampleSigma As Double
	Private _d3Value As Double
	Private _skewness As Double
	Private _kurtosis As Double
	Private _cellAlignment As Integer
	Private _columnCount As Integer
	Private _rowIndices() As Integer
	Private _axisPadding As Double
	Private _columnIndices() As Integer
	Private _sortOrder() As Integer
	Private _dataMin As Double
	Private CombinedSigma As Double
	Private FixedRangeMean As Double
	Private RangeDeviation As Double
	Private Sigma As Double
	Private ChartMax As Double
	Private WeightedSpread As Double
	Private _rowStart As Integer
	Private _highlightIndex As Integer
	Private _captionText As String
	''' <summary>
	''' Set from Run's Frm argument on every run and passed on by DoTrimLims, so the exceptions
	''' section always goes to the form given to the latest Run.
	''' </summary>
	Private _panelForm As BRAVATRO.PanelFrm
	Private _currentCell As PlotData.HeType
	Private _runIndex As Integer
	Private _heightPixels As Integer
	Private _dpi As Integer
	Private _zoomLevel As Integer
	Private _bufferX() As Double
	Private _bufferY() As Double
	Private _bufferZ() As Double
	Private _scatPlotInput As PlotData.ScatPlotInType
	Private _pointOrder() As Integer
	Private _groupCount2 As Integer
	Private _groupIndex As Integer
	Private _pointIndex As Integer
	Private _ticksPerAxis As Integer
	Private _digitCount As Integer
	Private _precision As Integer
	Private _baselineShift As Double
	Private _previousXbar As Double
	''' <summary>
	''' One of fourteen FactorType arrays declared in a row, through _factorsQuaterdenary, with
	''' _factorsWeights declared further down; Run itself sets none of them.
	''' </summary>
	Private _factorsPrimary() As StatisticalTypes.FactorType
	Private _factorsSecondary() As StatisticalTypes.FactorType
	Private _factorsTertiary() As StatisticalTypes.FactorType
	Private _factorsQuaternary() As StatisticalTypes.FactorType
	Private _factorsQuinary() As StatisticalTypes.FactorType
	Private _factorsSenary() As StatisticalTypes.FactorType
	Private _factorsSeptenary() As StatisticalTypes.FactorType
	Private _factorsOctonary() As StatisticalTypes.FactorType
	Private _factorsNonary() As StatisticalTypes.FactorType
	Private _factorsDenary() As StatisticalTypes.FactorType
	Private _factorsUndenary() As StatisticalTypes.FactorType
	Private _factorsDuodenary() As StatisticalTypes.FactorType
	Private _factorsTredenary() As StatisticalTypes.FactorType
	Private _factorsQuaterdenary() As StatisticalTypes.FactorType
	Private _scaleX As Double
	Private _scaleY As Double
	''' <summary>
	''' Doubles as Run's loop counter. It holds 1 during the first pass and 2 during the second, and
	''' once the For loop finishes it holds 3, the value any step called afterwards will see.
	''' </summary>
	Private _iterationLimit As Integer
	Private _weightsX() As Double
	Private _weightsY() As Double
	Private _frameWidth As Integer
	Private _frameHeight As Integer
	Private _colorDepth As Integer
	Private _fontSize As Integer
	Private _chartSuffix As String
	Private _tickMarksX() As Integer
	Private _tickMarksY() As Integer
	Private _gridSpacingX As Integer
	Private _gridSpacingY As Integer
	Private _markerShape As Integer
	Private _markerColor As Integer
	Private _averageMovingRange As Double
	Private _legendPosition As Integer
	Private _printMode As MatrixPrinter.MatPrintType
	Private _printCopies As Integer
	Private _printQuality As Integer
	Private _paperWidth As Integer
	Private _paperHeight As Integer
	Private _marginPrint As Integer
	Private _orientation As Integer
	Private _axisTitles() As String
	Private _resultCount As Integer
	Private _chartTitle As String
	Private _exportScale As Double
	Private _exportDpiFactor As Double
	Private _exportWidth As Integer
	Private _exportHeight As Integer
	Private _exportQuality As Integer
	Private _exportFormat As Integer
	Private _exportLayers As Integer
	Private _snapToGrid As Integer
	Private _snapTolerance As Integer
	Private _autoScaleMode As Integer
	Private _maxIterations As Integer
	Private _convergenceCheck As Integer
	Private _residuals() As Double
	Private _plotStage As Integer
	Private SampleCount As Integer
	Private _startIndex As Integer
	Private _endIndex As Integer
	Private _windowSize As Integer
	Private _overlapSize As Integer
	Private _bucketCount As Integer
	Private _bucketSize As Integer
	Private _stride As Integer
	Private _offsetIndex As Integer
	Private _passCount As Integer
	Private _retryCount As Integer
	Private _timeoutMs As Integer
	Private _threadCount As Integer
	Private _batchSize As Integer
	Private _queueLength As Integer
	Private _cacheSize As Integer
	Private _bufferLength As Integer
	Private _maxDepth As Integer
	Private _minDepth As Integer
	Private _levelCount As Integer
	Private _nodeCount As Integer
	Private _isEnabled As Boolean
	''' <summary>
	''' Reallocated by Run as three zeroed elements, indices 0 to 2, so these counts never carry
	''' over from a previous run.
	''' </summary>
	Private _labelIndices() As Integer
	Private _selectionCount As Integer
	Private _selectionIndex As Integer
	Private _adjacencyList() As Integer
	Private _edgeWeights() As Integer
	Private _rankOrder() As Integer
	Private _rankOffset As Integer
	Private _labelVarIndex As Integer
	''' <summary>
	''' Refers to the same array object as Run's Records argument, because assigning an array copies
	''' its reference; a write through this field also changes the caller's array.
	''' </summary>
	Private _axisSettings() As PlotData.VariableInfo
	''' <summary>
	''' Passed to WriteRunExceptions alongside _sortOrder and _columnIndices; whatever it holds when
	''' DoTrimLims runs is what that section receives.
	''' </summary>
	Private RuleFlags() As ChartDataModule.Xbartype
	Private _columnLabels() As String
	Private _pointRemarks() As String
	Private _cellValues() As Object
	Private _cellOrder() As Integer
	Private _minRange As Double
	Private _maxRange As Double
	Private LowerBar As Double
	Private _sortPermutation() As Integer
	Private _varianceA As Double
	Private _varianceB As Double
	Private _covariance As Double
	Private UpperBar As Double
	''' <summary>
	''' Passed to WriteRunExceptions but not set in Run, so it carries whatever an earlier step
	''' stored in it.
	''' </summary>
	Private _chartParams As ChartDataModule.QCXbarParmsType
	Private _groupCount As Integer
	Private _isFirstRow As Boolean
	Private _cellGrid(,) As Object
	Private _flags() As Boolean
	Private _movingRangeCount As Integer
	Private _thresholdLow As Double
	Private MaxUpper As Double
	Private MinLower As Double
	Private _sigFigs As Integer
	Private _coefficients() As Double
	Private Constants(,) As Double
	Private _matrixB(,) As Double
	Private _determinant As Double
	Private _matrixC(,) As Double
	Private _rLimitsMax As Double
	Private _rLimitsMin As Double
	Private _seriesLength As Integer
	Private _normalizedValue As Double
	Private _outlierCount As Integer
	Private SqrtCount As Double
	Private _currentRow As Integer
	Private _currentRowLabel As String
	Private _xbarLabel As String
	Private _movingRangeSum As Double
	''' <summary>
	''' Handed to LookupTables.RouteByCode together with the procedure code at the start of each
	''' run, and later handed to WriteRunExceptions.
	''' </summary>
	Private _captionTexts() As String
	''' <summary>
	''' Reallocated by Run on every call; ReDim without Preserve drops any rulers kept from a
	''' previous run and leaves each slot at its default value.
	''' </summary>
	Private _rulers() As PlotData.RulerType
	Private _rulerCount2 As Integer
	Private _rulerIndex As Integer
	Private _baselineValue As Double
	Private _baselineSeries() As Double
	Private Means(,) As Double
	Private RangeMax As Double
	Private RangeMin As Double
	Private _transformMatrix(,) As Double
	Private _averageDeviation As Double
	Private _weightMatrix(,) As Double
	Private _confidenceLow As Double
	Private _confidenceHigh As Double
	Private SecondaryLowerBar As Double
	Private SecondaryUpperBar As Double
	Private _rulerCount As Integer
	Private _sections() As PlotData.SectionListType
	''' <summary>
	''' The segment number that DoTrimLims passes first to WriteRunExceptions; DoTrimLims sets
	''' nothing itself, so this must already point at the wanted segment before that call.
	''' </summary>
	Private Index As Integer
	Private _hasXbarSection As Integer
	Private _hasRSection As Integer
	Private Sigmas(,) As Double
	Private _rightMatrix(,) As Double
	Private _centerMatrix(,) As Double
	Private _extraScale As Double
	Private _scatterSeries() As ChartStructures.ScatterPlotType
	Private _seriesName As String
	Private _scatPlotMaker As PlotData.ScatPlotMakeType
	Private _referenceLine As Double
	Private _meanSeries() As Double
	Private _upperSeries() As Double
	Private _lowerSeries() As Double
	Private _deviationSeries() As Double
	Private _groupSizes() As Integer
	Private _lowerLimit As Double
	Private _upperLimit As Double
	Private ColumnIndex As Integer
	Private _processMean As Double
	Private _gridIndices(,) As Integer
	Private _gridRows As Integer
	Private _gridOffsetX As Double
	Private _gridOffsetY As Double
	Private _gridCellWidth As Double
	Private _gridCellHeight As Double
	Private _cellWidths() As Double
	Private _tolerance As Double
	Private _calibrationFactor As Double
	Private _tiltAngle As Double
	Private _limitWidth As Double
	Private _skewAngle As Double
	Private _yieldValue As Double
	Private _runFlags() As Integer
	Private _stepSize As Double
	Private _reportMode As Integer
	Private _currentXbar As Double
	Private _driftWindow As Integer
	Private _factorsWeights() As StatisticalTypes.FactorType
	Private _varInfo As ImportSettings.VarInfoType
	Private _valuesA() As ValueModule.ValueType
	Private _valuesB() As ValueModule.ValueType
	Private _footnotes() As String
	Private _sectionNames() As String
	Private _lastValue As Double
	Private _peakValue As Double
	Private _troughValue As Double
	Private _averageValue As Double
	Private SpecMax As Double
	Private SpecMin As Double
	Private _matrixD(,) As Double
	Private ReferenceCenters(,) As Double
	Private _matrixF(,) As Double
	Private _matrixOrder As Integer
	Private _vectorA() As Double
	Private Margin As Double
	Private _attributeValues() As Object
	Private _attributeCount As Integer
	Private _xLimitsMax As Double
	Private _xLimitsMin As Double
	Private _offsetC As Double
	Private _offsetD As Double
	Private _rawValues() As Object
	Private _vectorB() As Double
	Private _vectorC() As Double
	Private _labelValues() As String
	Private _targetNames() As String
	Private _formulaText As String
	Private _scaleMin As Double
	Private _parameterValues() As Object
	Private RangeMeanMax As Double
	Private RangeMeanMin As Double
	Private _vectorD() As Double
	Private _vectorE() As Double
	Private _gainValue As Double
	Private _sampleValues() As Double
	Private _biasValue As Double
	Private _varianceFactor As Double
	Private _momentValue As Double
	Private _bins As Integer
	Private _label As String
	Private _historyLength As Integer
	Private _historyCapacity As Integer

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Stored before any step runs, so every later method in the sequence can reach the records
        ' through the field instead of a parameter.
        _axisSettings = Records
        _panelForm = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _captionTexts)
        ' Creates twelve slots, indices 0 through 11, so the rulers 1 to 11 fit with index 0 left
        ' over at its default.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim _labelIndices(2)
        ' Called once, ahead of the two-pass loop, so whatever it sets or writes comes before
        ' either pass.
        SetReportHeader()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables to draw the
        ' charts and report the exceptions.
        For _iterationLimit = 1 To 2
            ' Runs on both passes; on the second pass the tables left by the first are still in
            ' the fields, because nothing in Run clears them between passes.
            ComputeControlLimits()
            ' Follows the limit step within each pass, so each report pass works with the limits
            ' computed in that same pass.
            BuildReport()
        Next
        ' Called once after both passes, while _iterationLimit holds 3.
        ComputeXbarStatistics()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub DoTrimLims()
        ' Every argument is a class field, so this reports the state exactly as earlier steps left
        ' it: Index, RuleFlags, the sort and column arrays, the caption and ruler tables, the
        ' sections and the form, all read at the moment DoTrimLims runs.
        ControlChartHelpers.WriteRunExceptions(Index, _chartParams, RuleFlags, _sortOrder, _columnIndices, _columnLabels, _captionTexts, _rulers, _rulerCount, _sections, _cellAlignment, _currentCell, _panelForm)
    End Sub
End Class
End Namespace
