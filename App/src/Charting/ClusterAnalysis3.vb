' Builds the pairwise distance list for a clustering procedure on charting panels and then runs
' the procedure's remaining steps in a fixed order. Run stores the panel and its records in
' fields, hands Labels to a lookup, and calls ComputeClusters before the plotting and table steps.
' ComputeClusters walks the upper triangle of the input matrix one row at a time. It numbers each
' variable pair and records the pair's value and its two endpoints in parallel arrays. All steps
' share state through the class's private fields rather than through parameters.
Namespace Charting
Friend NotInheritable Partial Class ClusterAnalysis3
	Private ScaleFactor2 As Double 'avggrpdis
	Private ObjectCount As Integer 'cluster
	Private VariableCount As Integer 'doutwiz
	Private DataMatrix As Double(,) 'dp
	Private ColumnDifference As Double
	Private MaxDistance As Double 'dpsd
	Private ScaleFactor As Double 'eucd
	Private ItemCount As Integer 'grps
	Private ItemLabels As String() 'hcobs
	Private Dimension As Integer 'levels
	Private Coordinates As Double(,) 'offdiag
	''' <summary>
	''' Symmetric map from a variable pair (row, column) to that pair's slot in PairValues; the
	''' diagonal and index 0 are never written by ComputeClusters.
	''' </summary>
	Private ClusterIndex As Integer(,) 'onnxarr
	Private Targets As Double() 'orderdis
	Private Method As Integer 'orig
	Private Mode As Integer 'p
	Private Distances As Double() 'p1dp
	Private SquaredNorms As Double() 'p1mdp
	Private PointOrder As Integer() 'p1y
	Private Centroids As Double() 'p2dp
	Private Averages As Double() 'p2mdp
	Private MeanValue As Double 'p2mean
	Private Variance As Double 'p2sd
	''' <summary>
	''' Pair values, 1-based in the order pairs are visited, with BlockStarts and BlockEnds holding
	''' the lower and higher variable number of the same slot.
	''' </summary>
	Private PairValues As Double() 'p2y
	Private Sigma As Double 'prb1
	Private Shift As Double 'prb2
	Private Rank As Double() 'preds
	Private PreviousRatio As Double 'prerrmse
	Private Gains As Double() 'presid
	Private CurrentRatio As Double 'pval
	Private CandidateRatio As Double 'pval1
	Private Midpoint As Double 'pval2
	Private Span As Double 'pval3
	Private Index As Integer 'pval4
	Private ColumnMaxima As Double() 'reallabel
	Private ColumnMinima As Double() 'reallabeld
	Private CumulativePercent As Double 'rmse
	Private Corrections As Double() 'rw
	Private Tolerances As Double(,) 'simdist
	Private ErrorMessage As String 'msg
	Private Ratio As Double 'measure
	Private Panel As BRAVATRO.PanelFrm
	Private Pairs As Double(,) 'summ
	Private Limit As Double 'thrs
	Private Header As PlotData.HeType
	Private Flag As Integer 'dim
	Private ClusterSizes As Integer() 'rowjob
	Private CurrentRow As Integer 'i
	Private Counter As Integer 'j
	Private Total As Integer 'k
	Private BlockStarts As Integer() 'irow
	Private PairColumn As Integer 'jrow
	Private Group As Integer 'kdir
	Private ScatPlotKind As PlotData.ScatPlotInType
	Private [Step] As Integer 'iplot
	Private PairCount As Integer 'nparm
	Private Converged As Integer 'npratio
	Private Code As Integer 'numpat
	Private CurrentColumn As Integer 'k1
	Private Status As Integer 'k2
	Private BlockEnds As Integer() 'icol
	Private BlockSize As Integer 'jx
	Private Level As Integer 'iden
	Private LeftBlockSize As Integer 'jinc
	Private Cursor As Integer 'jj
	Private FirstVariable As Integer 'nume
	Private OtherColumn As Integer 'l
	Private Height As Integer 'oldthreadval
	Private Margin As Integer 'numthreads
	Private PairSecondIndex As Integer 'oldmaxthreads
	Private PairFirstIndex As Integer 'startat
	Private Repeat As Integer 'ikx
	Private MergedSize As Integer 'iky
	Private Index2 As Integer 'nobs
	Private ClusterMembers As Integer() 'indp
	Private BlockSizes As Integer() 'indy
	Private Iteration As Integer 'npred
	Private Version As Integer 'iz
	Private Cutoff As Integer 'n
	Private Bound As Integer 'ncode
	Private Count As Integer 'size
	Private Position As Integer 'ivalue
	Private Base As Integer 'ivar
	Private Parent As Integer 'nerr
	Private BaseLines As Integer 'imiss
	Private Generation As Integer 'kk
	Private MaxIterations As Integer 'klevel2
	Private Front As Integer 'nfac
	Private Anchor As Integer 'dum
	Private EndIndex As Integer 'difvs
	Private Sum As Double 'semean
	Private Pivot As Integer 'headingrow
	Private SumSquares As Double 'prbelow
	Private Iteration2 As Integer 'actual
	Private ScoreBase As Double 'pc
	Private Cost As Double 'pa
	Private Links As Integer() 'map
	Private LinkIndex As Integer 'lastmap
	Private Spread As Double 'sig2
	Private Deviation As Double 'pr2
	Private Loadings As Double() 'grpmeans
	Private Direction As Integer 'mappointer
	Private Epsilon As Double 'sum
	Private Label As Integer 'clsznum
	Private Bit As Integer 'mn
	Private Delta As Integer 'm2
	Private Pair As Integer 'startingrow
	Private [Select] As Integer 'endingrow
	Private Weight As Double 'hsize
	Private Column As Integer 'numrows
	Private Row As Integer 'sumrows
	Private Subtotal As Integer 'insertvalue
	Private ColumnCount As Integer 'n
	Private HighlightRow As Integer 'imin
	Private Columns As Integer 'num
	Private SecondRowCount As Integer 'act
	Private Grid As Integer(,) 'npatt
	Private Bucket As Integer
	Private Key As Integer 'maks
	Private RecordCount As Integer 'doutlst
	Private BarCount As Integer 'mmax
	Private Pending As Integer 'ndum
	Private Offset2 As Integer
	Private InputBlockSizes As Integer() 'id
	Private MaxRows As Integer 'number of variables indata
	Private RangeEnd As Integer 'fallate
	Private RangeStart As Integer
	Private UnmergedChecks As Integer
	Private Sections() As PlotData.VariableInfo
	Private CellValues() As Object
	Private Ranks As Integer()
	Private Minimum As Double
	Private Maximum As Double
	Private Cells As Integer()
	Private Spacing As Integer
	Private Sample As Integer
	Private CurvatureProduct As Double
	Private Clusters() As Integer
	Private StepLength As Double
	Private ColumnIndex As Integer
	Private Titles() As String
	Private Headers() As String
	Private Labels() As String
	Private Regularization As Double
	Private Rulers() As PlotData.RulerType
	Private BarText As String
	Private FirstNorm As Double
	Private Extent As Double
	Private Kind As Integer
	Private [Option] As Integer
	Private SectionLists() As PlotData.SectionListType
	Private Page As Integer
	Private Line As Integer
	Private Lines As Integer
	Private Seed As Integer
	Private Rounds As Integer
	Private Batch As Integer
	Private Offsets() As Integer
	Private PairDistance As Double
	Private IsCompact As Integer
	Private ScatterPlots() As ChartStructures.ScatterPlotType
	Private Title As String
	Private PlotMode As PlotData.ScatPlotMakeType
	Private Matrix1(,) As Double
	Private Matrix2(,) As Double
	Private Formula As String
	Private Description As String
	Private Category As Integer
	Private InitialRadius As Double
	Private Alpha As Double
	Private Beta As Double
	Private Gamma As Double
	Private Centers() As Double
	Private Projection(,) As Double
	Private ResidualSumSquares As Double
	Private Norms As Double()
	Private ActualSumSquares As Double
	Private Baseline As Double
	Private Intercept As Double
	Private Slope As Double
	Private TotalSumSquares As Double
	Private Degrees As Integer
	Private Coefficients(,) As Double
	Private Factors() As StatisticalTypes.FactorType
	Private RowLabel As String
	Private Quality As Double
	Private Accumulator As Double
	Private Penalty As Double
	Private Choice As Integer
	Private RowCount As Integer
	Private ResidualNorm As Double
	Private RidgeFactor As Double
	Private Rank2 As Integer
	Private Variables() As StatisticalTypes.FactorType
	Private Name As String
	Private VarInfo As ImportSettings.VarInfoType
	Private VariableDescriptors() As ValueModule.ValueType
	Private Gap As Double
	Private LowerBound As Double
	Private Captions() As String
	Private LeftWeight As Double
	Private PairScore As Double
	Private Bandwidth As Double
	Private CenteredSecond As Double
	Private Heights(,) As Double
	Private Objects() As Object
	Private Path As String
	Private Data() As Object
	Private VariableValues() As Double
	Private Aliases() As String
	Private _dataMatrix(,) As Double
	Private Items() As Object
	Private Output As String
	Private Temp() As Double
	Private Cache(,) As Double

	Private Sub ComputeClusters()
		' The note text comes from Labels, so Labels must already be filled by the lookup in Run.
		RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(34))
		ColumnCount = MaxRows
		' Number of unordered pairs: with 4 variables this is 4*3/2 = 6, and n*(n-1) is always
		' even, so CInt loses nothing.
		Count = CInt(ColumnCount * (ColumnCount - 1) / 2)
		ReDim ClusterIndex(ColumnCount, ColumnCount)
		' Arrays get Count+1 elements because slots 1..Count are used and slot 0 stays unused.
		ReDim PairValues(Count)
		ReDim BlockStarts(Count)
		ReDim BlockEnds(Count)
		' For Method 1 the diagonal entry of each row is read first, since every pair distance
		' below needs both endpoints' diagonal values.
		If Method = 1 Then
			ReDim SquaredNorms(ColumnCount)
			For CurrentRow = 1 To MaxRows
				' Loads row CurrentRow of the input into Data so that it can be indexed by each
				' descriptor's VarNo.
				ExportHelpers.ApplyRowValues(CurrentRow, MaxRows, VariableDescriptors, Data, LinkIndex)
				If VariableDescriptors(CurrentRow).IsMissing = False Then
					SquaredNorms(CurrentRow) = CDbl(Data(VariableDescriptors(CurrentRow).VarNo))
				Else
					' A missing diagonal value stops the whole build, leaving SquaredNorms only
					' partly filled and the message in ErrorMessage.
					ErrorMessage = Labels(31)
					Exit Sub
				End If
			Next
		End If
		If Method = 2 Then
			' Method 2 takes a separate path, so the pair loop and ComputeTotalVariance below are
			' not run by this sub in that case.
			ComputeCorrelations()
		Else
			BlockSize = 0
			Baseline = 0
			Sum = 0
			' Pairs are numbered row by row across the upper triangle: with 3 variables, (1,2),
			' (1,3) and (2,3) get slots 1, 2 and 3.
			For CurrentRow = 1 To MaxRows - 1
				ExportHelpers.ApplyRowValues(CurrentRow, MaxRows, VariableDescriptors, Data, LinkIndex)
				For CurrentColumn = CurrentRow + 1 To MaxRows
					PairScore = CDbl(Data(VariableDescriptors(CurrentColumn).VarNo))
					' This exact value is treated like the missing case above: Labels(31) is
					' stored and building stops.
					If PairScore = -1.7E+308 Then
						ErrorMessage = Labels(31)
						Exit Sub
					End If
					' Negative inputs are clamped to 0 before any Method 1 conversion, so every
					' stored value is at least 0.
					If PairScore < 0 Then
						PairScore = 0
					End If
					If Method = 1 Then
						' Converts the entry into a distance, sqrt(a_ii + a_jj - 2*a_ij); for
						' example, diagonals 4 and 9 with entry 3 give 4 + 9 - 6 = 7, so the
						' distance is sqrt 7.
						PairScore = SquaredNorms(CurrentRow) + SquaredNorms(CurrentColumn) - 2 * PairScore
						If PairScore >= 0 Then
							PairScore = Math.Sqrt(PairScore)
						Else
							ErrorMessage = Labels(30)
							Exit Sub
						End If
					End If
					' BlockSize is the running slot number, and it reaches Count only if every
					' pair is stored without an early exit.
					BlockSize += 1
					' Both orientations are written so that lookups need not order the two indices
					' first.
					ClusterIndex(CurrentRow, CurrentColumn) = BlockSize
					ClusterIndex(CurrentColumn, CurrentRow) = BlockSize
					PairValues(BlockSize) = PairScore
					BlockStarts(BlockSize) = CurrentRow
					BlockEnds(BlockSize) = CurrentColumn
					' Sum and Baseline accumulate the total and the sum of squares of the stored
					' pair values, and both are left in the fields after the loop.
					Sum += PairScore
					Baseline += PairScore * PairScore
				Next
			Next
			AppHelpers.Tick()
			' Runs only after every pair has been stored and the totals are complete.
			ComputeTotalVariance()
		End If
	End Sub

	''' <summary>
	''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
	''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
	''' their order (reading and set-up first).
	''' </summary>
	Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
		' The records and the panel are kept in fields because the steps take no parameters and
		' read these fields directly.
		Sections = Records
		Panel = Frm
		' Ten ruler slots, 0 through 9, are allocated before any plotting step runs.
		ReDim Rulers(9)
		' Labels is passed to the lookup before any step runs, and ComputeClusters indexes entries
		' 30, 31 and 34 of it, so this call must come first.
		LookupTables.RouteByCode(ProcIdNum, Labels)
		' The pair values are read (or computed) before the scaling fits them.
		ComputeClusters()
		' Runs after the pair list is built; if ComputeClusters exited early, ErrorMessage still
		' holds the text it stored.
		Initialize()
		' The plot-building steps follow set-up, with pairwise plots drawn before the
		' single-variable plot.
		BuildPairwisePlots()
		DrawVariablePlot()
		AssignMatrixVariables()
		SetPageTitles()
		' The output tables are written after the page titles are set, and the histogram rows come
		' last.
		RenderPercentTable()
		RenderMatrixTable()
		RenderScoreTable()
		WriteComparisonTable()
		WriteHistogramRows()
	End Sub
End Class
End Namespace
