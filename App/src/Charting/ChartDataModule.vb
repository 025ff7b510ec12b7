' Declares serializable value types that carry chart settings and computed results: line-plot
' options, hazard-ratio records, per-row and whole-analysis KM data, per-segment statistics,
' row-range selections and two large quality-control parameter sets. Each type pairs public fields
' with a Clone that fills a new default instance field by field. Clone copies each array that is
' not Nothing with Array.Clone, copies arrays of structures one element at a time, and passes
' nested structures to their own Clone. A caller can then change the copy's arrays without
' touching the arrays still held by the source. Clone returns Object, so callers cast the result
' back with CType, as the outer types do for LPP, CalcRows and ChartRows.
Namespace Charting
    Partial Module ChartDataModule

#Region "     KM Module      "

        ''' <summary>
        ''' Line-plot settings: axis ranges, labels, a group count, and per-group colour, width and
        ''' line-type arrays. Because this is a Structure, a plain assignment copies the numbers and
        ''' strings but leaves both copies pointing at the same ProbDistFlag, GroupClr, GroupLnWd
        ''' and GroupLnType arrays. Clone is the way to get arrays that the copy owns. KMType keeps
        ''' one of these in LPP and clones it along with the rest of its state.
        ''' </summary>
        <Serializable()> Public Structure LinePlotParmsType
            Implements ICloneable
            Public Censor As Integer
            Public PType As Integer
            ''' <summary>
            ''' Array field that may be Nothing. When it is, Clone leaves the copy's field Nothing
            ''' as well rather than creating an empty array.
            ''' </summary>
            Public ProbDistFlag() As Integer
            Public WhichFlag As Integer
            Public obscount As Integer
            Public ReportSubTitle As String
            Public YMin As Double
            Public YMax As Double
            Public XMin As Double
            Public XMax As Double
            Public PlotSubtitle As String
            Public YLab As String
            Public XLab As String
            Public GLab As String
            Public ZLab As String ' Stratum Label
            Public MLab As String ' Method Label
            ''' <summary>
            ''' Kept apart from the three group arrays. Clone copies it as stored and never compares
            ''' it with the lengths of GroupClr, GroupLnWd or GroupLnType, so any agreement between
            ''' them is up to the code that fills this structure.
            ''' </summary>
            Public NumGroups As Integer
            Public GroupClr() As Integer
            Public GroupLnWd() As Integer
            Public GroupLnType() As Integer
            Public ProbClr As Integer
            Public ProbLnWd As Integer
            Public NumSurvivors As Integer
            Public Program As Integer
            Public Showruns As Integer
            Public RowVarSkip As Integer
