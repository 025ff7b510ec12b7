Namespace Charting
Partial Friend NotInheritable Class PageBuilder

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'User Parms

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

#Region " KS Control "

#End Region

#Region " 'Sign Test' Procedures "

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub RunAnalysis(  )


        'W R I T E   R E P O R T   T E X T

        'Set the procedure title.
        RichTextHelper.AppendNote( Panel.RichTextBox_Notes, _labelNames( 80 ) )


        'Add blank line
        ReportBuffer = ""
        TitleText = ""
        ResultText = ""


        'D E F I N E   D A T A

        If FirstSample.N > 0.0# Then

            'Load vector
            '____________________________________

            'Title1
            '____________________________________

            'Resize the vectors.
            ReDim Preserve FirstValues( CInt( FirstSample.N ) ), _
                PairXValues( CInt( FirstSample.N ) ), _
                    PairYValues( CInt( FirstSample.N ) )


            'Fill the data (X) vector
            RankUtilities.SortValues2( CInt( FirstSample.N ), FirstValues )


            'Title 2
            '____________________________________

            'Resize the vectors.
            ReDim Preserve SecondValues( CInt( SecondSample.N ) )


            'Fill the data (X) vector
            AppHelpers.Tick(  )
            ' Each sample is sorted before its moments are taken, and the differences are sorted
            ' before the symmetry pairs are read by rank.
            RankUtilities.SortValues2( CInt( SecondSample.N ), SecondValues )
            AppHelpers.Tick(  )


            'Diff
            '____________________________________

            'Make Diffs from Comparing Data
            CombinedSample.Mean = CombinedSample.Mean / CombinedSample.N


            'Resize the vectors.
            ReDim Preserve PairDifferences( CInt( CombinedSample.N ) )


            'Fill the data (X) vector
            RankUtilities.SortValues2( CInt( CombinedSample.N ), PairDifferences )
            AppHelpers.Tick(  )

        End If



        'S E T   C O N S T A N T S

        'Set alpha for the mean types
        FirstSample.Alpha = SignificanceLevel
        ' All three samples share one alpha, so the intervals for both samples and for the
        ' differences match.
        SecondSample.Alpha = FirstSample.Alpha
        CombinedSample.Alpha = FirstSample.Alpha


        'Set descriptive statistic specifications
        ConfidenceOptions.SecondaryAlpha = SecondaryAlpha
        ConfidenceOptions.SignificanceLevel = SignificanceLevel


        'Set-up hypothesis tests
        MomentsCalculator.InitializeNormTest( FirstNormalityTest )
        MomentsCalculator.InitializeNormTest( SecondNormalityTest )
        MomentsCalculator.InitializeNormTest( ThirdNormalityTest )

        RunTester.InitializeRankTest( RankTest )
        RankTest.HypoProb = HypothesisProbability



        'A N A L Y Z E   D A T A

        'Check for outliers
        '____________________________________
        If RunOverlayFlag Then
            ' This runs before the FirstSample.N guard below, so it is called even when no data
            ' was loaded.
            HotellingT2Analysis.ComputeAnalysis( RegressionResult, CombinedSample.N, ConfidenceOptions.SecondaryAlpha, PairDifferences, Panel )
        End If


        'Check for file reading or running errors
        If FirstSample.N <= 0.0# Then Return


        'Data Analysis

        'Get Moments
        BootstrapLimits.ComputeSeriesTerms( FirstSample.N, FirstValues, FirstSample.Mean, FirstNormalityTest.MaxMoments, FirstSums, FirstMoments, Panel )
        BootstrapLimits.ComputeSeriesTerms( SecondSample.N, SecondValues, SecondSample.Mean, SecondNormalityTest.MaxMoments, SecondSums, SecondMoments, Panel )
        BootstrapLimits.ComputeSeriesTerms( CombinedSample.N, PairDifferences, CombinedSample.Mean, ThirdNormalityTest.MaxMoments, ThirdSums, ThirdMoments, Panel )
        ' Element 2 of each sums array becomes SumSquares, so ComputeSeriesTerms must run before
        ' these assignments.
        FirstSample.SumSquares = FirstSums( 2 )
        SecondSample.SumSquares = SecondSums( 2 )
        CombinedSample.SumSquares = ThirdSums( 2 )


        'Calculate rho
        If ( FirstSums( 2 ) > MinSumSquares And SecondSums( 2 ) > MinSumSquares ) Then
            ' Both sums of squares must exceed MinSumSquares, which keeps the square roots away
            ' from zero. If either does not, ScaledRatio is not assigned here and keeps whatever
            ' value it already had.
            ScaledRatio = CrossProduct / Math.Sqrt( FirstSums( 2 ) ) / Math.Sqrt( SecondSums( 2 ) )
        End If


        'Get Interval
        BootstrapLimits.ComputeMeanStatistics( FirstSample )
        BootstrapLimits.ComputeMeanStatistics( SecondSample )
        ' Confidence limits here are for the differences, the combined sample, not for either raw
        ' sample.
        RunTester.ComputeConfidenceLimits( CombinedSample, ConfidenceOptions, ScratchCounter, SecondaryStat, 1.0#, 1.0# )
        MomentsCalculator.RunNormalityTests( CombinedSample.N, ThirdSums, ThirdMoments, ThirdNormalityTest )


        'Get Norm-Test
        If PlotSeriesList( 0 ).Bootstrap.Active Then
            ' The bootstrap works on the differences: their statistics and a 1-based copy of
            ' PairDifferences, with slot 0 left unused.
            PlotSeriesList( 0 ).Descriptive_1 = CombinedSample
            With PlotSeriesList( 0 )
                ReDim .Observations1( CInt( FirstSample.N ) )
                For LoopIndex = CInt( 1 ) To CInt( FirstSample.N )
                    PlotSeriesList( 0 ).Observations1( LoopIndex ) = PairDifferences( LoopIndex )
                Next LoopIndex
            End With
            ' Must come after the copy above, which fills Observations1 for this series.
            BootstrapLimits.RunBootstrapAnalysisLegacy( PlotSeriesList( 0 ), Panel )
        End If

        ' The sign test runs on the sorted differences and uses SecondaryAlpha, not
        ' SignificanceLevel.
        RunTester.RunSignTest( CInt( CombinedSample.N ), PairDifferences, SecondaryAlpha, RankTest, Panel )


        'Make Scatter Plot
        TitleText = ""
        ResultText = ""

        ' The row count comes from the first sample, while the plotted values are the differences
        ' in PairDifferences.
        ScatterPlotSettings.NumRows = CInt( FirstSample.N )
        ScatterPlotSettings.NumGroups = 1

        ScatterPlotSettings.RadiusActive = 0
        ScatterPlotSettings.GroupsActive = 0
        ScatterPlotSettings.RowLabelsActive = 0

        ScatterPlotSettings.XVarNo = XVariable.VarNo
        ScatterPlotSettings.YVarNo = YVariable.VarNo

        '~~~~~~~~~~~~~~~~~~~~~

        RowCount = CInt( 0 )

        'Make Histogram Plot
        If RunFirstTestFlag Then
            PlotDialogs.ShowHistogram( "", PlotVariables( 24 ).Values( 0 ), PlotVariables( 25 ).Values( 0 ), PlotVariables( 24 ).PlotSubType, RowCount, GroupNames, CInt( CombinedSample.N ), PairDifferences, _
                StringTable2.GetText( 39110 ), StringTable2.GetText( 729507 ), Panel )
            AppHelpers.Tick(  )
        End If


        'Make Q-Q Plot
        If RunSecondTestFlag Then
            ' Keeps the X variable as it was before the probability plot is drawn.
            PreviousXVariable = XVariable
            PlotDialogs.ShowProbabilityPlot( PlotVariables( 28 ), PlotVariables( 29 ), VariableLabelFlag, RowCount, GroupNames, CombinedSample.N, PairDifferences, StringTable2.GetText( 729507 ), Panel, 1, 0.0# )
            AppHelpers.Tick(  )
        End If


        'Make Scatter Plot -- Y vs row indicator variable
        If RunThirdTestFlag Then
            Dim yvarno As Integer = PlotVariables( 36 ).Values( 0 )
            PlotCalculations.BuildScatterPlotInput( ScatterPlotSettings, RowCount, GroupNames, PlotVariables( 35 ), yvarno, PairXValues, PairYValues, PairDifferences, ColumnIndexes, ColumnNames, CategoryLabel, SubtitleLabel, "", RowLabels, Panel )
            AppHelpers.Tick(  )
        End If


        'Make symmetry scatter plot
        If BuildScatterFlag Then
            BuildScatterPlotData()
            AppHelpers.Tick(  )
        End If


    End Sub


    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub BuildScatterPlotData(  )

        'Local Variables
        Dim spin As ChartStructures.SpInParmsType
        Dim z As Integer


        'Make sure we have at least 4 data values
        Dim rows As Integer = CInt( CombinedSample.N )
        ' Fewer than 4 differences would give at most one pair, so no plot is drawn.
        If ( rows < 4 ) Then Return


        'Fill input parameters
        spin.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        spin.VariableLabels = VariableLabelFlag
        spin.EditInteractive = CInt( PlotVariables( 148 ).Values( 0 ) )

        spin.Overlay = 0
        spin.NumGroups = 1

        ' New String(1) {} gives slots 0..1. Group 1 is stored in slot 1, which matches .Group = 1
        ' on every point.
        spin.GroupName = New String( spin.NumGroups ) {}
        spin.GroupName( 1 ) = StringTable2.GetText( 118774 )

        spin.Labels.XVar = StringTable2.GetText( 1008225 )
        spin.Labels.YVar = StringTable2.GetText( 729507 )
        spin.Labels.T = StringTable2.GetText( 555450 )
        spin.DataLabelVar = 0

        spin.Labels.X = spin.Labels.XVar
        spin.Labels.Y = spin.Labels.YVar

        spin.Labels.T1 = ""
        spin.Labels.T2 = ""

        spin.Labels.G = StringTable2.GetText( 26418 )
        spin.OutMsg = spin.Labels.T


        'Set the data types
        spin.Labels.XVarDataType = ValueModule.DataKind.Ascending2
        spin.Labels.YVarDataType = ValueModule.DataKind.Ascending2


        'Set the plot options
        With PlotVariables( 147 )
            spin.PlotSubType = .PlotSubType
            spin.ShowRadiusPct = .ShowRadiusPct
            spin.ShowAlpha = .ShowAlpha
            spin.ShowNoInt = .ShowNoInt
        End With


        'Load data from data table into arrays
        Dim cuttoff As Integer = CInt( rows / 2.0# )
        ' CInt rounds halves to even, so rows = 7 gives CInt(3.5) = 4 and rows = 5 gives CInt(2.5)
        ' = 2. The next check caps the count at rows - cuttoff, so 7 rows give 3 pairs and the
        ' middle value is left out.
        Dim r As Integer = rows - cuttoff
        If ( r < cuttoff ) Then cuttoff = r

        spin.NumRows = cuttoff
        ' The array runs 0..cuttoff and only slots 1..cuttoff are filled, matching the 1-based
        ' PairDifferences.
        Dim y( cuttoff ) As ChartStructures.PlotArrayType

        Dim i As Integer = 0
        For LoopIndex = CInt( 1 ) To cuttoff
            i = i + 1
            z = rows - LoopIndex + 1
            With y( i )
                .Text = LoopIndex.ToString(  )
                .W = 1.0#
                .F = 1.0#

                ' Pairs the LoopIndex-th smallest with the LoopIndex-th largest sorted difference.
                ' X is their spread and Y their midpoint, so a symmetric sample gives a flat band
                ' of points. With rows = 7, the pairs are (7,1), (6,2) and (5,3).
                .X = PairDifferences( z ) - PairDifferences( LoopIndex )
                .Y = ( PairDifferences( z ) + PairDifferences( LoopIndex ) ) / 2.0#
                .Group = 1

            End With

        Next LoopIndex
        If ( i <= 0 ) Then Return
        ' Sets NumRows to the number of points actually filled.
        spin.NumRows = i

        ChartHelpers.ShowScatterPlot( spin, y, RowCount, GroupNames, PlotVariables( 147 ).Values( 0 ), Panel )


    End Sub


#End Region

End Class
End Namespace
