' Runs one charting procedure against a panel's records. Run stores the records and the panel in
' fields, fills the axis label table from the procedure code, and sizes the ruler and point-index
' arrays. It then sets the title lines, makes two passes of building chart data and the report,
' and finally fills the chart columns. The steps Run calls take no arguments, so the class shares
' its working state through the many class-level fields below, and the order of calls in Run
' decides which fields are set when each step runs. XbarRPagePlotRoutine hands a fixed group of
' those fields to ControlChartHelpers.WriteRunExceptions.
Namespace Charting
Partial Friend NotInheritable Class ChartReportBuilder3

    ''' <summary>
    ''' Like each field here, this starts at its type's default (zero for numbers, Nothing for
    ''' arrays and strings) until some method assigns it. Run does not set it.
    ''' </summary>
    Private MinX As Double

    Private MaxX As Double

    ''' <summary>
    ''' Break the vectors up into management by type of variable
    ''' </summary>
    Dim BreakParms As PlotData.BreakParmType

    ''' <summary>
    ''' Dim at class level declares a Private field, so this and the other Dim fields have the same
    ''' access as the fields marked Private.
    ''' </summary>
    Dim PointCount As Integer

    ''' <summary>
    '''  Document setup variables
    ''' </summary>
    Dim MinY As Double

    Private MaxY As Double

    Private C4Constant As Double

    Private OriginY As Double

    Private StepX As Double

    Dim ColumnCount As Integer

    Dim CenterValue As Double

    Dim RowCount As Integer

    Dim LeftMargin As Double

    Dim RightMargin As Double

    Dim TopMargin As Double

    Dim BottomMargin As Double

    Dim PlotWidth As Double

    ''' <summary>
    ''' Array fields such as this one are Nothing until some method creates them with ReDim or
    ''' assigns them, so reading Length or an element before then throws a NullReferenceException.
    ''' </summary>
    Dim Labels() As String

    Dim LabelCount As Integer

    Dim SeriesIndex As Integer ' varrays

    Dim ScaleFactor As Double

    Dim LowerLimit As Double

    Dim UpperLimit As Double

    Dim TickSpacing As Double

    Dim Title As String

    Dim Mean As Double

    Dim StdDev As Double

    Dim Sigma As Double

    Dim Offset As Double

    Dim Spacing As Double

    Dim Threshold As Double

    Dim Values() As Double

    Dim Ratio As Double


    ''' <summary>
    ''' Arrays for the new procedure supporting CUSUM
    ''' </summary>
    Dim D2Constant As Double

    Dim Tolerance As Double

    Dim Precision As Double

    Dim Samples() As Double

    Dim Alpha As Double

    Dim Beta As Double

    Dim Gamma As Double

    Dim ValueMax As Double

    Dim ValueMin As Double

    Dim RowIndex As Integer

    Dim ColumnIndex As Integer

    Dim GroupSizes() As Integer

    Dim Baseline As Double

    Dim SubgroupIds() As Integer

    Dim SampleSizes() As Integer

    Dim Minimum As Double

    Dim Maximum As Double

    Dim Centerline As Double

    Dim ControlUpperLimit As Double

    Dim CombinedSpread As Double

    Dim Deviation As Double

    Dim Variance As Double

    Dim PanelWidth As Integer

    Dim PanelHeight As Integer

    Dim FileName As String

    ''' <summary>
    ''' Set from Frm in Run and passed as the last argument to WriteRunExceptions. Until Run has
    ''' been called it is Nothing.
    ''' </summary>
    Dim _panel As BRAVATRO.PanelFrm

    Dim HeKind As PlotData.HeType

    Dim ItemIndex As Integer

    Dim LineWidth As Integer

    Dim MarkerSize As Integer

    Dim LegendPosition As Integer

    Dim XData() As Double

    Dim YData() As Double

    Dim ErrorData() As Double

    Dim PlotInput As PlotData.ScatPlotInType

    Dim ColorIndices() As Integer

    Dim HatchStyle As Integer

    Dim SymbolStyle As Integer

    Dim _pointIndex As Integer

    Dim ChartType As Integer

    Dim AxisType As Integer

    Dim GridStyle As Integer

    Dim SlopeValue As Double

    Dim PreviousXbar As Double

    Dim PrimaryFactors() As StatisticalTypes.FactorType

    Dim SecondaryFactors() As StatisticalTypes.FactorType

    Dim TertiaryFactors() As StatisticalTypes.FactorType

    Dim NestedFactors() As StatisticalTypes.FactorType

    Dim CrossFactors() As StatisticalTypes.FactorType

    Dim RandomFactors() As StatisticalTypes.FactorType

    Dim FixedFactors() As StatisticalTypes.FactorType

    Dim BlockFactors() As StatisticalTypes.FactorType

    Dim ErrorFactors() As StatisticalTypes.FactorType

    Dim ResponseFactors() As StatisticalTypes.FactorType

    Dim CovariateFactors() As StatisticalTypes.FactorType

    Dim WithinFactors() As StatisticalTypes.FactorType

    Dim BetweenFactors() As StatisticalTypes.FactorType

    Dim ContrastFactors() As StatisticalTypes.FactorType

    Dim Slope As Double

    Dim Intercept As Double

    ''' <summary>
    ''' Used as Run's loop counter, so it is a field rather than a local. Methods called inside the
    ''' loop can see it as 1 or 2, and after the loop ends it holds 3, because the counter is
    ''' advanced past the limit of 2.
    ''' </summary>
    Dim IterationCount As Integer

    Dim Residuals() As Double

    Dim FittedValues() As Double

    Dim Seed As Integer

    Dim Bins As Integer

    Dim DecimalPlaces As Integer

    Dim TickCount As Integer

    Dim Caption As String

    Dim RowOrder() As Integer

    Dim ColumnOrder() As Integer

    Dim PageNumber As Integer

    Dim PageCount As Integer

    Dim CopyCount As Integer

    Dim Orientation As Integer

    Dim Scale As Double

    Dim Resolution As Integer

    Dim MatrixPrint As MatrixPrinter.MatPrintType

    Dim MatrixRows As Integer

    Dim MatrixColumns As Integer

    Dim CellWidth As Integer

    Dim CellHeight As Integer

    Dim HeaderRows As Integer

    Dim FooterRows As Integer

    Dim ColumnHeaders() As String

    Dim NoteCount As Integer

    Dim NoteText As String

    Dim LeftInset As Double

    Dim TopInset As Double

    Dim VisibleColumns As Integer

    Dim VisibleRows As Integer

    Dim SortKey As Integer

    Dim FilterMode As Integer

    Dim GroupMode As Integer

    Dim StartIndex As Integer

    Dim EndIndex As Integer

    Dim FocusIndex As Integer

    Dim SelectedIndex As Integer

    Dim HoverIndex As Integer

    Dim Coefficients() As Double

    Dim Degrees As Integer

    Dim Iterations As Integer

    Dim MaxIterations As Integer

    Dim MinIterations As Integer

    Dim Retries As Integer

    Dim TimeoutMs As Integer

    Dim Priority As Integer

    Dim Generation As Integer

    Dim Revision As Integer

    Dim Version As Integer

    Dim Flags As Integer

    Dim Status As Integer

    Dim ErrorCode As Integer

    Dim Category As Integer

    Dim Style As Integer

    Dim Layer As Integer

    Dim Index As Integer

    Dim ByteOffset As Integer

    Dim Kind As Integer

    Dim ItemCount As Integer

    Dim Length As Integer

    Dim Width As Integer

    Dim IsVisible As Boolean

    ''' <summary>
    ''' Run re-creates this with ReDim PointIndices(2), giving three elements indexed 0 to 2, all
    ''' zero. Without Preserve, any counts left by an earlier Run are discarded.
    ''' </summary>
    Dim PointIndices() As Integer

    Dim Anchor As Integer

    Dim Pivot As Integer

    Dim SortOrder() As Integer

    Dim Ranks() As Integer

    Dim Frequencies() As Integer

    Dim MinCount As Integer

    Dim MaxCount As Integer

    ''' <summary>
    ''' Run assigns the caller's Records array here. Arrays are reference types, so this field and
    ''' the caller's variable name the same array, and element changes made through either are seen
    ''' by both.
    ''' </summary>
    Dim GridCells() As PlotData.VariableInfo

    ''' <summary>
    ''' Passed to WriteRunExceptions together with SampleSizes, SubgroupIds, SeriesNames and the
    ''' other section state. Run itself does not fill it.
    ''' </summary>
    Dim _xbarRecords() As ChartDataModule.Xbartype

    ''' <summary>
    ''' Arrays to store var specs var names and formats
    ''' </summary>
    Dim SeriesNames() As String

    Dim LegendNames() As String

    Dim Payload() As Object

    Dim Clusters() As Integer

    Dim LowerBound As Double

    Dim UpperBound As Double

    Dim LimitLower As Double

    Dim Sequence() As Integer

    Dim Sum As Double

    'Variables used for "multiple line" printing
    Dim SumSquares As Double

    Dim Total As Double

    Dim LimitUpper As Double

    Dim _chartParams As ChartDataModule.QCXbarParmsType

    Dim Subgroups As Integer

    Dim IsEnabled As Boolean

    Dim Grid(,) As Object

    Dim VisibilityFlags() As Boolean

    Dim MovingRangeCount As Integer

    Dim XbarBeforeFirst As Double

    Dim UpperSpec As Double

    Dim RangePlotMax As Double

    Dim RangePlotMin As Double

    Dim Dimension As Integer

    Dim RowWeights() As Double

    Dim Matrix(,) As Double

    Dim CovarianceMatrix(,) As Double

    Dim Correlation As Double

    ' Array to hold vars
    Dim ScoreMatrix(,) As Double

    Dim RLimitsMax As Double

    Dim RLimitsMin As Double

    Dim Ordinal As Integer

    Dim Median As Double

    Dim Rank As Integer

    Dim StandardError As Double

    Dim DegreesOfFreedom As Integer

    Dim Footnote As String

    Dim Subtitle As String

    Dim MovingRangeSum As Double

    ''' <summary>
    ''' Passed to LookupTables.RouteByCode before any other step in Run, and later passed to
    ''' WriteRunExceptions.
    ''' </summary>
    Dim AxisLabels() As String

    ''' <summary>
    ''' Run re-creates this with ReDim _rulers(11), which gives twelve elements indexed 0 through 11
    ''' and drops whatever a previous Run left in it.
    ''' </summary>
    Dim _rulers() As PlotData.RulerType

    Dim RulerCount As Integer

    Dim TickIndex As Integer

    Dim SquaredDeviation As Double

    Dim TickPositions() As Double

    Dim Transform(,) As Double

    Dim SdPlotMax As Double

    Dim SdPlotMin As Double

    Dim Distances(,) As Double

    Dim Radius As Double

    Dim Kernel(,) As Double

    Dim SdMax As Double

    Dim SdMin As Double

    Dim SecondaryLower As Double

    Dim SecondaryUpper As Double

    Dim ShapeIndex As Integer

    Dim Sections() As PlotData.SectionListType

    ''' <summary>
    ''' Passed as the first argument to WriteRunExceptions. Run does not set it, so it holds
    ''' whatever value another step of the class last assigned, or zero.
    ''' </summary>
    Dim _currentIndex As Integer

    Dim SectionIndex As Integer

    Dim Spacer As Integer

    Dim OffsetMatrix(,) As Double

    Dim ScaleMatrix(,) As Double

    Dim RotationMatrix(,) As Double

    Dim LimitSigma As Double

    Dim ScatterPlots() As ChartStructures.ScatterPlotType

    Dim DataSource As String

    Dim PlotMaker As PlotData.ScatPlotMakeType

    Dim Opacity As Double

    Dim Histogram() As Double

    Dim Quartiles() As Double

    Dim Percentiles() As Double

    Dim Envelope() As Double

    Dim Counts() As Integer

    Dim Margin As Double

    Dim Buffer As Double

    Dim SigmaColumn As Integer

    Dim Magnitude As Double

    ' start of k levels of line to print
    ' end of k levels of line to print
    Dim Indices(,) As Integer

    Dim Multiplier As Integer

    Dim Exponent As Double

    Dim Phase As Double

    Dim Amplitude As Double

    Dim Frequency As Double

    Dim Residual() As Double

    Dim Variation As Double

    Dim Skewness As Double

    Dim Scatter As Double

    Dim Dispersion As Double

    Dim Bias As Double

    Dim [Error] As Double

    Dim Permutation() As Integer

    Dim Weighting As Double

    Dim Segment As Integer

    Dim CurrentXbar As Double

    Dim Round As Integer

    Dim ExtraFactors() As StatisticalTypes.FactorType

    Private VarInfo As ImportSettings.VarInfoType

    Private ValueRecords() As ValueModule.ValueType

    Private SavedValueRecords() As ValueModule.ValueType

    Private Aliases() As String

    Private Units() As String

    Private CellValue As Double

    Private Density As Double

    Private Viscosity As Double

    Private SubgroupMean As Double

    Private MeanPlotMax As Double

    Private MeanPlotMin As Double

    Private Lattice(,) As Double

    Private Mesh(,) As Double

    Private Covariance(,) As Double

    Private Generations As Integer

    Private Gradient() As Double

    Private AxisLimitWidth As Double

    Dim Parameters() As Object

    Dim Epoch As Integer

    Dim XLimitsMax As Double

    Dim XLimitsMin As Double

    Dim SubgroupMax As Double

    Dim SubgroupMin As Double

    ''' <summary>
    ''' For the scatter analyses new module
    ''' </summary>
    Private Attributes() As Object

    Private Metadata() As Object

    Dim Likelihoods() As Double

    Dim SubgroupValues() As Double

    Dim Categories() As String

    Dim Groups() As String

    Dim Description As String

    Dim Confidence As Double

    Dim Options() As Object

    Dim SpreadAxisMax As Double

    Dim SpreadAxisMin As Double

    Dim Observations() As Double

    Dim Expected() As Double

    Dim Observed As Double

    Dim Predicted() As Double

    Dim Forecast As Double

    Dim Loss As Double

    Dim Utility As Double

    Dim Batch As Integer

    Dim Label As String

    Dim [Step] As Integer

    Dim Lag As Integer ' linear covariates



    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Store the inputs in fields first. The steps called below take no arguments, so these
        ' fields are how the records and the panel are available to them.
        GridCells = Records
        _panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, AxisLabels)
        ' ReDim without Preserve makes a fresh array on each Run, so repeated runs on the same
        ' builder do not carry ruler settings over.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim PointIndices(2)
        ' Called once, before the two passes, so the title lines are set a single time rather than
        ' once per pass.
        SetPttTitleLines()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables (ScaleMatrix,
        ' Lattice) to draw the charts and report the exceptions.
        For IterationCount = 1 To 2
            ' Within each pass, BuildChartData precedes BuildReport, so the full call order is
            ' BuildChartData, BuildReport, BuildChartData, BuildReport.
            BuildChartData()
            BuildReport()
        Next
        ' Runs once, after both passes have completed, when IterationCount has already reached 3.
        FillChartColumns()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub XbarRPagePlotRoutine()
        ' Every argument is a class field, so the output depends entirely on what Run and the
        ' build passes have set. If this is called before Run, _panel is still Nothing and the
        ' arrays not yet created are Nothing as well.
        ControlChartHelpers.WriteRunExceptions(_currentIndex, _chartParams, _xbarRecords, SampleSizes, SubgroupIds, SeriesNames, AxisLabels, _rulers, ShapeIndex, Sections, RowIndex, HeKind, _panel)
    End Sub
End Class
End Namespace
