' Builds the statistical report tables and probability plots for one panel procedure, and this
' part of the partial class holds its shared fields, two plot methods and the entry point. Run
' stores the panel's records and the panel, resets the ruler array and fills the label texts by
' procedure code. It then calls the load, check, compute and write steps in a fixed order. The
' steps pass data only through these private fields, so each step depends on what the earlier ones
' left behind. Both plot methods sort an array by rank, copy it into rank order and pass it to
' PlotDialogs.ShowProbabilityPlot.
Namespace Charting

    Partial Friend NotInheritable Class ReportTableBuilder

#Region " Declare Variables "

        Private LabelText As String
        Private Threshold As Double
        Private RowCount As Integer
        Private ColumnCount As Integer
        Private PlotStyle As Integer
        Private GroupIndex As Integer
        Private XAxisTitle As String
        Private YAxisTitle As String
        Private MarkerSize As Integer
        Private LineWidth As Integer
        Private FontSize As Integer
        Private PageWidth As Integer
        Private HeaderText As String
        Private FooterText As String
        Private Precision As Integer
        Private Flags As Short
        Private StartIndex As Integer
        Private EndIndex As Integer
        Private SampleCount As Integer
        Private FormatPattern As String
        Private ClassCount As Integer
        Private BinCount As Integer
        Private Dimension As Integer
        Private Mean111 As Double
        Private Mean011 As Double
        Private Mean101 As Double
        Private Mean001 As Double
        Private Mean110 As Double
        Private Mean010 As Double
        Private Mean100 As Double
        Private Mean000 As Double
        Private ThirdLevel As Integer
        Private CubeCounts(,,) As Integer
        Private CubeSums(,,) As Double
        Private ThirdFactor As Integer
        Private OriginX As Double
        Private OriginY As Double
        Private CellWidth As Double
        Private CellHeight As Double
        Private SecondLevel As Integer
        Private FirstLevel As Integer
        Private SecondFactor As Integer
        Private FirstFactor As Integer
        Private LegendColumns As Integer
        Private LegendRows As Integer
        Private PValue As Double
        Private FRatio As Double
        Private DenominatorDf As Double
        Private NumeratorDf As Double
        Private FDenominator As Double
        Private EffectMeanSquare As Double
        Private EffectSS As Double
        Private ActiveFlag As Integer
        Private PooledEffectSS As Double
        Private HighlightIndex As Integer
        Private SavedCorrectedTotal As Object
        Private CorrectedTotalSS As Double
        Private TotalSS As Double
        Private ErrorDf As Integer
        Private DroppedTermsSS As Double
        Private TermNumber As Double
        Private ColorIndex As Integer
        Private DroppedCount As Integer
        Private Alignment2 As Integer
        Private Padding As Integer
        Private Caption2 As String
        Private Scale As Double
        Private Decimals As Integer
        Private Iterations As Integer
        Private MatchCount As Integer
        Private GridRows As Integer
        Private GridColumns As Integer
        Private ColumnWidth As Integer
        Private _emptyCellFlag As Integer
        Private SearchIndex As Integer
        Private DuplicateFound As Integer
        Private ListIndex As Integer
        Private EarlierWordCount As Integer
        Private DefiningWordCount As Integer
        Private MaxDefiningWords As Integer
        Private Weight As Double
        Private Caption As String
        Private GeneratorIndex As Integer
        Private GeneratorCount As Integer
        Private BaseFactorCount As Integer
        Private SolvedBaseFactorCount As Integer
        Private FirstVisible As Integer
        Private LastVisible As Integer
        Private Level As Integer
        Private Ratio As Double
        Private Group As Integer
        Private Stride As Integer
        Private Width As Integer
        Private Height As Integer
        Private Depth As Integer
        Private ResidualValue As Double
        Private ResidualSS As Double
        Private ErrorMeanSquare As Double
        Private LargestHalfMean As Double
        Private GroupLabel As String
        Private _charIndex As Integer
        Private CandidateWord As String
        Private MinRank As Integer
        Private MaxRank As Integer
        Private FirstRank As Integer
        Private LastRank As Integer
        Private ResponseSumSquares As Double
        Private GrandMean As Double
        Private _sampleCount As Integer
        Private ReplicateCount As Integer
        Private RowIndex As Integer
        Private ColumnIndex As Integer
        Private SeriesIndex As Integer
        Private ItemIndex As Integer
        Private _sectionIndex As Integer
        Private EndRow As Integer
        Private StartColumn As Integer
        Private EndColumn As Integer
        Private LayoutIndex As Integer
        Private MaxLength As Integer
        Private LeftLabel As String
        Private NumberFormat As String
        Private SectionCount As Integer
        Private SectionIndex As Integer
        Private RulerCount As Integer
        Private RulerIndex As Integer
        Private DisplayPrecision As Integer
        Private MaxIterations As Integer
        Private Mode As Integer
        Private Alpha As Double
        Private EnteredErrorVariance As Double
        Private ExportName As String
        Private CurrentRank As Integer
        ''' <summary>
        ''' Run compares this with "" to decide whether to go on. In VB a Nothing string also equals
        ''' "", so the field counts as clear before any step sets it.
        ''' </summary>
        Private _errorMessage As String
        Private LabelIndex As Integer
        Private Horizon As Integer
        Private Cursor As Integer
        Private FactorCount As Integer
        Private Status As Integer
        Private Alignment As Integer
        Private Report As PlotData.HeType
        Private Host As Object
        Private Cells() As Object
        Private Headers() As Object
        Private Values() As Object
        Private ObjectGrid(,) As Object
        Private SecondaryGrid(,) As Object
        Private Extras() As Object
        Private Rows() As Object
        Private _currentValue As Object
        Private XLabels() As String
        Private YLabels() As String
        Private Legends() As String
        Private Sections() As PlotData.SectionListType
        ''' <summary>
        ''' Run ReDims this to indices 0 to 6 at the start of each run.
        ''' </summary>
        Private _rulers() As PlotData.RulerType
        ''' <summary>
        ''' Run fills this through LookupTables.RouteByCode. The plot methods read elements 14 and
        ''' 15 from it, so it needs at least 16 entries by then.
        ''' </summary>
        Private _labels() As String
        Private Notes() As String
        Private Factors() As StatisticalTypes.FactorType
        Private ColumnFactors() As StatisticalTypes.FactorType
        Private LayerFactors() As StatisticalTypes.FactorType
        Private DataValues() As ValueModule.ValueType
        Private Buffer() As Object
        Private Scratch() As Object
        Private GeneratorWords() As String
        Private Names() As String
        Private OrderIndices() As Integer
        Private Samples() As Double
        Private Breaks() As Integer
        Private DefiningWords() As String
        ''' <summary>
        ''' BuildRankedPlotAlternate reads indices 1 to _sampleCount, so this needs at least
        ''' _sampleCount + 1 elements.
        ''' </summary>
        Private RawValues() As Double
        ''' <summary>
        ''' Work array that SortIndices2 fills from index 1. Each plot method ReDims it first and
        ''' sets it to Nothing after plotting, so no ranks carry over between calls.
        ''' </summary>
        Private Ranks() As Integer
        Private RankedValues() As Double
        ''' <summary>
        ''' BuildRankedPlot reads indices 1 to ItemCount through Ranks, so this needs at least
        ''' ItemCount + 1 elements.
        ''' </summary>
        Private EffectEstimates() As Double
        Private Responses() As Double
        Private Descriptions2() As String
        Private _signMatrix(,) As Integer
        Private ColumnNames() As String
        Private Indices() As Integer
        Private ItemCount As Integer
        Private Candidates() As String
        Private AxisLabels() As String
        Private Frequencies() As Integer
        Private Counts(,) As Integer
        Private Groups() As Integer
        Private FirstIndex As Integer
        Private LastIndex As Integer
        Private Scatter As PlotData.ScatPlotMakeType
        Private Permutation() As Integer
        ''' <summary>
        ''' Run assigns the caller's ByRef array to this field. That copies the array reference, so
        ''' this field and the caller use the same elements.
        ''' </summary>
        Private PlotCells() As PlotData.VariableInfo
        Private Panel As BRAVATRO.PanelFrm
        Private MinusMeans() As Double
        Private PlusMeans() As Double
        Private Starts() As Integer
        Private Ends() As Integer
        Private RunWeights() As Double
        Private RunTermWeightedSums() As Double
        Private EffectWeightedSums() As Double
        Private FactorWeightedSums() As Double
        Private EffectSigns(,) As Double
        Private RunTermProjection(,) As Double
        Private RunTermSumSquares() As Double
        Private AbsoluteValues() As Double
        Private Formats() As String
        Private _cellCounts(,) As Integer
        Private _cellSums(,) As Double
        Private Positions() As Integer
        Private Descriptions() As String
        Private Sources() As String
        Private Margins() As Double
        Private BoxValues(,,) As Double
        Private Version As Integer
        Private Revision As Integer
        Private StartCellIndex As Integer
        Private EndCellIndex As Integer
        Private BoxPlotInput As BoxPlotModule.BoxPlotInStructure
        Private Sequence As Integer

#End Region

        ''' <summary>
        ''' Ranks the estimates in slots 1 to ItemCount and plots them in that order with label 15.
        ''' It then drops both work arrays. ReDim gives each array ItemCount + 1 elements, and slot
        ''' 0 is never written.
        ''' </summary>
        Private Sub BuildRankedPlot()

            'Sort data to plot.
            ReDim Ranks(ItemCount)
            ReDim RankedValues(ItemCount)
            ' EffectEstimates is read through Ranks, so Ranks must come back holding 1-based indices
            ' into EffectEstimates.
            Call RankUtilities.SortIndices2(ItemCount, EffectEstimates, Ranks)
            For CurrentRank = 1 To ItemCount
                ' This copies the values into rank order. For example, if EffectEstimates(1 to 3) is
                ' 5, 2, 9 and Ranks comes back as 2, 1, 3, then RankedValues(1 to 3) is 2, 5, 9.
                RankedValues(CurrentRank) = EffectEstimates(Ranks(CurrentRank))
            Next CurrentRank

            ' ItemCount is passed with the ranked array, so the dialog only gets the slots the
            ' loop filled. StartCellIndex and EndCellIndex must be valid indices into PlotCells.
            Call PlotDialogs.ShowProbabilityPlot(PlotCells(StartCellIndex), PlotCells(EndCellIndex), PlotStyle, _
                                                 RowIndex, XLabels, ItemCount, RankedValues, _labels(15), _
                                                 Panel, 1, 0)

            ' Dropping the arrays is safe because both plot methods ReDim them again before use.
            Ranks = Nothing
            RankedValues = Nothing

        End Sub

        ''' <summary>
        ''' Does the same rank-and-plot sequence as BuildRankedPlot, but over RawValues and with
        ''' label 14. It only does this when there are at least two replicates.
        ''' </summary>
        Private Sub BuildRankedPlotAlternate()

            ' With zero or one replicate, the method plots nothing and leaves Ranks and
            ' RankedValues unchanged.
            If ReplicateCount < 2 Then Exit Sub

            ' The arrays are sized by _sampleCount, not ReplicateCount, so _sampleCount sets both the
            ' array bounds and the number of ranks filled. Slot 0 again stays unused.
            ReDim Ranks(_sampleCount)
            ReDim RankedValues(_sampleCount)
            ' If _sampleCount is 0, ReDim leaves one-element arrays and the copy loop below never
            ' runs.
            Call RankUtilities.SortIndices2(_sampleCount, RawValues, Ranks)
            For CurrentRank = 1 To _sampleCount
                RankedValues(CurrentRank) = RawValues(Ranks(CurrentRank))
            Next CurrentRank

            Call PlotDialogs.ShowProbabilityPlot(PlotCells(StartCellIndex), PlotCells(EndCellIndex), PlotStyle, _
                                                 RowIndex, XLabels, _sampleCount, RankedValues, _labels(14), _
                                                 Panel, 1, 0)

            Ranks = Nothing
            RankedValues = Nothing

        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' Later steps reach the records only through this field, so it must be set before
            ' LoadData.
            PlotCells = Records
            Panel = Frm
            ' ReDim without Preserve clears any rulers left from an earlier run.
            ReDim _rulers(6)
            ' This has to come before the steps, because the plot methods at the end of Run read
            ' _labels.
            LookupTables.RouteByCode(ProcIdNum, _labels)
            ' Each step reads what the steps before it leave (the signs, the blocks, the base factor
            ' count, the effect labels and generators, the effects, the error variance); a step that
            ' fails leaves its message in _errorMessage, which ends the run in the notes.
            LoadData()
            ' Neither LoadData nor CheckSignPatterns is gated. The checks start with
            ' BuildLongestSequence, which runs only if _errorMessage is still empty after
            ' CheckSignPatterns.
            CheckSignPatterns()
            If _errorMessage = "" Then BuildLongestSequence()
            If _errorMessage = "" Then ValidateParameters()
            If _errorMessage = "" Then ComputeCodes()
            ' This is the first exit point. A message from any of the five steps above goes into
            ' the notes, and no table or plot is produced.
            If _errorMessage <> "" Then
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, _errorMessage)
                Exit Sub
            End If
            ' These four steps run with no checks between them. A message set by any of them is
            ' only seen after ComputeSection, but it still blocks all of the output steps.
            CollectUniqueCodes()
            BuildWrappedSection()
            ComputeStatistics()
            ComputeSection()
            If _errorMessage <> "" Then
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, _errorMessage)
                Exit Sub
            End If
            ' From here on nothing is gated. All writers and both plots run in turn, and Run never
            ' sends a message set by them to the notes.
            BuildStatisticsReport()
            WriteReport()
            WriteAnovaTable()
            WriteDesignSummary()
            WriteThreeWayTables()
            WriteSummaryReport()
            BuildRankedPlot()
            ' This method checks ReplicateCount itself, so it may return without plotting even
            ' when the run otherwise succeeds.
            BuildRankedPlotAlternate()
        End Sub
    End Class

End Namespace
