' Builds a statistical report with charts from a panel's variable records, using one instance
' whose fields hold every intermediate result. Run keeps the records and the panel in fields and
' lets RouteByCode work with the procedure code and Labels. It then resizes the ruler array and
' calls a fixed series of steps. The steps take no arguments and return nothing, so they exchange
' results only through these fields. The order of calls is therefore the contract: a step can use
' only what earlier steps have already written.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2
    ''' <summary>
    ''' Every field below is per-instance state. Run reassigns only ResultRows, _panelForm and
    ''' _rulers. Any other field keeps what an earlier call on the same instance left, unless a step
    ''' overwrites it.
    ''' </summary>
    Private _reportTitle As String
    Private _subTitle As String
    Private _startIndex As Integer
    Private _endIndex As Integer
    Private _hasLargeValue As Integer
    Private _maxValue As Double
    Private _cumulativePercent As Double
    Private _totalSum As Double
    Private _notesText As String
    Private ColumnIndex As Integer
    Private RowIndex2 As Integer
    Private RowCount As Integer
    Private CurrentValue As Double
    Private Sum As Double
    Private MaxValue As Double
    Private SumOfSquares As Double
    Private PrevRowIndex As Integer
    Private ChartColumnCount As Integer
    Private DataRowIndex As Integer
    Private StdDev As Double
    Private _secondaryNote As String
    Private _tempA As Double
    Private _tempB As Double
    Private _tempC As Double
    Private _tempD As Double
    Private _tempE As Double
    Private _tempF As Double
    Private _tempG As Double
    Private ResidualSpread As Double
    Private Projection As Double
    Private _tempH As Double
    Private _linesOnPage As Integer
    Private _counterA As Integer
    Private _tempI As Double
    Private _counterB As Integer
    Private _counterC As Integer
    Private _validCount As Integer
    Private _hasMissingValue As Integer
    Private _weightedDelta As Double
    Private _stepValue As Double
    Private _currentValue As Double
    Private _segmentStatus As Integer
    Private _rowIndex As Integer
    Private _missingRowCount As Integer
    Private _plotRowCount As Integer
    Private _totalWeight As Double
    Private _maxLevel As Integer
    Private _maxRowIndex As Integer
    Private _primaryNote As String
    Private _blockEndB As Integer
    Private _blockEndA As Integer
    Private _rangeEndA As Integer
    Private _rangeEndB As Integer
    Private ColumnNumber As Integer
    Private SampleIndex As Integer
    Private _innerIndex As Integer
    Private _currentVarNo As Integer
    Private _warningTitle As String
    Private _errorTitle As String
    Private Numerator As Double
    Private Denominator As Double
    Private DiagonalValue As Double
    Private KIndex As Integer
    Private RowIndexA As Integer
    Private ColIndexA As Integer
    Private RowIndexB As Integer
    Private InnerIndex As Integer
    Private MatrixValue As Double
    Private PivotRow As Integer
    Private PivotColumn As Integer
    Private OuterIndex As Integer
    Private _formatText As String
    Private PlotX As Double
    Private PlotRowCount As Integer
    Private _captionText As String
    Private TotalRows As Integer
    Private _itemText As String
    Private _valueText As String
    ''' <summary>
    ''' A Short holds only -32768 to 32767. With Visual Basic's default integer overflow checks,
    ''' assigning a larger Integer or Double here throws an OverflowException instead of wrapping.
    ''' </summary>
    Private _shortValue As Short
    Private DegreesOfFreedom As Double
    Private RowIndex As Integer
    Private Weight As Double
    Private Summary As String
    Private BestIndex As Integer
    Private StepScale As Double
    Private NormSquared As Double
    Private RelativeChange As Double
    Private MeanInverseWeight As Double
    Private Scale As Double
    Private SampleCount As Integer
    Private Damping As Double
    Private Iteration As Integer
    ''' <summary>
    ''' Run reads this right after ValidateInputs. The value -1 ends the run before the eigen
    ''' system, the fit and the report steps. Any other value, including zero, lets them go ahead.
    ''' </summary>
    Private _resultCode As Integer
    Private _hasPositiveWeight As Integer
    Private _flagA As Integer
    Private RowLimit As Integer
    Private _flagB As Integer
    Private ResultLabelIndex As Integer
    Private _groupIndex As Integer
    Private _flagC As Integer
    Private _sampleCount As Integer
    Private _flagD As Integer
    Private _flagE As Integer
    Private _flagF As Integer
    Private _needsExtra As Integer
    Private _flagG As Integer
    Private _flagH As Integer
    Private _flagI As Integer
    Private _flagJ As Integer
    Private _flagK As Integer
    Private _flagL As Integer
    Private _flagM As Integer
    Private _flagN As Integer
    Private _flagO As Integer
    Private _showNotes As Integer
    Private _flagP As Integer
    Private _flagQ As Integer
    Private _flagR As Integer
    Private _flagS As Integer
    Private _flagT As Integer
    Private _flagU As Integer
    Private _flagV As Integer
    Private _flagW As Integer
    Private _flagX As Integer
    Private _flagY As Integer
    Private _lastCellIndex As Integer
    Private _sampleWeight As Double
    Private _weightColumn As Integer
    Private _dataColumnCount As Integer
    Private _columnCounter As Integer
    Private ColumnCount As Integer
    Private LastGroupIndex As Integer
    Private CellValue As Integer
    Private MaxValue2 As Double
    Private ItemCount As Integer
    Private _limitA As Double
    Private _limitB As Double
    Private MaxIterations As Double
    Private TrackBest As Integer
    Private GroupCount As Integer
    Private BestScore As Double
    Private _scoreA As Double
    Private _scoreB As Double
    Private GroupIndex As Integer
    Private _indexA As Integer
    Private PrevIndex As Integer
    Private PositiveCount As Integer
    Private Capacity As Integer
    Private _indexB As Integer
    Private LoopIndex As Integer
    Private IsDouble As Integer
    Private _failureReason As String
    Private _indexC As Integer
    Private ColumnCount2 As Integer
    Private SignFlipped As Integer
    Private _indexD As Integer
    Private _zeroCount As Integer
    Private Header As PlotData.HeType
    ''' <summary>
    ''' Array fields start as Nothing on a new instance, so indexing one before a ReDim throws a
    ''' NullReferenceException. Of these arrays, Run itself sizes only _rulers.
    ''' </summary>
    Private _cellValues() As Object
    Private _scatPlotInSetting As PlotData.ScatPlotInType
    Private _scatterPlotTypes() As ChartStructures.ScatterPlotType
    Private _scatPlotInSettings As PlotData.ScatPlotInType
    Private SectionLists() As PlotData.SectionListType
    Private _valueRecord As ValueModule.ValueType
    Private _valueBuffer() As ValueModule.ValueType
    Private MatPrinter As MatrixPrinter.MatPrintType
    Private _rowLabelIds() As Integer
    Private _scatPlotMakeSetting As PlotData.ScatPlotMakeType
    Private _scatPlotMakeSettings As PlotData.ScatPlotMakeType
    Private _valueRecord2 As ValueModule.ValueType
    Private _tableSettings As PlotData.AnalysisRow
    Private _rowValues() As Object
    ''' <summary>
    ''' Run resizes this to upper bound 9, giving ten elements with indexes 0 through 9. That ReDim
    ''' has no Preserve, so each run starts from default elements and drops the rulers of any
    ''' earlier run.
    ''' </summary>
    Private _rulers() As PlotData.RulerType
    Private _objectsA() As Object
    Private _objectsB() As Object
    Private Labels() As String
    Private SumsOfSquares() As Double
    Private ColumnOrder() As Integer
    Private _rowOrder() As Integer
    Private _varNumbers() As Integer
    Private _cellValues2() As Object
    ''' <summary>
    ''' ReDim Preserve on a two-dimensional array can change only the last dimension. Growing the
    ''' row count while keeping the contents needs a new array and a copy. The same applies to
    ''' Correlations, Eigenvectors, Report, ReportMatrix and _indexTable.
    ''' </summary>
    Private CorrelationMatrix(,) As Double
    Private Means() As Double
    Private Cells() As StatTypes.ChartSeries
    Private Correlations(,) As Double
    Private Eigenvalues() As Double
    Private Eigenvectors(,) As Double
    Private _plotYValues() As Double
    Private _workValues() As Double
    Private _plotXValues() As Object
    Private _objectsC() As Object
    Private _factorTypes() As StatisticalTypes.FactorType
    Private _factors() As StatisticalTypes.FactorType
    Private _factorTypesC() As StatisticalTypes.FactorType
    Private ResultNames() As String
    Private _groupLabels() As String
    Private GroupLabels() As String
    Private ColumnFormats() As String
    ''' <summary>
    ''' Run assigns this from its Records parameter, so it refers to the same array object the
    ''' caller's variable held at that moment. Element changes made through this field are visible
    ''' to the caller. Reassigning or resizing this field later leaves the caller's variable
    ''' untouched.
    ''' </summary>
    Private ResultRows() As PlotData.VariableInfo
    Private _panelForm As BRAVATRO.PanelFrm
    Private _indexList() As Integer
    Private _indexTable(,) As Integer
    Private Gradient() As Double
    Private Deviations() As Double
    Private _textsA() As String
    Private _countsA() As Integer
    Private _textsB() As String
    Private _valuesA() As Double
    Private _tag As Object
    Private Leverage() As Double
    Private Product() As Double
    Private Maxima() As Double
    Private Sizes() As Double
    Private DisplayValues() As String
    Private ColumnHeaders() As String
    Private Report(,) As Double
    Private RowKeys() As String
    Private RowTitles() As String
    Private ReportMatrix(,) As Double
    Private _footerLabels() As String
    Private _textsC() As String
    Private Values() As Double
    Private _predicted As Double
    Private _observedValues() As Object
    Private _residuals() As Double
    Private _residualCount As Integer
    Private _currentRow As Integer
    Private _columnIndex As Integer
    Private _storeItem As Integer
    Private _interceptSumSquares As Double
    Private _modelDf As Integer
    Private _errorDf As Integer
    Private _meanSquareError As Double
    Private _meanSquareModel As Double
    Private _fRatio As Double
    Private _probability As Double
    Private _coefficientOfVariation As Double

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps in the order their data
    ''' need: the data are read and summed, the selection is checked (a failed check ends the run),
    ''' then the fit, its residuals and the report.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ResultRows = Records
        _panelForm = Frm
        ' RouteByCode is called before any step, so whatever it sets up from ProcIdNum and Labels
        ' is already in place when ComputeStatistics begins.
        LookupTables.RouteByCode(ProcIdNum, Labels)
        ' Rulers 1 to 9 of the report's tables; no fragment sets their tab stops, so the tables
        ' keep the document's default tabs.
        ReDim _rulers(9)
        ' ComputeStatistics runs ahead of the check, so the data are read and summed even on a run
        ' whose selection then fails. Any field it changes keeps that change after the early exit.
        ComputeStatistics()
        ValidateInputs()
        ' Only the exact value -1 stops the run, and it is tested just this once. If a later step
        ' sets -1, the remaining calls below still run.
        If _resultCode = -1 Then Exit Sub
        ' None of the calls from here to the end is guarded. Once validation passes, all seventeen
        ' remaining steps run in this order unless one throws an exception.
        ComputeEigenSystem()
        Fit()
        ' Both plots are built after Fit and before any table or page is written. Anything the
        ' plot steps leave in fields is therefore available to every writer and renderer that
        ' follows.
        BuildFirstScatterPlot()
        BuildSecondScatterPlot()
        ' Note statistics are filled before the data table and every page, so the writers after
        ' this call can read the values it stores.
        FillNoteStatistics()
        WriteDataTable()
        WriteSummarySection()
        ' The header, detail and summary pages are written in that sequence. The Fill steps that
        ' follow then work on pages this sequence has already written.
        WriteHeaderPage()
        WriteDetailPage()
        WriteSummaryPage()
        FillSummaryPage()
        FillShortPage()
        FillDetailPage()
        ' Both reports are rendered only after every Write and Fill call in this sequence, so each
        ' sees the fields those calls set.
        RenderMainReport()
        RenderNotesReport()
        ' The summary table and the formatted rows are built last, after both renders. Run reads
        ' nothing back from them, so their output does not feed any earlier step of the same run.
        BuildSummaryTable()
        BuildFormattedRows()
    End Sub
End Class
End Namespace
