' Computes per-variable descriptive statistics over a range of data cases and drives one analysis
' procedure from its entry point. Run stores the panel's records and the panel, fetches the
' message texts for the procedure code into _messages, then calls RunAnalysis and WriteReport in
' that order. ComputeStatistics2 makes two passes. The first filters cases, keeps the qualifying
' ones in _records and accumulates sums, counts, minima and maxima. The second revisits only the
' kept cases to total squared deviations from the means. Class-level fields carry results between
' these steps, and an early exit leaves its reason in _errorMessage instead of raising an error.
Namespace Charting
Partial Friend NotInheritable Class DataAnalyzer

    Private MinOffset As Double
    Private MaxOffset As Double
    Private ItemCount As Integer
    Private Scale As Double
    Private Offset As Double
    Private Tolerance As Double
    Private RemoveFactors() As Double
    Private AddFactors() As Double
    Private BigValue As Single
    Private BreakParameters As PlotData.BreakParmType 'Scatter plot matrix page breaks
    Private ReportTitle As String
    Private ClusterCentres(,) As Double
    Private ResultMatrix(,) As Double
    Private CurrentCluster As Integer
    Private TargetCluster As Integer
    Private SecondCluster As Integer
    Private StartIndex As Integer
    Private EndIndex As Integer
    Private Precision As Integer
    Private ClusterIndex As Integer
    Private TotalRows As Integer
    Private TotalColumns As Integer
    Private SelectedIndex As Integer
    Private ColumnHeaders() As String
    Private VariableCount As Integer
    Private CurrentLabel As String
    Private Seed As Integer
    Private Iteration As Integer
    Private MeanSquare As Double
    Private Threshold As Double
    Private ObservationCount As Integer
    Private Minimum As Double
    Private Maximum As Double
    Private Lambda As Double
    Private Sigma As Double
    Private WithinDF As Double
    Private BetweenDF As Double
    Private GroupIndices() As Integer
    Private Epsilon As Double
    Private NearestDistances() As Double
    Private FactorCount As Integer
    Private FRatio As Double
    Private Level As Integer
    ''' <summary>
    ''' Set when ComputeStatistics2 stops early, either because a variable has too few observations
    ''' or because its values do not vary; the statistics computed so far are then left incomplete.
    ''' </summary>
    Private _errorMessage As String
    Private PValue As Double
    Private _panel As BRAVATRO.PanelFrm
    Private HeKind As PlotData.HeType
    Private ItemIndex As Integer
    Private ColumnIndex As Integer
    Private RowIndex As Integer
    Private PlotIndex As Integer
    Private PlotInput As PlotData.ScatPlotInType
    Private BinCount As Integer
    Private ColumnCount As Integer
    Private SortOrder() As Integer
    Private Degrees As Integer
    Private Intercept As Double
    Private MaxIterations As Integer
    Private RankPositions() As Integer
    Private SampleIndex As Integer
    Private VariableIndex As Integer
    Private NegativeCount As Integer
    Private PositiveCount As Integer
    Private LabelIndex As Integer
    Private SkipCount As Integer
    Private Cutoff As Integer
    Private StepCount As Integer
    Private Frequencies() As Integer
    Private ClassCount As Integer
    Private MinCases As Integer
    Private LabelCapacity As Integer
    Private MaxDistance As Double
    Private Weights() As Double
    Private MissingCount As Integer
    Private MaxValues() As Double 'Maximum value of each variable
    Private Rows As Integer
    ''' <summary>
    ''' Holds a running sum per variable during the first pass and is overwritten in place with the
    ''' means before the second pass reads it, so what it holds depends on how far
    ''' ComputeStatistics2 has got.
    ''' </summary>
    Private SumValues() As Double
    Private Limit As Integer
    Private Percentage As Double
    ''' <summary>
    ''' The largest RecordFlag a case may have and still be kept; derived from Percentage as a share
    ''' of VariableTotal.
    ''' </summary>
    Private CutoffValue As Double
    Private Centroids() As Double
    Private SortedIndices() As Integer
    Private MinValues() As Double 'Minimum value of each variable
    Private RecordFlag As Integer
    Private WithinMeanSquare As Double
    Private BetweenMeanSquare As Double
    Private MatrixPrintMode As MatrixPrinter.MatPrintType
    Private ColumnMap() As Integer
    Private PresentCount As Integer
    Private RecordCount As Integer
    Private ObservationCounts() As Integer 'Number of non-missing values of each variable
    Private Contingency(,) As Integer
    Private ResidualRanks() As Integer
    Private NumClusters As Integer
    Private InputPosition As Integer
    Private StartRow As Integer
    Private EndRow As Integer
    Private PageNumber As Integer
    Private LineNumber As Integer
    Private ReportRow As Integer
    Private ClusterSizes() As Integer
    Private ItemsPerPage As Integer
    Private RecordLimit As Integer
    Private FieldCount As Integer
    Private FieldWidths() As Integer
    Private GroupCount As Integer
    Private VariableTotal As Integer
    Private CaseTotal As Integer
    Private ObservedCount As Double
    Private SectionItems() As PlotData.VariableInfo
    ''' <summary>
    ''' One-based list of kept cases holding each case's row number, RecordFlag and display label;
    ''' slot 0 is unused and _recordCount tells how many slots are filled.
    ''' </summary>
    Private _records() As CrossTabModule.Segment
    Private _recordCount As Integer
    Private ColumnValues() As Object
    Private GroupTotal As Integer
    Private GroupSizes() As Integer
    Private CaseIndex As Integer
    Private Total As Double
    Private PartialSums() As Double
    Private Ranks() As Integer
    Private Statistic As Double
    Private TiesCount As Integer
    Private SkippedCount As Integer
    Private CurrentRow As Integer
    Private CurrentItem As Integer
    Private RowLabels() As String
    Private StartCase As Integer
    Private EndCase As Integer
    Private CenterValue As Double
    Private _messages() As String
    Private SectionStart As Integer
    Private _rulers() As PlotData.RulerType
    Private ProbeCount As Integer
    Private StepIndex As Integer
    Private TargetCount As Integer
    Private Deviation As Double
    Private ResidualCount As Integer
    Private Sections() As PlotData.SectionListType
    Private SectionCount As Integer
    Private ColumnPosition As Integer
    Private AnchorRow As Integer
    Private AnchorColumn As Integer
    Private LineCount As Integer
    Private ValueCount As Integer
    Private CounterMinimum As Integer
    Private ObservedRows As Integer
    Private Dimension As Integer
    Private ScatterCount As Integer
    Private ScatterPlots() As ChartStructures.ScatterPlotType
    Private OutputPath As String
    Private PlotBuilder As PlotData.ScatPlotMakeType
    Private XValues() As Double
    Private YValues() As Double
    Private NormalizedValue As Double
    ''' <summary>
    ''' Accumulates the sum of squared deviations per variable, then is overwritten in place with
    ''' the sample standard deviation.
    ''' </summary>
    Private ScaledValues() As Double
    Private PairCounts(,) As Integer
    Private PairIndex As Integer
    Private IsFlagged As Short
    Private CovarianceMatrix(,) As Double
    Private Determinant As Double
    Private InverseMatrix(,) As Double
    Private _innerIndex As Integer
    Private LoopCounter As Integer
    Private Factors() As StatisticalTypes.FactorType
    Private SelectedVariableName As String
    Private VariableInfo As ImportSettings.VarInfoType
    Private ValueItems() As ValueModule.ValueType
    Private SortedItems() As ValueModule.ValueType
    Private Gap As Double
    Private VariableNames() As String
    Private WithinSumSquares As Double
    ''' <summary>
    ''' Sum over all variables of observation count minus one, built while the standard deviations
    ''' are computed.
    ''' </summary>
    Private DegreesOfFreedom As Double
    Private Bias As Double
    Private Kurtosis As Double
    Private Skewness As Double
    Private RawValues() As Object
    Private ErrorText As String
    Private CurrentValue As Double
    Private Baseline As Double
    Private CategoryNames() As String
    Private CellLabels() As Object
    Private Caption As String
    Private Average As Double
    Private _values() As Double

    Private Sub ComputeStatistics2()
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(34))

        ' Example: Percentage 25 with 8 variables gives a cutoff of 2, so a case passes with a
        ' RecordFlag of 0, 1 or 2.
        CutoffValue = Percentage * VariableTotal / 100
        ' These arrays are indexed by variable from 1, with slot 0 unused; ReDim without Preserve
        ' also resets every count to zero.
        ReDim ObservationCounts(VariableTotal), MaxValues(VariableTotal), MinValues(VariableTotal)
        For _innerIndex = 1 To VariableTotal
            ' Maxima start at the lowest value and minima at the highest, so the first non-missing
            ' value replaces both; a variable with no observations keeps these extremes.
            MaxValues(_innerIndex) = -1.7E+308
            MinValues(_innerIndex) = 1.7E+308
        Next
        ReDim DataRows(LabelCapacity)

        _recordCount = 0
        ' Sized to EndCase so that, with StartCase at least 1, keeping every case in the range
        ' cannot run past the array's bound.
        ReDim _records(EndCase)

        For CurrentRow = StartCase To EndCase

            ' On every thousandth row number the application is ticked and a note shows how far
            ' the scan has got.
            If CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CurrentRow)
            End If

            ' Cases that TryAdvance rejects are skipped without being read or counted.
            If ConditionChecker.TryAdvance(CurrentRow) Then
                ' Fills DataRows with this case's values and sets RecordFlag, which the next line
                ' compares with the cutoff.
                ExportHelpers.ApplyRowValues(CurrentRow, CaseTotal, ValueItems, DataRows, RecordFlag)
                If RecordFlag <= CutoffValue Then
                    _recordCount += 1
                    _records(_recordCount).CurrentRow = CurrentRow
                    _records(_recordCount).RecordFlag = RecordFlag
                    ' The label comes from the label variable when one is set and its text is
                    ' non-empty; otherwise the row number is used as text.
                    If LabelIndex > 0 Then
                        CurrentLabel = CStr(DataRows(LabelIndex))
                        If CurrentLabel > "" Then
                            _records(_recordCount).Label = CurrentLabel
                        Else
                            _records(_recordCount).Label = Format(CurrentRow, "")
                        End If
                    Else
                        _records(_recordCount).Label = Format(CurrentRow, "")
                    End If

                    For _innerIndex = 1 To VariableTotal
                        CurrentValue = CDbl(DataRows(ValueItems(_innerIndex).VarNo))
                        ' -1.7E+308 marks a missing value, so such entries are left out of the
                        ' sums, counts and range, and each variable can end with a different
                        ' count.
                        If CurrentValue <> -1.7E+308 Then
                            SumValues(_innerIndex) = SumValues(_innerIndex) + CurrentValue
                            ObservationCounts(_innerIndex) += 1
                            If CurrentValue < MinValues(_innerIndex) Then MinValues(_innerIndex) = CurrentValue
                            If CurrentValue > MaxValues(_innerIndex) Then MaxValues(_innerIndex) = CurrentValue
                        End If
                    Next
                End If
            End If
        Next
        AppHelpers.Tick()

        'Means
        For _innerIndex = 1 To VariableTotal
            ' With MinCases of at least 1, this check also keeps the division below from running
            ' with a zero count.
            If ObservationCounts(_innerIndex) < MinCases Then
                _errorMessage = _messages(41)
                Exit Sub
            End If
            SumValues(_innerIndex) = SumValues(_innerIndex) / ObservationCounts(_innerIndex)
        Next

        'Sums of squared deviations
        For CurrentRow = 1 To _recordCount
            If CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CurrentRow & StringTable2.GetText(975255) & SkippedCount & StringTable2.GetText(975266) & NumClusters)
            End If

            ExportHelpers.ApplyRowValues(_records(CurrentRow).CurrentRow, VariableTotal, ValueItems, DataRows, RecordFlag)
            For _innerIndex = 1 To VariableTotal
                CurrentValue = CDbl(DataRows(ValueItems(_innerIndex).VarNo))
                If CurrentValue <> -1.7E+308 Then
                    ' Example: values 2, 4 and 6 have mean 4, giving squared deviations 4, 0 and
                    ' 4, for a total of 8.
                    Deviation = CurrentValue - SumValues(_innerIndex)
                    ScaledValues(_innerIndex) = ScaledValues(_innerIndex) + Deviation * Deviation
                End If
            Next
        Next
        AppHelpers.Tick()

        'Standard deviations
        DegreesOfFreedom = 0
        For _innerIndex = 1 To VariableTotal
            NormalizedValue = ScaledValues(_innerIndex)
            ' Compared after conversion to Single, so a total that rounds to zero in single
            ' precision also counts as no variation; a variable with one observation has a zero
            ' total and exits here before the n − 1 division could divide by zero.
            If CSng(NormalizedValue) = 0 Then
                _errorMessage = _messages(42) & StringTable2.GetText(50052) & CategoryNames(ValueItems(_innerIndex).VarNo) & StringTable2.GetText(50052) & _messages(43)
                Exit Sub
            End If
            ' Sample variance divides by n − 1; continuing the example, 8 / 2 = 4 and its square
            ' root gives a standard deviation of 2.
            NormalizedValue /= ObservationCounts(_innerIndex) - 1
            NormalizedValue = Math.Sqrt(NormalizedValue)
            ScaledValues(_innerIndex) = NormalizedValue
            ' Adds 2 for the three-value example.
            DegreesOfFreedom = DegreesOfFreedom + ObservationCounts(_innerIndex) - 1
        Next

        ' Gives a fresh zero-filled matrix of MinCases by VariableTotal, discarding any earlier
        ' contents.
        ReDim ResultMatrix(MinCases, VariableTotal)
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Array assignment copies the reference, so SectionItems and Records point to the same
        ' array and changes through either are seen by both.
        SectionItems = Records
        _panel = Frm
        ' Ten rulers, indices 0 to 9.
        ReDim _rulers(9)
        ' Receives _messages along with the procedure code; ComputeStatistics2 reads entries 34,
        ' 41, 42 and 43 from this array, so this call comes before the analysis.
        LookupTables.RouteByCode(ProcIdNum, _messages)
        RunAnalysis()
        ' Called directly after RunAnalysis; Run itself does not look at _errorMessage between the
        ' two calls.
        WriteReport()
    End Sub
End Class
End Namespace
