Namespace Charting
    Partial Module RowData

        ''' <summary>
        ''' The estimates of ReportWriter3.ComputeAllEstimates for the table a, b (row 1), c, d
        ''' (row 2) at the level ConfLevel (the two-sided alpha) with the continuity Continuity:
        ''' proportions, the odds ratio in several forms with their limits, the iterative limits
        ''' (RLow, RHi) and the paired (discordant-cell) analysis sc_a.
        ''' </summary>
        Partial Public Structure TableAnalysis
            Public a As Double
            Public b As Double
            Public c As Double
            Public d As Double
            Public ConfLevel As Double
            Public Continuity As Double
            Public Chi2DF As Double
            Public PrevalenceGroup1 As Double
            Public PrevalenceGroup2 As Double
            Public RowRatio1 As Double
            Public RowRatio2 As Double
            Public ColumnTotal As Double
            Public OverallOddsRatio As Double
            Public RelativeRisk As Double
            Public g1 As Double
            Public g2 As Double
            Public g11 As Double
            Public g22 As Double
            Public OddsRatio2 As Double
            Public MHat As Double
            Public LogSE As Double
            Public Sigma As Double
            Public Log_RHi As Double
            Public Log_RLow As Double
            Public RHi As Double
            Public RLow As Double
            Public OddsRatioLower As Double
            Public OddsRatioUpper As Double
            Public OddsRatio As EquivalenceTests.ConLimType
            Public OddsRatioPC As EquivalenceTests.ConLimType
            Public LogOddsRatio As EquivalenceTests.ConLimType
            Public LogOddsRatioPC As EquivalenceTests.ConLimType
            Public OR95_C2_Yates As EquivalenceTests.ConLimType
            Public OR95_C2_SC1 As EquivalenceTests.ConLimType
            Public sc_a As PairedScores
        End Structure

        ''' <summary>The four cells of a paired table (a, b, c, d) and the cells expected under marginal homogeneity (SC0).</summary>
        Public Structure PairedCells
            Public SuppliedValue As Double
            Public SuppliedValue2 As Double
            Public SuppliedValue3 As Double
            Public SuppliedValue4 As Double
            Public SC0 As PairedExpected
        End Structure

        ''' <summary>Expected cells Cell1 .. Cell4 in the order a, b, c, d.</summary>
        Public Structure PairedExpected
            Public Cell1 As Double
            Public Cell2 As Double
            Public Cell3 As Double
            Public Cell4 As Double
        End Structure

        ''' <summary>
        ''' The paired analysis of a table: its cells, the level, the exact limits of the
        ''' discordant proportion (ExactCI), its chi-square limits without and with continuity
        ''' correction (SC01, SC02) and the chi-square tests SC_1, SC_2, SC_4.
        ''' </summary>
        Public Structure PairedScores
            Public SuppliedValue As Double
            Public SuppliedValue2 As Double
            Public SuppliedValue3 As Double
            Public SuppliedValue4 As Double
            Public Cells As PairedCells
            Public ConfLevel As Double
            Public ExactCI As EquivalenceTests.ConLimType
            Public SC01 As EquivalenceTests.ConLimType
            Public SC02 As EquivalenceTests.ConLimType
            Public SC_1 As StatisticalRecords.HypoType
            Public SC_2 As StatisticalRecords.HypoType
            Public SC_4 As StatisticalRecords.HypoType
        End Structure

    End Module
End Namespace
