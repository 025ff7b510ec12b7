' Holds the working state of a control-chart procedure in private fields that its routines share
' instead of passing values to one another. Run binds the caller's records and panel form and
' fills the label table from the procedure id. It then gives the rulers and plot counters fresh
' arrays and writes the title block. Next it runs BuildChartData followed by BuildReportPages for
' pass 1 and pass 2, and finishes with ComputeSubgroupStatistics. PlotBoxChart hands the current
' segment, subgroup tables, labels, rulers and panel form to
' ControlChartHelpers.WriteRunExceptions. Because the state lives in fields, the order of these
' calls decides what each step sees.
Namespace Charting
Partial Friend NotInheritable Class ControlChartCalculator
	
	Private MinX As Double
	Private MaxX As Double
	Private BreakParms As PlotData.BreakParmType
	Private PointCount As Integer
	Private MinY As Double
	Private MaxY As Double
	Private PreviousCenter As Double
	Private SigmaEstimate As Double
	Private CombinedSpread As Double
	Private ColumnCount As Integer
	Private CenterLine As Double
	Private RowCount As Integer
	Private LeftPadding As Double
	Private RightPadding As Double
	Private TopPadding As Double
	Private BottomPadding As Double
	Private LabelSpacing As Double
	Private LabelTexts() As String
	Private SelectedIndex As Integer
	Private ValueCount As Integer
	Private AxisLength As Double
	Private TickLength As Double
	Private GridSpacing As Double
	Private LineWidth As Double
	Private BarWidth As Double
	Private BarGap As Double
	Private MeanValue As Double
	Private StdDeviation As Double
	Private Confidence As Double
	Private Threshold As Double
	Private SubgroupWeights() As Double
	Private NominalCenter As Double
	Private InitialCenter As Double
	Private Intercept As Double
	Private CombinedError As Double
	Private Residuals() As Double
	Private Alpha As Double
	Private Beta As Double
	Private ChiSquare As Double
	Private ValueMax As Double
	Private ValueMin As Double
	Private MaxIterations As Integer
	Private Indices() As Integer
	Private Weight As Double
	Private RankOrder() As Integer
	Private GroupIds() As Integer
	Private LowerBound As Double
	Private SecondaryCombinedSpread As Double
	Private MeanSquare As Double
	Private SecondarySigma As Double
	Private SigmaCenter As Double
	Private PrimarySigma As Double
	Private Coefficient As Double
	Private Precision As Integer
	Private DecimalPlaces As Integer
	Private Caption As String
	Private PageNumber As Integer
	Private PageCount As Integer
	Private ZoomLevel As Integer
	Private RotationAngle As Integer
	Private Xs() As Double
	Private Ys() As Double
	Private Zs() As Double
	Private ScatterInput As PlotData.ScatPlotInType
	Private ColorIndices() As Integer
	Private Cursor As Integer
	Private RenderWidth As Integer
	Private SubgroupIndex As Integer
	Private ScrollOffset As Integer
	Private SelectionStart As Integer
	Private SelectionEnd As Integer
	Private Stretch As Double
	Private PreviousXbar As Double
	Private RowFactors() As StatisticalTypes.FactorType
	Private ColumnFactors() As StatisticalTypes.FactorType
	Private FactorA() As StatisticalTypes.FactorType
	Private FactorB() As StatisticalTypes.FactorType
	Private FactorC() As StatisticalTypes.FactorType
	Private FactorD() As StatisticalTypes.FactorType
	Private FactorE() As StatisticalTypes.FactorType
	Private FactorF() As StatisticalTypes.FactorType
	Private FactorG() As StatisticalTypes.FactorType
	Private FactorH() As StatisticalTypes.FactorType
	Private FactorI() As StatisticalTypes.FactorType
	Private FactorJ() As StatisticalTypes.FactorType
	Private FactorK() As StatisticalTypes.FactorType
	Private FactorL() As StatisticalTypes.FactorType
	Private Epsilon As Double
	Private Delta As Double
	''' <summary>
	''' Serves as the counter of Run's pass loop, so routines called inside the loop can tell pass 1
	''' from pass 2 by reading this field. Once the loop finishes it holds 3, and that is the value
	''' in place when ComputeSubgroupStatistics runs.
	''' </summary>
	Private Level As Integer
	Private Lower() As Double
	Private Upper() As Double
	Private Rows As Integer
	Private Columns As Integer
	Private Depth As Integer
	Private Layer As Integer
	Private FormatString As String
	Private Permutation() As Integer
	Private Ranks() As Integer
	Private Trials As Integer
	Private Seed As Integer
	Private Sequence As Integer
	Private Cycle As Integer
	Private AverageMovingRange As Double
	Private Mode As Integer
	Private PrintFormat As MatrixPrinter.MatPrintType
	Private PrintWidth As Integer
	Private PrintPrecision As Integer
	Private Flags As Integer
	Private Options As Integer
	Private Index As Integer
	Private Marker As Integer
	Private Headers() As String
	Private TotalRows As Integer
	Private Left As Integer
	Private Top As Integer
	Private Right As Integer
	Private Bottom As Integer
	Private Hue As Integer
	Private Saturation As Integer
	Private Brightness As Integer
	Private Contrast As Integer
	Private Gamma As Integer
	Private Exposure As Integer
	Private Buckets() As Double
	Private Capacity As Integer
	Private SegmentCount As Integer
	Private Width As Integer
	Private Height As Integer
	Private Elevation As Integer
	Private Azimuth As Integer
	Private Tilt As Integer
	Private Pan As Integer
	Private Zoom As Integer
	Private Shift As Integer
	Private Gap As Integer
	Private Inset As Integer
	Private Stride As Integer
	Private [Step] As Integer
	Private Phase As Integer
	Private Frequency As Integer
	Private Amplitude As Integer
	Private Harmonic As Integer
	Private Bins As Integer
	Private BinWidth As Integer
	Private Quantile As Integer
	Private Order As Integer
	Private IsVisible As Boolean
	''' <summary>
	''' Bounds 0 to 2 give three counters. The field stays Nothing until Run sizes it, so anything
	''' that indexes it before Run would fail.
	''' </summary>
	Private Counts() As Integer
	Private Total As Integer
	Private Sum As Integer
	Private Groups() As Integer
	Private Pivots() As Integer
	Private Minimum As Integer
	Private Maximum As Integer
	''' <summary>
	''' Refers to the same array the caller passed to Run, not a copy, so element changes made
	''' through this field show up in the caller's records.
	''' </summary>
	Private ControlCharts() As PlotData.VariableInfo
	''' <summary>
	''' Handed by PlotBoxChart to WriteRunExceptions as the subgroup table for the exceptions
	''' section of the current segment.
	''' </summary>
	Private _subgroups() As ChartDataModule.Xbartype
	Private Names() As String
	Private Descriptions() As String
	Private Payload() As Object
	Private Ids() As Integer
	Private Mean As Double
	Private Sigma As Double
	Private LowerLimit As Double
	Private Codes() As Integer
	Private Min As Double
	Private Max As Double
	Private Range As Double
	Private LimitUpper As Double
	Private Sample As Integer
	Private IsEnabled As Boolean
	Private Masks() As Boolean
	Private MovingRangeCount As Integer
	Private XbarBeforeFirst As Double
	Private Loss As Double
	Private RangePlotMax As Double
	Private RangePlotMin As Double
	Private Dimension As Integer
	Private Coefficients() As Double
	Private Covariance(,) As Double
	Private Determinant As Double
	Private Inverse(,) As Double
	Private RLimitsMax As Double
	Private RLimitsMin As Double
	Private ItemCount As Integer
	Private Reading As Double
	Private Column As Integer
	Private Baseline As Double
	Private Row As Integer
	Private Unit As String
	Private MovingRangeSum As Double
	Private Tally As Integer
	Private Serial As Integer
	Private Deviation As Double
	Private Vector() As Double
	Private SdPlotMax As Double
	Private SdPlotMin As Double
	Private Jacobian(,) As Double
	Private Damping As Double
	Private Hessian(,) As Double
	Private SdMax As Double
	Private SdMin As Double
	Private SecondaryLower As Double
	Private SecondaryUpper As Double
	Private Line As Integer
	Private Palette As Integer
	Private Surface(,) As Double
	Private Volume(,) As Double
	Private StatisticSigma As Double
	Private Plots() As ChartStructures.ScatterPlotType
	Private PlotTitle As String
	Private PlotMaker As PlotData.ScatPlotMakeType
	Private Gain As Double
	Private Abscissa() As Double
	Private Ordinate() As Double
	Private Weights() As Double
	Private Errors() As Double
	Private Lambda As Double
	Private Kappa As Double
	Private Rho As Double
	Private Cells(,) As Integer
	Private Mark As Integer
	Private Noise As Double
	Private Bandwidth As Double
	Private Curvature As Double
	Private Torsion As Double
	Private Samples() As Double
	Private Skew As Double
	Private Sharpness As Double
	Private Smoothness As Double
	Private Tick As Integer
	Private LimitWidth As Double
	Private Attenuation As Double
	Private Resistance As Double
	Private Sorted() As Integer
	Private Velocity As Double
	Private CurrentXbar As Double
	Private Frame As Integer
	Private ActiveFactors() As StatisticalTypes.FactorType
	Private VarInfo As ImportSettings.VarInfoType
	Private Inputs() As ValueModule.ValueType
	Private Outputs() As ValueModule.ValueType
	Private Keys() As String
	Private Aliases() As String
	Private CellValue As Double
	Private Quantum As Double
	Private Drag As Double
	Private Transform(,) As Double
	Private MeanTable(,) As Double
	Private Reflection(,) As Double
	Private SubgroupMean As Double
	Private MeanPlotMax As Double
	Private MeanPlotMin As Double
	Private Pass As Integer
	Private Residual() As Double
	Private AxisLimitWidth As Double
	Private Context() As Object
	Private Epoch As Integer
	Private XLimitsMax As Double
	Private XLimitsMin As Double
	Private SubgroupMax As Double
	Private SubgroupMin As Double
	Private Arguments() As Object
	Private Results() As Object
	Private Spectrum() As Double
	Private Frequencies() As Double
	Private Captions() As String
	Private Symbols() As String
	Private Formula As String
	Private Volatility As Double
	Private Parameters() As Object
	Private SpreadAxisMax As Double
	Private SpreadAxisMin As Double
	Private Phases() As Double
	Private Magnitudes() As Double
	Private Radius As Double
	Private Spans() As Double
	Private Span As Double
	Private Pitch As Double
	Private Yaw As Double
	Private Revision As Integer
	Private Comment As String
	Private Version As Integer
	Private Build As Integer
	

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Array assignment copies only the reference, so this field and the caller's variable
        ' share one array. ByRef on Records would also let Run replace the caller's variable, but
        ' this line only reads it.
        ControlCharts = Records
        ' Kept in a field so later steps, such as PlotBoxChart, can pass the panel to the helpers
        ' without Run handing it down through each call.
        _panelForm = Frm
        ' The notes' texts are the code's label table (LookupTables); the report's rulers (1 to 11)
        ' keep the document's tabs, as no fragment sets theirs.
        LookupTables.RouteByCode(ProcIdNum, _labels)
        ' ReDim without Preserve discards any rulers left from an earlier Run. Bounds 0 to 11 give
        ' twelve slots, so indices 1 to 11 all fit.
        ReDim _rulers(11)
        ' The counts of plots written, by kind, read by level 2's sections.
        ReDim Counts(2)
        ' Called once before the loop, so the title block is written a single time per run rather
        ' than once per pass.
        SetTitleBlock()
        ' Level 1 estimates the limits and reports them; level 2 reuses its tables to draw the
        ' charts and report the exceptions.
        For Level = 1 To 2
            ' Within each pass the data step comes first and the report step second, and Level
            ' does not change between them. Both calls of a pass therefore see the same pass
            ' number, and pass 2's data step only starts after pass 1's report step has finished.
            BuildChartData()
            BuildReportPages()
        Next
        ' Runs once, after both passes, with Level equal to 3, because a For loop that completes
        ' leaves its counter one step past the upper bound (1, 2, then 3 ends the loop).
        ComputeSubgroupStatistics()
    End Sub

    ''' <summary>The exceptions section of the current segment (ControlChartHelpers.WriteRunExceptions).</summary>
    Private Sub PlotBoxChart()
        ' Every argument is read from the fields at the moment of the call, so the section
        ' reflects whatever segment index, tables and counters the latest steps left in place. If
        ' this ran before Run, _rulers would still be Nothing and the panel field would be unset.
        ControlChartHelpers.WriteRunExceptions(SegmentIndex, _chartParams, _subgroups, GroupIds, RankOrder, Names, _labels, _rulers, Generation, _sectionLists, Iterations, EstimatorKind, _panelForm)
    End Sub
End Class
End Namespace
