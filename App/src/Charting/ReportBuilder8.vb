' Gathers the state and entry point for one charting report that compares two sequences, with the
' steps themselves living in other parts of this partial class. The long list of private fields is
' shared state: Run fills some of it, and the steps read and write the rest as they go. Run stores
' the panel's records and the panel, sizes the ruler and cell arrays, and then calls ReadData. If
' ReadData leaves a message, Run posts it and stops. Otherwise Run fills two rank-test results and
' calls the table writers and plot builders in a fixed order.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder8

#Region "Variables"

    ''' <summary>
    ''' Private instance fields shared by every step of this partial class. Run itself sets only
    ''' Tags, Panel, _rulers and Cells, so any other field keeps its value from an earlier call
    ''' until a step overwrites it.
    ''' </summary>
    Private QuadA As Double
    Private QuadHalfB As Double
    Private MinY As Double
    Private QuadC As Double
    Private Title As String
    Private Scale As Double
    Private Labels As String()

    Private DataRange As CurveFit.RulerOptions
    Private Padding As Integer
    Private PooledDf As Double
    Private Values As Double()
    Private PercentLabel As String
    Private YLabel As String
    Private LowerLimitInput As Double
    Private Ratio As Double
    Private UpperLimitInput As Double
    Private Factors As StatisticalTypes.FactorType()
    Private FactorName As String
    Private GroupName As String
    Private Footnote As String
    Private Caption As String
    Private Subtitle As String
    ''' <summary>
    ''' Set only by Run. Steps read their inputs and post notes through this panel, so a step called
    ''' before Run would find it Nothing.
    ''' </summary>
    Private Panel As BRAVATRO.PanelFrm
    Private LowerTestP As Double
    Private UpperTestP As Double
    Private FileName As String
    Private Indices() As Integer
    Private ColumnNames() As String
    Private RowCount As Integer
    Private ColumnCount As Integer
    Private FirstRow As Integer
    Private LastRow As Integer
    Private Precision As Integer
    Private Report As PlotData.HeType
    Private SeriesCount As Integer
    Private InputSeries As PlotData.ScatPlotInType()
    Private Rotation As Integer
    Private Marker As Integer
    Private Stride As Integer
    Private Tolerance As Double
    Private Ratio2 As Double
    Private RatioLower As Double
    Private Index As Integer
    Private LowerEquivalenceLimit As Double
    Private MaxVarNo As Integer
    Private Shift As Integer
    Private Repeat As Integer
    Private Alpha As Double
    Private Beta As Double
    Private FirstTest As TestResultTypes.MannWhitneytype
    Private SecondTest As TestResultTypes.MannWhitneytype
    Private Samples As Integer
    Private Seed As Integer
    Private Counts() As Integer
    Private Level As Integer
    Private Depth As Integer
    Private MissingCount As Integer
    Private [Step] As Integer
    Private Order As Integer
    Private Sequence As Integer
    Private ReadingCount As Integer
    Private Cursor As Integer
    ''' <summary>
    ''' Holds the same array reference the caller passed to Run, because assigning an array does not
    ''' copy it. Changes made through either name are seen by both.
    ''' </summary>
    Private Tags() As PlotData.VariableInfo
    Private Version As Integer
    Private Bounds As CurveFit.RulerOptions
    Private Weights() As Double
    Private Residuals() As Double
    Private Language As String
    Private Locale As String
    Private LowerLimit As Double
    Private UpperLimit As Double
    Private RangeDelta As Double
    Private Intercept As Double
    Private Correlation As Double
    Private Deviation As Double
    Private Median As Double
    Private Columns As Integer
    Private Series() As CurveFit.RulerOptions
    Private AverageLow As Double
    Private DataSource As String
    Private Mode As Integer
    Private Headers() As String
    Private Notes() As String
    Private _rulers() As PlotData.RulerType
    Private GroupCode As Double
    Private Anchor As Integer
    Private PooledStdDev As Double
    Private PooledStdError As Double
    Private Direction As Integer
    Private _sectionLists() As PlotData.SectionListType
    Private Cells() As CurveFit.SectionInfo
    Private Pass As Integer
    Private Fail As Integer
    Private Total As Integer
    Private Ordinal As Integer
    Private Bucket As Integer
    Private Limit As Integer
    Private Group As Integer
    Private Rank As Integer
    Private Digits As Integer
    Private PlotTypes() As ChartStructures.ScatterPlotType
    Private Format As String
    Private PlotMakers() As PlotData.ScatPlotMakeType
    Private SecondRankSum As Double
    Private FirstRankSum As Double
    Private PooledVarLow As Double
    Private PooledCov As Double
    Private _footnotes() As String
    Private PooledVarHigh As Double
    Private Iterations As Integer
    Private CriticalT As Double
    Private CriticalTRatio As Double
    Private LowerTestT As Double
    Private StartRange As CurveFit.RulerOptions
    Private EndRange As CurveFit.RulerOptions
    Private AverageHigh As Double
    Private UpperTestT As Double
    Private RatioUpper As Double
    Private UpperEquivalenceLimit As Double
    Private Bins As Integer
    Private _variableLabels As Integer
    Private Readings() As ValueModule.ValueType
    Private MeanVarianceFactor As Double
    Private Slack As Double
    Private Legends() As String
    Private _footnoteFlag As Integer
    Private TSquaredFactor As Double
    Private _dataPoints() As CurveFit.DataPoint
    Private Cache As Object
    Private Arguments() As Object
    Private Template As String
    Private Buffer() As Object
    Private Matrix(,) As Double
    Private Extras() As Object
    Private Comment As String
    Private MeanLow As Double
    Private MeanHigh As Double
    Private _factors() As StatisticalTypes.FactorType
    Private TLow As Double
    Private THigh As Double
#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Stored first so that ReadData and every later step can reach the records through the
        ' field instead of a parameter.
        Tags = Records
        Panel = Frm
        ' Allocates nine rulers, indices 0 through 8, before any step runs. A fresh array replaces
        ' any array left by an earlier Run.
        ReDim _rulers(8)
        ' ReadData reads the rows into the two sequences and computes the intervals every
        ' table and plot prints, so it runs first; a message it leaves in Subtitle ends the run.
        ReDim Cells(2)
        ' ReDim without Preserve rebuilds Cells, so the Periods arrays must be sized after it.
        ' Elements 1 and 2 get Periods indexed 0 to 2, while element 0 is left without one.
        ReDim Cells(1).Periods(2)
        ReDim Cells(2).Periods(2)
        ReadData()
        ' In Visual Basic, a Nothing string compares equal to "", so the run continues both when
        ' Subtitle is empty and when it was never set.
        If Subtitle <> "" Then
            ' The message goes to the panel's notes box. Exiting here means none of the tables or
            ' plots below are produced for this run.
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Subtitle)
            Exit Sub
        End If
        ' The rank tests WriteRankTests prints (FirstTest, SecondTest) take the shifted differences
        ' ReadData leaves in Matrix and Counts: rows 1 and 2 against the upper margin, rows 3
        ' and 4 against the lower one.
        BootstrapLimits.InitializeMannWhitney(FirstTest)
        ' Both results are initialized before either test runs, so each test starts from a freshly
        ' initialized result.
        BootstrapLimits.InitializeMannWhitney(SecondTest)
        ' The two row indices pick which rows of Matrix and which entries of Counts the test
        ' compares. The result structure is passed last and is filled by the call.
        BootstrapLimits.KolmogorovSmirnovTest(1, 2, Matrix, Counts, FirstTest)
        BootstrapLimits.KolmogorovSmirnovTest(3, 4, Matrix, Counts, SecondTest)
        ' The writers and builders run only after both test results are filled, so WriteRankTests
        ' sees the values from the two calls above.
        WriteOneSidedTestProbabilities()
        WriteRatioLimits()
        WriteConfidenceLimits()
        WriteOneSidedTestStatistics()
        WriteRankTests()
        WriteGroupTable()
        BuildScatterPlot()
        BuildProbPlot()
        BuildCoordinatePlot()
        BuildSumDiffPlot()
        BuildPlotForms()
        WriteIntervalTable()
    End Sub
End Class
End Namespace
