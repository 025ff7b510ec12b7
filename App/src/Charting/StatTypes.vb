' Defines value-type records for the charting statistics code, each implementing ICloneable with a
' Clone that starts from a default instance and copies fields into it one at a time. Scalars and
' strings are assigned directly. One-dimensional and rectangular arrays are duplicated with
' Array.Clone, and nested structure fields are copied by calling their own Clone, as are the
' FBBetaType, MLStoreType, ModelFitState and CorrType arrays. The records nest, so copying an
' outer one sets off the Clone of each inner one: EstimationSettings holds FBBetaType arrays,
' ModelFitState holds a ConLimitResult, and CorrelationSet holds a ModelFitState array. Each Clone
' returns Object, so the copy comes back boxed and is unboxed with CType, as these methods do with
' one another.
Imports RENLEVO
Imports RENLEVO.PopTools
Imports RENLEVO.GlobalProject
Imports RENLEVO.Link
Imports RENLEVO.Menu
Imports RENLEVO.DialogAssist
Imports RENLEVO.Statistics
Imports ToeplitzC
Imports System.Math
Imports RENLEVO.TextControl
Imports Extreme.Combinatorics
Imports Extreme.Mathematics
Imports Extreme.Statistics.Distributions
Imports NumStructs
Imports Extreme.Statistics

Imports FarPoint.Win

Imports RENLEVO.Dialog
Imports Extreme.Statistics.Multivariate

Imports Extreme.Statistics.Multivariate.Internal

Imports RENLEVO.MainLib



Namespace Charting
Partial Module StatTypes