#Region "     Clone To Object Function     "

            ''' <summary>
            ''' Starts from a default instance, where numbers are zero and strings and arrays are
            ''' Nothing, and assigns every field onto it. Numbers and strings are assigned directly.
            ''' Strings are immutable, so sharing the same string object cannot let one copy change
            ''' the other's text. The result is returned boxed as Object.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X As New LinePlotParmsType

                X.Censor = Censor
                X.PType = PType
                ' The Nothing test is required because calling Clone on a Nothing array throws
                ' NullReferenceException. Array.Clone makes a shallow copy, and for an Integer
                ' array that is a full, independent copy of the values. The Object it returns is
                ' converted back to Integer() implicitly.
                If Not ProbDistFlag Is Nothing Then
                    X.ProbDistFlag = ProbDistFlag.Clone
                End If
                X.WhichFlag = WhichFlag
                X.obscount = obscount
                X.ReportSubTitle = ReportSubTitle
                X.YMin = YMin
                X.YMax = YMax
                X.XMin = XMin
                X.XMax = XMax
                X.PlotSubtitle = PlotSubtitle
                X.YLab = YLab
                X.XLab = XLab
                X.GLab = GLab
                X.ZLab = ZLab
                X.MLab = MLab
                X.NumGroups = NumGroups
                ' Each group array is copied only when it exists. For example, a three-entry
                ' GroupClr becomes a new three-entry array, so setting X.GroupClr(0) afterwards
                ' leaves the source's first entry as it was.
                If Not GroupClr Is Nothing Then
                    X.GroupClr = GroupClr.Clone
                End If
                If Not GroupLnWd Is Nothing Then
                    X.GroupLnWd = GroupLnWd.Clone
                End If
                If Not GroupLnType Is Nothing Then
                    X.GroupLnType = GroupLnType.Clone
                End If
                X.ProbClr = ProbClr
                X.ProbLnWd = ProbLnWd
                X.NumSurvivors = NumSurvivors
                X.Program = Program
                X.Showruns = Showruns
                X.RowVarSkip = RowVarSkip
                ' X is boxed on return. Callers unbox it with CType(..., LinePlotParmsType), which
                ' is what KMType.Clone does for its LPP field.
                Return X

            End Function

            ''' <summary>
            ''' Private explicit implementation of ICloneable.Clone. Direct calls on the structure
            ''' reach the Friend Clone instead. A call through an ICloneable reference boxes the
            ''' structure first, then runs the same field-by-field copy and returns that result.
            ''' </summary>
            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region
        End Structure

        ''' <summary>
        ''' Hazard figures for a two-group comparison: observed and expected values per group, two
        ''' ratios, a variance, two hypothesis-test records and four confidence-limit records. Its
        ''' single Clone is Public and also serves as the ICloneable.Clone implementation. KMRowType
        ''' holds an array of these in HR, and KMType holds a grid of them in HazardStrata.
        ''' </summary>
        <Serializable()> Public Structure HazRatType
            Implements ICloneable
            Public ObservedA As Double ' Observed DieCount in Group 1
            Public ObservedB As Double ' observed Die count in group 2
            Public ExpectedA As Double
            Public ExpectedB As Double
            Public HazardRatioA As Double
            Public HazardRatioB As Double
            Public Variance As Double
            Public CsCmHypothesis As StatisticalRecords.HypoType ' classic Chi-square test
            Public CsMhHypothesis As StatisticalRecords.HypoType ' chi-square on Mantel-Haenszel adj score
            Public LRatioCM As EquivalenceTests.ConLimType ' log of odds ratio confidence limits (CL) for classic test
            Public RatioCM As EquivalenceTests.ConLimType ' odds ratio cl
            Public LRatioMH As EquivalenceTests.ConLimType ' log of odds ratio cl fo Mantel-Haenszel
            Public RatioMH As EquivalenceTests.ConLimType ' odds ratio cl of Mantel-Haenszel

            ''' <summary>
            ''' The seven Doubles are copied by value. The six nested records are each passed
            ''' through their own Clone, so how deep those copies go depends on HypoType and
            ''' ConLimType. Their results are assigned without an explicit CType, which relies on
            ''' implicit conversion from Object.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim X As New HazRatType

                X.ObservedA = ObservedA
                X.ObservedB = ObservedB
                X.ExpectedA = ExpectedA
                X.ExpectedB = ExpectedB
                X.HazardRatioA = HazardRatioA
                X.HazardRatioB = HazardRatioB
                X.Variance = Variance
                X.CsCmHypothesis = CsCmHypothesis.Clone
                X.CsMhHypothesis = CsMhHypothesis.Clone
                X.LRatioCM = LRatioCM.Clone
                X.RatioCM = RatioCM.Clone
                X.LRatioMH = LRatioMH.Clone
                X.RatioMH = RatioMH.Clone
                Return X

            End Function
        End Structure

        ''' <summary>
        ''' One row of KM output: event time and start time, a count, risk, death, survival and
        ''' hazard increments, confidence limits in ST and HT, and per-row hazard-ratio and z-value
        ''' arrays. Group is typed Object and Clone assigns it directly, so any reference-type
        ''' object it holds is shared by both copies.
        ''' </summary>
        <System.Serializable()> _
        Public Structure KMRowType
            Implements System.ICloneable

            Public Censor As Integer ' row
            Public Count As Double
            Public DeathIncrement As Double
            Public Group As Object
            Public GroupNum As Integer ' which group
            Public HazardIncrement As Double ' Cumulative hazard function
            ''' <summary>
            ''' Array of structures. Clone copies it element by element rather than with
            ''' Array.Clone, so each HazRatType's nested records go through HazRatType.Clone instead
            ''' of being copied as plain values.
            ''' </summary>
            Public HR() As HazRatType ' hazard ratios
            Public HT As EquivalenceTests.ConLimType ' Cumulative haazrd rate Control limits
            Public RiskIncrement As Double ' Risk set
            Public Risk As Double ' Risk
            Public SurvivalIncrement As Double
            Public ST As EquivalenceTests.ConLimType
            Public Time As Double
            Public Time0 As Double
            Public ZValues() As Double
            ''' <summary>
            ''' Two-dimensional array. Array.Clone keeps both dimensions and their bounds, so the
            ''' copy has the same shape as the source.
            ''' </summary>
            Public ZScores(,) As Double
            ''' <summary>
            ''' Public, and it is itself the ICloneable.Clone implementation, so direct calls and
            ''' interface calls run the same code. Fields are copied onto a default instance, and
            ''' the result is returned boxed.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim X As New KMRowType

                X.Censor = Censor
                X.Count = Count
                X.DeathIncrement = DeathIncrement
                ' Assigned by reference only; nothing inside Group is cloned.
                X.Group = Group
                X.GroupNum = GroupNum
                X.HazardIncrement = HazardIncrement
                If Not HR Is Nothing Then
                    ' GetUpperBound(0) is Length - 1. With four ratios, UB0 = 3, and indexes 0
                    ' through 3 are each cloned. An empty but non-Nothing HR gives -1, so ReDim
                    ' X.HR(-1) makes an empty array and the loop never runs, which keeps the copy
                    ' empty rather than Nothing.
                    Dim UB0 As Integer = HR.GetUpperBound(0)
                    ReDim X.HR(UB0)
                    Dim I As Integer
                    For I = 0 To UB0
                        ' CType unboxes the Object that HazRatType.Clone returns, so each slot of
                        ' the new array receives its own copy.
                        X.HR(I) = CType(HR(I).Clone, HazRatType)
                    Next
                End If
                ' HT and ST are cloned without a Nothing test, unlike the array fields. The Object
                ' each Clone returns is cast back with CType before it is stored.
                X.HT = CType(HT.Clone, EquivalenceTests.ConLimType)
                X.RiskIncrement = RiskIncrement
                X.Risk = Risk
                X.SurvivalIncrement = SurvivalIncrement
                X.ST = CType(ST.Clone, EquivalenceTests.ConLimType)
                X.Time = Time
                X.Time0 = Time0
                ' Single-dimension Double array. Array.Clone gives the copy its own values, and
                ' the copy keeps Nothing when the source has none.
                If Not ZValues Is Nothing Then
                    X.ZValues = ZValues.Clone
                End If
                If Not ZScores Is Nothing Then
                    X.ZScores = ZScores.Clone
                End If

                Return X

            End Function
        End Structure

        ''' <summary>
        ''' Whole-analysis KM state: column positions and names for the time, start-time, censor,
        ''' frequency and group variables, format strings, alpha settings, per-group arrays, hazard
        ''' matrices and limits, plot settings in LPP, percentiles, relative times and z-score
        ''' arrays. Its Clone rebuilds every array and every directly nested structure. Changes made
        ''' through the copy to those arrays therefore do not reach the source's arrays.
        ''' </summary>
        <Serializable()> Public Structure KMType
            Implements ICloneable
            Public BandWidth As Double
            Public BandWidthAmt As Double
            Public BandWidthType As Integer
            Public CensorPos As Integer
            Public CensorName As String
            Public CensorVar As Integer
            Public CCensor As String
            Public CFail As String
            Public CLAlpha As Double
            Public CLAlphaStr As String
            Public CL_Type As Integer
            ''' <summary>
            ''' CsValues and CSProb are separate Double arrays. Clone copies each one on its own, so
            ''' if only one of them is Nothing, only that one is Nothing in the copy.
            ''' </summary>
            Public CsValues() As Double
            Public CSProb() As Double
            Public DoubleFlag As Integer
            Public FlipCons As Double
            Public FmtTime As String
            Public FmtChi2 As String
            Public FmtPct As String
            Public FmtRatio As String
            Public FormError As String
            Public FreqName As String
            Public FreqPos As Integer
            Public FreqVar As Integer
            Public GroupCount As Integer
            ''' <summary>
            ''' Object array. Array.Clone copies only the element references, so the copy and the
            ''' source point at the same objects held in the elements.
            ''' </summary>
            Public Group() As Object
            ''' <summary>
            ''' String array. Array.Clone copies references to immutable strings, so the copy
            ''' behaves as fully independent. GroupLastObs and GOrder beside it are Integer arrays
            ''' and are copied by value.
            ''' </summary>
            Public GroupLabels() As String
            Public GroupLastObs() As Integer
            Public GroupName As String
            Public GroupPos As Integer
            Public GroupVar As Integer
            Public GOrder() As Integer
            ''' <summary>
            ''' Grid of structures that Clone copies cell by cell, with the same upper bounds in
            ''' both dimensions.
            ''' </summary>
            Public HazardStrata(,) As HazRatType 'hazard ratio confidence intervals
            Public HazardCLMax As Double
            Public HazardCLMin As Double
            Public HazardMax As Double
            Public HazardMin As Double
            Public HazardVarType As Integer
            ''' <summary>
            ''' Two-dimensional Double array, like HRCLU, HRCLL, HRV and the four HazNP arrays. For
            ''' each of them, one Array.Clone call copies both the values and the bounds.
            ''' </summary>
            Public HR(,) As Double
            Public HRCLU(,) As Double
            Public HRCLL(,) As Double
            Public HRV(,) As Double
            Public HazNP(,) As Double
            Public HazNPCLU(,) As Double
            Public HazNPCLL(,) As Double
            Public HazNPV(,) As Double
            Public HigherTimeScale As Double
            Public IndPlots As Integer
            Public Kernel As Integer
            ''' <summary>
            ''' Five title records. Clone copies each through DistTitleType.Clone without a Nothing
            ''' test and casts the result back with CType.
            ''' </summary>
            Public LFailure As DistTitleType
            Public LFailureTime As DistTitleType
            Public LHazardFunction As DistTitleType
            Public LHazardRate As DistTitleType
            Public LSurvival As DistTitleType
            ''' <summary>
            ''' Nested line-plot settings. Clone passes this through LinePlotParmsType.Clone, so the
            ''' copy's group colour, width and line-type arrays are not shared with the source.
            ''' </summary>
            Public LPP As LinePlotParmsType
            Public LowerTimeScale As Double
            Public Max As Double
            Public MaxColUsed As Integer
            Public MaxHazardRate As Double
            Public MaxHazardRateCL As Double
            Public MaxX As Double
            Public MaxY As Double 'User specified max for sim plos and QQPlots
            Public Method As Integer
            Public MedianLifes() As Double
            Public Min As Double
            Public MinHazardRate As Double
            Public MinHazardRateCL As Double
            Public MinRelChange As Double
            Public MinX As Double
            Public MinY As Double
            Public MeanPoint As Double
            Public N As Integer
            Public NDMaxX As Double
            Public Nobs As Integer
            Public NMC As Integer
            Public NumGroups As Integer
            ''' <summary>
            ''' NumMedianLifes, NumPercentiles and NumRelTimes are stored counts. Clone copies them
            ''' as they are and does not derive them from the lengths of MedianLifes, Percentiles or
            ''' RelTimes.
            ''' </summary>
            Public NumMedianLifes As Integer
            Public NumPercentiles As Integer
            Public NumRelTimes As Integer
            Public NumRowsCensor As Integer
            Public NumRowsFail As Integer
            Public NumTests As Integer
            Public NumVars As Integer
            Public OverAllMax As Double
            Public PlotSize As Integer
            Public RandProb() As Double
            Public RelTimes() As Double
            ''' <summary>
            ''' Nested storage record that Clone copies through StatTypes.StorageType.Clone and
            ''' casts back.
            ''' </summary>
            Public StorageInfo As StatTypes.StorageType
            Public SmoothTimeScale As Double
            Public Percentiles() As Double ' used 0 to 1
            Public DescPercentiles() As Double ' used to store 1 to 99
            Public SumRowsCensor As Double
            Public SumRowsFail As Double
            Public TimeName As String
            Public TimePos As Integer
            Public TimeVar As Integer
            Public Time0Min As Double
            Public Time0Name As String
            Public Time0Pos As Integer
            Public Time0Var As Integer
            Public TMax As Double
            Public TMaxCensor As Double
            Public TMaxFail As Double
            Public TMin As Double
            Public TMinCensor As Double
            Public TMinFail As Double
            Public TMinMaxFlag As Integer
            Public UnKnownType As Integer
            Public ValueLabels As Integer
            ''' <summary>
            ''' Vars, ValueTypes and KMGroups are arrays of types that have their own Clone. The
            ''' KMType copy rebuilds each of them element by element instead of sharing element
            ''' values.
            ''' </summary>
            Public Vars() As StatisticalTypes.FactorType
            Public ValueTypes() As ValueModule.ValueType
            Public KMGroups() As KMGroupType
            Public ZAlpha As Double
            Public ZMatrix(,) As Double
            ''' <summary>
            ''' Three-dimensional array. Array.Clone keeps all three bounds in the copy.
            ''' </summary>
            Public ZScoreCube(,,) As Double ' standardized risks for plotting


#Region "     Clone To Object Function     "

            ''' <summary>
            ''' Copies fields onto a default instance in three ways. Numbers, strings and flags are
            ''' assigned directly. Arrays of numbers, strings or Object are copied with one
            ''' Array.Clone. Arrays of structures (HazardStrata, Vars, ValueTypes, KMGroups) are
            ''' rebuilt one element at a time through each element's Clone. Single nested structures
            ''' are cloned and cast back with CType.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X As New KMType

                X.BandWidth = BandWidth
                X.BandWidthAmt = BandWidthAmt
                X.BandWidthType = BandWidthType
                X.CensorPos = CensorPos
                X.CensorName = CensorName
                X.CensorVar = CensorVar
                X.CCensor = CCensor
                X.CFail = CFail
                X.CLAlpha = CLAlpha
                X.CLAlphaStr = CLAlphaStr
                X.CL_Type = CL_Type
                ' Each array is copied only when it is not Nothing. A Nothing array stays Nothing
                ' in the copy because the new instance starts with every array unset.
                If Not CsValues Is Nothing Then
                    X.CsValues = CsValues.Clone
                End If
                If Not CSProb Is Nothing Then
                    X.CSProb = CSProb.Clone
                End If
                X.DoubleFlag = DoubleFlag
                X.FlipCons = FlipCons
                X.FmtTime = FmtTime
                X.FmtChi2 = FmtChi2
                X.FmtPct = FmtPct
                X.FmtRatio = FmtRatio
                X.FormError = FormError
                X.FreqName = FreqName
                X.FreqPos = FreqPos
                X.FreqVar = FreqVar
                X.GroupCount = GroupCount
                ' Shallow copy: the new Object array holds the same element references as the
                ' source.
                If Not Group Is Nothing Then
                    X.Group = Group.Clone
                End If

                If Not GroupLabels Is Nothing Then
                    X.GroupLabels = GroupLabels.Clone
                End If
                If Not GroupLastObs Is Nothing Then
                    X.GroupLastObs = GroupLastObs.Clone
                End If
                X.GroupName = GroupName
                X.GroupPos = GroupPos
                X.GroupVar = GroupVar
                If Not GOrder Is Nothing Then
                    X.GOrder = GOrder.Clone
                End If
                If Not HazardStrata Is Nothing Then
                    ' The copy gets the same upper bounds as the source in both dimensions. A grid
                    ' with upper bounds 2 and 1 (three by two) gives UB0 = 2 and UB1 = 1, so six
                    ' cells are cloned. If a dimension has length zero, its bound is -1 and the
                    ' loops do nothing.
                    Dim UB0 As Integer = HazardStrata.GetUpperBound(0)
                    Dim UB1 As Integer = HazardStrata.GetUpperBound(1)
                    ReDim X.HazardStrata(UB0, UB1)
                    Dim I, J As Integer
                    For I = 0 To UB0
                        For J = 0 To UB1
                            ' Each cell goes through HazRatType.Clone and is unboxed with CType
                            ' before it is stored.
                            X.HazardStrata(I, J) = CType(HazardStrata(I, J).Clone, HazRatType)
                        Next
                    Next
                End If

                X.HazardCLMax = HazardCLMax
                X.HazardCLMin = HazardCLMin
                X.HazardMax = HazardMax
                X.HazardMin = HazardMin
                X.HazardVarType = HazardVarType
                ' The eight two-dimensional Double arrays (HR, HRCLU, HRCLL, HRV and the HazNP
                ' set) each get an independent copy with the same bounds, or stay Nothing.
                If Not HR Is Nothing Then
                    X.HR = HR.Clone
                End If
                If Not HRCLU Is Nothing Then
                    X.HRCLU = HRCLU.Clone
                End If
                If Not HRCLL Is Nothing Then
                    X.HRCLL = HRCLL.Clone
                End If
                If Not HRV Is Nothing Then
                    X.HRV = HRV.Clone
                End If
                If Not HazNP Is Nothing Then
                    X.HazNP = HazNP.Clone
                End If
                If Not HazNPCLU Is Nothing Then
                    X.HazNPCLU = HazNPCLU.Clone
                End If
                If Not HazNPCLL Is Nothing Then
                    X.HazNPCLL = HazNPCLL.Clone
                End If
                If Not HazNPV Is Nothing Then
                    X.HazNPV = HazNPV.Clone
                End If
                X.HigherTimeScale = HigherTimeScale
                X.IndPlots = IndPlots
                X.Kernel = Kernel
                ' The title records are cloned without a Nothing test, in the same way as the
                ' other nested structures below.
                X.LFailure = CType(LFailure.Clone, DistTitleType)
                X.LFailureTime = CType(LFailureTime.Clone, DistTitleType)
                X.LHazardFunction = CType(LHazardFunction.Clone, DistTitleType)
                X.LHazardRate = CType(LHazardRate.Clone, DistTitleType)
                X.LSurvival = CType(LSurvival.Clone, DistTitleType)
                ' LPP goes through LinePlotParmsType.Clone, which copies its own arrays, so the
                ' nested plot settings are fully separate in the copy.
                X.LPP = CType(LPP.Clone, LinePlotParmsType)
                X.LowerTimeScale = LowerTimeScale
                X.Max = Max
                X.MaxColUsed = MaxColUsed
                X.MaxHazardRate = MaxHazardRate
                X.MaxHazardRateCL = MaxHazardRateCL
                X.MaxX = MaxX
                X.MaxY = MaxY
                X.Method = Method

                ' MedianLifes is copied as a new Double array. NumMedianLifes is copied separately
                ' below, with no check against this array's length.
                If Not MedianLifes Is Nothing Then
                    X.MedianLifes = MedianLifes.Clone
                End If
                X.Min = Min
                X.MinHazardRate = MinHazardRate
                X.MinHazardRateCL = MinHazardRateCL
                X.MinRelChange = MinRelChange
                X.MinX = MinX
                X.MinY = MinY
                X.MeanPoint = MeanPoint
                X.N = N
                X.NDMaxX = NDMaxX
                X.Nobs = Nobs
                X.NMC = NMC
                X.NumGroups = NumGroups
                X.NumMedianLifes = NumMedianLifes
                X.NumPercentiles = NumPercentiles
                X.NumRelTimes = NumRelTimes
                X.NumRowsCensor = NumRowsCensor
                X.NumRowsFail = NumRowsFail
                X.NumTests = NumTests
                X.NumVars = NumVars
                X.OverAllMax = OverAllMax
                X.PlotSize = PlotSize

                ' Single-line form of the same Nothing guard used for the other arrays.
                If Not RandProb Is Nothing Then X.RandProb = RandProb.Clone
                If Not RelTimes Is Nothing Then
                    X.RelTimes = RelTimes.Clone
                End If
                ' StorageInfo is cloned and cast back like the other nested records.
                X.StorageInfo = CType(StorageInfo.Clone, StatTypes.StorageType)
                X.SmoothTimeScale = SmoothTimeScale
                ' Percentiles and DescPercentiles are copied independently of each other and of
                ' NumPercentiles.
                If Not Percentiles Is Nothing Then
                    X.Percentiles = Percentiles.Clone
                End If
                If Not DescPercentiles Is Nothing Then
                    X.DescPercentiles = DescPercentiles.Clone
                End If

                X.SumRowsCensor = SumRowsCensor
                X.SumRowsFail = SumRowsFail
                X.TimeName = TimeName
                X.TimePos = TimePos
                X.TimeVar = TimeVar
                X.Time0Min = Time0Min
                X.Time0Name = Time0Name
                X.Time0Pos = Time0Pos
                X.Time0Var = Time0Var
                X.TMax = TMax
                X.TMaxCensor = TMaxCensor
                X.TMaxFail = TMaxFail
                X.TMin = TMin
                X.TMinCensor = TMinCensor
                X.TMinFail = TMinFail
                X.TMinMaxFlag = TMinMaxFlag
                X.UnKnownType = UnKnownType
                X.ValueLabels = ValueLabels
                If Not Vars Is Nothing Then
                    Dim UB As Integer = Vars.GetUpperBound(0)
                    ReDim X.Vars(UB)
                    Dim I As Integer
                    For I = 0 To UB
                        X.Vars(I) = CType(Vars(I).Clone, StatisticalTypes.FactorType)
                    Next
                End If
                ' Same per-element pattern for ValueTypes, with each element cast back to
                ' ValueModule.ValueType.
                If Not ValueTypes Is Nothing Then
                    Dim UB As Integer = ValueTypes.GetUpperBound(0)
                    ReDim X.ValueTypes(UB)
                    Dim I As Integer
                    For I = 0 To UB
                        X.ValueTypes(I) = CType(ValueTypes(I).Clone, ValueModule.ValueType)
                    Next
                End If


                ' KMGroups is rebuilt per element through KMGroupType.Clone. An empty array gives
                ' UB = -1, and the copy is also empty.
                If Not KMGroups Is Nothing Then
                    Dim UB As Integer = KMGroups.GetUpperBound(0)
                    ReDim X.KMGroups(UB)
                    Dim I As Integer
                    For I = 0 To UB
                        X.KMGroups(I) = CType(KMGroups(I).Clone, KMGroupType)
                    Next
                End If
                X.ZAlpha = ZAlpha
                ' ZMatrix is two-dimensional. Array.Clone keeps its bounds and copies its values.
                If Not ZMatrix Is Nothing Then
                    X.ZMatrix = ZMatrix.Clone
                End If


                If Not ZScoreCube Is Nothing Then
                    X.ZScoreCube = ZScoreCube.Clone
                End If


                ' Returned boxed. Callers must cast it with CType to KMType before they can use
                ' the fields.
                Return X

            End Function

            ''' <summary>
            ''' Private explicit ICloneable implementation that forwards to the Friend Clone. A call
            ''' through the interface operates on a boxed copy of the structure.
            ''' </summary>
            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region

        End Structure
#End Region

#Region "     Quality Control Module      "

#Region "      XBar Parameters      "

        ''' <summary>
        ''' Per-row or per-segment chart values: a mean, a range, a sum of squares, a standard
        ''' deviation, counts, Ewma and moving-average values, run data, nine LimitsType records and
        ''' the raw data values. Clone copies Runs and RawData as new arrays and copies each
        ''' LimitsType record through its own Clone.
        ''' </summary>
        <Serializable()> Public Structure Xbartype
            Implements ICloneable
            Public Row As Integer ' segment-oriented
            Public Segment As Integer ' segment oriented
            Public xbar As Double
            Public Ewmaxbar As Double
            Public EwmaRbar As Double
            Public Range As Double ' Segment oriented
            Public SSTotal As Double
            Public StandardDeviation As Double 'standard deviation
            Public Count As Integer 'Count
            Public SsTotalCount As Integer ' sum total count
            ''' <summary>
            ''' Integer array that Clone copies with Array.Clone when present. Xruns and Rruns are
            ''' separate scalars and are not derived from it.
            ''' </summary>
            Public Runs() As Integer
            Public Xruns As Integer
            Public Rruns As Integer
            Public RunId As String
            Public Missing As Integer
            Public MovingAverage As Double
            ''' <summary>
            ''' Nine LimitsType fields follow. Clone copies each one without a Nothing test and
            ''' casts it back with CType.
            ''' </summary>
            Public MaLimits As LimitsType
            Public ExLimits As LimitsType
            Public ErLimits As LimitsType
            Public RSecLimits As LimitsType
            Public XPriLimits As LimitsType
            Public XSecLimits As LimitsType
            Public XS1Limits As LimitsType
            Public Rprilimits As LimitsType
            Public Cusum As LimitsType
            ''' <summary>
            ''' Stored apart from RawData. Clone copies both as they are, without comparing this
            ''' count with the array length.
            ''' </summary>
            Public NumRawData As Integer
            Public RawData() As Double
#Region "     Clone Function      "
            ''' <summary>
            ''' Fills a default Xbartype field by field, copies the two arrays when present, clones
            ''' the nine limit records, and returns the result boxed.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X As New Xbartype
                X.Row = Row
                X.Segment = Segment
                X.xbar = xbar
                X.Ewmaxbar = Ewmaxbar
                X.EwmaRbar = EwmaRbar
                X.Range = Range
                X.SSTotal = SSTotal
                X.StandardDeviation = StandardDeviation
                X.Count = Count
                X.SsTotalCount = SsTotalCount
                If Not Runs Is Nothing Then
                    X.Runs = Runs.Clone
                End If
                X.Xruns = Xruns
                X.Rruns = Rruns
                X.RunId = RunId
                X.Missing = Missing
                X.MovingAverage = MovingAverage
                ' Each limit record is cloned and unboxed, so the copy does not depend on whether
                ' LimitsType is copied by value.
                X.MaLimits = CType(MaLimits.Clone, LimitsType)
                X.ExLimits = CType(ExLimits.Clone, LimitsType)
                X.ErLimits = CType(ErLimits.Clone, LimitsType)
                X.RSecLimits = CType(RSecLimits.Clone, LimitsType)
                X.XPriLimits = CType(XPriLimits.Clone, LimitsType)
                X.XSecLimits = CType(XSecLimits.Clone, LimitsType)
                X.XS1Limits = CType(XS1Limits.Clone, LimitsType)
                X.Rprilimits = CType(Rprilimits.Clone, LimitsType)
                X.Cusum = CType(Cusum.Clone, LimitsType)
                X.NumRawData = NumRawData
                If Not RawData Is Nothing Then
                    X.RawData = RawData.Clone
                End If

                Return X

            End Function

            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region

        End Structure

        ''' <summary>
        ''' Row selection: a method code, first and last rows, a count, a row-list string, a segment
        ''' count and per-segment first and last arrays. QcParmsType holds two of these, CalcRows
        ''' and ChartRows, and clones both of them.
        ''' </summary>
        <Serializable()> Public Structure RowRangeType
            Implements ICloneable
            Public Method As Integer
            Public LastRow As Integer
            Public FirstRow As Integer
            Public N As Integer
            Public Last As Integer
            Public First As Integer
            Public rowList As String
            Public NumSegments As Integer
            ''' <summary>
            ''' rFirst and RLast are per-segment arrays. Clone copies each one on its own and does
            ''' not compare their lengths with each other or with NumSegments.
            ''' </summary>
            Public rFirst() As Integer
            Public RLast() As Integer

#Region "     Public Function Clone      "
            ''' <summary>
            ''' Copies the scalars and the row-list string onto a new instance, copies rFirst and
            ''' RLast when they are set, and returns the result boxed as Object.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X = New RowRangeType
                X.Method = Method
                X.LastRow = LastRow
                X.FirstRow = FirstRow
                X.N = N
                X.Last = Last
                X.First = First
                X.rowList = rowList
                X.NumSegments = NumSegments
                If Not rFirst Is Nothing Then
                    X.rFirst = rFirst.Clone
                End If
                If Not RLast Is Nothing Then
                    X.RLast = RLast.Clone
                End If
                Return X
            End Function
            ''' <summary>
            ''' Private explicit ICloneable implementation that forwards to the Friend Clone.
            ''' </summary>
            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region
        End Structure

        ''' <summary>
        ''' Extended row selection. It adds a keep-method code, hold arrays next to rFirst and
        ''' RLast, and separate keep and remove filters, each given as a column index, a format
        ''' string, a data kind and a value string. QCXbarParmsType holds CalcRows and ChartRows of
        ''' this type.
        ''' </summary>
        <Serializable()> Public Structure RowRangeExtType
            Implements ICloneable
            Public Method As Integer
            Public RowKeepMethod As Integer
            Public LastRow As Integer
            Public FirstRow As Integer
            Public N As Integer
            Public Last As Integer
            Public First As Integer
            Public rowList As String
            Public NumSegments As Integer
            Public rFirst() As Integer
            Public RLast() As Integer
            ''' <summary>
            ''' rFirstHold and RLastHold form a second pair of segment arrays. Clone copies all four
            ''' segment arrays separately, so the hold arrays are not shared with the source.
            ''' </summary>
            Public rFirstHold() As Integer
            Public RLastHold() As Integer
            ''' <summary>
            ''' Keep filter fields: column index, format, data kind and value text. Clone copies all
            ''' four by plain assignment, and the remove filter below follows the same pattern.
            ''' </summary>
            Public KeepRowsVar As Integer
            Public KeepRowsVarFormat As String
            Public KeepRowsVarDataType As ValueModule.DataKind
            Public KeepRowsValue As String
            Public RemoveRowsVar As Integer
            Public RemoveRowsVarFormat As String
            Public RemoveRowsVarDataType As ValueModule.DataKind
            Public RemoveRowsValue As String

#Region "     Public Function Clone      "
            ''' <summary>
            ''' Returns a boxed copy. The scalar and string filter fields are copied first, then the
            ''' rFirst, RLast, rFirstHold and RLastHold arrays when not Nothing.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X = New RowRangeExtType
                X.Method = Method
                X.RowKeepMethod = RowKeepMethod
                X.LastRow = LastRow
                X.FirstRow = FirstRow
                X.N = N
                X.Last = Last
                X.First = First
                X.rowList = rowList
                X.NumSegments = NumSegments
                X.KeepRowsVar = KeepRowsVar
                X.KeepRowsVarFormat = KeepRowsVarFormat
                X.KeepRowsVarDataType = KeepRowsVarDataType
                X.KeepRowsValue = KeepRowsValue
                X.RemoveRowsVar = RemoveRowsVar
                X.RemoveRowsVarFormat = RemoveRowsVarFormat
                X.RemoveRowsVarDataType = RemoveRowsVarDataType
                X.RemoveRowsValue = RemoveRowsValue
                If Not rFirst Is Nothing Then
                    X.rFirst = rFirst.Clone
                End If
                If Not RLast Is Nothing Then
                    X.RLast = RLast.Clone
                End If
                If Not rFirstHold Is Nothing Then
                    X.rFirstHold = rFirstHold.Clone
                End If
                If Not RLastHold Is Nothing Then
                    X.RLastHold = RLastHold.Clone
                End If

                ' Returned boxed. QCXbarParmsType.Clone casts the result back to RowRangeExtType.
                Return X
            End Function
            ''' <summary>
            ''' Private explicit ICloneable implementation that forwards to the Friend Clone.
            ''' </summary>
            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region

        End Structure

        ''' <summary>
        ''' Quality-control chart parameters and results: Cusum and Ewma options, moving-average
        ''' width, histogram bins, two RowRangeType selections, symbol, colour and line-width codes,
        ''' spec limits and target, sigma multipliers, run tests, fixed mean and sigma, and many
        ''' per-segment result arrays. Clone rebuilds every array and nested selection, so the copy
        ''' can be changed without altering the source's arrays.
        ''' </summary>
        <Serializable()> Public Structure QcParmsType
            Implements ICloneable
            Public DataStructureType As Integer
            Public MName As String
            Public DFmt As String
            Public Program As Integer
            Public ChartType As Integer

            ' Main screen options
            Public ReportSubTitle As String
            Public PlotSubtitle As String
            Public showCusum As Integer
            Public CusumH As Double
            Public CuSumK As Double
            Public CuSumRestart As Integer
            ''' <summary>
            ''' Integer array copied with Array.Clone when present. MaxCount and mincount are
            ''' separate fields and are not derived from it.
            ''' </summary>
            Public Count() As Integer
            Public LabelLines As Integer
            Public LabelFmt As String
            Public EwmaFlag As Integer
            Public ShowEwmaXbar As Integer
            Public ShowMA As Integer
            Public MaWidth As Integer
            Public ShowEwmaR As Integer
            Public Ewma As Double
            Public capcount() As Double
            ''' <summary>
            ''' Grid of LimitsType records, which Clone copies cell by cell. The bincount grid
            ''' beside it holds Doubles and is copied with a single Array.Clone.
            ''' </summary>
            Public bin(,) As LimitsType
            Public bincount(,) As Double
            Public LabelVar As Integer
            Public LabelVarFormat As String
            Public LabelVarDataType As ValueModule.DataKind
            Public First As Integer
            Public Last As Integer
            ''' <summary>
            ''' CalcRows and ChartRows are two independent row selections. Clone copies each through
            ''' RowRangeType.Clone, so their rFirst and RLast arrays are not shared.
            ''' </summary>
            Public CalcRows As RowRangeType
            Public ChartRows As RowRangeType
            Public OoCsymbol As Integer
            Public iCsymbol As Integer
            Public Datasymbol As Integer
            Public ShowLowerLimit As Integer
            ''' <summary>
            ''' Colour and line-width fields are plain Integer codes that Clone copies by
            ''' assignment. Only the oid array in this group needs its own copy.
            ''' </summary>
            Public DataOutlineClr As Integer
            Public DataFillClr As Integer
            Public ooCOutlineClr As Integer
            Public ICOutlineClr As Integer
            Public ooCfillClr As Integer
            Public ConnectClr As Integer
            Public ICfillClr As Integer
            Public PrimaryClr As Integer
            Public SecondaryClr As Integer
            Public MeanClr As Integer
            Public TrendClr As Integer
            Public SpecClr As Integer
            Public ZoneClr As Integer
            Public NormalClr As Integer
            Public HistoClr As Integer
            Public oid() As Integer
            Public DataOutlineLnWd As Integer
            Public OoCOutlineLnWd As Integer
            Public ICOutlineLnWd As Integer
            Public ConnectLnWd As Integer
            Public PrimaryLnWd As Integer
            Public SecondaryLnWd As Integer
            Public MeanLnWd As Integer
            Public TrendLnWd As Integer
            Public SpecLnWd As Integer
            Public ZoneLnWd As Integer
            Public NormalLnWd As Integer
            Public HistoLnWd As Integer
            Public shownormal As Integer
            Public normalcount As Integer
            Public LowerSpecFlag As Integer
            Public showHistoSpecs As Integer
            Public UpperSpecFlag As Integer
            Public TargetFlag As Integer
            Public XCenter() As Double
            Public rcenter() As Double
            Public LowerSpec As Double
            Public arbar() As Double
            Public brbar() As Double
            Public axbar() As Double
            Public BxBar() As Double
            Public UpperSpec As Double
            Public Target As Double
            Public XSigma() As Double
            Public rsigma() As Double
            Public PrimaryFlag As Integer
            Public SecondaryFlag As Integer
            Public S1Flag As Integer
            Public PrimaryMult As Double
            Public SecondaryMult As Double
            Public S1Mult As Double
            Public UseRuns As Integer
            Public RunsTests() As Integer
            Public ShowMean As Integer
            Public showtrend As Integer
            Public showIndData As Integer
            Public showspecs As Integer
            Public showzones As Integer
            Public Showruns As Integer
            Public ShowRowLabels As Integer
            Public showOOClabels As Integer
            Public showCap As Integer
            Public ShowXBARplot As Integer
            Public ShowHistogram As Integer
            Public ShowRplot As Integer
            Public rowvarskip As Integer
            Public YLab As String
            Public XLab As String
            Public GLab As String
            Public fixedxbar As Double
            Public FixedSigma As Double
            Public NumExceptions As Integer
            Public RangeChart As Integer
            Public FixedMeanInt As Integer
            Public FixedSigmaInt As Integer
            ''' <summary>
            ''' Sigma, Mean and mincount are arrays that Clone copies when present. The fixedxbar
            ''' and FixedSigma scalars above them are copied by assignment.
            ''' </summary>
            Public Sigma() As Double
            Public Mean() As Double
            Public mincount() As Integer
            Public MaxCount As Integer
            Public FirstMeanConstant As Double
            Public ThirdMeanConstant As Double
            Public obscount As Integer
            Public NumVars As Integer
            Public NumRows As Integer
            Public RowStart As Integer
            Public RowStop As Integer
            Public EwmaFirstFlag As Integer
            Public xewmamin As Double
            Public xewmamax As Double
            Public Nma As Integer
            Public Newma As Integer
            Public NewmaR As Integer
            Public EwmaAdjustment As Double
            Public EwmaFactor As Double
            Public yLastHold As Double
            Public MAmin As Double
            Public MAmax As Double
            Public REWMAmin As Double
            Public REWMAmax As Double
            Public dsum() As Double
            Public nSum() As Double
            Public pBarLow() As Double
            Public pBarUp() As Double
            Public Freq(,) As Integer

            ''' <summary>
            ''' This block mixes Object arrays (PrcntUs, PrcntLs, zlower, zupper, ztarget and the
            ''' cpk and cp arrays) with Double arrays. Array.Clone copies Doubles by value but
            ''' copies only references for Object elements, so any objects stored in those slots are
            ''' shared between the source and the copy.
            ''' </summary>
            Public PrcntUs() As Object
            Public PrcntLs() As Object
            Public cl3Lower() As Double
            Public cl3upper() As Double
            Public cl4lower() As Double
            Public cl4upper() As Double
            Public zlower() As Object
            Public zupper() As Object
            Public cpk1() As Object
            Public cpk2() As Object
            Public ztarget() As Object
            Public cpk() As Object

            Public CpValues() As Object
            Public cpkUpper() As Object
            Public cpkLower() As Object
            Public cpLower() As Object
            Public cpUpper() As Object
            Public xbarLow() As Double
            Public xbarUp() As Double
            Public xbar2Low() As Double
            Public xbar2Up() As Double

            Public rbarLow() As Double
            Public rbarUp() As Double

            Public sbarLow() As Double
            Public sbarUp() As Double
            Public SD() As Double
            Public CV() As Double
            Public XBarMin As Double
            Public XBarMax As Double
            Public XLimitsMin As Double
            Public XLimitsMax As Double

            ''' <summary>
            ''' Scalar that Clone copies last. It is not computed from any array length.
            ''' </summary>
            Public SegmentCount As Integer
#Region "     Clone Function      "
            ''' <summary>
            ''' Copies fields onto a default instance in declaration order. The bin grid is handled
            ''' cell by cell, and CalcRows and ChartRows go through their own Clone. Every other
            ''' array is guarded by a Nothing test. The result is returned boxed.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X As New QcParmsType
                X.DataStructureType = DataStructureType
                X.MName = MName
                X.DFmt = DFmt
                X.Program = Program
                X.ChartType = ChartType
                X.ReportSubTitle = ReportSubTitle
                X.PlotSubtitle = PlotSubtitle
                X.showCusum = showCusum
                X.CusumH = CusumH
                X.CuSumK = CuSumK
                X.CuSumRestart = CuSumRestart
                If Not Count Is Nothing Then
                    X.Count = Count.Clone
                End If
                X.LabelLines = LabelLines
                X.LabelFmt = LabelFmt
                X.EwmaFlag = EwmaFlag
                X.ShowEwmaXbar = ShowEwmaXbar
                X.ShowMA = ShowMA
                X.MaWidth = MaWidth
                X.ShowEwmaR = ShowEwmaR
                X.Ewma = Ewma
                If Not capcount Is Nothing Then
                    X.capcount = capcount.Clone
                End If
                If Not bin Is Nothing Then
                    ' The copy gets the source grid's shape. Upper bounds of 1 and 9, meaning two
                    ' rows of ten, give twenty LimitsType clones. A dimension of length zero
                    ' yields -1 and no iterations.
                    Dim UB0 As Integer = bin.GetUpperBound(0)
                    Dim UB1 As Integer = bin.GetUpperBound(1)
                    ReDim X.bin(UB0, UB1)
                    Dim I, J As Integer
                    For I = 0 To UB0
                        For J = 0 To UB1
                            ' Each cell's Clone result is unboxed with CType before it is stored
                            ' in the new grid.
                            X.bin(I, J) = CType(bin(I, J).Clone, LimitsType)
                        Next
                    Next
                End If
                If Not bincount Is Nothing Then
                    X.bincount = bincount.Clone
                End If
                X.LabelVar = LabelVar
                X.LabelVarFormat = LabelVarFormat
                X.LabelVarDataType = LabelVarDataType
                X.First = First
                X.Last = Last
                ' Both row selections are copied through RowRangeType.Clone and cast back. They
                ' are not assigned directly, because direct assignment would leave their segment
                ' arrays shared.
                X.CalcRows = CType(CalcRows.Clone, RowRangeType)
                X.ChartRows = CType(ChartRows.Clone, RowRangeType)
                X.OoCsymbol = OoCsymbol
                X.iCsymbol = iCsymbol
                X.Datasymbol = Datasymbol
                X.ShowLowerLimit = ShowLowerLimit
                X.DataOutlineClr = DataOutlineClr
                X.DataFillClr = DataFillClr
                X.ooCOutlineClr = ooCOutlineClr
                X.ICOutlineClr = ICOutlineClr
                X.ooCfillClr = ooCfillClr
                X.ConnectClr = ConnectClr
                X.ICfillClr = ICfillClr
                X.PrimaryClr = PrimaryClr
                X.SecondaryClr = SecondaryClr
                X.MeanClr = MeanClr
                X.TrendClr = TrendClr
                X.SpecClr = SpecClr
                X.ZoneClr = ZoneClr
                X.NormalClr = NormalClr
                X.HistoClr = HistoClr
                If Not oid Is Nothing Then
                    X.oid = oid.Clone
                End If
                X.DataOutlineLnWd = DataOutlineLnWd
                X.OoCOutlineLnWd = OoCOutlineLnWd
                X.ICOutlineLnWd = ICOutlineLnWd
                X.ConnectLnWd = ConnectLnWd
                X.PrimaryLnWd = PrimaryLnWd
                X.SecondaryLnWd = SecondaryLnWd
                X.MeanLnWd = MeanLnWd
                X.TrendLnWd = TrendLnWd
                X.SpecLnWd = SpecLnWd
                X.ZoneLnWd = ZoneLnWd
                X.NormalLnWd = NormalLnWd
                X.HistoLnWd = HistoLnWd
                X.shownormal = shownormal
                X.normalcount = normalcount
                X.LowerSpecFlag = LowerSpecFlag
                X.showHistoSpecs = showHistoSpecs
                X.UpperSpecFlag = UpperSpecFlag
                X.TargetFlag = TargetFlag
                If Not XCenter Is Nothing Then
                    X.XCenter = XCenter.Clone
                End If

                If Not rcenter Is Nothing Then
                    X.rcenter = rcenter.Clone
                End If
                X.LowerSpec = LowerSpec
                If Not arbar Is Nothing Then
                    X.arbar = arbar.Clone
                End If
                If Not brbar Is Nothing Then
                    X.brbar = brbar.Clone
                End If
                If Not axbar Is Nothing Then
                    X.axbar = axbar.Clone
                End If
                If Not BxBar Is Nothing Then
                    X.BxBar = BxBar.Clone
                End If
                X.UpperSpec = UpperSpec
                X.Target = Target
                If Not XSigma Is Nothing Then
                    X.XSigma = XSigma.Clone
                End If
                If Not rsigma Is Nothing Then
                    X.rsigma = rsigma.Clone
                End If
                X.PrimaryFlag = PrimaryFlag
                X.SecondaryFlag = SecondaryFlag
                X.S1Flag = S1Flag
                X.PrimaryMult = PrimaryMult
                X.SecondaryMult = SecondaryMult
                X.S1Mult = S1Mult
                X.UseRuns = UseRuns
                If Not RunsTests Is Nothing Then
                    X.RunsTests = RunsTests.Clone
                End If
                X.ShowMean = ShowMean
                X.showtrend = showtrend
                X.showIndData = showIndData
                X.showspecs = showspecs
                X.showzones = showzones
                X.Showruns = Showruns
                X.ShowRowLabels = ShowRowLabels
                X.showOOClabels = showOOClabels
                X.showCap = showCap
                X.ShowXBARplot = ShowXBARplot
                X.ShowHistogram = ShowHistogram
                X.ShowRplot = ShowRplot
                X.rowvarskip = rowvarskip
                X.YLab = YLab
                X.XLab = XLab
                X.GLab = GLab
                X.fixedxbar = fixedxbar
                X.FixedSigma = FixedSigma
                X.NumExceptions = NumExceptions
                X.RangeChart = RangeChart
                X.FixedMeanInt = FixedMeanInt
                X.FixedSigmaInt = FixedSigmaInt
                If Not Sigma Is Nothing Then
                    X.Sigma = Sigma.Clone
                End If
                If Not Mean Is Nothing Then
                    X.Mean = Mean.Clone
                End If
                If Not mincount Is Nothing Then
                    X.mincount = mincount.Clone
                End If
                X.MaxCount = MaxCount
                X.FirstMeanConstant = FirstMeanConstant
                X.ThirdMeanConstant = ThirdMeanConstant
                X.obscount = obscount
                X.NumVars = NumVars
                X.NumRows = NumRows
                X.RowStart = RowStart
                X.RowStop = RowStop
                X.EwmaFirstFlag = EwmaFirstFlag
                X.xewmamin = xewmamin
                X.xewmamax = xewmamax
                X.Nma = Nma
                X.Newma = Newma
                X.NewmaR = NewmaR
                X.EwmaAdjustment = EwmaAdjustment
                X.EwmaFactor = EwmaFactor
                X.yLastHold = yLastHold
                X.MAmin = MAmin
                X.MAmax = MAmax
                X.REWMAmin = REWMAmin
                X.REWMAmax = REWMAmax
                If Not dsum Is Nothing Then
                    X.dsum = dsum.Clone
                End If
                If Not nSum Is Nothing Then
                    X.nSum = nSum.Clone
                End If
                If Not pBarLow Is Nothing Then
                    X.pBarLow = pBarLow.Clone
                End If
                If Not pBarUp Is Nothing Then
                    X.pBarUp = pBarUp.Clone
                End If
                ' Freq is a two-dimensional Integer array. Array.Clone copies its values and keeps
                ' its bounds.
                If Not Freq Is Nothing Then
                    X.Freq = Freq.Clone
                End If
                ' Shallow copies of Object arrays: the copy gets a new array, but its elements
                ' reference the same objects as the source.
                If Not PrcntUs Is Nothing Then
                    X.PrcntUs = PrcntUs.Clone
                End If
                If Not PrcntLs Is Nothing Then
                    X.PrcntLs = PrcntLs.Clone
                End If

                If Not cl3Lower Is Nothing Then
                    X.cl3Lower = cl3Lower.Clone
                End If
                If Not cl3upper Is Nothing Then
                    X.cl3upper = cl3upper.Clone
                End If
                If Not cl4lower Is Nothing Then
                    X.cl4lower = cl4lower.Clone
                End If
                If Not cl4upper Is Nothing Then
                    X.cl4upper = cl4upper.Clone
                End If
                If Not zlower Is Nothing Then
                    X.zlower = zlower.Clone
                End If
                If Not zupper Is Nothing Then
                    X.zupper = zupper.Clone
                End If
                If Not cpk1 Is Nothing Then
                    X.cpk1 = cpk1.Clone
                End If
                If Not cpk2 Is Nothing Then
                    X.cpk2 = cpk2.Clone
                End If
                If Not ztarget Is Nothing Then
                    X.ztarget = ztarget.Clone
                End If
                If Not cpk Is Nothing Then
                    X.cpk = cpk.Clone
                End If

                If Not CpValues Is Nothing Then
                    X.CpValues = CpValues.Clone
                End If
                If Not cpkUpper Is Nothing Then
                    X.cpkUpper = cpkUpper.Clone
                End If
                If Not cpkLower Is Nothing Then
                    X.cpkLower = cpkLower.Clone
                End If

                If Not cpLower Is Nothing Then
                    X.cpLower = cpLower.Clone
                End If
                If Not cpUpper Is Nothing Then
                    X.cpUpper = cpUpper.Clone
                End If

                If Not xbarLow Is Nothing Then
                    X.xbarLow = xbarLow.Clone
                End If
                If Not xbarUp Is Nothing Then
                    X.xbarUp = xbarUp.Clone
                End If

                If Not xbar2Low Is Nothing Then
                    X.xbar2Low = xbar2Low.Clone
                End If
                If Not xbar2Up Is Nothing Then
                    X.xbar2Up = xbar2Up.Clone
                End If
                If Not rbarLow Is Nothing Then
                    X.rbarLow = rbarLow.Clone
                End If
                If Not rbarUp Is Nothing Then
                    X.rbarUp = rbarUp.Clone
                End If

                If Not sbarLow Is Nothing Then
                    X.sbarLow = sbarLow.Clone
                End If
                If Not sbarUp Is Nothing Then
                    X.sbarUp = sbarUp.Clone
                End If
                If Not SD Is Nothing Then
                    X.SD = SD.Clone
                End If
                If Not CV Is Nothing Then
                    X.CV = CV.Clone
                End If
                X.XBarMin = XBarMin
                X.XBarMax = XBarMax
                X.XLimitsMin = XLimitsMin
                X.XLimitsMax = XLimitsMax
                X.SegmentCount = SegmentCount
                ' Returned boxed as Object, so callers cast it back to QcParmsType.
                Return X
            End Function

            ''' <summary>
            ''' Private explicit ICloneable implementation that forwards to the Friend Clone.
            ''' </summary>
            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region

        End Structure

#End Region

        ''' <summary>
        ''' Same layout as QcParmsType, with input settings added: response, subgroup, point-label,
        ''' stage and R variables, each with a format and a data kind. It also adds a subgroup size,
        ''' R multipliers, stage settings and eight keep or remove row filters, split between
        ''' calculation and chart and between the One and Mult options. Its CalcRows and ChartRows
        ''' use RowRangeExtType, which also carries hold arrays and filter fields.
        ''' </summary>
        <Serializable()> Public Structure QCXbarParmsType
            Implements ICloneable
            Public DataStructureType As Integer
            Public MName As String
            Public DFmt As String
            Public Program As Integer
            Public ChartType As Integer

            ' Main screen options
            Public ReportSubTitle As String
            Public PlotSubtitle As String
            Public showCusum As Integer
            Public CusumH As Double
            Public CuSumK As Double
            ''' <summary>
            ''' Present here but not in QcParmsType. Clone copies it right after CuSumRestart.
            ''' </summary>
            Public CuSumStart As Integer
            Public CuSumRestart As Integer
            Public Count() As Integer
            Public LabelLines As Integer
            Public LabelFmt As String
            Public EwmaFlag As Integer
            Public ShowEwmaXbar As Integer
            Public ShowMA As Integer
            Public MaWidth As Integer
            Public ShowEwmaR As Integer
            Public Ewma As Double
            Public capcount() As Double
            Public bin(,) As LimitsType
            Public bincount(,) As Double
            Public LabelVar As Integer
            Public LabelVarFormat As String
            Public LabelVarDataType As ValueModule.DataKind

            ' Input
            Public InputType As Integer ' Input Style

            ''' <summary>
            ''' Response column settings: index, format string and data kind. The subgroup,
            ''' point-label, stage and R column settings below follow the same triple pattern, and
            ''' all of them are copied by assignment.
            ''' </summary>
            Public RespVar As Integer ' response variable
            Public RespVarFormat As String
            Public RespVarDataType As ValueModule.DataKind



            Public SubgroupType As Integer ' column or fixed
            Public SubgroupVar As Integer
            Public SubgroupVarFormat As String
            Public SubgroupVarDataType As ValueModule.DataKind

            Public SubgroupSize As Integer


            Public PointLabelVar As Integer
            Public PointLabelVarFormat As String
            Public PointLabelVarDataType As ValueModule.DataKind

            Public PointLabelUpperVar As Integer
            Public PointLabelUpperVarFormat As String
            Public PointLabelUpperVarDataType As ValueModule.DataKind

            Public StageVar As Integer
            Public StageVarFormat As String
            Public StageVarDataType As ValueModule.DataKind

            ''' <summary>
            ''' RSpecType and RValues are stored next to the R column settings. Clone copies all of
            ''' them, and the two R multipliers, as plain values without checking them against each
            ''' other.
            ''' </summary>
            Public RSpecType As Integer
            Public RValues As String
            Public RVar As Integer
            Public RVarFormat As String
            Public RVarDataType As ValueModule.DataKind

            Public PrimaryRMult As Double
            Public SecondaryRMult As Double


            Public StageType As Integer ' overall, 1 sigma, mult sigmas
            Public StagesSpecType As Integer

            ' rows calculations One Sigma option
            ' keep rows
            Public KeepRowsCalcOneVar As Integer
            ''' <summary>
            ''' Format and data kind for the keep filter whose column index is declared just above.
            ''' The eight filters below each follow the same four-field shape of index, format, data
            ''' kind and value text.
            ''' </summary>
            Public KeepRowsCalcOneVarFormat As String
            Public KeepRowsCalcOneVarDataType As ValueModule.DataKind
            Public KeepRowsCalcOneVal As String ' keep values
            ' Remove rows
            Public RemoveRowsCalcOneVar As Integer
            Public RemoveRowsCalcOneVarFormat As String
            Public RemoveRowsCalcOneVarDataType As ValueModule.DataKind
            Public RemoveRowsCalcOneVal As String ' remove values

            ' Rows Charts One Sigma Option
            ' keep rows
            Public KeepRowsChartOneVar As Integer
            Public KeepRowsChartOneVarFormat As String
            Public KeepRowsChartOneVarDataType As ValueModule.DataKind
            Public KeepRowsChartOneVal As String ' keep values
            ' remove rows
            Public RemoveRowsChartOneVar As Integer
            Public RemoveRowsChartOneVarFormat As String
            Public RemoveRowsChartOneVarDataType As ValueModule.DataKind
            Public RemoveRowsChartOneVal As String ' remove values

            ' rows Calculations Multiple Sigmas option
            ' keep rows
            Public KeepRowsCalcMultVar As Integer
            Public KeepRowsCalcMultVarFormat As String
            Public KeepRowsCalcMultVarDataType As ValueModule.DataKind
            Public KeepRowsCalcMultVal As String ' keep values
            ' remove rows
            Public RemoveRowsCalcMultVar As Integer
            Public RemoveRowsCalcMultVarFormat As String
            Public RemoveRowsCalcMultVarDataType As ValueModule.DataKind

            Public RemoveRowsCalcMultVal As String

            ' rows Charts Multiple Sigmas option
            ' keep rows
            Public KeepRowsChartMultVar As Integer
            Public KeepRowsChartMultVarFormat As String
            Public KeepRowsChartMultVarDataType As ValueModule.DataKind
            Public KeepRowsChartMultVal As String ' keep values
            ' remove rows
            Public RemoveRowsChartMultVar As Integer
            Public RemoveRowsChartMultVarFormat As String
            Public RemoveRowsChartMultVarDataType As ValueModule.DataKind
            Public RemoveRowsChartMultVal As String


            Public First As Integer
            Public Last As Integer
            ''' <summary>
            ''' Extended row selections. Clone copies them through RowRangeExtType.Clone, which also
            ''' copies the hold arrays and the filter fields.
            ''' </summary>
            Public CalcRows As RowRangeExtType
            Public ChartRows As RowRangeExtType
            Public OoCsymbol As Integer
            Public iCsymbol As Integer
            Public Datasymbol As Integer
            Public ShowLowerLimit As Integer
            Public DataOutlineClr As Integer
            Public DataFillClr As Integer
            Public ooCOutlineClr As Integer
            Public ICOutlineClr As Integer
            Public ooCfillClr As Integer
            Public ConnectClr As Integer
            Public ICfillClr As Integer
            Public PrimaryClr As Integer
            Public SecondaryClr As Integer
            Public MeanClr As Integer
            Public TrendClr As Integer
            Public SpecClr As Integer
            Public ZoneClr As Integer
            Public NormalClr As Integer
            Public HistoClr As Integer
            Public oid() As Integer
            Public DataOutlineLnWd As Integer
            Public OoCOutlineLnWd As Integer
            Public ICOutlineLnWd As Integer
            Public ConnectLnWd As Integer
            Public PrimaryLnWd As Integer
            Public SecondaryLnWd As Integer
            Public MeanLnWd As Integer
            Public TrendLnWd As Integer
            Public SpecLnWd As Integer
            Public ZoneLnWd As Integer
            Public NormalLnWd As Integer
            Public HistoLnWd As Integer
            Public shownormal As Integer
            Public normalcount As Integer
            Public LowerSpecFlag As Integer
            Public showHistoSpecs As Integer
            Public UpperSpecFlag As Integer
            Public TargetFlag As Integer
            Public XCenter() As Double
            Public rcenter() As Double
            Public LowerSpec As Double
            Public arbar() As Double
            Public brbar() As Double
            Public axbar() As Double
            Public bxbar() As Double
            Public UpperSpec As Double
            Public Target As Double
            Public XSigma() As Double
            Public rsigma() As Double
            Public PrimaryFlag As Integer
            Public SecondaryFlag As Integer
            Public S1Flag As Integer
            Public PrimaryMult As Double
            Public SecondaryMult As Double
            Public S1Mult As Double
            Public UseRuns As Integer
            Public RunsTests() As Integer
            Public ShowMean As Integer
            Public showtrend As Integer
            Public showIndData As Integer
            Public showspecs As Integer
            Public showzones As Integer
            Public Showruns As Integer
            Public ShowRowLabels As Integer
            Public showOOClabels As Integer
            Public showCap As Integer
            Public ShowXBARplot As Integer
            Public ShowHistogram As Integer
            Public ShowRplot As Integer
            Public rowvarskip As Integer
            Public YLab As String
            Public XLab As String
            Public GLab As String
            Public fixedxbar As Double
            Public FixedSigma As Double
            Public NumExceptions As Integer
            Public RangeChart As Integer
            Public FixedMeanInt As Integer
            Public FixedSigmaInt As Integer
            Public Sigma() As Double
            Public Mean() As Double
            Public mincount() As Integer
            Public MaxCount As Integer
            Public FirstMeanConstant As Double
            Public ThirdMeanConstant As Double
            Public obscount As Integer
            Public NumVars As Integer
            Public NumRows As Integer
            Public RowStart As Integer
            Public RowStop As Integer
            Public EwmaFirstFlag As Integer
            Public xewmamin As Double
            Public xewmamax As Double
            Public Nma As Integer
            Public Newma As Integer
            Public NewmaR As Integer
            Public EwmaAdjustment As Double
            Public EwmaFactor As Double
            Public yLastHold As Double
            Public MAmin As Double
            Public MAmax As Double
            Public REWMAmin As Double
            Public REWMAmax As Double
            Public dsum() As Double
            Public nSum() As Double
            Public pBarLow() As Double
            Public pBarUp() As Double
            Public Freq(,) As Integer

            Public PrcntUs() As Object
            Public PrcntLs() As Object
            Public cl3Lower() As Double
            Public cl3upper() As Double
            Public cl4lower() As Double
            Public cl4upper() As Double
            Public zlower() As Object
            Public zupper() As Object
            Public cpk1() As Object
            Public cpk2() As Object
            Public ztarget() As Object
            Public cpk() As Object

            Public CpValues() As Object
            Public cpkUpper() As Object
            Public cpkLower() As Object
            Public cpLower() As Object
            Public cpUpper() As Object
            Public xbarLow() As Double
            Public xbarUp() As Double
            Public xbar2Low() As Double
            Public xbar2Up() As Double

            Public rbarLow() As Double
            Public rbarUp() As Double

            Public sbarLow() As Double
            Public sbarUp() As Double
            Public SD() As Double
            Public CV() As Double
            Public XBarMin As Double
            Public XBarMax As Double
            Public XLimitsMin As Double
            Public XLimitsMax As Double

            Public SegmentCount As Integer
#Region "     Clone Function      "
            ''' <summary>
            ''' Follows QcParmsType.Clone for the shared fields. It inserts the input, stage, R and
            ''' row-filter fields after the label variable. Those added fields are all scalars,
            ''' strings or DataKind values copied by assignment, so none of them needs a Nothing
            ''' test.
            ''' </summary>
            Friend Function Clone() As Object
                Dim X As New QCXbarParmsType
                X.DataStructureType = DataStructureType
                X.MName = MName
                X.DFmt = DFmt
                X.Program = Program
                X.ChartType = ChartType
                X.ReportSubTitle = ReportSubTitle
                X.PlotSubtitle = PlotSubtitle
                X.showCusum = showCusum
                X.CusumH = CusumH
                X.CuSumK = CuSumK
                X.CuSumRestart = CuSumRestart
                X.CuSumStart = CuSumStart
                If Not Count Is Nothing Then
                    X.Count = Count.Clone
                End If
                X.LabelLines = LabelLines
                X.LabelFmt = LabelFmt
                X.EwmaFlag = EwmaFlag
                X.ShowEwmaXbar = ShowEwmaXbar
                X.ShowMA = ShowMA
                X.MaWidth = MaWidth
                X.ShowEwmaR = ShowEwmaR
                X.Ewma = Ewma
                If Not capcount Is Nothing Then
                    X.capcount = capcount.Clone
                End If
                If Not bin Is Nothing Then
                    ' Same cell-by-cell grid copy as in QcParmsType. Upper bounds 0 and 4 (one row
                    ' of five) give five LimitsType clones.
                    Dim UB0 As Integer = bin.GetUpperBound(0)
                    Dim UB1 As Integer = bin.GetUpperBound(1)
                    ReDim X.bin(UB0, UB1)
                    Dim I, J As Integer
                    For I = 0 To UB0
                        For J = 0 To UB1
                            X.bin(I, J) = CType(bin(I, J).Clone, LimitsType)
                        Next
                    Next
                End If
                If Not bincount Is Nothing Then
                    X.bincount = bincount.Clone
                End If
                X.LabelVar = LabelVar
                X.LabelVarFormat = LabelVarFormat
                X.LabelVarDataType = LabelVarDataType
                ' Start of the input and filter fields that QcParmsType lacks. Each is copied
                ' straight across, so the copy's filters match the source's exactly.
                X.InputType = InputType
                X.RespVar = RespVar

                X.RespVarFormat = RespVarFormat
                X.RespVarDataType = RespVarDataType

                X.SubgroupType = SubgroupType

                X.SubgroupVar = SubgroupVar
                X.SubgroupVarFormat = SubgroupVarFormat
                X.SubgroupVarDataType = SubgroupVarDataType
                X.SubgroupSize = SubgroupSize


                X.PointLabelVar = PointLabelVar
                X.PointLabelVarFormat = PointLabelVarFormat
                X.PointLabelVarDataType = PointLabelVarDataType
                X.PointLabelUpperVar = PointLabelUpperVar
                X.PointLabelUpperVarFormat = PointLabelUpperVarFormat
                X.PointLabelUpperVarDataType = PointLabelUpperVarDataType


                X.StageVar = StageVar
                X.StageVarFormat = StageVarFormat
                X.StageVarDataType = StageVarDataType

                X.RSpecType = RSpecType

                X.RValues = RValues

                X.RVar = RVar
                X.RVarFormat = RVarFormat
                X.RVarDataType = RVarDataType

                X.PrimaryRMult = PrimaryRMult
                X.SecondaryRMult = SecondaryRMult

                X.StageType = StageType
                X.StagesSpecType = StagesSpecType

                X.KeepRowsCalcOneVar = KeepRowsCalcOneVar
                X.KeepRowsCalcOneVarFormat = KeepRowsCalcOneVarFormat
                X.KeepRowsCalcOneVarDataType = KeepRowsCalcOneVarDataType
                X.KeepRowsCalcOneVal = KeepRowsCalcOneVal

                X.RemoveRowsCalcOneVar = RemoveRowsCalcOneVar
                X.RemoveRowsCalcOneVarFormat = RemoveRowsCalcOneVarFormat
                X.RemoveRowsCalcOneVarDataType = RemoveRowsCalcOneVarDataType
                X.RemoveRowsCalcOneVal = RemoveRowsCalcOneVal

                X.KeepRowsChartOneVar = KeepRowsChartOneVar
                X.KeepRowsChartOneVarFormat = KeepRowsChartOneVarFormat
                X.KeepRowsChartOneVarDataType = KeepRowsChartOneVarDataType
                X.KeepRowsChartOneVal = KeepRowsChartOneVal

                X.RemoveRowsChartOneVar = RemoveRowsChartOneVar
                X.RemoveRowsChartOneVarFormat = RemoveRowsChartOneVarFormat
                X.RemoveRowsChartOneVarDataType = RemoveRowsChartOneVarDataType
                X.RemoveRowsChartOneVal = RemoveRowsChartOneVal

                X.KeepRowsCalcMultVar = KeepRowsCalcMultVar
                X.KeepRowsCalcMultVarFormat = KeepRowsCalcMultVarFormat
                X.KeepRowsCalcMultVarDataType = KeepRowsCalcMultVarDataType
                X.KeepRowsCalcMultVal = KeepRowsCalcMultVal

                X.RemoveRowsCalcMultVar = RemoveRowsCalcMultVar
                X.RemoveRowsCalcMultVarFormat = RemoveRowsCalcMultVarFormat
                X.RemoveRowsCalcMultVarDataType = RemoveRowsCalcMultVarDataType
                X.RemoveRowsCalcMultVal = RemoveRowsCalcMultVal

                X.KeepRowsChartMultVar = KeepRowsChartMultVar
                X.KeepRowsChartMultVarFormat = KeepRowsChartMultVarFormat
                X.KeepRowsChartMultVarDataType = KeepRowsChartMultVarDataType
                X.KeepRowsChartMultVal = KeepRowsChartMultVal

                X.RemoveRowsChartMultVar = RemoveRowsChartMultVar
                X.RemoveRowsChartMultVarFormat = RemoveRowsChartMultVarFormat
                X.RemoveRowsChartMultVarDataType = RemoveRowsChartMultVarDataType
                X.RemoveRowsChartMultVal = RemoveRowsChartMultVal

                X.First = First
                X.Last = Last
                ' Both extended row selections are cloned and cast back, which gives the copy
                ' separate rFirst, RLast, rFirstHold and RLastHold arrays.
                X.CalcRows = CType(CalcRows.Clone, RowRangeExtType)
                X.ChartRows = CType(ChartRows.Clone, RowRangeExtType)
                X.OoCsymbol = OoCsymbol
                X.iCsymbol = iCsymbol
                X.Datasymbol = Datasymbol
                X.ShowLowerLimit = ShowLowerLimit
                X.DataOutlineClr = DataOutlineClr
                X.DataFillClr = DataFillClr
                X.ooCOutlineClr = ooCOutlineClr
                X.ICOutlineClr = ICOutlineClr
                X.ooCfillClr = ooCfillClr
                X.ConnectClr = ConnectClr
                X.ICfillClr = ICfillClr
                X.PrimaryClr = PrimaryClr
                X.SecondaryClr = SecondaryClr
                X.MeanClr = MeanClr
                X.TrendClr = TrendClr
                X.SpecClr = SpecClr
                X.ZoneClr = ZoneClr
                X.NormalClr = NormalClr
                X.HistoClr = HistoClr
                If Not oid Is Nothing Then
                    X.oid = oid.Clone
                End If
                X.DataOutlineLnWd = DataOutlineLnWd
                X.OoCOutlineLnWd = OoCOutlineLnWd
                X.ICOutlineLnWd = ICOutlineLnWd
                X.ConnectLnWd = ConnectLnWd
                X.PrimaryLnWd = PrimaryLnWd
                X.SecondaryLnWd = SecondaryLnWd
                X.MeanLnWd = MeanLnWd
                X.TrendLnWd = TrendLnWd
                X.SpecLnWd = SpecLnWd
                X.ZoneLnWd = ZoneLnWd
                X.NormalLnWd = NormalLnWd
                X.HistoLnWd = HistoLnWd
                X.shownormal = shownormal
                X.normalcount = normalcount
                X.LowerSpecFlag = LowerSpecFlag
                X.showHistoSpecs = showHistoSpecs
                X.UpperSpecFlag = UpperSpecFlag
                X.TargetFlag = TargetFlag
                If Not XCenter Is Nothing Then
                    X.XCenter = XCenter.Clone
                End If

                If Not rcenter Is Nothing Then
                    X.rcenter = rcenter.Clone
                End If
                X.LowerSpec = LowerSpec
                If Not arbar Is Nothing Then
                    X.arbar = arbar.Clone
                End If
                If Not brbar Is Nothing Then
                    X.brbar = brbar.Clone
                End If
                If Not axbar Is Nothing Then
                    X.axbar = axbar.Clone
                End If
                If Not bxbar Is Nothing Then
                    X.bxbar = bxbar.Clone
                End If
                X.UpperSpec = UpperSpec
                X.Target = Target
                If Not XSigma Is Nothing Then
                    X.XSigma = XSigma.Clone
                End If
                If Not rsigma Is Nothing Then
                    X.rsigma = rsigma.Clone
                End If
                X.PrimaryFlag = PrimaryFlag
                X.SecondaryFlag = SecondaryFlag
                X.S1Flag = S1Flag
                X.PrimaryMult = PrimaryMult
                X.SecondaryMult = SecondaryMult
                X.S1Mult = S1Mult
                X.UseRuns = UseRuns
                If Not RunsTests Is Nothing Then
                    X.RunsTests = RunsTests.Clone
                End If
                X.ShowMean = ShowMean
                X.showtrend = showtrend
                X.showIndData = showIndData
                X.showspecs = showspecs
                X.showzones = showzones
                X.Showruns = Showruns
                X.ShowRowLabels = ShowRowLabels
                X.showOOClabels = showOOClabels
                X.showCap = showCap
                X.ShowXBARplot = ShowXBARplot
                X.ShowHistogram = ShowHistogram
                X.ShowRplot = ShowRplot
                X.rowvarskip = rowvarskip
                X.YLab = YLab
                X.XLab = XLab
                X.GLab = GLab
                X.fixedxbar = fixedxbar
                X.FixedSigma = FixedSigma
                X.NumExceptions = NumExceptions
                X.RangeChart = RangeChart
                X.FixedMeanInt = FixedMeanInt
                X.FixedSigmaInt = FixedSigmaInt
                If Not Sigma Is Nothing Then
                    X.Sigma = Sigma.Clone
                End If
                If Not Mean Is Nothing Then
                    X.Mean = Mean.Clone
                End If
                If Not mincount Is Nothing Then
                    X.mincount = mincount.Clone
                End If
                X.MaxCount = MaxCount
                X.FirstMeanConstant = FirstMeanConstant
                X.ThirdMeanConstant = ThirdMeanConstant
                X.obscount = obscount
                X.NumVars = NumVars
                X.NumRows = NumRows
                X.RowStart = RowStart
                X.RowStop = RowStop
                X.EwmaFirstFlag = EwmaFirstFlag
                X.xewmamin = xewmamin
                X.xewmamax = xewmamax
                X.Nma = Nma
                X.Newma = Newma
                X.NewmaR = NewmaR
                X.EwmaAdjustment = EwmaAdjustment
                X.EwmaFactor = EwmaFactor
                X.yLastHold = yLastHold
                X.MAmin = MAmin
                X.MAmax = MAmax
                X.REWMAmin = REWMAmin
                X.REWMAmax = REWMAmax
                If Not dsum Is Nothing Then
                    X.dsum = dsum.Clone
                End If
                If Not nSum Is Nothing Then
                    X.nSum = nSum.Clone
                End If
                If Not pBarLow Is Nothing Then
                    X.pBarLow = pBarLow.Clone
                End If
                If Not pBarUp Is Nothing Then
                    X.pBarUp = pBarUp.Clone
                End If
                If Not Freq Is Nothing Then
                    X.Freq = Freq.Clone
                End If
                ' Object arrays copied shallowly: a new array, but the same element references as
                ' the source.
                If Not PrcntUs Is Nothing Then
                    X.PrcntUs = PrcntUs.Clone
                End If
                If Not PrcntLs Is Nothing Then
                    X.PrcntLs = PrcntLs.Clone
                End If

                If Not cl3Lower Is Nothing Then
                    X.cl3Lower = cl3Lower.Clone
                End If
                If Not cl3upper Is Nothing Then
                    X.cl3upper = cl3upper.Clone
                End If
                If Not cl4lower Is Nothing Then
                    X.cl4lower = cl4lower.Clone
                End If
                If Not cl4upper Is Nothing Then
                    X.cl4upper = cl4upper.Clone
                End If
                If Not zlower Is Nothing Then
                    X.zlower = zlower.Clone
                End If
                If Not zupper Is Nothing Then
                    X.zupper = zupper.Clone
                End If
                If Not cpk1 Is Nothing Then
                    X.cpk1 = cpk1.Clone
                End If
                If Not cpk2 Is Nothing Then
                    X.cpk2 = cpk2.Clone
                End If
                If Not ztarget Is Nothing Then
                    X.ztarget = ztarget.Clone
                End If
                If Not cpk Is Nothing Then
                    X.cpk = cpk.Clone
                End If

                If Not CpValues Is Nothing Then
                    X.CpValues = CpValues.Clone
                End If
                If Not cpkUpper Is Nothing Then
                    X.cpkUpper = cpkUpper.Clone
                End If
                If Not cpkLower Is Nothing Then
                    X.cpkLower = cpkLower.Clone
                End If

                If Not cpLower Is Nothing Then
                    X.cpLower = cpLower.Clone
                End If
                If Not cpUpper Is Nothing Then
                    X.cpUpper = cpUpper.Clone
                End If

                If Not xbarLow Is Nothing Then
                    X.xbarLow = xbarLow.Clone
                End If
                If Not xbarUp Is Nothing Then
                    X.xbarUp = xbarUp.Clone
                End If

                If Not xbar2Low Is Nothing Then
                    X.xbar2Low = xbar2Low.Clone
                End If
                If Not xbar2Up Is Nothing Then
                    X.xbar2Up = xbar2Up.Clone
                End If
                If Not rbarLow Is Nothing Then
                    X.rbarLow = rbarLow.Clone
                End If
                If Not rbarUp Is Nothing Then
                    X.rbarUp = rbarUp.Clone
                End If

                If Not sbarLow Is Nothing Then
                    X.sbarLow = sbarLow.Clone
                End If
                If Not sbarUp Is Nothing Then
                    X.sbarUp = sbarUp.Clone
                End If
                If Not SD Is Nothing Then
                    X.SD = SD.Clone
                End If
                If Not CV Is Nothing Then
                    X.CV = CV.Clone
                End If
                X.XBarMin = XBarMin
                X.XBarMax = XBarMax
                X.XLimitsMin = XLimitsMin
                X.XLimitsMax = XLimitsMax
                X.SegmentCount = SegmentCount
                ' Returned boxed as Object, so callers cast it back to QCXbarParmsType.
                Return X
            End Function


            ''' <summary>
            ''' Private explicit ICloneable implementation that forwards to the Friend Clone, so an
            ''' interface call copies a boxed instance of the structure.
            ''' </summary>
            Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function
#End Region

        End Structure

#End Region

    End Module
End Namespace
