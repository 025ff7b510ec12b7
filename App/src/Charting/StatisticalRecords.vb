' Holds groups of public fields as structures, each implementing ICloneable so a caller can take a
' copy whose arrays are not shared with the original. Because these are value types, plain
' assignment already copies numbers and strings but leaves every array field pointing at the same
' array. The hand-written Clone methods therefore allocate new arrays: value arrays through
' Array.Clone, and arrays of nested records element by element through each element's own Clone.
' Copying nests: ChartSettings clones each WeibullGroupType, which clones two WeibullParmsType
' values, and MRBootType and LRBootType clone BootDetailType values. Each Clone returns its copy
' boxed as Object, so callers convert it back with CType or DirectCast.
Namespace Charting
Partial Module StatisticalRecords

	''' <summary>
	''' Every field is a Double, an Integer or a String, so a memberwise copy is already fully
	''' independent of the original and no array needs its own allocation.
	''' </summary>
	<Serializable()> Public Structure HypoType
		Implements ICloneable

		Public Alpha As Double
		Public Decision As String
		Public HypoValue As Double
		Public Prob As Double
		Public Prob1 As Double
		Public Prob2 As Double
		Public SE As Double
		Public Ts As Double
		Public TS1 As Double
		Public TS2 As Double
		Public WFlag As Integer
		Public Value As Double

		''' <summary>
		''' Calling MemberwiseClone from inside a structure works on a boxed copy of it. DirectCast
		''' unboxes that copy, and Return boxes it again as Object, so a caller needs CType(x.Clone,
		''' HypoType) to get the value back. If an array field were added, this shortcut would leave
		''' the array shared between original and copy, unlike the field-by-field methods further
		''' down.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Return DirectCast(MemberwiseClone, HypoType)
		End Function

	End Structure

	''' <summary>
	''' Mixes scalar results with Double arrays (one of them three-dimensional) and with ConLimType
	''' and EquivTestType values, so its Clone copies field by field instead of using a memberwise
	''' copy.
	''' </summary>
	<Serializable()> Public Structure BinClusType
		Implements ICloneable

		Public AlphaCI As Double ' Alpha used for confidence limits.
		Public CIDiff As EquivalenceTests.ConLimType
		Public CIP() As EquivalenceTests.ConLimType
		Public COV As Double
		Public Decision As String
		Public DiffP As Double ' Difference in Proportions (P1 - P2).
		Public EDiff As EquivalenceTests.EquivTestType
		Public AlphaH As Double ' Alpha used for hypothesis tests.
		''' <summary>
		''' Three-dimensional. Clone copies it whole with one Array.Clone call, which keeps all
		''' three dimensions and their bounds.
		''' </summary>
		Public N(,,) As Double
		Public NClusters As Integer ' Number of clusters.
		Public NIn As Double
		Public P() As Double ' Proportions for each column.
		Public PFlag As Integer
		Public ProbZ As Double
		Public Rho As Double
		Public SDP() As Double ' Standard deviation of P.
		Public SDDiff As Double
		Public VarP() As Double
		Public VarDiff As Double
		Public Z As Double
		Public ZAlphaCI As Double
		Public ZAlphaE As Double

		''' <summary>
		''' Declared Friend, so code outside the assembly can reach it only through the ICloneable
		''' interface. It starts from a New instance, so any field not assigned below keeps its
		''' default (0 or Nothing) in the copy. A field added to the structure must also be added
		''' here, or clones will silently lose it.
		''' </summary>
		Friend Function Clone() As Object Implements ICloneable.Clone
			Dim TargetClass As New BinClusType
			TargetClass.AlphaCI = AlphaCI
			' Goes through ConLimType's own Clone rather than plain assignment, so whatever that
			' type copies internally stays separate from the source.
			TargetClass.CIDiff = CType(CIDiff.Clone, EquivalenceTests.ConLimType)
			' When CIP is Nothing the block is skipped, and the copy's CIP stays Nothing because
			' the New instance starts that way. The copy never becomes an empty array.
			If CIP IsNot Nothing Then
				' Elements are copied one by one so that each gets its own Clone, where
				' Array.Clone would copy only the top level. Example: a CIP of three entries has
				' upper bound 2, so ReDim makes slots 0 to 2 and the loop fills all three. An
				' empty CIP gives -1, ReDim makes an empty array, and the loop never runs.
				Dim UBnd As Integer = CIP.GetUpperBound(0)
				ReDim TargetClass.CIP(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.CIP(I) = CType(CIP(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			TargetClass.COV = COV
			' Strings are immutable in .NET, so sharing the same reference between original and
			' copy is enough.
			TargetClass.Decision = Decision
			TargetClass.DiffP = DiffP
			TargetClass.EDiff = CType(EDiff.Clone, EquivalenceTests.EquivTestType)
			TargetClass.AlphaH = AlphaH
			If N IsNot Nothing Then
				' Array.Clone on a Double array yields new storage with the same values, so later
				' writes to either N do not reach the other.
				TargetClass.N = CType(N.Clone(), Double(,,))
			End If
			TargetClass.NClusters = NClusters
			TargetClass.NIn = NIn
			If P IsNot Nothing Then
				TargetClass.P = CType(P.Clone(), Double())
			End If
			TargetClass.PFlag = PFlag
			TargetClass.ProbZ = ProbZ
			TargetClass.Rho = Rho
			If SDP IsNot Nothing Then
				TargetClass.SDP = CType(SDP.Clone(), Double())
			End If
			TargetClass.SDDiff = SDDiff
			If VarP IsNot Nothing Then
				TargetClass.VarP = CType(VarP.Clone(), Double())
			End If
			TargetClass.VarDiff = VarDiff
			TargetClass.Z = Z
			TargetClass.ZAlphaCI = ZAlphaCI
			TargetClass.ZAlphaE = ZAlphaE
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Holds one record's worth of values and diagnostic arrays, plus arrays of ConLimType. Clone
	''' copies each array, so a copy can be edited without touching the record it came from.
	''' </summary>
	<Serializable()> Public Structure MLObsType
		Implements ICloneable

		Public CI() As Integer
		''' <summary>
		''' Two-dimensional. Clone copies it in one Array.Clone call, preserving both bounds.
		''' </summary>
		Public DFBeta(,) As Double
		Public DFC() As Double
		Public DFCBar() As Double
		Public DFChi2() As Double
		Public DFDev() As Double
		Public FMissing As Integer
		Public Hat() As Double
		Public Mj As Double ' Row Weight (Actual)
		Public Nrows As Integer
		''' <summary>
		''' Array of ConLimType, copied in Clone element by element through each entry's own Clone
		''' rather than as one block.
		''' </summary>
		Public Pred() As EquivalenceTests.ConLimType
		Public PredGroup As Integer
		Public Resid() As Double
		Public ResidD As Double
		Public ResidP As Double
		Public Row As Integer ' Row in data used or RowNo
		Public Rows() As Integer ' Rows with the same x's.
		Public Score() As EquivalenceTests.ConLimType
		Public Used As Integer
		Public Weight As Double
		Public Weights() As Double
		Public X() As Double
		Public Xd() As Double
		Public Validate As Integer
		Public Vld() As Integer
		Public YMissing As Integer

		''' <summary>
		''' Public, unlike the Friend Clone methods elsewhere in the module, so it can be called
		''' directly as well as through ICloneable. It copies every field declared above, scalars by
		''' assignment and arrays only when they are not Nothing.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New MLObsType
			If CI IsNot Nothing Then
				TargetClass.CI = CType(CI.Clone, Integer())
			End If
			If DFBeta IsNot Nothing Then
				TargetClass.DFBeta = CType(DFBeta.Clone, Double(,))
			End If
			If DFC IsNot Nothing Then
				TargetClass.DFC = CType(DFC.Clone, Double())
			End If
			If DFCBar IsNot Nothing Then
				TargetClass.DFCBar = CType(DFCBar.Clone, Double())
			End If
			If DFChi2 IsNot Nothing Then
				TargetClass.DFChi2 = CType(DFChi2.Clone, Double())
			End If
			If DFDev IsNot Nothing Then
				TargetClass.DFDev = CType(DFDev.Clone, Double())
			End If
			TargetClass.FMissing = FMissing
			If Hat IsNot Nothing Then
				TargetClass.Hat = CType(Hat.Clone, Double())
			End If
			TargetClass.Mj = Mj
			TargetClass.Nrows = Nrows
			If Pred IsNot Nothing Then
				Dim UBnd As Integer = Pred.GetUpperBound(0)
				ReDim TargetClass.Pred(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Pred(I) = CType(Pred(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			TargetClass.PredGroup = PredGroup
			If Resid IsNot Nothing Then
				TargetClass.Resid = CType(Resid.Clone, Double())
			End If
			TargetClass.ResidD = ResidD
			TargetClass.ResidP = ResidP
			TargetClass.Row = Row
			If Rows IsNot Nothing Then
				TargetClass.Rows = CType(Rows.Clone, Integer())
			End If
			' Same pattern as Pred: an existing array is rebuilt to the same upper bound and
			' filled with per-element clones, and a Nothing array stays Nothing in the copy.
			If Score IsNot Nothing Then
				Dim UBnd As Integer = Score.GetUpperBound(0)
				ReDim TargetClass.Score(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Score(I) = CType(Score(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			TargetClass.Used = Used
			TargetClass.Weight = Weight
			If Weights IsNot Nothing Then
				TargetClass.Weights = CType(Weights.Clone, Double())
			End If
			If X IsNot Nothing Then
				TargetClass.X = CType(X.Clone, Double())
			End If
			If Xd IsNot Nothing Then
				TargetClass.Xd = CType(Xd.Clone, Double())
			End If
			TargetClass.Validate = Validate
			If Vld IsNot Nothing Then
				TargetClass.Vld = CType(Vld.Clone, Integer())
			End If
			TargetClass.YMissing = YMissing
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' The largest record in the module. Its Clone handles five kinds of field: scalars, strings,
	''' value arrays (including Integer and Double matrices), arrays of nested records (Break,
	''' Brush, Pen, Ruler, SectionList, SymColors, Sym, Vars, Vt), and arrays of Object.
	''' </summary>
	<Serializable()> Public Structure MaHC1Type
		Implements ICloneable

		Public A1 As Double
		Public A2 As Double
		Public Alpha As Double
		Public AlphaType As Integer
		Public Beta As Double
		Public BetaType As Integer
		Public BGColors() As Integer
		Public Bp As PlotData.BreakParmType
		Public Break() As StatisticalTypes.FactorType
		Public BreakValues(,) As Object
		Public Brush() As ChartStructures.BrushType
		Public Colors() As Integer
		Public Corr As Double
		Public Clusters() As Integer
		Public ClusterVar As Integer
		Public CountDbl() As Double
		Public CT As ResultTypes.ClusterType
		Public CutOff As Double
		Public Dbl As Integer
		Public DenMax As Double
		Public Delta5 As Double
		Public Delta10 As Double
		Public Dij As Double
		Public Dist() As Double ' Distances.
		Public DistanceType As Integer
		''' <summary>
		''' DistMat and DistMatHold are separate arrays and are cloned separately, so a copy keeps
		''' two matrices that are independent of each other as well as of the source.
		''' </summary>
		Public DistMat(,) As Double ' Distance Matrix.
		Public DistMatHold(,) As Double
		Public ffmat(,) As Integer
		Public font As Integer
		Public FormError As String
		Public G As Double
		Public Gamma As Double
		Public Group() As Integer
		Public GroupName() As String
		Public Index As Integer
		Public j As Integer
		Public LabelVar As Integer
		Public LabVarName As String
		Public LinkType As Integer
		Public LMin As Double
		Public LMax As Double
		Public Max() As Double
		Public MaxColUsed As Integer
		Public MaxDistReset As Double
		Public MaxItems As Double
		Public MaxLabelChars As Integer
		Public MaxLinkClusters As Integer
		Public MaxRows As Integer
		Public MinRows As Integer
		Public MeanAry() As Double
		Public MC(,) As Integer
		Public Min() As Double
		Public MinJ As Integer
		Public MinK As Integer
		Public MR(,) As Integer
		Public N() As Integer
		Public Ni As Double
		Public Nj As Double
		Public NumColors As Integer
		Public NumGroups As Integer
		Public NumClusters As Integer
		Public NumLinks As Integer
		Public NumSteps As Integer
		Public NumVars As Integer
		Public NumVars1 As Integer
		Public Ohm As Integer
		Public Percentile() As Double
		Public Pen() As ChartStructures.PenType
		Public PFlag As Integer
		Public Proc As Integer
		Public PropXDendro As Double
		Public PropYDendro As Double
		Public Q As Double
		Public Range() As Double
		Public ReportClusters As Integer
		Public RLab() As String
		Public RowNo() As Integer
		Public Ruler() As PlotData.RulerType
		Public ScaleType As Integer
		Public Scaling As Integer
		Public SectionCount As Integer
		Public SectionList() As PlotData.SectionListType
		Public SF() As Double ' Scale Factors.
		Public ShowClusters As Integer
		Public ShowLinkages As Integer
		Public ShowDistances As Integer
		Public ShowDendrogram As Integer
		Public ShowTrunk As Integer
		Public sortid() As Integer
		Public std() As Double ' Standardization Weights.
		Public SymColors() As PlotData.ColorType
		Public Sym() As ChartStructures.SymType
		Public TitleCheck As Integer
		Public VariableNames As Integer
		Public Vars() As StatisticalTypes.FactorType
		Public Vt() As ValueModule.ValueType
		Public WmfName() As String
		Public X() As Double ' X array for dendrogram.
		Public X0 As Double
		Public X25 As Double
		Public X50 As Double
		Public X75 As Double
		Public X100 As Double
		Public XData(,) As Double
		Public XObs() As Object
		Public XVarLab() As String

		''' <summary>
		''' Friend and ICloneable-only from outside the assembly, like BinClusType's. Single-valued
		''' nested fields (Bp, CT) are always passed through their own Clone, while every array
		''' field is tested for Nothing before it is copied.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New MaHC1Type
			TargetClass.A1 = A1
			TargetClass.A2 = A2
			TargetClass.Alpha = Alpha
			TargetClass.AlphaType = AlphaType
			TargetClass.Beta = Beta
			TargetClass.BetaType = BetaType
			If BGColors IsNot Nothing Then
				TargetClass.BGColors = CType(BGColors.Clone, Integer())
			End If
			' Bp is copied through BreakParmType's Clone, so the copy holds whatever separate
			' state that type duplicates.
			TargetClass.Bp = CType(Bp.Clone, PlotData.BreakParmType)
			' Each FactorType entry is cloned individually. A Break of length 1 gives upper bound
			' 0, so ReDim Break(0) makes one slot and the loop runs once.
			If Break IsNot Nothing Then
				Dim UBnd As Integer = Break.GetUpperBound(0)
				ReDim TargetClass.Break(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Break(I) = CType(Break(I).Clone, StatisticalTypes.FactorType)
				Next I
			End If
			' Array.Clone on an Object matrix copies references, not the objects themselves, so
			' the copy's BreakValues is a new array holding the same objects as the original.
			' Mutating one of those objects is visible through both.
			If BreakValues IsNot Nothing Then
				TargetClass.BreakValues = CType(BreakValues.Clone, Object(,))
			End If
			If Brush IsNot Nothing Then
				Dim UBnd As Integer = Brush.GetUpperBound(0)
				ReDim TargetClass.Brush(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Brush(I) = CType(Brush(I).Clone, ChartStructures.BrushType)
				Next I
			End If
			If Colors IsNot Nothing Then
				TargetClass.Colors = CType(Colors.Clone, Integer())
			End If
			TargetClass.Corr = Corr
			If Clusters IsNot Nothing Then
				TargetClass.Clusters = CType(Clusters.Clone, Integer())
			End If
			TargetClass.ClusterVar = ClusterVar
			If CountDbl IsNot Nothing Then
				TargetClass.CountDbl = CType(CountDbl.Clone, Double())
			End If
			' CT is copied through ClusterType's own Clone rather than by assignment, so any
			' arrays that type owns follow its own copy rules.
			TargetClass.CT = CType(CT.Clone, ResultTypes.ClusterType)
			TargetClass.CutOff = CutOff
			TargetClass.Dbl = Dbl
			TargetClass.DenMax = DenMax
			TargetClass.Delta5 = Delta5
			TargetClass.Delta10 = Delta10
			TargetClass.Dij = Dij
			If Dist IsNot Nothing Then
				TargetClass.Dist = CType(Dist.Clone, Double())
			End If
			TargetClass.DistanceType = DistanceType
			If DistMat IsNot Nothing Then
				TargetClass.DistMat = CType(DistMat.Clone, Double(,))
			End If
			If DistMatHold IsNot Nothing Then
				TargetClass.DistMatHold = CType(DistMatHold.Clone, Double(,))
			End If
			If ffmat IsNot Nothing Then
				TargetClass.ffmat = CType(ffmat.Clone, Integer(,))
			End If
			TargetClass.font = font
			TargetClass.FormError = FormError
			TargetClass.G = G
			TargetClass.Gamma = Gamma
			If Group IsNot Nothing Then
				TargetClass.Group = CType(Group.Clone, Integer())
			End If
			If GroupName IsNot Nothing Then
				TargetClass.GroupName = CType(GroupName.Clone, String())
			End If
			TargetClass.Index = Index
			' The field named j is a stored value of the structure, copied like any other Integer.
			' It is not a loop variable of this method.
			TargetClass.j = j
			TargetClass.LabelVar = LabelVar
			TargetClass.LabVarName = LabVarName
			TargetClass.LinkType = LinkType
			TargetClass.LMin = LMin
			TargetClass.LMax = LMax
			If Max IsNot Nothing Then
				TargetClass.Max = CType(Max.Clone, Double())
			End If
			TargetClass.MaxColUsed = MaxColUsed
			TargetClass.MaxDistReset = MaxDistReset
			TargetClass.MaxItems = MaxItems
			TargetClass.MaxLabelChars = MaxLabelChars
			TargetClass.MaxLinkClusters = MaxLinkClusters
			TargetClass.MaxRows = MaxRows
			TargetClass.MinRows = MinRows
			If MeanAry IsNot Nothing Then
				TargetClass.MeanAry = CType(MeanAry.Clone, Double())
			End If
			If MC IsNot Nothing Then
				TargetClass.MC = CType(MC.Clone, Integer(,))
			End If
			If Min IsNot Nothing Then
				TargetClass.Min = CType(Min.Clone, Double())
			End If
			TargetClass.MinJ = MinJ
			TargetClass.MinK = MinK
			If MR IsNot Nothing Then
				TargetClass.MR = CType(MR.Clone, Integer(,))
			End If
			If N IsNot Nothing Then
				TargetClass.N = CType(N.Clone, Integer())
			End If
			TargetClass.Ni = Ni
			TargetClass.Nj = Nj
			TargetClass.NumColors = NumColors
			TargetClass.NumGroups = NumGroups
			TargetClass.NumClusters = NumClusters
			TargetClass.NumLinks = NumLinks
			TargetClass.NumSteps = NumSteps
			TargetClass.NumVars = NumVars
			TargetClass.NumVars1 = NumVars1
			TargetClass.Ohm = Ohm
			If Percentile IsNot Nothing Then
				TargetClass.Percentile = CType(Percentile.Clone, Double())
			End If
			' Pen, Brush and Sym all hold drawing records and use the same per-element clone loop,
			' each with its own block-scoped UBnd and I.
			If Pen IsNot Nothing Then
				Dim UBnd As Integer = Pen.GetUpperBound(0)
				ReDim TargetClass.Pen(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Pen(I) = CType(Pen(I).Clone, ChartStructures.PenType)
				Next I
			End If
			TargetClass.PFlag = PFlag
			TargetClass.Proc = Proc
			TargetClass.PropXDendro = PropXDendro
			TargetClass.PropYDendro = PropYDendro
			TargetClass.Q = Q
			If Range IsNot Nothing Then
				TargetClass.Range = CType(Range.Clone, Double())
			End If
			TargetClass.ReportClusters = ReportClusters
			If RLab IsNot Nothing Then
				TargetClass.RLab = CType(RLab.Clone, String())
			End If
			If RowNo IsNot Nothing Then
				TargetClass.RowNo = CType(RowNo.Clone, Integer())
			End If
			If Ruler IsNot Nothing Then
				Dim UBnd As Integer = Ruler.GetUpperBound(0)
				ReDim TargetClass.Ruler(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Ruler(I) = CType(Ruler(I).Clone, PlotData.RulerType)
				Next I
			End If
			TargetClass.ScaleType = ScaleType
			TargetClass.Scaling = Scaling
			TargetClass.SectionCount = SectionCount
			' SectionCount is stored separately from SectionList. Clone copies both as they stand,
			' without checking that the count matches the array length.
			If SectionList IsNot Nothing Then
				Dim UBnd As Integer = SectionList.GetUpperBound(0)
				ReDim TargetClass.SectionList(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.SectionList(I) = CType(SectionList(I).Clone, PlotData.SectionListType)
				Next I
			End If
			If SF IsNot Nothing Then
				TargetClass.SF = CType(SF.Clone, Double())
			End If
			TargetClass.ShowClusters = ShowClusters
			TargetClass.ShowLinkages = ShowLinkages
			TargetClass.ShowDistances = ShowDistances
			TargetClass.ShowDendrogram = ShowDendrogram
			TargetClass.ShowTrunk = ShowTrunk
			If sortid IsNot Nothing Then
				TargetClass.sortid = CType(sortid.Clone, Integer())
			End If
			If std IsNot Nothing Then
				TargetClass.std = CType(std.Clone, Double())
			End If
			If SymColors IsNot Nothing Then
				Dim UBnd As Integer = SymColors.GetUpperBound(0)
				ReDim TargetClass.SymColors(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.SymColors(I) = CType(SymColors(I).Clone, PlotData.ColorType)
				Next I
			End If
			If Sym IsNot Nothing Then
				Dim UBnd As Integer = Sym.GetUpperBound(0)
				ReDim TargetClass.Sym(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Sym(I) = CType(Sym(I).Clone, ChartStructures.SymType)
				Next I
			End If
			TargetClass.TitleCheck = TitleCheck
			TargetClass.VariableNames = VariableNames
			If Vars IsNot Nothing Then
				Dim UBnd As Integer = Vars.GetUpperBound(0)
				ReDim TargetClass.Vars(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Vars(I) = CType(Vars(I).Clone, StatisticalTypes.FactorType)
				Next I
			End If
			' ValueModule.ValueType entries are copied through their own Clone, one slot per
			' entry, keeping the source array's upper bound.
			If Vt IsNot Nothing Then
				Dim UBnd As Integer = Vt.GetUpperBound(0)
				ReDim TargetClass.Vt(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Vt(I) = CType(Vt(I).Clone, ValueModule.ValueType)
				Next I
			End If
			If WmfName IsNot Nothing Then
				TargetClass.WmfName = CType(WmfName.Clone, String())
			End If
			If X IsNot Nothing Then
				TargetClass.X = CType(X.Clone, Double())
			End If
			TargetClass.X0 = X0
			TargetClass.X25 = X25
			TargetClass.X50 = X50
			TargetClass.X75 = X75
			TargetClass.X100 = X100
			If XData IsNot Nothing Then
				TargetClass.XData = CType(XData.Clone, Double(,))
			End If
			' As with BreakValues, only the array is new: XObs entries in the copy refer to the
			' same objects as in the source.
			If XObs IsNot Nothing Then
				TargetClass.XObs = CType(XObs.Clone, Object())
			End If
			If XVarLab IsNot Nothing Then
				TargetClass.XVarLab = CType(XVarLab.Clone, String())
			End If
			' The copy is boxed as Object on return, so callers unbox it with CType(...,
			' MaHC1Type).
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Holds only numbers, strings and Double arrays (Ave, B, Percentiles and RelTimes
	''' one-dimensional; XXInv and Vc two-dimensional). Its Clone therefore needs no per-element
	''' loops: each array is copied in a single Array.Clone call.
	''' </summary>
	<Serializable()> Public Structure CensorRegType
		Implements ICloneable

		Public distribution As Integer
		Public N As Integer
		Public Nx1 As Integer
		Public MaxIters As Integer
		Public MinRelChange As Double
		Public iter As Integer
		Public N1 As Double
		Public n1star As Double
		Public S As Double
		Public SU As Double
		Public Ave() As Double
		Public B() As Double
		Public XXInv(,) As Double
		Public Vc(,) As Double
		Public LogLikelihood As Double
		Public LogFlag As Integer
		Public CLAlpha As Double
		''' <summary>
		''' NumPercentiles is kept apart from the Percentiles array, and NumRelTimes apart from
		''' RelTimes. Clone copies counts and arrays as stored, with no check that they agree.
		''' </summary>
		Public NumPercentiles As Integer
		Public Percentiles() As Double
		Public NumRelTimes As Integer
		Public RelTimes() As Double
		Public RSquared As Double
		Public NumRowsFail As Integer
		Public NumRowsCensor As Integer
		Public NumLeftCensorRows As Integer
		Public NumIntCensorRows As Integer
		Public SumLeftCensorCount As Double
		Public SumIntCensorCount As Double
		Public NumRowsMissing As Integer
		Public SumFailedCount As Double
		Public SumCensorCount As Double
		Public TMin As Double
		Public TMax As Double
		Public TMinFail As Double
		Public TMaxFail As Double
		Public TMinCensor As Double
		Public TMaxCensor As Double
		Public TMinLCensor As Double
		Public TMaxLCensor As Double
		Public TMinICensor As Double
		Public TMaxICensor As Double
		Public StressVar As Integer
		Public StressA As Double
		Public StressB As Double
		Public MinStress As Double
		Public MaxStress As Double
		Public Sts As Double
		Public Lambda As Double
		Public MP As Double
		Public CFail As String
		Public CRight As String
		Public CLeft As String
		Public CInterval As String
		Public IntervalVar As Integer

		''' <summary>
		''' Builds the copy from a New instance, so a field left out here would come back as 0 or
		''' Nothing. Every field declared above is assigned.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New CensorRegType
			TargetClass.distribution = distribution
			TargetClass.N = N
			TargetClass.Nx1 = Nx1
			TargetClass.MaxIters = MaxIters
			TargetClass.MinRelChange = MinRelChange
			TargetClass.iter = iter
			TargetClass.N1 = N1
			TargetClass.n1star = n1star
			TargetClass.S = S
			TargetClass.SU = SU
			If Ave IsNot Nothing Then
				TargetClass.Ave = CType(Ave.Clone, Double())
			End If
			If B IsNot Nothing Then
				TargetClass.B = CType(B.Clone, Double())
			End If
			' XXInv and Vc are two-dimensional. Array.Clone keeps both dimensions, so the copy has
			' the same shape and values but its own storage.
			If XXInv IsNot Nothing Then
				TargetClass.XXInv = CType(XXInv.Clone, Double(,))
			End If
			If Vc IsNot Nothing Then
				TargetClass.Vc = CType(Vc.Clone, Double(,))
			End If
			TargetClass.LogLikelihood = LogLikelihood
			TargetClass.LogFlag = LogFlag
			TargetClass.CLAlpha = CLAlpha
			TargetClass.NumPercentiles = NumPercentiles
			If Percentiles IsNot Nothing Then
				TargetClass.Percentiles = CType(Percentiles.Clone, Double())
			End If
			TargetClass.NumRelTimes = NumRelTimes
			If RelTimes IsNot Nothing Then
				TargetClass.RelTimes = CType(RelTimes.Clone, Double())
			End If
			TargetClass.RSquared = RSquared
			TargetClass.NumRowsFail = NumRowsFail
			TargetClass.NumRowsCensor = NumRowsCensor
			TargetClass.NumLeftCensorRows = NumLeftCensorRows
			TargetClass.NumIntCensorRows = NumIntCensorRows
			TargetClass.SumLeftCensorCount = SumLeftCensorCount
			TargetClass.SumIntCensorCount = SumIntCensorCount
			TargetClass.NumRowsMissing = NumRowsMissing
			TargetClass.SumFailedCount = SumFailedCount
			TargetClass.SumCensorCount = SumCensorCount
			TargetClass.TMin = TMin
			TargetClass.TMax = TMax
			TargetClass.TMinFail = TMinFail
			TargetClass.TMaxFail = TMaxFail
			TargetClass.TMinCensor = TMinCensor
			TargetClass.TMaxCensor = TMaxCensor
			TargetClass.TMinLCensor = TMinLCensor
			TargetClass.TMaxLCensor = TMaxLCensor
			TargetClass.TMinICensor = TMinICensor
			TargetClass.TMaxICensor = TMaxICensor
			TargetClass.StressVar = StressVar
			TargetClass.StressA = StressA
			TargetClass.StressB = StressB
			TargetClass.MinStress = MinStress
			TargetClass.MaxStress = MaxStress
			TargetClass.Sts = Sts
			TargetClass.Lambda = Lambda
			TargetClass.MP = MP
			TargetClass.CFail = CFail
			TargetClass.CRight = CRight
			TargetClass.CLeft = CLeft
			TargetClass.CInterval = CInterval
			TargetClass.IntervalVar = IntervalVar
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Unlike most structures in the module, it carries no Serializable attribute. All of its
	''' arrays hold Doubles, so Array.Clone alone gives independent copies.
	''' </summary>
	Public Structure NumericBlock
		Implements ICloneable

		Public BlockCount As Integer
		Public BlockWeight As Double
		Public BlockIndex As Integer
		Public BlockValues() As Double
		Public BlockMean As Double
		Public BlockVariance As Double
		Public BlockMinimum As Double
		Public BlockMaximum As Double
		Public BlockTotal As Double
		Public BlockLower() As Double
		Public BlockUpper() As Double
		Public BlockEstimates() As Double
		Public BlockErrors() As Double

		''' <summary>
		''' Scalars are assigned directly. Each of the five arrays is cloned only when present, so a
		''' block whose arrays were never allocated yields a copy whose arrays are still Nothing.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New NumericBlock
			TargetClass.BlockCount = BlockCount
			TargetClass.BlockWeight = BlockWeight
			TargetClass.BlockIndex = BlockIndex
			If BlockValues IsNot Nothing Then
				TargetClass.BlockValues = CType(BlockValues.Clone, Double())
			End If
			TargetClass.BlockMean = BlockMean
			TargetClass.BlockVariance = BlockVariance
			TargetClass.BlockMinimum = BlockMinimum
			TargetClass.BlockMaximum = BlockMaximum
			TargetClass.BlockTotal = BlockTotal
			If BlockLower IsNot Nothing Then
				TargetClass.BlockLower = CType(BlockLower.Clone, Double())
			End If
			If BlockUpper IsNot Nothing Then
				TargetClass.BlockUpper = CType(BlockUpper.Clone, Double())
			End If
			If BlockEstimates IsNot Nothing Then
				TargetClass.BlockEstimates = CType(BlockEstimates.Clone, Double())
			End If
			If BlockErrors IsNot Nothing Then
				TargetClass.BlockErrors = CType(BlockErrors.Clone, Double())
			End If
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' A record of summary values plus the LCL, UCL and X arrays. MRBootType and LRBootType nest
	''' it, and this Clone is what gives their copies separate arrays.
	''' </summary>
	<Serializable()> Public Structure BootDetailType
		Implements ICloneable

		Public LCL() As Double
		Public Max As Double
		Public Mean As Double
		Public Min As Double
		Public S As Double
		Public UCL() As Double
		Public Value As Double
		Public X() As Double

		''' <summary>
		''' A Nothing LCL, UCL or X stays Nothing in the copy. A present array gets fresh storage
		''' with the same Doubles.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New BootDetailType
			If LCL IsNot Nothing Then
				TargetClass.LCL = CType(LCL.Clone, Double())
			End If
			TargetClass.Max = Max
			TargetClass.Mean = Mean
			TargetClass.Min = Min
			TargetClass.S = S
			If UCL IsNot Nothing Then
				TargetClass.UCL = CType(UCL.Clone, Double())
			End If
			TargetClass.Value = Value
			If X IsNot Nothing Then
				TargetClass.X = CType(X.Clone, Double())
			End If
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Combines an array of BootDetailType (B), a single BootDetailType (R2) and two more
	''' BootDetailType arrays (YCL, YPL). Copying it safely means cloning every nested record.
	''' </summary>
	<Serializable()> Public Structure MRBootType
		Implements ICloneable

		Public B() As BootDetailType
		Public R2 As BootDetailType
		Public YCL() As BootDetailType
		Public YPL() As BootDetailType

		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New MRBootType
			' Array.Clone on B would copy each BootDetailType value but leave its inner LCL, UCL
			' and X arrays shared. Calling each element's Clone copies those inner arrays too.
			If B IsNot Nothing Then
				Dim UBnd As Integer = B.GetUpperBound(0)
				ReDim TargetClass.B(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.B(I) = CType(B(I).Clone, BootDetailType)
				Next I
			End If
			' BootDetailType is a structure, so R2 is never Nothing and can be cloned without a
			' test. If R2's own arrays are Nothing, its Clone simply leaves them Nothing.
			TargetClass.R2 = CType(R2.Clone, BootDetailType)
			If YCL IsNot Nothing Then
				Dim UBnd As Integer = YCL.GetUpperBound(0)
				ReDim TargetClass.YCL(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.YCL(I) = CType(YCL(I).Clone, BootDetailType)
				Next I
			End If
			If YPL IsNot Nothing Then
				Dim UBnd As Integer = YPL.GetUpperBound(0)
				ReDim TargetClass.YPL(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.YPL(I) = CType(YPL(I).Clone, BootDetailType)
				Next I
			End If
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Seven single BootDetailType fields plus the YCL and YPL arrays. Its Clone copies the singles
	''' unconditionally and the arrays only when allocated.
	''' </summary>
	<Serializable()> Public Structure LRBootType
		Implements ICloneable

		Public B0 As BootDetailType
		Public B1 As BootDetailType
		Public Bo0 As BootDetailType
		Public Bo1 As BootDetailType
		Public r As BootDetailType
		Public R2 As BootDetailType
		Public S As BootDetailType
		Public YCL() As BootDetailType
		Public YPL() As BootDetailType

		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New LRBootType
			' Each single field is a structure, so it always exists and is cloned directly. The
			' copy's B0 through S end up with their own LCL, UCL and X arrays.
			TargetClass.B0 = CType(B0.Clone, BootDetailType)
			TargetClass.B1 = CType(B1.Clone, BootDetailType)
			TargetClass.Bo0 = CType(Bo0.Clone, BootDetailType)
			TargetClass.Bo1 = CType(Bo1.Clone, BootDetailType)
			TargetClass.r = CType(r.Clone, BootDetailType)
			TargetClass.R2 = CType(R2.Clone, BootDetailType)
			TargetClass.S = CType(S.Clone, BootDetailType)
			If YCL IsNot Nothing Then
				Dim UBnd As Integer = YCL.GetUpperBound(0)
				ReDim TargetClass.YCL(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.YCL(I) = CType(YCL(I).Clone, BootDetailType)
				Next I
			End If
			If YPL IsNot Nothing Then
				Dim UBnd As Integer = YPL.GetUpperBound(0)
				ReDim TargetClass.YPL(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.YPL(I) = CType(YPL(I).Clone, BootDetailType)
				Next I
			End If
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Holds one data row's position, censoring code, times, counts and plotted coordinates, along
	''' with two ConLimType arrays and a Group value typed as Object.
	''' </summary>
	<Serializable()> Public Structure WeibullRowType
		Implements ICloneable

		Public Row As Integer
		Public SortRow As Integer
		Public Censor As Integer
		Public Time As Double
		Public Time0 As Double
		Public Group As Object
		Public GroupNum As Integer
		Public Count As Double
		Public X As Double
		Public Y As Double
		Public Rank As Double
		Public ReverseRank As Double
		Public SurvivalCL() As EquivalenceTests.ConLimType
		Public Hazard() As EquivalenceTests.ConLimType

		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New WeibullRowType
			TargetClass.Row = Row
			TargetClass.SortRow = SortRow
			TargetClass.Censor = Censor
			TargetClass.Time = Time
			TargetClass.Time0 = Time0
			' Group is assigned as it stands: if it holds a reference-type object, original and
			' copy share that object. Only SurvivalCL and Hazard get new arrays.
			TargetClass.Group = Group
			TargetClass.GroupNum = GroupNum
			TargetClass.Count = Count
			TargetClass.X = X
			TargetClass.Y = Y
			TargetClass.Rank = Rank
			TargetClass.ReverseRank = ReverseRank
			' SurvivalCL and Hazard are rebuilt to the same upper bound and filled through each
			' entry's own Clone. A Nothing array is left Nothing.
			If SurvivalCL IsNot Nothing Then
				Dim UBnd As Integer = SurvivalCL.GetUpperBound(0)
				ReDim TargetClass.SurvivalCL(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.SurvivalCL(I) = CType(SurvivalCL(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			If Hazard IsNot Nothing Then
				Dim UBnd As Integer = Hazard.GetUpperBound(0)
				ReDim TargetClass.Hazard(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Hazard(I) = CType(Hazard(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Holds iteration counts, Double matrices (Vc, Vc1, B, F2Int, F3Int), a LikeSearchType,
	''' several single ConLimType values and two ConLimType arrays.
	''' </summary>
	<Serializable()> Public Structure WeibullParmsType
		Implements ICloneable

		Public DeIters As Integer
		Public NwIters As Integer
		Public NwRestarts As Integer
		Public M As Integer
		Public iter As Integer
		Public Vc(,) As Double
		Public Vc1(,) As Double
		Public B(,) As Double
		Public MxLike As LikeSearchType
		Public Shape As EquivalenceTests.ConLimType
		Public Scale As EquivalenceTests.ConLimType
		Public Threshold As EquivalenceTests.ConLimType
		Public F2Int(,) As Double
		Public F3Int(,) As Double
		Public Reliability() As EquivalenceTests.ConLimType
		Public Percentile() As EquivalenceTests.ConLimType
		Public Mean As Double
		Public Variance As Double
		Public median As Double
		Public Mode As Double
		Public A As Double
		Public B1 As Double
		Public P As EquivalenceTests.ConLimType
		Public Q As EquivalenceTests.ConLimType
		Public LogLikelihood As Double

		''' <summary>
		''' Single nested values (MxLike, Shape, Scale, Threshold, P, Q) are always sent through
		''' their own Clone. Matrices are copied with Array.Clone, and the Reliability and
		''' Percentile arrays element by element.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New WeibullParmsType
			TargetClass.DeIters = DeIters
			TargetClass.NwIters = NwIters
			TargetClass.NwRestarts = NwRestarts
			TargetClass.M = M
			TargetClass.iter = iter
			If Vc IsNot Nothing Then
				TargetClass.Vc = CType(Vc.Clone, Double(,))
			End If
			If Vc1 IsNot Nothing Then
				TargetClass.Vc1 = CType(Vc1.Clone, Double(,))
			End If
			If B IsNot Nothing Then
				TargetClass.B = CType(B.Clone, Double(,))
			End If
			' MxLike is copied through LikeSearchType's Clone, so the copy follows whatever
			' duplication that type defines.
			TargetClass.MxLike = CType(MxLike.Clone, LikeSearchType)
			TargetClass.Shape = CType(Shape.Clone, EquivalenceTests.ConLimType)
			TargetClass.Scale = CType(Scale.Clone, EquivalenceTests.ConLimType)
			TargetClass.Threshold = CType(Threshold.Clone, EquivalenceTests.ConLimType)
			If F2Int IsNot Nothing Then
				TargetClass.F2Int = CType(F2Int.Clone, Double(,))
			End If
			If F3Int IsNot Nothing Then
				TargetClass.F3Int = CType(F3Int.Clone, Double(,))
			End If
			If Reliability IsNot Nothing Then
				Dim UBnd As Integer = Reliability.GetUpperBound(0)
				ReDim TargetClass.Reliability(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Reliability(I) = CType(Reliability(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			If Percentile IsNot Nothing Then
				Dim UBnd As Integer = Percentile.GetUpperBound(0)
				ReDim TargetClass.Percentile(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Percentile(I) = CType(Percentile(I).Clone, EquivalenceTests.ConLimType)
				Next I
			End If
			TargetClass.Mean = Mean
			TargetClass.Variance = Variance
			TargetClass.median = median
			TargetClass.Mode = Mode
			TargetClass.A = A
			TargetClass.B1 = B1
			TargetClass.P = CType(P.Clone, EquivalenceTests.ConLimType)
			TargetClass.Q = CType(Q.Clone, EquivalenceTests.ConLimType)
			TargetClass.LogLikelihood = LogLikelihood
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Holds per-group counts, time ranges and censoring totals, together with two WeibullParmsType
	''' records, wPP and wMLE. Cloning a group therefore also clones both parameter records and,
	''' through them, their matrices and ConLimType arrays.
	''' </summary>
	<Serializable()> Public Structure WeibullGroupType
		Implements ICloneable

		Public NumRows() As Integer
		Public SumCount() As Double
		Public TCount As Double
		Public TMn() As Double
		Public TMx() As Double
		Public N As Integer
		Public Nxy As Integer
		Public CensorType As String
		Public SumTotalCount As Double
		Public SumFailedTime As Double
		Public MeanFailedTime As Double
		Public SigmaFailedTime As Double
		Public NumRowsTotal As Integer
		Public NumRowsFail As Integer
		Public NumRowsCensor As Integer
		Public NumRightCensorRows As Integer
		Public NumFailCensorRows As Integer
		Public NumLeftCensorRows As Integer
		Public NumIntCensorRows As Integer
		Public SumLeftCensorCount As Double
		Public SumRightCensorCount As Double
		Public SumFailCensorCount As Double
		Public SumIntCensorCount As Double
		Public NumRowsMissing As Integer
		Public SumFailedCount As Double
		Public SumCensorCount As Double
		Public TMin As Double
		Public TMax As Double
		Public TMinFail As Double
		Public TMaxFail As Double
		Public TMinCensor As Double
		Public TMaxCensor As Double
		Public TMinRCensor As Double
		Public TMaxRCensor As Double
		Public TMinFCensor As Double
		Public TMaxFCensor As Double
		Public TMinLCensor As Double
		Public TMaxLCensor As Double
		Public TMinICensor As Double
		Public TMaxICensor As Double
		Public SumCensorTime As Double
		Public MeanCensorTime As Double
		Public wPP As WeibullParmsType
		Public wMLE As WeibullParmsType
		Public LogLikelihood As Double

		''' <summary>
		''' NumRows, SumCount, TMn and TMx are arrays and are cloned only when present; everything
		''' else is a number or a string and is assigned.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New WeibullGroupType
			If NumRows IsNot Nothing Then
				TargetClass.NumRows = CType(NumRows.Clone, Integer())
			End If
			If SumCount IsNot Nothing Then
				TargetClass.SumCount = CType(SumCount.Clone, Double())
			End If
			TargetClass.TCount = TCount
			If TMn IsNot Nothing Then
				TargetClass.TMn = CType(TMn.Clone, Double())
			End If
			If TMx IsNot Nothing Then
				TargetClass.TMx = CType(TMx.Clone, Double())
			End If
			TargetClass.N = N
			TargetClass.Nxy = Nxy
			TargetClass.CensorType = CensorType
			TargetClass.SumTotalCount = SumTotalCount
			TargetClass.SumFailedTime = SumFailedTime
			TargetClass.MeanFailedTime = MeanFailedTime
			TargetClass.SigmaFailedTime = SigmaFailedTime
			TargetClass.NumRowsTotal = NumRowsTotal
			TargetClass.NumRowsFail = NumRowsFail
			TargetClass.NumRowsCensor = NumRowsCensor
			TargetClass.NumRightCensorRows = NumRightCensorRows
			TargetClass.NumFailCensorRows = NumFailCensorRows
			TargetClass.NumLeftCensorRows = NumLeftCensorRows
			TargetClass.NumIntCensorRows = NumIntCensorRows
			TargetClass.SumLeftCensorCount = SumLeftCensorCount
			TargetClass.SumRightCensorCount = SumRightCensorCount
			TargetClass.SumFailCensorCount = SumFailCensorCount
			TargetClass.SumIntCensorCount = SumIntCensorCount
			TargetClass.NumRowsMissing = NumRowsMissing
			TargetClass.SumFailedCount = SumFailedCount
			TargetClass.SumCensorCount = SumCensorCount
			TargetClass.TMin = TMin
			TargetClass.TMax = TMax
			TargetClass.TMinFail = TMinFail
			TargetClass.TMaxFail = TMaxFail
			TargetClass.TMinCensor = TMinCensor
			TargetClass.TMaxCensor = TMaxCensor
			TargetClass.TMinRCensor = TMinRCensor
			TargetClass.TMaxRCensor = TMaxRCensor
			TargetClass.TMinFCensor = TMinFCensor
			TargetClass.TMaxFCensor = TMaxFCensor
			TargetClass.TMinLCensor = TMinLCensor
			TargetClass.TMaxLCensor = TMaxLCensor
			TargetClass.TMinICensor = TMinICensor
			TargetClass.TMaxICensor = TMaxICensor
			TargetClass.SumCensorTime = SumCensorTime
			TargetClass.MeanCensorTime = MeanCensorTime
			' WeibullParmsType is a structure, so wPP and wMLE always exist and are cloned without
			' a Nothing test. This gives the copy its own Vc, B and other matrices.
			TargetClass.wPP = CType(wPP.Clone, WeibullParmsType)
			TargetClass.wMLE = CType(wMLE.Clone, WeibullParmsType)
			TargetClass.LogLikelihood = LogLikelihood
			Return TargetClass
		End Function

	End Structure

	''' <summary>
	''' Top of the cloning chain: Groups holds WeibullGroupType records, each holding two
	''' WeibullParmsType records. One ChartSettings.Clone call copies that whole tree. Like
	''' NumericBlock, it carries no Serializable attribute.
	''' </summary>
	Public Structure ChartSettings
		Implements ICloneable

		Public TitleText As String
		Public RowLabels() As String
		Public ColumnLabels() As String
		Public GroupLabels() As String
		Public EventCodeCount As Integer
		Public CensoredLabelCount As Integer
		Public MarginLeft As Integer
		Public BlockCount As Integer
		Public HazardZ As Double
		Public XAxisMax As Double
		Public YAxisMin As Double
		Public LineWidth As Integer
		Public FontSize As Integer
		Public GroupLabelMode As Integer
		Public GroupFactorIndex As Integer
		Public CountColumn As Integer
		Public CensorColumn As Integer
		Public ZeroTimeValue As Double
		Public VariableCount As Integer
		Public ShowGrid As Integer
		Public LargestTime As Double
		Public ThresholdFormat As String
		Public KernelType As Integer
		Public BandwidthInPercent As Integer
		Public BandwidthInput As Double
		Public KernelBandwidth As Double
		Public CrossoverProbability As Double
		Public DifferentialWeight As Double
		Public PopulationSize As Integer
		Public StepSpread As Double
		Public MaxGenerations As Integer
		Public FailureLabel As String
		Public RightCensoredLabel As String
		Public LeftCensoredLabel As String
		Public IntervalCensoredLabel As String
		Public IntervalEndColumn As Integer
		Public StepFactor As Double
		Public MaxRestarts As Integer
		Public DerivativeStep As Double
		Public MinValue As Double
		Public MaxValue As Double
		Public FixedSpread As Double
		Public InitialStep As Double
		Public DistributionType As Integer
		Public GroupCount As Integer
		Public RowCount As Integer
		Public CurrentGroup As Integer
		Public PlottingPositionType As Integer
		Public ThresholdTolerance As Double
		Public MaxBisectionSteps As Integer
		Public CenterY As Double
		Public Caption As String
		Public ThresholdMode As Integer
		Public ThresholdFloor As Double
		Public ConfidenceAlpha As Double
		Public ReliabilityCount As Integer
		Public TickValues() As Double
		Public PercentileCount As Integer
		Public PercentileLevels() As Double
		Public ShowRefLines As Integer
		Public RefLineValues() As Double
		''' <summary>
		''' Each entry is a full WeibullGroupType, copied in Clone through its own Clone rather than
		''' as one block.
		''' </summary>
		Public Groups() As WeibullGroupType
		Public HazardMax As Double
		Public HazardMin As Double
		Public HazardBoundMin As Double
		Public HazardBoundMax As Double
		Public MaxIterations As Integer
		Public ConvergenceTolerance As Double
		''' <summary>
		''' Brackets are needed because Step is a reserved word in Visual Basic. They must be kept
		''' wherever the field is named, as in Clone.
		''' </summary>
		Public [Step] As Double
		Public Width As Double
		Public MinTime As Double
		Public MaxTime As Double
		Public MaxEventTime As Double
		Public TimeRangeStarted As Integer
		Public AssignedRowCount As Integer
		Public EstimateIndex As Integer
		Public LowerBound As Double
		Public UpperBound As Double
		Public MeanValue As Double
		Public StdDev As Double
		Public TimeTransform As Integer
		Public RegressXOnY As Integer
		Public LowerLimit As Double
		Public UpperLimit As Double

		''' <summary>
		''' Friend, like most Clone methods here. The label arrays, TickValues, PercentileLevels and
		''' RefLineValues are copied with Array.Clone, and Groups is copied element by element.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New ChartSettings
			TargetClass.TitleText = TitleText
			If RowLabels IsNot Nothing Then
				TargetClass.RowLabels = CType(RowLabels.Clone, String())
			End If
			If ColumnLabels IsNot Nothing Then
				TargetClass.ColumnLabels = CType(ColumnLabels.Clone, String())
			End If
			If GroupLabels IsNot Nothing Then
				TargetClass.GroupLabels = CType(GroupLabels.Clone, String())
			End If
			TargetClass.EventCodeCount = EventCodeCount
			TargetClass.CensoredLabelCount = CensoredLabelCount
			TargetClass.MarginLeft = MarginLeft
			TargetClass.BlockCount = BlockCount
			TargetClass.HazardZ = HazardZ
			TargetClass.XAxisMax = XAxisMax
			TargetClass.YAxisMin = YAxisMin
			TargetClass.LineWidth = LineWidth
			TargetClass.FontSize = FontSize
			TargetClass.GroupLabelMode = GroupLabelMode
			TargetClass.GroupFactorIndex = GroupFactorIndex
			TargetClass.CountColumn = CountColumn
			TargetClass.CensorColumn = CensorColumn
			TargetClass.ZeroTimeValue = ZeroTimeValue
			TargetClass.VariableCount = VariableCount
			TargetClass.ShowGrid = ShowGrid
			TargetClass.LargestTime = LargestTime
			TargetClass.ThresholdFormat = ThresholdFormat
			TargetClass.KernelType = KernelType
			TargetClass.BandwidthInPercent = BandwidthInPercent
			TargetClass.BandwidthInput = BandwidthInput
			TargetClass.KernelBandwidth = KernelBandwidth
			TargetClass.CrossoverProbability = CrossoverProbability
			TargetClass.DifferentialWeight = DifferentialWeight
			TargetClass.PopulationSize = PopulationSize
			TargetClass.StepSpread = StepSpread
			TargetClass.MaxGenerations = MaxGenerations
			TargetClass.FailureLabel = FailureLabel
			TargetClass.RightCensoredLabel = RightCensoredLabel
			TargetClass.LeftCensoredLabel = LeftCensoredLabel
			TargetClass.IntervalCensoredLabel = IntervalCensoredLabel
			TargetClass.IntervalEndColumn = IntervalEndColumn
			TargetClass.StepFactor = StepFactor
			TargetClass.MaxRestarts = MaxRestarts
			TargetClass.DerivativeStep = DerivativeStep
			TargetClass.MinValue = MinValue
			TargetClass.MaxValue = MaxValue
			TargetClass.FixedSpread = FixedSpread
			TargetClass.InitialStep = InitialStep
			TargetClass.DistributionType = DistributionType
			TargetClass.GroupCount = GroupCount
			TargetClass.RowCount = RowCount
			TargetClass.CurrentGroup = CurrentGroup
			TargetClass.PlottingPositionType = PlottingPositionType
			TargetClass.ThresholdTolerance = ThresholdTolerance
			TargetClass.MaxBisectionSteps = MaxBisectionSteps
			TargetClass.CenterY = CenterY
			TargetClass.Caption = Caption
			TargetClass.ThresholdMode = ThresholdMode
			TargetClass.ThresholdFloor = ThresholdFloor
			TargetClass.ConfidenceAlpha = ConfidenceAlpha
			TargetClass.ReliabilityCount = ReliabilityCount
			If TickValues IsNot Nothing Then
				TargetClass.TickValues = CType(TickValues.Clone, Double())
			End If
			TargetClass.PercentileCount = PercentileCount
			If PercentileLevels IsNot Nothing Then
				TargetClass.PercentileLevels = CType(PercentileLevels.Clone, Double())
			End If
			TargetClass.ShowRefLines = ShowRefLines
			If RefLineValues IsNot Nothing Then
				TargetClass.RefLineValues = CType(RefLineValues.Clone, Double())
			End If
			' With two groups, UBnd is 1, ReDim Groups(1) makes two slots, and each is filled with
			' that group's deep copy, including its wPP and wMLE records.
			If Groups IsNot Nothing Then
				Dim UBnd As Integer = Groups.GetUpperBound(0)
				ReDim TargetClass.Groups(UBnd)
				Dim I As Integer
				For I = 0 To UBnd
					TargetClass.Groups(I) = CType(Groups(I).Clone, WeibullGroupType)
				Next I
			End If
			TargetClass.HazardMax = HazardMax
			TargetClass.HazardMin = HazardMin
			TargetClass.HazardBoundMin = HazardBoundMin
			TargetClass.HazardBoundMax = HazardBoundMax
			TargetClass.MaxIterations = MaxIterations
			TargetClass.ConvergenceTolerance = ConvergenceTolerance
			TargetClass.[Step] = [Step]
			TargetClass.Width = Width
			TargetClass.MinTime = MinTime
			TargetClass.MaxTime = MaxTime
			TargetClass.MaxEventTime = MaxEventTime
			TargetClass.TimeRangeStarted = TimeRangeStarted
			TargetClass.AssignedRowCount = AssignedRowCount
			TargetClass.EstimateIndex = EstimateIndex
			TargetClass.LowerBound = LowerBound
			TargetClass.UpperBound = UpperBound
			TargetClass.MeanValue = MeanValue
			TargetClass.StdDev = StdDev
			TargetClass.TimeTransform = TimeTransform
			TargetClass.RegressXOnY = RegressXOnY
			TargetClass.LowerLimit = LowerLimit
			TargetClass.UpperLimit = UpperLimit
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Holds settings, counts, display flags and Double arrays. With no nested record arrays, each
	''' of its six arrays is copied with a single Array.Clone.
	''' </summary>
	<Serializable()> Public Structure RoseType
		Implements ICloneable

		Public CAlpha As Double
		Public CAlphaStr As String
		Public HAlpha As Double
		Public CircleRefPosition As Double
		Public ClockWise As Integer
		Public Deg0 As Double
		Public Deg360 As Double
		Public DataType As Integer
		Public Factor As Double
		Public FTest() As Double ' F Test values.
		Public FTestProb() As Double ' F Test probabilities.
		Public GroupType As Integer
		Public GroupVar As Integer
		Public GroupVarName As String
		Public Kappa0 As Double
		Public KappaTest() As Double
		Public KappaProb() As Double
		Public MaxCount As Integer
		Public MaxPCount As Integer
		Public MaxPGCount As Integer
		Public HeadingVar As String
		Public HeadingGrp As String
		Public NumPositions As Integer
		Public NumPairs As Integer
		Public NumGroups As Integer
		Public NumRows As Integer
		Public NumYs As Integer
		Public NumPetals As Integer
		Public N As Integer
		Public NRowsAll As Integer
		Public Offset As Double
		Public PlotObjects As Integer
		Public PetalSpace As Double
		Public RoseRadius As Double
		Public HistoRadius As Double
		Public ShowHypo As Integer
		Public ShowSummary As Integer
		Public ShowVonMises As Integer
		Public ShowGOF As Integer
		Public ShowVar As Integer
		Public ShowRose As Integer
		Public ShowRoses As Integer
		Public ShowMeans As Integer
		Public ShowNotes As Integer
		Public ShowCorr As Integer
		''' <summary>
		''' Clone copies Theta0, Theta0D and Theta0R as three stored values. It does not derive one
		''' from another, so a caller that changes one must keep the others consistent.
		''' </summary>
		Public Theta0 As Double ' Theoretical Mean Angle in the proper units.
		Public Theta0D As Double ' Theoretical Mean Angle in Degrees.
		Public Theta0R As Double ' Theoretical Mean Angle in Radians.
		Public USValue() As Double ' Watson U Statistic critical values.
		Public USProb() As Double ' Watson U Statistic probabilities.

		''' <summary>
		''' Scalars and strings are assigned. FTest, FTestProb, KappaTest, KappaProb, USValue and
		''' USProb are cloned only when not Nothing.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim TargetClass As New RoseType
			TargetClass.CAlpha = CAlpha
			TargetClass.CAlphaStr = CAlphaStr
			TargetClass.HAlpha = HAlpha
			TargetClass.CircleRefPosition = CircleRefPosition
			TargetClass.ClockWise = ClockWise
			TargetClass.Deg0 = Deg0
			TargetClass.Deg360 = Deg360
			TargetClass.DataType = DataType
			TargetClass.Factor = Factor
			If FTest IsNot Nothing Then
				TargetClass.FTest = CType(FTest.Clone, Double())
			End If
			If FTestProb IsNot Nothing Then
				TargetClass.FTestProb = CType(FTestProb.Clone, Double())
			End If
			TargetClass.GroupType = GroupType
			TargetClass.GroupVar = GroupVar
			TargetClass.GroupVarName = GroupVarName
			TargetClass.Kappa0 = Kappa0
			If KappaTest IsNot Nothing Then
				TargetClass.KappaTest = CType(KappaTest.Clone, Double())
			End If
			If KappaProb IsNot Nothing Then
				TargetClass.KappaProb = CType(KappaProb.Clone, Double())
			End If
			TargetClass.MaxCount = MaxCount
			TargetClass.MaxPCount = MaxPCount
			TargetClass.MaxPGCount = MaxPGCount
			TargetClass.HeadingVar = HeadingVar
			TargetClass.HeadingGrp = HeadingGrp
			TargetClass.NumPositions = NumPositions
			TargetClass.NumPairs = NumPairs
			TargetClass.NumGroups = NumGroups
			TargetClass.NumRows = NumRows
			TargetClass.NumYs = NumYs
			TargetClass.NumPetals = NumPetals
			TargetClass.N = N
			TargetClass.NRowsAll = NRowsAll
			TargetClass.Offset = Offset
			TargetClass.PlotObjects = PlotObjects
			TargetClass.PetalSpace = PetalSpace
			TargetClass.RoseRadius = RoseRadius
			TargetClass.HistoRadius = HistoRadius
			TargetClass.ShowHypo = ShowHypo
			TargetClass.ShowSummary = ShowSummary
			TargetClass.ShowVonMises = ShowVonMises
			TargetClass.ShowGOF = ShowGOF
			TargetClass.ShowVar = ShowVar
			TargetClass.ShowRose = ShowRose
			TargetClass.ShowRoses = ShowRoses
			TargetClass.ShowMeans = ShowMeans
			TargetClass.ShowNotes = ShowNotes
			TargetClass.ShowCorr = ShowCorr
			TargetClass.Theta0 = Theta0
			TargetClass.Theta0D = Theta0D
			TargetClass.Theta0R = Theta0R
			If USValue IsNot Nothing Then
				TargetClass.USValue = CType(USValue.Clone, Double())
			End If
			If USProb IsNot Nothing Then
				TargetClass.USProb = CType(USProb.Clone, Double())
			End If
			Return TargetClass
		End Function
	End Structure

	''' <summary>
	''' Every field is a Double, an Integer or a String, so a memberwise copy already gives a fully
	''' independent value, as with HypoType.
	''' </summary>
	<Serializable()> Public Structure RoseDataType
		Implements ICloneable

		Public Cos As Double
		Public CosOff As Double
		Public Cos0 As Double
		Public Count As Integer
		Public Degree As Double
		Public Group As Integer
		Public Radian As Double
		Public Sin As Double
		Public Sin0 As Double
		Public SinOff As Double
		Public ValueStr As String
		Public Value As Double

		''' <summary>
		''' MemberwiseClone works on a boxed copy of this structure. DirectCast unboxes it and
		''' Return reboxes it as Object, so callers convert the result back to RoseDataType.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Return DirectCast(MemberwiseClone(), RoseDataType)
		End Function
	End Structure
End Module
End Namespace