#Region "Structures"
    ''' <summary>
    ''' Serializable lets .NET runtime serialization write this record, and that also needs the
    ''' FactorType held in XVar to be a serializable type.
    ''' </summary>
    <Serializable()>
    Public Structure FBBetaType
        Implements ICloneable

        Dim Beta As Double
        Dim BetaName As String
        Dim Discrete As Integer
        Dim FBeta As Double
        Dim FixedBound As Double
        Dim Gradient As Double
        Dim Group As Integer
        Dim Name As String
        Dim NameComp As String
        Dim NameType As String
        Dim LowerBound As Double
        Dim StartValue As Double
        Dim StdErr As Double
        Dim T As Double
        Dim [Type] As Integer
        Dim UpperBound As Double
        Dim Value As Double 'Used when element of Xvar
        Dim VIndex As Integer
        Dim XVar As StatisticalTypes.FactorType
        Dim VRType As Integer

        ''' <summary>
        ''' Friend keeps direct calls inside this assembly, but code holding the value as ICloneable
        ''' can still call it through the interface. The result is a new instance filled field by
        ''' field from this one.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' A structure local starts with every field at its default, so any field left
            ' unassigned below would come back as 0 or Nothing rather than the source value.
            Dim copy As FBBetaType
            copy.Beta = Beta
            copy.BetaName = BetaName
            copy.Discrete = Discrete
            copy.FBeta = FBeta
            copy.FixedBound = FixedBound
            copy.Gradient = Gradient
            copy.Group = Group
            copy.Name = Name
            copy.NameComp = NameComp
            copy.NameType = NameType
            copy.LowerBound = LowerBound
            copy.StartValue = StartValue
            copy.StdErr = StdErr
            copy.T = T
            ' The brackets are needed only where the keyword name stands alone; after the
            ' member-access dot VB accepts Type as written, so both sides name the same field.
            copy.Type = [Type]
            copy.UpperBound = UpperBound
            copy.Value = Value
            copy.VIndex = VIndex
            ' XVar is the one field copied by a call. FactorType's own Clone returns Object and
            ' CType unboxes it, so the copy is as separate as that method makes it, not a plain
            ' assignment.
            copy.XVar = CType(XVar.Clone(), StatisticalTypes.FactorType)
            copy.VRType = VRType
            ' Returning as Object boxes the structure; the Betas and Coefficients loops in
            ' EstimationSettings.Clone unbox it again with CType.
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Also Serializable, which covers the Object-typed Value field too, so whatever object is
    ''' stored there must itself be serializable when the record is written.
    ''' </summary>
    <Serializable()>
    Public Structure T2GroupType
        Implements ICloneable

        Dim Bart As BartlettType
        Dim ECorr() As Double
        Dim EVC() As Double
        Dim GroupNum As Integer
        Dim Label As String
        Dim LDetCorr As Double
        Dim LDetVC As Double
        Dim Value As Object
        Dim N As Integer
        Dim Mean() As Double
        Dim Ss(,) As Double
        Dim Vc(,) As Double

        ''' <summary>
        ''' Copies the BartlettType field through its own Clone and each array only when it exists.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As T2GroupType
            copy.Bart = CType(Bart.Clone(), BartlettType)
            ' When a source array is Nothing the test skips it and the copy's field keeps its
            ' default Nothing, so an absent array stays absent instead of becoming an empty one.
            If ECorr IsNot Nothing Then copy.ECorr = DirectCast(ECorr.Clone(), Double())
            If EVC IsNot Nothing Then copy.EVC = DirectCast(EVC.Clone(), Double())
            copy.GroupNum = GroupNum
            copy.Label = Label
            copy.LDetCorr = LDetCorr
            copy.LDetVC = LDetVC
            ' Value is assigned directly, so when it holds a reference-type object the copy and
            ' the source point to the same object.
            copy.Value = Value
            copy.N = N
            If Mean IsNot Nothing Then copy.Mean = DirectCast(Mean.Clone(), Double())
            ' Clone on a rectangular array keeps both dimensions and their bounds, so a 4 by 4 Ss
            ' comes back as a separate 4 by 4 array of the same doubles.
            If Ss IsNot Nothing Then copy.Ss = DirectCast(Ss.Clone(), Double(,))
            If Vc IsNot Nothing Then copy.Vc = DirectCast(Vc.Clone(), Double(,))
            Return copy
        End Function
    End Structure

    'Structure StorageType
    <Serializable()>
    Public Structure StorageType
        Implements ICloneable

        Dim DesCol As Integer 'Column with missing code
        Dim ErrStr As String
        Dim FirstCol As Integer 'First column to store residuals
        Dim IDstr As String
        Dim NCols() As Integer 'The number of columns needed for each
        Dim NumSV As Integer 'Number of variables being saved
        Dim NumSVC As Integer 'Number of variables with columns
        Dim RtOffset As Integer 'Right offset of the row
        Dim SV() As MLStoreType 'Holds data for each variable
        Dim Optionn As Integer

        ''' <summary>
        ''' Follows the same pattern as the other Clone methods, except that SV is rebuilt slot by
        ''' slot so that each MLStoreType gets its own Clone call.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As StorageType
            copy.DesCol = DesCol
            copy.ErrStr = ErrStr
            copy.FirstCol = FirstCol
            copy.IDstr = IDstr
            ' NCols holds integers, so Array.Clone yields a separate copy of the counts.
            If NCols IsNot Nothing Then copy.NCols = DirectCast(NCols.Clone(), Integer())
            copy.NumSV = NumSV
            copy.NumSVC = NumSVC
            copy.RtOffset = RtOffset
            ' Array.Clone on SV would copy the elements as stored without calling
            ' MLStoreType.Clone; the loop below calls it for each slot.
            If SV IsNot Nothing Then
                Dim lastIndex As Integer = SV.GetUpperBound(0)
                ' ReDim to the source upper bound gives the copy the same length. With four
                ' entries, lastIndex is 3 and slots 0 to 3 are made. An empty SV has upper bound
                ' -1, so ReDim makes an empty array and the loop does not run.
                ReDim copy.SV(lastIndex)
                For i As Integer = 0 To lastIndex
                    copy.SV(i) = CType(SV(i).Clone(), MLStoreType)
                Next
            End If
            copy.Optionn = Optionn
            Return copy
        End Function
    End Structure

    'Structure TSLSType
    <Serializable()>
    Public Structure TSLSType
        Implements ICloneable

        Dim AX(,) As Double
        Dim Beta() As Double 'Coefficients stage 2 estimates
        Dim BetaOLS() As Double
        Dim BetaStg1(,) As Double
        Dim Collab() As String 'Labels for column in Xtilde
        Dim MaxHold() As Double 'Holds the maximum value of the columns of X
        Dim Mean() As Double
        Dim Sum() As Double
        Dim MinHold() As Double 'Holds the minimum value of the columns of X
        Dim SD() As Double
        Dim RowsAfterFilter() As Integer
        Dim RowsNoMissing() As Integer
        Dim SbStg1(,) As Double
        Dim DFEstg1() As Integer
          Dim DFMstg1() As Integer
          Dim DFTstg1() As Integer
          Dim MSEstg1() As Double
        Dim R2stg1() As Double
        Dim y() As Integer
        Dim yHat() As Integer
        Dim Resid() As Integer
        Dim TypeStr() As String '1=X'Exog 2=X'Endog 3=X'Inst 4=X'VarExo
        Dim VC(,) As Double
        Dim VCOLS(,) As Double
        Dim XZXI(,) As Double
      
        'Holds number of obs
        Dim DFE As Integer
        Dim DFM As Integer
        Dim DFT As Integer
        Dim DFEOLS As Integer
        Dim DFMOLS As Integer
        Dim DFTOLS As Integer
        Dim Intercept As Integer
        'Indexes for label and data arrays between 1 and Kz
        Dim iXex_First As Integer
        Dim iXex_Last As Integer
        Dim iXiv_First As Integer
        Dim iXiv_Last As Integer
        Dim iVen_First As Integer
        Dim iVen_Last As Integer
        Dim iY As Integer
        Dim N As Integer 'Sample size
        Dim NumXexVars As Integer
        Dim NumXivVars As Integer
        Dim NumVenVars As Integer
        Dim NumVars As Integer
        Dim NumRowsTotal As Integer
        Dim NumRowsAfterFilter As Integer
        Dim NumRowsNoMissing As Integer
        Dim Kex As Integer  'Number of exog vars
        Dim Ken As Integer   'Number of endog vars
        Dim Kiv As Integer  'Number of instrum vars
        Dim Kx As Integer  'Number of exog plus endog
        Dim Kz As Integer  'Number of instrum plus exog
        Dim SSM As Double
        Dim SSE As Double
        Dim SST As Double
        Dim MSE As Double
        Dim RootMSE As Double
        Dim R2 As Double
        Dim SSMean As Double
        Dim SSMOLS As Double
        Dim SSEOLS As Double
        Dim SSTOLS As Double
        Dim MSEOLS As Double
        Dim RootMSEOLS As Double
        Dim R2OLS As Double
        Dim SSMeanOLS As Double
        'Quadratic form
        Dim HausmanX2 As Double
        Dim HausmanPr As Double
        Dim XexVars() As StatisticalTypes.FactorType
        Dim XivVars() As StatisticalTypes.FactorType
        Dim VenVars() As StatisticalTypes.FactorType
        Dim YVars() As StatisticalTypes.FactorType
        Dim Vars() As StatisticalTypes.FactorType     'Holds variables according to type (exog, endog, instrum)
        Dim VT() As ValueModule.ValueType

        ''' <summary>
        ''' Copies the arrays first, then the indexes, counts and sums, then the FactorType and
        ''' ValueType arrays. The order has no effect, because each line reads only from this
        ''' instance and writes only to the copy.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As TSLSType
            ' Every array here is guarded the same way, so an array never allocated on the source
            ' side stays Nothing on the copy.
            If AX IsNot Nothing Then copy.AX = DirectCast(AX.Clone(), Double(,))
            If Beta IsNot Nothing Then copy.Beta = DirectCast(Beta.Clone(), Double())
            If BetaOLS IsNot Nothing Then copy.BetaOLS = DirectCast(BetaOLS.Clone(), Double())
            If BetaStg1 IsNot Nothing Then copy.BetaStg1 = DirectCast(BetaStg1.Clone(), Double(,))
            If Collab IsNot Nothing Then copy.Collab = DirectCast(Collab.Clone(), String())
            If MaxHold IsNot Nothing Then copy.MaxHold = DirectCast(MaxHold.Clone(), Double())
            If MinHold IsNot Nothing Then copy.MinHold = DirectCast(MinHold.Clone(), Double())
            If Mean IsNot Nothing Then copy.Mean = DirectCast(Mean.Clone(), Double())
            If Sum IsNot Nothing Then copy.Sum = DirectCast(Sum.Clone(), Double())
            If SD IsNot Nothing Then copy.SD = DirectCast(SD.Clone(), Double())
            If RowsAfterFilter IsNot Nothing Then copy.RowsAfterFilter = DirectCast(RowsAfterFilter.Clone(), Integer())
            If RowsNoMissing IsNot Nothing Then copy.RowsNoMissing = DirectCast(RowsNoMissing.Clone(), Integer())
            If TypeStr IsNot Nothing Then copy.TypeStr = DirectCast(TypeStr.Clone(), String())
            If VC IsNot Nothing Then copy.VC = DirectCast(VC.Clone(), Double(,))
            If VCOLS IsNot Nothing Then copy.VCOLS = DirectCast(VCOLS.Clone(), Double(,))
            If XZXI IsNot Nothing Then copy.XZXI = DirectCast(XZXI.Clone(), Double(,))
            If y IsNot Nothing Then copy.y = DirectCast(y.Clone(), Integer())
            If yHat IsNot Nothing Then copy.yHat = DirectCast(yHat.Clone(), Integer())
            If Resid IsNot Nothing Then copy.Resid = DirectCast(Resid.Clone(), Integer())
            If SbStg1 IsNot Nothing Then copy.SbStg1 = DirectCast(SbStg1.Clone(), Double(,))
            If DFEstg1 IsNot Nothing Then copy.DFEstg1 = DirectCast(DFEstg1.Clone(), Integer())
            If DFMstg1 IsNot Nothing Then copy.DFMstg1 = DirectCast(DFMstg1.Clone(), Integer())
            If DFTstg1 IsNot Nothing Then copy.DFTstg1 = DirectCast(DFTstg1.Clone(), Integer())
            If MSEstg1 IsNot Nothing Then copy.MSEstg1 = DirectCast(MSEstg1.Clone(), Double())
            If R2stg1 IsNot Nothing Then copy.R2stg1 = DirectCast(R2stg1.Clone(), Double())
            ' The integer and double scalars are plain value copies, so changing them on the copy
            ' never touches the source.
            copy.Intercept = Intercept
            copy.iXex_First = iXex_First
            copy.iXex_Last = iXex_Last
            copy.iXiv_First = iXiv_First
            copy.iXiv_Last = iXiv_Last
            copy.iVen_First = iVen_First
            copy.iVen_Last = iVen_Last
            copy.iY = iY
            copy.N = N
            copy.NumXexVars = NumXexVars
            copy.NumXivVars = NumXivVars
            copy.NumVenVars = NumVenVars
            copy.NumVars = NumVars
            copy.NumRowsTotal = NumRowsTotal
            copy.NumRowsAfterFilter = NumRowsAfterFilter
            copy.NumRowsNoMissing = NumRowsNoMissing
            copy.Kex = Kex
            copy.Ken = Ken
            copy.Kiv = Kiv
            copy.Kx = Kx
            copy.Kz = Kz
            copy.SSM = SSM
            copy.MSE = MSE
            copy.SSE = SSE
            copy.SST = SST
            copy.SSMean = SSMean
            copy.R2 = R2
            copy.RootMSE = RootMSE
            copy.SSMOLS = SSMOLS
            copy.SSEOLS = SSEOLS
            copy.SSTOLS = SSTOLS
            copy.MSEOLS = MSEOLS
            copy.RootMSEOLS = RootMSEOLS
            copy.R2OLS = R2OLS
            copy.SSMeanOLS = SSMeanOLS
            copy.HausmanX2 = HausmanX2
            copy.HausmanPr = HausmanPr
            copy.DFT = DFT
            copy.DFM = DFM
            copy.DFE = DFE
            copy.DFEOLS = DFEOLS
            copy.DFMOLS = DFMOLS
            copy.DFTOLS = DFTOLS
            ' The FactorType arrays are duplicated with Array.Clone only. That copies each element
            ' as stored and does not call FactorType.Clone, unlike FBBetaType.Clone for its XVar
            ' field, so how separate these copies are depends on what FactorType holds.
            If XexVars IsNot Nothing Then copy.XexVars = DirectCast(XexVars.Clone(), StatisticalTypes.FactorType())
            If XivVars IsNot Nothing Then copy.XivVars = DirectCast(XivVars.Clone(), StatisticalTypes.FactorType())
            If VenVars IsNot Nothing Then copy.VenVars = DirectCast(VenVars.Clone(), StatisticalTypes.FactorType())
            If YVars IsNot Nothing Then copy.YVars = DirectCast(YVars.Clone(), StatisticalTypes.FactorType())
            If Vars IsNot Nothing Then copy.Vars = DirectCast(Vars.Clone(), StatisticalTypes.FactorType())
            ' VT follows the same rule: it gets a new array whose elements are copied as stored,
            ' with no Clone call per element.
            If VT IsNot Nothing Then copy.VT = DirectCast(VT.Clone(), ValueModule.ValueType())
            Return copy
        End Function
    End Structure
   
  

   
    ''' <summary>
    ''' Serializable, so the PlotData.NumericRecord and EquivalenceTests.ConLimType fields written
    ''' along with it need serializable types as well.
    ''' </summary>
    <Serializable()>
    Public Structure P2ScoreType
        Implements ICloneable

        Dim Active As Integer 'When active, call the procedure to update values
        Dim Alpha As Double 'Alpha value used to compute CI's
        Dim PolyOrder As Integer 'Order of the polynomial fit
        Dim MaxN As Double 'Max value for sample size used in plots
        Dim NumSteps As Integer 'Number of values of N to use in plot
        Dim NumBins As Integer 'Number of bins in ROC plots
        Dim Reduct As Double 'Amount to reduce larger group.

        Dim N As Double 'Paper variable names. See Chen (2002)
        Dim M1 As Double
        Dim M2 As Double
        Dim N1 As Double
        Dim N2 As Double
        Dim A As Double
        Dim B As Double
        Dim C As Double
        Dim D As Double
        Dim Delta As Double
        Dim Diff As Double
        Dim DX As Double
        Dim DY As Double
        Dim FY As Double
        Dim OddsRatio As Double
        Dim P1 As Double
        Dim P2 As Double
        Dim P1T As Double
        Dim P2T As Double
        Dim RSum As Double
        Dim Pi1 As Double
        Dim Pi2 As Double
        Dim LPi1 As Double
        Dim LPi2 As Double
        Dim LQi1 As Double
        Dim LQi2 As Double
        Dim NFlag As Integer
        Dim RatHat As Double
        Dim Ratio As Double

        'Scheffe multiple comparisons
        Dim T As PlotData.NumericRecord
        Dim TType As Integer

        Dim CI As EquivalenceTests.ConLimType

        'Homogeneity of variance (Option 2)
        Dim ZeroMethod As Integer
        Dim ZeroValue As Double

        ''' <summary>
        ''' Assigns every numeric field directly and copies the PlotData.NumericRecord and
        ''' EquivalenceTests.ConLimType fields through their own Clone methods.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As P2ScoreType
            copy.Active = Active
            copy.Alpha = Alpha
            copy.PolyOrder = PolyOrder
            copy.MaxN = MaxN
            copy.NumSteps = NumSteps
            copy.NumBins = NumBins
            copy.Reduct = Reduct
            copy.N = N
            copy.M1 = M1
            copy.M2 = M2
            copy.N1 = N1
            copy.N2 = N2
            ' Me.A and a bare A read the same field here; the prefix changes nothing.
            copy.A = Me.A
            copy.B = B
            copy.C = C
            copy.D = D
            copy.Delta = Delta
            copy.Diff = Diff
            copy.DX = DX
            copy.DY = DY
            copy.FY = FY
            copy.OddsRatio = OddsRatio
            copy.P1 = P1
            copy.P2 = P2
            copy.P1T = P1T
            copy.P2T = P2T
            copy.RSum = RSum
            copy.Pi1 = Pi1
            copy.Pi2 = Pi2
            copy.LPi1 = LPi1
            copy.LPi2 = LPi2
            copy.LQi1 = LQi1
            copy.LQi2 = LQi2
            copy.NFlag = NFlag
            copy.RatHat = RatHat
            copy.Ratio = Ratio
            ' Each nested Clone returns Object, so CType unboxes the result back to the declared
            ' field type.
            copy.T = CType(T.Clone(), PlotData.NumericRecord)
            copy.TType = TType
            copy.CI = CType(CI.Clone(), EquivalenceTests.ConLimType)
            copy.ZeroMethod = ZeroMethod
            copy.ZeroValue = ZeroValue
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Unlike the records above, this one has no Serializable attribute. It holds FBBetaType
    ''' arrays, so its Clone also runs FBBetaType.Clone and, through it, FactorType.Clone.
    ''' </summary>
    Public Structure EstimationSettings
        Implements ICloneable

        Dim SingularFlag As Integer
        Dim Status As Integer
        Dim Tolerance As Double
        Dim Weight As Double
        Dim Level As Integer
        Dim Bandwidth As Double
        Dim Folds As Integer
        Dim Replications As Integer
        Dim Threshold As Double
        Dim Title As String
        Dim Description As String
        Dim Units As String
        Dim Precision As Integer
        Dim Format As String
        Dim Label7 As String
        Dim Prefix As String
        Dim Suffix As String
        Dim Names() As String
        Dim Count As Integer
        Dim Minimum As Double
        Dim Maximum As Double
        Dim Mean2 As Double
        Dim Rank As Integer
        Dim Order As Integer
        Dim Variance As Double
        Dim Source As String
        Dim Offset As Double
        Dim Start As Integer
        ''' <summary>
        ''' Brackets let the keywords End, Step and Error serve as field names; after a dot, as in
        ''' the copy lines of Clone, they need none.
        ''' </summary>
        Dim [End] As Integer
        Dim [Step] As Integer
        Dim Block As Integer
        Dim UsedCount As Integer
        Dim Column As Integer
        Dim BetaCount As Integer
        Dim Index As Integer
        Dim Size As Integer
        Dim Scale As Double
        Dim Intercept2 As Double
        Dim Slope As Double
        Dim Deviation As Double
        Dim [Error] As Double
        Dim Fraction As Double
        Dim Flag As Integer
        Dim Lower As Double
        Dim Upper As Double
        Dim ResidualSS As Double
        Dim Spread As Double
        Dim Total As Double
        Dim SumSquaresY As Double
        Dim CorrectedSS As Double
        Dim AcceptedResidualSS As Double
        ''' <summary>
        ''' Both arrays hold FBBetaType records and are copied element by element in Clone rather
        ''' than with Array.Clone.
        ''' </summary>
        Dim Betas() As FBBetaType
        Dim Coefficients() As FBBetaType
        Dim Indices() As Integer
        Dim SumY As Double

        ''' <summary>
        ''' Strings and scalars are assigned directly, Names and Indices go through Array.Clone, and
        ''' the two FBBetaType arrays are rebuilt with one Clone call per element.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As EstimationSettings
            copy.SingularFlag = SingularFlag
            copy.Status = Status
            copy.Tolerance = Tolerance
            copy.Weight = Weight
            copy.Level = Level
            copy.Bandwidth = Bandwidth
            copy.Folds = Folds
            copy.Replications = Replications
            copy.Threshold = Threshold
            copy.Title = Title
            copy.Description = Description
            copy.Units = Units
            copy.Precision = Precision
            copy.Format = Format
            copy.Label7 = Label7
            copy.Prefix = Prefix
            copy.Suffix = Suffix
            If Names IsNot Nothing Then copy.Names = DirectCast(Names.Clone(), String())
            copy.Count = Count
            copy.Minimum = Minimum
            copy.Maximum = Maximum
            copy.Mean2 = Mean2
            copy.Rank = Rank
            copy.Order = Order
            copy.Variance = Variance
            copy.Source = Source
            copy.Offset = Offset
            copy.Start = Start
            copy.End = [End]
            copy.Step = [Step]
            copy.Block = Block
            copy.UsedCount = UsedCount
            copy.Column = Column
            copy.BetaCount = BetaCount
            copy.Index = Index
            copy.Size = Size
            copy.Scale = Scale
            copy.Intercept2 = Intercept2
            copy.Slope = Slope
            copy.Deviation = Deviation
            copy.Error = [Error]
            copy.Fraction = Fraction
            copy.Flag = Flag
            copy.Lower = Lower
            copy.Upper = Upper
            copy.ResidualSS = ResidualSS
            copy.Spread = Spread
            copy.Total = Total
            copy.SumSquaresY = SumSquaresY
            copy.CorrectedSS = CorrectedSS
            copy.AcceptedResidualSS = AcceptedResidualSS
            ' Array.Clone would copy each FBBetaType with its XVar field as stored; calling Clone
            ' per slot makes every element also run FactorType.Clone. For example, two Betas give
            ' lastIndex 1, slots 0 and 1, and two FactorType.Clone calls.
            If Betas IsNot Nothing Then
                Dim lastIndex As Integer = Betas.GetUpperBound(0)
                ReDim copy.Betas(lastIndex)
                For i As Integer = 0 To lastIndex
                    copy.Betas(i) = CType(Betas(i).Clone(), FBBetaType)
                Next
            End If
            ' Coefficients gets the same rebuild, sized from its own upper bound, so Betas and
            ' Coefficients may differ in length.
            If Coefficients IsNot Nothing Then
                Dim lastIndex As Integer = Coefficients.GetUpperBound(0)
                ReDim copy.Coefficients(lastIndex)
                For i As Integer = 0 To lastIndex
                    copy.Coefficients(i) = CType(Coefficients(i).Clone(), FBBetaType)
                Next
            End If
            If Indices IsNot Nothing Then copy.Indices = DirectCast(Indices.Clone(), Integer())
            copy.SumY = SumY
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Also not marked Serializable. It holds plain doubles plus one ResultTypes.ConLimitType
    ''' field, and that field is the only one its Clone copies through a call.
    ''' </summary>
    Public Structure ConLimitResult
        Implements ICloneable

        Dim Estimate As Double
        Dim StdError As Double
        Dim PValue As Double
        Dim Limit As ResultTypes.ConLimitType
        Dim LowerBound2 As Double
        Dim UpperBound2 As Double
        Dim Average As Double
        Dim Median As Double
        Dim Skewness As Double
        Dim Kurtosis As Double
        Dim Weight As Double
        Dim Bias As Double
        Dim Coverage As Double
        Dim Lambda As Double
        Dim Tau As Double
        Dim Rho As Double
        Dim Delta2 As Double
        Dim Epsilon As Double
        Dim Omega As Double
        Dim Theta As Double
        Dim Phi As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As ConLimitResult
            copy.Estimate = Estimate
            copy.StdError = StdError
            copy.PValue = PValue
            ' CType unboxes the Object returned by ConLimitType's Clone back into the Limit field.
            copy.Limit = CType(Limit.Clone(), ResultTypes.ConLimitType)
            copy.LowerBound2 = LowerBound2
            copy.UpperBound2 = UpperBound2
            copy.Average = Average
            copy.Median = Median
            copy.Skewness = Skewness
            copy.Kurtosis = Kurtosis
            copy.Weight = Weight
            copy.Bias = Bias
            copy.Coverage = Coverage
            copy.Lambda = Lambda
            copy.Tau = Tau
            copy.Rho = Rho
            copy.Delta2 = Delta2
            copy.Epsilon = Epsilon
            copy.Omega = Omega
            copy.Theta = Theta
            copy.Phi = Phi
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Not marked Serializable. It holds nineteen double arrays, counts, strings, and nested
    ''' ConLimitResult, StatRange and SpecRange fields.
    ''' </summary>
    Public Structure ModelFitState
        Implements ICloneable

        Dim Residuals() As Double
        Dim Fitted() As Double
        Dim LimitResult As ConLimitResult
        Dim Gradient2() As Double
        Dim Hessian() As Double
        Dim Jacobian() As Double
        Dim Leverage() As Double
        Dim CookD() As Double
        Dim Studentized() As Double
        Dim Influence() As Double
        Dim Weights() As Double
        Dim Method As String
        Dim Family As String
        Dim LowerRange As StatRange
        Dim UpperRange As StatRange
        Dim Dof As Integer
        Dim NumIter As Integer
        Dim Sample As Integer
        Dim Cases As Integer
        Dim Terms As Integer
        Dim Groups As Integer
        Dim Means() As Double
        Dim Variances() As Double
        Dim StdDevs() As Double
        Dim Spec As SpecRange
        Dim AltSpec As SpecRange
        Dim Power As Double
        Dim Probability As Double
        Dim Statistic As Double
        Dim Scores() As Double
        Dim Ranks() As Double
        Dim Quantiles() As Double
        Dim SortedValues() As Double
        Dim Buffer() As Double
        Dim Temp() As Double

        ''' <summary>
        ''' Each double array is guarded and duplicated with Array.Clone, which gives it storage of
        ''' its own because doubles are values; each nested structure goes through its own Clone.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As ModelFitState
            If Residuals IsNot Nothing Then copy.Residuals = DirectCast(Residuals.Clone(), Double())
            If Fitted IsNot Nothing Then copy.Fitted = DirectCast(Fitted.Clone(), Double())
            ' ConLimitResult.Clone in turn clones its Limit field, so this single call copies two
            ' levels down.
            copy.LimitResult = CType(LimitResult.Clone(), ConLimitResult)
            If Gradient2 IsNot Nothing Then copy.Gradient2 = DirectCast(Gradient2.Clone(), Double())
            If Hessian IsNot Nothing Then copy.Hessian = DirectCast(Hessian.Clone(), Double())
            If Jacobian IsNot Nothing Then copy.Jacobian = DirectCast(Jacobian.Clone(), Double())
            If Leverage IsNot Nothing Then copy.Leverage = DirectCast(Leverage.Clone(), Double())
            If CookD IsNot Nothing Then copy.CookD = DirectCast(CookD.Clone(), Double())
            If Studentized IsNot Nothing Then copy.Studentized = DirectCast(Studentized.Clone(), Double())
            If Influence IsNot Nothing Then copy.Influence = DirectCast(Influence.Clone(), Double())
            If Weights IsNot Nothing Then copy.Weights = DirectCast(Weights.Clone(), Double())
            copy.Method = Method
            copy.Family = Family
            ' LowerRange, UpperRange, Spec and AltSpec are each copied by a separate call to their
            ' own type's Clone.
            copy.LowerRange = CType(LowerRange.Clone(), StatRange)
            copy.UpperRange = CType(UpperRange.Clone(), StatRange)
            copy.Dof = Dof
            copy.NumIter = NumIter
            copy.Sample = Sample
            copy.Cases = Cases
            copy.Terms = Terms
            copy.Groups = Groups
            If Means IsNot Nothing Then copy.Means = DirectCast(Means.Clone(), Double())
            If Variances IsNot Nothing Then copy.Variances = DirectCast(Variances.Clone(), Double())
            If StdDevs IsNot Nothing Then copy.StdDevs = DirectCast(StdDevs.Clone(), Double())
            copy.Spec = CType(Spec.Clone(), SpecRange)
            copy.AltSpec = CType(AltSpec.Clone(), SpecRange)
            copy.Power = Power
            copy.Probability = Probability
            copy.Statistic = Statistic
            If Scores IsNot Nothing Then copy.Scores = DirectCast(Scores.Clone(), Double())
            If Ranks IsNot Nothing Then copy.Ranks = DirectCast(Ranks.Clone(), Double())
            If Quantiles IsNot Nothing Then copy.Quantiles = DirectCast(Quantiles.Clone(), Double())
            If SortedValues IsNot Nothing Then copy.SortedValues = DirectCast(SortedValues.Clone(), Double())
            If Buffer IsNot Nothing Then copy.Buffer = DirectCast(Buffer.Clone(), Double())
            If Temp IsNot Nothing Then copy.Temp = DirectCast(Temp.Clone(), Double())
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Not marked Serializable. It holds double vectors and matrices, a ModelFitState array and two
    ''' CorrType matrices.
    ''' </summary>
    Public Structure CorrelationSet
        Implements ICloneable

        Dim Stds() As Double
        Dim Models() As ModelFitState
        Dim CovMatrix(,) As Double
        Dim CorrMatrix(,) As Double
        Dim PartialCorr(,) As Double
        ''' <summary>
        ''' Tests and PValues share the CorrType element type, and Clone copies both with the same
        ''' nested loop.
        ''' </summary>
        Dim Tests(,) As CorrType
        Dim PValues(,) As CorrType
        Dim Loadings(,) As Double
        Dim Rotation(,) As Double

        ''' <summary>
        ''' Plain arrays and matrices use Array.Clone; Models, Tests and PValues are rebuilt slot by
        ''' slot so that each element's own Clone runs.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As CorrelationSet
            If Stds IsNot Nothing Then copy.Stds = DirectCast(Stds.Clone(), Double())
            ' Each ModelFitState copy duplicates its nineteen double arrays and its nested
            ' records, so the work grows with the number of models times the length of their
            ' arrays.
            If Models IsNot Nothing Then
                Dim lastIndex As Integer = Models.GetUpperBound(0)
                ReDim copy.Models(lastIndex)
                For i As Integer = 0 To lastIndex
                    copy.Models(i) = CType(Models(i).Clone(), ModelFitState)
                Next
            End If
            If CovMatrix IsNot Nothing Then copy.CovMatrix = DirectCast(CovMatrix.Clone(), Double(,))
            If CorrMatrix IsNot Nothing Then copy.CorrMatrix = DirectCast(CorrMatrix.Clone(), Double(,))
            If PartialCorr IsNot Nothing Then copy.PartialCorr = DirectCast(PartialCorr.Clone(), Double(,))
            ' GetUpperBound on dimensions 0 and 1 sizes the copy to match. A 3 by 4 Tests gives
            ' bounds 2 and 3, ReDim makes a 3 by 4 array, and the loops make 12 CorrType.Clone
            ' calls. A dimension of length zero has bound -1, so its loop does not run.
            If Tests IsNot Nothing Then
                Dim lastRow As Integer = Tests.GetUpperBound(0)
                Dim lastCol As Integer = Tests.GetUpperBound(1)
                ReDim copy.Tests(lastRow, lastCol)
                For i As Integer = 0 To lastRow
                    For j As Integer = 0 To lastCol
                        copy.Tests(i, j) = CType(Tests(i, j).Clone(), CorrType)
                    Next
                Next
            End If
            ' PValues is copied the same way, sized from its own bounds, so it need not match
            ' Tests.
            If PValues IsNot Nothing Then
                Dim lastRow As Integer = PValues.GetUpperBound(0)
                Dim lastCol As Integer = PValues.GetUpperBound(1)
                ReDim copy.PValues(lastRow, lastCol)
                For i As Integer = 0 To lastRow
                    For j As Integer = 0 To lastCol
                        copy.PValues(i, j) = CType(PValues(i, j).Clone(), CorrType)
                    Next
                Next
            End If
            ' Loadings and Rotation are plain double matrices, so Array.Clone gives each of them
            ' storage of its own.
            If Loadings IsNot Nothing Then copy.Loadings = DirectCast(Loadings.Clone(), Double(,))
            If Rotation IsNot Nothing Then copy.Rotation = DirectCast(Rotation.Clone(), Double(,))
            ' The copy has a new array wherever the source had one, and fields that were Nothing
            ' stay Nothing.
            Return copy
        End Function
    End Structure


#End Region

  
End Module
End Namespace
