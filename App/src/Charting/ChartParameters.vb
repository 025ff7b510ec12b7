Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ChartParameters
#Region " HIDDEN VARIABLES" 
'Power Liner
    Private MinimumX As Double 'figure size
    ''' <summary>
    ''' Double arithmetic on these fields never throws; dividing by a field still at zero gives
    ''' Infinity or NaN, which then flows into anything computed from it.
    ''' </summary>
    Private MaximumX As Double 'alpha
    Private BreakParameters As PlotData.BreakParmType 'break type
    ''' <summary>
    ''' Integer fields start at zero; in Integer arithmetic, dividing by a zero count throws
    ''' DivideByZeroException, unlike the Double fields.
    ''' </summary>
    Private Rows As Integer 'break count
    Private LowerLimit As Double 'break mean 
    Private UpperLimit As Double 'break variance 
    Private AxisStep As Double 'min n
    Private MarginLeft As Double 'max n
    Private MarginRight As Double 'n inc 
    Private PointCount As Integer 'point count
    Private Tolerance As Double 'mean interval
    Private SeriesCount As Integer 'size factor
    Private MarkerSize As Double 'mu 0 ( Y0 )
    Private LineWidth As Double 'sigma 0 ( SD0 )
    Private TitleFontSize As Double 'mu 1 ( Y1 )
    Private LabelOffset As Double 'sigma 1 ( SD1 )
    Private ScaleFactor As Double 'tr[ Y0 YO transpose ]
    ''' <summary>
    ''' Arrays declared without bounds are Nothing until a ReDim or assignment, so Length or
    ''' indexing before then throws NullReferenceException.
    ''' </summary>
    Private ColumnHeaders() As String 'variables
    Private FirstRow As Integer 'n reps
    Private LastRow As Integer 'size factor index
    Private MeanValue As Double 'x0
    Private StandardDeviation As Double 'x1
    Private ZAlpha As Double 'z 1 - a
    Private Offset As Double 'z b
    Private FileName As String 'x variable name
    Private Threshold As Double 'max estimate
    Private Ratio As Double 'mini,,,,l
    Private Baseline As Double 'max n estimate
    Private Gain As Double 'min n estimate
    Private Weight As Double 'integer size n
    Private Intercept As Double 'step
    ''' <summary>
    ''' ReDim without Preserve discards the existing values, so resize with Preserve when the
    ''' current contents must survive.
    ''' </summary>
    Private SampleValues() As Double 'x estimates
    Private Slope As Double 'y0 mean n
    Private Correlation As Double 'y0 variance n 
    Private Variance As Double 'y1 mean n y1
    Private Residual As Double 'y1 variance. 
    Private FittedValues() As Double 'y1( i,) values
    Private LimitLow As Double 'p estimate n
    Private LimitHigh As Double 'np0
    Private Target As Double 'np1
    Private Scale As Double 'J estimate n
    Private Shift As Double 'j estimate n  
    Private Iterations As Integer 'np0 value
    Private ReplicateCount As Integer 'np1 value
    Private GroupIndices() As Integer 'n for cell values
    Private Center As Double 'p crossed null value
    Private RowOrder() As Integer 'counts for two groups
    Private ColumnOrder() As Integer 'counts for two groups
    Private MinimumY As Double 'n 2
    Private MaximumY As Double 'n used
    Private Spacing As Double 'sqr (n12)
    Private Width As Double 'mu 1 - mu 0
    Private Height As Double 'delta
    Private PrimarySigma As Double 'gamma square
    Private Density As Double 'mean scaling factor
    Private CategoryCount As Integer 'n reps
    Private DecimalPlaces As Integer 'delta column
    Private Title As String 'variable 1 name
    ''' <summary>
    ''' Holds a reference to a PanelFrm form and is Nothing until assigned, so callers must check it
    ''' before drawing or writing output.
    ''' </summary>
    Private _panel As BRAVATRO.PanelFrm 'output panel
    Private ReferenceType As PlotData.HeType 'Type of header point
    Private SortKey As Integer 'last row
    Private ColumnCount As Integer 'last column
    Private GridRows As Integer 'last data column 
    Private GridColumns As Integer 'last Param column 
    Private XValues() As Double 'column values 
    Private YValues() As Double 'column values 
    Private ZValues() As Double 'column values
    Private ScatterInput As PlotData.ScatPlotInType 'Type of scatter plot requested 
    Private SelectedIndices() As Integer ' column values
    Private MarkerStyle As Integer ' row values
    Private LineStyle As Integer ' position in original arrays of variables 
    Private SubgroupIndex As Integer
    Private ColorIndex As Integer 'count
    Private FillStyle As Integer 'count
    Private AxisIndex As Integer 'count
    Private XOffset As Double 'value
    Private PreviousXbar As Double 'value
    Private RowFactors() As StatisticalTypes.FactorType 'value
    Private ColumnFactors() As StatisticalTypes.FactorType 'value
    Private NestedFactors() As StatisticalTypes.FactorType 'value
    Private BlockFactors() As StatisticalTypes.FactorType 'value
    Private TreatmentFactors() As StatisticalTypes.FactorType 'value
    Private ErrorFactors() As StatisticalTypes.FactorType 'value
    Private CovariateFactors() As StatisticalTypes.FactorType 'value
    Private ResponseFactors() As StatisticalTypes.FactorType 'value
    Private OutcomeFactors() As StatisticalTypes.FactorType 'value
    Private FixedFactors() As StatisticalTypes.FactorType 'value
    Private RandomFactors() As StatisticalTypes.FactorType 'value
    Private NoiseFactors() As StatisticalTypes.FactorType 'value
    Private SplitFactors() As StatisticalTypes.FactorType 'value
    Private ExtraFactors() As StatisticalTypes.FactorType 'value
    Private MeanSquare As Double  'value
    Private SumOfSquares As Double 'value
    Private DegreesOfFreedom As Integer 'base model code number
    Private Predictions() As Double 'values
    Private Errors() As Double 'values
    Private TermCount As Integer 'total number factor levels
    Private ParameterCount As Integer 'number factors
    Private ObservationCount As Integer 'value
    Private MissingCount As Integer ' last data colun
    Private Label As String 'role column name 
    Private RankIndices() As Integer ' level number ( 1,2,3, etc 
    Private PermutationIndices() As Integer 'position numbers 
    Private PivotIndex As Integer 'last row 
    Private PrintWidth As Integer 'row
    Private PrintDigits As Integer 'row
    Private ExportFormat As Integer 'row number 
    Private AverageMovingRange As Double 'value
    Private ReportPageWidth As Integer 'solview row
    Private PrintOptions As MatrixPrinter.MatPrintType ' type of matrix to print
    Private RowLabelWidth As Integer 'Flag numeric column type
    Private ColumnLabelWidth As Integer 'row
    Private NumberOfPrintedRows As Integer 'row
    Private NumberOfPrintedColumns As Integer 'column number 
    Private HeaderHeight As Integer 'number of columns 
    Private FooterHeight As Integer 'column position 
    Private Captions() As String 'variable names
    Private LegendPosition As Integer 'n colummns to print 
    Private Footnote As String 'last variable label column
    Private ConfidenceLevel As Double 'value
    Private PValue As Double 'value
    Private TestKind As Integer 'position of hidden weight column 
    Private SampleSize As Integer 'current row
    Private GroupCount2 As Integer 'Frow
    Private ChartWidth As Integer 'row 
    Private ChartHeight As Integer 'row 
    Private ChartLeft As Integer 'row
    Private ChartTop As Integer 'row
    Private PlotMode As Integer 'row
    Private LayoutMode As Integer 'row
    Private RenderQuality As Integer 'column number 
    Private Coefficients() As Double 'column values 
    Private HistogramBins As Integer ' first group start 
    Private BinCount As Integer 'spacing between group starts 
    Private MaxDepth As Integer 'n columns to print 
    Private MinPoints As Integer 'row
    Private MaxPoints As Integer 'row
    Private Bandwidth As Integer 'row 
    Private ZoomLevel As Integer 'row
    Private TickCount As Integer 'row
    Private TickSpacing As Integer 'value
    Private LabelCount As Integer 'row number 
    Private GridLineCount As Integer 'row number 
    Private LegendColumns As Integer 'row
    Private LegendRows As Integer 'row
    Private ReferenceLineCount As Integer 'row
    Private SeriesIndex As Integer 'row 
    Private PlotIndex As Integer 'row
    Private RowIndex As Integer ' row number 
    Private ColumnIndex As Integer ' row number 
    Private Rotation As Integer 'row
    Private ExportDpi As Integer 'row
    Private CurrentPage As Integer 'row
    Private PageTotal As Integer 'row 
    ''' <summary>
    ''' Booleans start as False, so this flag is off until a part of the class sets it.
    ''' </summary>
    Private IsAutoScale As Boolean 'good data flag
    Private Ranks() As Integer 'rows flags
    Private SelectedCount As Integer 'row
    Private SortDirection As Integer 'row number 
    Private FrequencyCounts() As Integer 'variable numbers 
    Private CumulativeCounts() As Integer 'variable numbers 
    Private ClassBoundaries() As Integer 'factor column numbers 
    Private ClassCount As Integer 'factor column numbers 
    Private ReplicationIndex As Integer 'row number 
    Private SampleRecords() As PlotData.VariableInfo
    Private XbarCharts() As ChartDataModule.Xbartype
    Private GroupNames() As String ' stand dev or variance
    Private VariableNames() As String 'Class id
    ''' <summary>
    ''' Elements are Object, so numbers are stored boxed and must be converted before arithmetic; an
    ''' element may also be Nothing.
    ''' </summary>
    Private CellValues() As Object 'XX columns
    Private Permutation() As Integer 'output factor column numbers 
    Private Minimum As Double 'value
    Private Maximum As Double 'value
    Private Mean As Double 'value
    Private Counts() As Integer 'number of factor levels for each factor
    Private Median As Double 'value
    Private Quartile1 As Double 'value
    Private Quartile3 As Double 'value
    Private Range As Double 'value
    Private _chartParams As ChartDataModule.QCXbarParmsType
    Private GroupCount As Integer 'sample number
    Private IsCentered As Boolean
    ''' <summary>
    ''' For a two-dimensional array, ReDim Preserve may change only the last dimension, so a change
    ''' in row count needs a fresh ReDim and a copy.
    ''' </summary>
    Private CellGrid(,) As Object 'xx matrix
    Private IsMissing() As Boolean 'value
    Private MovingRangeCount As Integer 'number of levels of variable
    Private XbarBeforeFirst As Double 'value
    Private BetaRisk As Double 'value
    Private UpperControlLimit As Double 'value
    Private LowerControlLimit As Double 'value
    Private DataRowCount As Integer 'value
    Private CenterLine() As Double 'value
    ''' <summary>
    ''' Use GetLength(0) and GetLength(1) for the two bounds; UBound with no dimension argument
    ''' returns only the first.
    ''' </summary>
    Private CovarianceMatrix(,) As Double 'xx matrix
    Private CorrelationMatrix(,) As Double 'xx matrix
    Private RegressionCoefficient As Double 'value
    Private DesignMatrix(,) As Double 'xx matrix
    Private RLimitsMax As Double
    Private RLimitsMin As Double
    Private DataStartRow As Integer 'count
    Private RangeLower As Double 'X value for curve
    Private RangeCount As Integer 'count
    Private ScatterRadius As Double 'Y value for curve
    Private CurrentRow As Integer 'compile order
    Private XAxisLabel As String 'X value for curve label
    Private YAxisLabel As String 'label for y values
    Private MovingRangeSum As Double 'value
    Private _messages() As String 'id strings for variables
    Private _rulers() As PlotData.RulerType 'ruler types
    Private RulerCount As Integer 'spread ruler type
    Private SectionCount As Integer 'x axis label type
    Private LowerBound As Double 'value
    Private BoundValues() As Double
    Private _altMeanTable(,) As Double
    Private SdDisplayMax As Double
    Private SdDisplayMin As Double
    Private SmoothingMatrix(,) As Double
    Private SmoothingFactor As Double
    Private TransitionMatrix(,) As Double
    Private SpanValue As Double 'value
    Private KernelWidth As Double 'value
    Private KernelOffset As Double 'value
    Private KernelScale As Double 'value
    Private SectionIndex As Integer 'b true false int
    Private SectionLists() As PlotData.SectionListType 'set param
    Private SegmentIndex As Integer
    Private MaximumRows As Integer 'x factor level
    Private ColumnSpan As Integer 'y factor levels
    Private _sigmaTable(,) As Double ' means
    Private ScatterWeights(,) As Double ' sd
    Private ScatterOffsets(,) As Double 'nMat
    Private StatisticSigma As Double
    Private ScatterPlots() As ChartStructures.ScatterPlotType ' plot object
    Private ScatterCaption As String 'value
    Private ScatterBuilder As PlotData.ScatPlotMakeType 'set type of plot to create
    Private PlotPadding As Double 'value
    Private TopValues() As Double 'n values
    Private BottomValues() As Double 'limit values
    Private LeftValues() As Double 'n1 values
    Private RightValues() As Double 'limit values
    Private BinIndices() As Integer 'n value n
    Private ReferenceValue As Double 'value
    Private ReferenceScale As Double 'value
    Private ReferenceCount As Integer 'value
    Private ReferenceOffset As Double 'value
    ''' <summary>
    ''' Integer cells overflow past 2,147,483,647 and, with the default integer overflow checks, the
    ''' sum then throws OverflowException instead of wrapping.
    ''' </summary>
    Private ContingencyTable(,) As Integer  'flags for saving in matrix
    Private TableRows As Integer 'matrix row
    Private ExpectedValue As Double 'mu00
    Private ObservedValue As Double 'sig 00
    Private ChiSquare As Double 'mu 01
    Private PooledVariance As Double 'sig01
    Private Probabilities() As Double
    Private ConfidenceWidth As Double 'value
    Private StandardError As Double 'value
    Private MarginOfError As Double 'value
    Private EstimateCount As Integer 'value
    Private LimitWidth As Double
    Private Power As Double
    Private EffectSize As Double 'power
    Private Ordering() As Integer 'flags
    Private ShapeParameter As Double 'sum of squares
    Private ReferenceGroup As Integer 'value
    Private CurrentXbar As Double 'value
    Private CellCount As Integer 'last col
    Private PrimaryFactors() As StatisticalTypes.FactorType
    ''' <summary>
    ''' Inside this class the bare name VariableInfo means this field, of type
    ''' ImportSettings.VarInfoType, so the PlotData.VariableInfo type used for SampleRecords must
    ''' stay qualified.
    ''' </summary>
    Private VariableInfo As ImportSettings.VarInfoType
    Private ValueEntries() As ValueModule.ValueType 'value
    Private ValueLabels() As ValueModule.ValueType 'value
    Private RowNames() As String 'value
    Private ColumnLabels() As String 'value
    Private DefaultValue As Double
    Private MinimumBound As Double
    Private MaximumBound As Double
    ''' <summary>
    ''' Step is a Visual Basic keyword, so the brackets are required here and in any unqualified
    ''' reference to this field.
    ''' </summary>
    Private [Step] As Double
    Private AxisOrigin As Double
    Private AxisLength As Double
    Private ProbabilityMatrix(,) As Double
    Private ResidualMatrix(,) As Double
    Private WeightMatrix(,) As Double
    Private LevelCount As Integer
    Private ObservationValues() As Double
    Private Kurtosis As Double
    Private RawValues() As Object
    Private FlagCount As Integer
    Private XLimitsMax As Double
    Private XLimitsMin As Double
    Private PeakValue As Double
    Private FloorValue As Double
    Private ExtraValues() As Object
    Private DisplayValues() As Object
    Private GroupMeans() As Double
    Private GroupVariances() As Double
    Private GroupLabels() As String
    Private SeriesLabels() As String
    Private SourceName As String
    Private StartValue As Double
    Private ParameterValues() As Object
    Private EndValue As Double
    Private MidValue As Double
    Private ProfileValues() As Double
    Private WeightValues() As Double
    Private CutPoint As Double
    Private DeltaValues() As Double
    Private ForecastValue As Double
    Private ResponseValue As Double
    Private ThetaValue As Double
    Private GraphMode As Integer
    ''' <summary>
    ''' Strings start as Nothing, not an empty string, so a check for a missing name has to handle
    ''' Nothing.
    ''' </summary>
    Private SaveFileName As String
    Private LastError As Integer
    Private StatusCode As Integer


#End Region 


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        SampleRecords = Records
        _panel = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        ReDim _rulers(11)
        ' The counts of plots written (Ranks(HistogramBins)), read by level 2's sections.
        ReDim Ranks(2)
        SetReportTitles()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables
        ' (ScatterWeights, ProbabilityMatrix) to draw the charts and report the exceptions.
        For DegreesOfFreedom = 1 To 2
            BuildChartData()
            BuildReport()
        Next
        FillSubgroupStatistics()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub PrintRSidePlot()
        ControlChartHelpers.WriteRunExceptions(SegmentIndex, _chartParams, XbarCharts, ColumnOrder, RowOrder, GroupNames, _messages, _rulers, SectionIndex, SectionLists, Iterations, ReferenceType, _panel)
    End Sub
End Class
End Namespace
