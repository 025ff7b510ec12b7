' Runs a two-level control-chart procedure over a panel's records. Run keeps the records and panel
' in fields, looks up the procedure's label table, sizes the report rulers and plot counters, and
' writes the header. It then makes two passes with Version set to 1 and then 2; each pass builds
' the chart data, calls RunAnalysis once per segment with Phase going from 1 to EndColumn, and
' renders the report. UpdateXbarValues runs once after both passes. The steps take no arguments
' and work from the class's private fields, so the loop counters Version and Phase are also inputs
' to the methods called inside the loops.
#Region "Imports statements"

Imports Charting.PlotData
Imports Charting.StatisticalTypes
Imports Charting.ChartDataModule
Imports Charting.ImportSettings
Imports Charting.ValueModule
Imports Charting.MatrixPrinter
Imports Charting.ChartStructures
Imports BRAVATRO

#End Region

Namespace Charting
	Partial Friend NotInheritable Class ControlChartBuilder

#Region "Variable definitions"
		''' <summary>
		''' These fields are instance state shared by the partial class's methods. Run assigns only
		''' a few of them directly; any field nothing has assigned keeps its type's default (0,
		''' Nothing or False).
		''' </summary>
		Private ScratchA As Double
		Private Height As Double

		Private BreakParameters As BreakParmType
		Private PointCount As Integer
		Private MinX As Double
		Private MaxX As Double
		Private MinY As Double
		Private MaxY As Double
		Private OriginX As Double
		Private TickCount As Integer
		Private Scale As Double
		Private RowCount As Integer
		Private ChiLower As Double
		Private ChiUpper As Double
		Private RightMargin As Double
		Private TopMargin As Double
		Private Alpha As Double
		Private LabelTexts() As String
		Private FirstIndex As Integer
		Private LastIndex As Integer
		Private CountTotal As Double
		Private CpkSpread As Double
		Private StepSize As Double
		Private DegreesOfFreedom As Double
		Private TitleText As String
		Private Threshold As Double
		Private Tolerance As Double
		Private Ratio As Double
		Private Spacing As Double
		Private CusumPlotMax As Double
		Private CusumPlotMin As Double
		Private SeriesValues() As Double
		Private Sigma As Double
		Private Mean As Double
		Private Variance As Double
		Private StdError As Double
		Private ResidualValues() As Double
		Private Coefficient As Double
		Private Correlation As Double
		Private Weight As Double
		Private ValueMax As Double
		Private ValueMin As Double
		Private SampleSize As Integer
		Private GroupCount As Integer
		Private GroupIndices() As Integer
		Private Bias As Double
		Private ColumnIndices() As Integer
		Private RowIndices() As Integer
		Private MinValue As Double
		Private MaxValue As Double
		Private Factor As Double
		Private Precision As Double
		Private BaseLine As Double
		Private ScaleFactor As Double
		Private CenterX As Double
		Private _firstRow As Integer
		Private PageCount As Integer
		Private _errorMessage As String
		''' <summary>
		''' Set from Run's Frm argument and passed on unchanged to the exceptions helper in
		''' BuildToleranceReport.
		''' </summary>
		Private _panel As PanelFrm
		Private Header As HeType
		Private LineIndex As Integer
		Private ColorIndex As Integer
		Private BinIndex As Integer
		Private LabelIndex As Integer
		Private XValues() As Double
		Private YValues() As Double
		Private ZValues() As Double
		Private ScatterInput As ScatPlotInType
		Private SelectedIndices() As Integer
		Private Iteration As Integer
		Private Generation As Integer
		Private _pointIndex As Integer
		Private Cycle As Integer
		Private _lastRow As Integer
		Private Index As Integer
		Private LowerTrimLimit As Double
		Private PreviousXbar As Double
		Private PrimaryFactors() As FactorType
		Private SecondaryFactors() As FactorType
		Private TertiaryFactors() As FactorType
		Private ExtraFactors() As FactorType
		Private LeftFactors() As FactorType
		Private RightFactors() As FactorType
		Private TopFactors() As FactorType
		Private BottomFactors() As FactorType
		Private CenterFactors() As FactorType
		Private OuterFactors() As FactorType
		Private InnerFactors() As FactorType
		Private AlphaFactors() As FactorType
		Private BetaFactors() As FactorType
		Private GammaFactors() As FactorType
		Private DeltaFactors() As FactorType
		Private ZoomFactor As Double
		Private Opacity As Double
		''' <summary>
		''' Run's outer loop counter, 1 and then 2. When the loops finish it holds 3, which is the
		''' value UpdateXbarValues finds if it reads the field.
		''' </summary>
		Private Version As Integer
		Private LowerBounds() As Double
		Private UpperBounds() As Double
		Private RunCount As Integer
		Private Seed As Integer
		Private Retries As Integer
		Private Timeout As Integer
		Private Description As String
		Private Histogram() As Integer
		Private Frequencies() As Integer
		Private Degree As Integer
		Private Capacity2 As Integer
		Private Flags As Integer
		Private Priority As Integer
		Private AverageMovingRange As Double
		Private LayoutMode As Integer
		Private PrintFormat As MatPrintType
		Private Indent As Integer
		Private PageWidth As Integer
		Private PageHeight As Integer
		Private MarginPixels As Integer
		Private DpiResolution As Integer
		Private ColumnWidth As Integer
		Private RowHeight As Integer
		Private Legends() As String
		Private LegendPosition As Integer
		Private Caption As String
		Private ReferenceBaseline As Double
		Private AxisOffset As Double
		Private SeriesCount As Integer
		Private ColorCount As Integer
		Private SymbolCount As Integer
		Private LineStyle As Integer
		Private FontSize As Integer
		Private LabelSize As Integer
		Private TickSpacing As Integer
		Private MinorTicks As Integer
		Private MajorTicks As Integer
		Private GridLines As Integer
		Private AxisPositions() As Double
		Private StartColumn As Integer
		''' <summary>
		''' Upper bound of Run's segment loop. VB evaluates it when each pass's inner For starts,
		''' which is after BuildChartData, so a value set there applies to that pass. A value below
		''' 1 skips RunAnalysis for the pass.
		''' </summary>
		Private EndColumn As Integer
		Private StartRow As Integer
		Private EndRow As Integer
		Private ViewportX As Integer
		Private ViewportY As Integer
		Private ViewportWidth As Integer
		Private ViewportHeight As Integer
		Private ZoomLevel As Integer
		Private ResolutionLevel As Integer
		Private TextAlignment As Integer
		Private BorderWidth As Integer
		Private BorderStyle As Integer
		Private Anchor As Integer
		Private Orientation As Integer
		Private Alignment As Integer
		Private DisplayMode As Integer
		Private SortOrder As Integer
		Private FilterMode As Integer
		Private DecimalPlaces As Integer
		Private Columns As Integer
		Private Rows As Integer
		Private Sections As Integer
		Private IsVisible As Boolean
		''' <summary>
		''' Run's ReDim to upper bound 2 gives indices 0 to 2, all zero, so the counts restart on
		''' every Run call.
		''' </summary>
		Private SectionIndices() As Integer
		Private ColumnSpan As Integer
		Private RowSpan As Integer
		Private SortedIndices() As Integer
		Private FilteredIndices() As Integer
		Private PivotIndices() As Integer
		Private Padding As Integer
		Private Gap As Integer
		''' <summary>
		''' After Run this refers to the caller's array, because assigning an array copies the
		''' reference. Element changes made through either name are therefore visible to both.
		''' </summary>
		Private ItemRecords() As PlotData.VariableInfo
		Private _points() As Xbartype
		Private AxisLabels() As String
		Private SeriesNames() As String
		Private Cells() As Object
		Private ParameterCodes() As Integer
		Private Gradient As Double
		Private Curvature As Double
		Private LimitLower As Double
		Private CountsPerGroup() As Integer
		Private Kurtosis As Double
		Private Eccentricity As Double
		Private Centroid As Double
		Private LimitUpper As Double
		Private _parameters As QCXbarParmsType
		Private Reserved As Integer
		Private IsLocked As Boolean
		Private GridCells(,) As Object
		Private EnabledFlags() As Boolean
		Private MovingRangeCount As Integer
		Private SpreadCutoff As Double
		Private RangePlotMax As Double
		Private RangePlotMin As Double
		Private Sequence As Integer
		Private Samples() As Double
		Private Matrix(,) As Double
		Private CovarianceMatrix(,) As Double
		Private Epsilon As Double
		Private ProjectionMatrix(,) As Double
		Private RLimitsMax As Double
		Private RLimitsMin As Double
		Private Buckets As Integer
		Private Norm As Double
		Private Pivot As Integer
		Private SqrtMaxCount As Double
		Private Repeats As Integer
		Private TitleFontName As String
		Private AxisFormat As String
		Private RangeSum As Double
		''' <summary>
		''' Passed to LookupTables.RouteByCode together with the procedure id at the start of every
		''' Run, and later handed to the exceptions helper with the rest of the segment state.
		''' </summary>
		Private _messages() As String
		''' <summary>
		''' Run re-dimensions this with upper bound 11, which gives twelve entries (0 to 11). Any
		''' earlier contents are discarded each time.
		''' </summary>
		Private _rulers() As RulerType
		Private ThicknessPx As Integer
		Private GridStep As Integer
		Private SquaredDeviation As Double
		Private DataRanges() As Double
		Private Heatmap(,) As Double
		Private SdPlotMax As Double
		Private SdPlotMin As Double
		Private DistanceMatrix(,) As Double
		Private SdSum As Double
		Private SdStats(,) As Double
		Private SdMax As Double
		Private SdMin As Double
		Private SecondaryLower As Double
		Private SecondaryUpper As Double
		Private SectionCount As Integer
		Private SectionList() As SectionListType
		''' <summary>
		''' Run's inner loop counter and the segment that BuildToleranceReport reports. After a pass
		''' it holds EndColumn + 1, for example 4 when EndColumn is 3.
		''' </summary>
		Private Phase As Integer
		Private Layer As Integer
		Private Slot As Integer
		Private CorrelationMatrix(,) As Double
		Private BaseValues(,) As Double
		Private ChartStats(,) As Double
		Private StatisticSigma As Double
		Private ScatterPlots() As ScatterPlotType
		Private Label As String
		Private ScatterBuilder As ScatPlotMakeType
		Private SpreadValue As Double
		Private PhaseSumOfSquares() As Double
		Private PhaseDegreesOfFreedom() As Double
		Private SpreadSumOfSquares() As Double
		Private SpreadDegreesOfFreedom() As Double
		Private Bins() As Integer
		Private SsCountSum As Double
		Private SsTotalSum As Double
		Private Mode As Integer
		Private SampleSd As Double
		Private GridIndices(,) As Integer
		Private Counter As Integer
		Private PooledExpected As Double
		Private PooledObserved As Double
		Private UpperCusum As Double
		Private LowerCusum As Double
		Private PhasePooledVariance() As Double
		Private PooledVariance As Double
		Private ShapiroW As Double
		Private ShapiroProb As Double
		Private LimitWidth As Double
		Private TrimSigma As Double
		Private TrimCenter As Double
		Private Codes() As Integer
		Private UpperTrimLimit As Double
		Private Ordinal As Integer
		Private CurrentXbar As Double
		Private Marker As Integer
		Private Factors() As FactorType
		Private VariableInfo As VarInfoType
		Private SampleValues() As ValueModule.ValueType
		Private ReferenceValues() As ValueModule.ValueType
		Private Keywords() As String
		Private Aliases() As String
		Private CellValue As Double
		Private BinBoundary As Double
		Private BinUpperBoundary As Double
		Private SubgroupMean As Double
		Private MeanPlotMax As Double
		Private MeanPlotMin As Double
		Private BaseMeans(,) As Double
		Private MeanTable(,) As Double
		Private ErrorMatrix(,) As Double
		Private Revision As Integer
		Private CapturedValues() As Double
		Private AxisLimitWidth As Double
		Private Attributes() As Object
		Private Bucket As Integer
		Private XLimitsMax As Double
		Private XLimitsMin As Double
		Private SubgroupMax As Double
		Private SubgroupMin As Double
		Private Quantiles() As Double
		Private Percentiles() As Double
		Private Units() As String
		Private Tags() As String
		Private Source As String
		Private CurrentValue As Double
		Private Arguments() As Object
		Private Depth As Double
		Private Length As Double
		Private Amplitudes() As Double
		Private Phases() As Double
		Private Wavelength As Double
		' The inner edges of the capability bins (ControlChartHelpers.CapabilityBinEdges).
		Private Harmonics() As Double = ControlChartHelpers.CapabilityBinEdges()
		Private Omega As Double
		Private Kappa As Double
		Private Phi As Double
		Private Cursor As Integer
		Private Template As String
		Private Build As Integer
		Private Selection As Integer
		Private Checksum As Integer

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' The steps below take no arguments, so these two fields are how the records and the panel
        ' reach them.
        ItemRecords = Records
        _panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        ' ReDim without Preserve throws away the rulers of any previous Run on this instance, so
        ' each run starts with fresh defaults.
        ReDim _rulers(11)
        ' The counts of plots written, by kind (1 control charts, 2 histograms).
        ReDim SectionIndices(2)
        ' Written once, before either level, so both passes add to a report that already has its
        ' header.
        SetReportHeader()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables (BaseValues,
        ' BaseMeans) to draw the charts (its report holds the plots) and report the phases.
        For Version = 1 To 2
            ' Called at the start of each level, so level 2 starts from whatever level 1 left in
            ' the shared fields. The inner loop reads EndColumn only after this call returns.
            BuildChartData()
            ' The trimming passes work on one segment (Phase) at a time.
            For Phase = 1 To EndColumn
                ' Runs EndColumn times per level, each time with Phase naming the current segment.
                ' With 3 segments that is 6 calls across both levels.
                RunAnalysis()
            Next
            ' Comes after every segment of the level has been analysed, so it sees all of that
            ' level's results. It runs twice per Run call, once per level.
            RenderReport()
        Next
        ' Runs once after both levels, when Version is 3 and Phase is one past the last segment.
        UpdateXbarValues()
    End Sub
    ''' <summary>How the calculation rows were chosen (CalcRows.Method): 0 all (as charted), 1 a row
    ''' range, 2 all, 3 the last N, 4 a list, 5 segments; the last two use the first and last point's rows.</summary>
    Private Enum CalcRowsType
        ''' <summary>
        ''' The explicit values tie each member to its stored integer code, so reordering or
        ''' inserting members does not change what an existing code means.
        ''' </summary>
        AllAsChart = 0
        Row = 1
        FirstAsChart = 2
        N = 3
        AllAsDisplay = 4
        FirstAsDisplay = 5
    End Enum

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub BuildToleranceReport()
        ' Phase is passed as it stands, so the section describes whichever segment Phase holds at
        ' the moment of the call. Callers must set Phase first; calling this after Run's loop has
        ' ended would pass EndColumn + 1.
        ControlChartHelpers.WriteRunExceptions(Phase, _parameters, _points, RowIndices, ColumnIndices, AxisLabels, _messages, _rulers, SectionCount, SectionList, SampleSize, Header, _panel)
    End Sub
	End Class

End Namespace
