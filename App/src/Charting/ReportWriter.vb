' Declares the state of a report writer as class-level fields, and the Run entry that drives its
' steps over a panel's records. Run stores the records and panel, resets the rulers and reads
' settings, then computes statistics only if no message has been set yet. A message from either
' step goes to the panel's notes and ends the run. Otherwise a summary section is built once, and
' the same fixed sequence of per-group steps runs for each group from 1 to LabelCount. The steps
' share data only through these fields, including the current group number held in
' ActiveLabelIndex.
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportWriter

    ''' <summary>
    ''' Every field here is class-level rather than local, so a value one step sets stays visible to
    ''' the steps Run calls after it, and it also persists between calls to Run on the same instance
    ''' unless a step resets it.
    ''' </summary>
    Dim FooterEnabled As Integer
    Dim ReportDate As Double
    Dim OaDate As Double
    Dim PercentAdjustment As Double
    Dim EmptyValue As String
    Dim _stepCount As Integer
    Dim _areaGross As Double
    Dim _months As Double
    Dim MinAbsDollarAdj As Double
    Dim BaseValue As Double
    Dim ValidCellCount As Integer
    Dim LevelCount As Integer
    Dim AdjustmentMode As Integer
    Dim _lineCount As Integer
    Dim Suffix As String
    Dim _loadCase As Integer
    Dim _years As Double
    Dim Difference As Double
    Dim _startDateSetting As Double
    Dim _finishDateSetting As Double
    Dim _unitLabel As String
    Dim _selectedIndex As Integer
    Dim _dateValue As Double
    Dim _dateItem As ValueModule.ValueType
    Dim _maxIterations As Integer
    Dim DateFormat As String
    Dim Label As String
    Dim _percentFormatIndex As Integer
    Dim _flagMask As Integer
    Dim DistanceFormatIndex As Integer
    Dim FirstFormatIndex As Integer
    Dim SecondFormatIndex As Integer
    Dim ThirdFormatIndex As Integer
    Dim PercentFormatIndex As Integer
    Dim XDifference As Double
    Dim EuclideanDistances As Double()
    Dim MinkowskiDistances As Double()
    Dim DistanceMethod As Integer
    Dim ColumnCount As Integer
    Dim IncludedCount As Integer
    Dim SummaryStats As Double()
    Dim ScaleDistance As Double
    Dim FirstPassDone As Integer
    Dim PriceFormat As String
    ''' <summary>
    ''' A non-empty value means a check failed; Run tests it with Len, which returns 0 for Nothing,
    ''' so a comment that was never assigned counts as no failure.
    ''' </summary>
    Dim _comment As String
    Dim _grossAdjustmentPercent As Double
    Dim _absDollarDiff As Double
    Dim Sheet As PlotData.HeType
    Dim _heLabel As String
    Dim _rulerLabel As String
    Dim _rulerCount As Integer
    Dim _labelGrid As String(,)
    Dim _valueGrid As Double(,)
    Dim _gridTitle As String
    Dim _gridRows As Integer
    Dim _altLabelGrid As String(,)
    Dim _altValueGrid As Double(,)
    Dim BestMatchIndex As Integer
    Dim _boxPlot As BoxPlotModule.BoxPlotInStructure
    Dim _boxCount As Integer
    Dim _boxIndex As Integer
    Dim _rulerIndex As Integer
    Dim _rulerStep As Integer
    Dim CurrentIndex As Integer
    Dim _sectionCount As Integer
    Dim _sectionStep As Integer
    Dim _varCount As Integer
    Dim ColumnIndex As Integer
    ''' <summary>
    ''' Run's loop counter; because it is a field and not a local, each per-group step called inside
    ''' the loop sees the current group's number, from 1 to LabelCount, and after a full loop it
    ''' holds LabelCount + 1.
    ''' </summary>
    Dim ActiveLabelIndex As Integer
    Dim BlockStart As Integer
    Dim ItemIndex2 As Integer
    Dim ColumnMap As Integer()
    Dim ItemIndex As Integer
    Dim _varInfo As ImportSettings.VarInfoType
    Dim _varSlot As Integer
    Dim FirstValues As Double()
    Dim _startDate As Double
    Dim _finishDate As Double
    Dim _hasStartDate As Integer
    Dim _hasFinishDate As Integer
    Dim _resultStep As Integer
    Dim _resultLimit As Integer
    Dim _resultValue As Double
    Dim _activeSectionIndex As Integer
    Dim _netAdjustmentPercent As Double
    Dim _netAdjustment As Double
    Dim _doubledRowCount As Integer
    Dim ClampedCount As Integer
    Dim _missingCount As Integer
    Dim TimeFraction As Double
    Dim _adjustmentChartFileCount As Integer
    Dim _priceChartFileCount As Integer
    Dim _pageCount As Integer
    ''' <summary>
    ''' Upper bound of Run's group loop; a value of zero or less means no per-group step runs,
    ''' though the summary section is still built.
    ''' </summary>
    Dim LabelCount As Integer
    Dim RecordCount As Integer
    Dim _comparableCapacity As Integer
    Dim _groupCapacity As Integer
    Dim EndIndex As Integer
    Dim Sequence As Integer
    Dim DistanceColumnIndex As Integer
    Dim StyleIdA As Integer
    Dim BaseOffset As Integer
    Dim _momentIndex As Integer
    Dim AdjustmentSlots As Integer
    Dim DateColumnIndex As Integer
    Dim SummaryIndex As Integer
    Dim CellValues As Object()
    Dim CellCaptions As Object()
    Dim _cellIndex As Integer
    Dim _cellCount As Integer
    Dim _cellStep As Integer
    Dim _cellLimit As Integer
    Dim _cellLabel As String
    Dim _cellFlag As Integer
    Dim _nameGrid As String(,)
    Dim _dataGrid As Double(,)
    Dim _dataLabel As String
    Dim _dataCount As Integer
    Dim _textGrid As String(,)
    Dim _numberGrid As Double(,)
    Dim _itemNames As String()
    ''' <summary>
    ''' Sized again on every call to Run; ReDim without Preserve replaces the old array, so no ruler
    ''' state carries over from an earlier run.
    ''' </summary>
    Dim Rulers As PlotData.RulerType()
    Dim CompletionRatio As Double
    Dim Caption As String
    Dim _scaleOffset As Double
    Dim _scaleIndex As Integer
    Dim _sectionLists As PlotData.SectionListType()
    Dim UseAlternateLayout As Integer
    Dim _sectionLimit As Integer
    Dim _sectionSlot As Integer
    Dim _sectionFlag As Integer
    Dim ShowGroup As Integer
    Dim _sectionRank As Integer
    Dim _sectionOrder As Integer
    Dim _sectionGroup As Integer
    Dim _sectionTag As Integer
    Dim _isClosed As Boolean
    Dim ShowDetails As Integer
    Dim WriteDetails As Integer
    Dim _pageStep As Integer
    Dim _pageLimit As Integer
    Dim _pageFlag As Integer
    Dim _pageMark As Integer
    Dim SecondValues As Double()
    Dim GroupOrder As Integer()
    Dim OriginalIndices As Integer()
    Dim SourceCount As Integer
    Dim ExtraIndices As Integer()
    Dim ExtraCount As Integer
    Dim DateSuffix As String
    Dim PrecisionA As Integer
    Dim PrecisionB As Integer
    Dim RoundingMode As Integer
    Dim PrecisionSummary As Integer
    Dim _sampleGroup As Integer
    Dim _sampleTag As Integer
    Dim _sampleOffset As Integer
    Dim DistanceDivisor As Double
    Dim _peakIndex As Integer
    Dim WeightSum As Double
    Dim SumWeighted As Double
    Dim Initialized As Integer
    Dim _peakStep As Integer
    Dim _peakFlag As Integer
    Dim _peakLimit As Integer
    Dim Precision As Integer
    Dim SalePriceColumnIndex As Integer
    Dim AdjustmentA As Integer
    Dim AdjustmentB As Integer
    Dim _sectionTitle As String
    Dim ShowDates As Integer
    Dim OrderLabels As String()
    Dim _peakUnits As String()
    Dim LabelLimit As Integer
    Dim AdjustmentPass As Integer
    Dim Adjustments As RegressionTypes.ReportRow()
    Dim _component As RegressionTypes.ReportRow
    Dim _valueRecord As ValueModule.ValueType
    Dim PrimaryRecord As RegressionTypes.ReportRow
    Dim _componentCount As Integer
    Dim _componentB As RegressionTypes.ReportRow
    Dim _componentC As RegressionTypes.ReportRow
    Dim _valueA As ValueModule.ValueType
    Dim _valueB As ValueModule.ValueType
    Dim _componentD As RegressionTypes.ReportRow
    Dim _componentE As RegressionTypes.ReportRow
    Dim _componentIndex As Integer
    Dim _componentStep As Integer
    Dim Options As RegressionTypes.ReportRow
    Dim _componentList As RegressionTypes.ReportRow()
    Dim _componentListB As RegressionTypes.ReportRow()
    Dim FeatureRules As RegressionTypes.ReportRow()
    Dim Total As RegressionTypes.ReportRow
    Dim _componentH As RegressionTypes.ReportRow
    Dim _valueC As ValueModule.ValueType
    Dim _valueList As ValueModule.ValueType()
    Dim _labelList As String()
    Dim _labelListB As String()
    Dim _labelListC As String()
    Dim Comparables As RegressionTypes.CompDataType2()
    Dim _compScale As Double
    Dim _compValues As Object()
    Dim Groups As RegressionTypes.CompDataType2()
    Dim _compIndices As Integer()
    ''' <summary>
    ''' Holds the array the caller passed as Records; arrays are reference types, so this field and
    ''' the caller's array are the same object.
    ''' </summary>
    Dim ApplicationContexts As PlotData.VariableInfo()
    ''' <summary>
    ''' The panel passed to Run; its notes box receives the message when a check fails.
    ''' </summary>
    Dim _panel As BRAVATRO.PanelFrm


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Both fields are stored before any step is called, so every step below can reach the
        ' records and the panel.
        ApplicationContexts = Records
        _panel = Frm
        ' Rulers 1 to 15 of the report's tables; no fragment sets their tab stops, so the tables
        ' keep the document's default tabs.
        ReDim Rulers(15)
        ' Runs before either check, so a message it leaves in _comment skips ComputeStatistics and
        ' still reaches the notes through the test below.
        ReadSettings()
        ' A failed check (of the settings, or of the rows read: no group, too few comparables) ends
        ' the run with its message in the notes.
        If Len(_comment) = 0 Then ComputeStatistics()
        ' A separate test rather than an Else, so a message present after either ReadSettings or
        ' ComputeStatistics stops the run here.
        If Len(_comment) > 0 Then
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _comment)
            ' Leaving here means BuildSummarySection and the group loop never run, so nothing is
            ' built after the message.
            Exit Sub
        End If
        ' Built once, before the loop, and only when both checks passed.
        BuildSummarySection()
        ' Each group (subject) gets its comparables' adjustments and its own sections.
        For ActiveLabelIndex = 1 To LabelCount
            ' The nine calls run in this fixed order for each group, starting with
            ' ComputeAdjustments, and ActiveLabelIndex names the same group throughout one pass.
            ComputeAdjustments()
            BuildDetailSection()
            WriteReport()
            GenerateReport()
            InitializeLevels()
            BuildBoxPlotData()
            WriteSectionHeader()
            BuildSalePriceChart()
            ' Last call of a group's pass; the next iteration starts again at ComputeAdjustments
            ' with ActiveLabelIndex one higher.
            WriteSalePriceHeader()
        Next ActiveLabelIndex
    End Sub
End Class
End Namespace
