' Declares four serializable structures holding counts, summary values and arrays for statistical
' routines. Each implements ICloneable with a Clone that assigns every field into a fresh local. A
' non-Nothing array is duplicated with Array.Clone, and the Levene, MixedModelInput and Var fields
' go through their own Clone. Clone returns a boxed Object, so callers convert back, for example
' CType(item.Clone(), FactorType). The copy's arrays are separate arrays: replacing an element in
' one leaves the original untouched.
Namespace Charting
Partial Module StatisticalTypes

    ''' <summary>
    ''' Counts NumCat, NCust1 and NCust2 are copied as plain integers and their arrays separately.
    ''' Nothing here checks that a count matches its array's length.
    ''' </summary>
    <System.Serializable()> _
    Structure ClassItemType
        Implements System.ICloneable
        Public BaseId As Integer
        Public [Base] As String
        Public Cat() As String
        Public C_Type As Integer
        Public Cust1() As Double
        Public Cust2() As Double
        Public NCust1 As Integer
        Public NCust2 As Integer
        Public NumCat As Integer

        Function Clone() As Object Implements ICloneable.Clone
            ' Copy starts with every field at its default, so a skipped array stays Nothing. For
            ' example, a ClassItemType whose Cust2 was never set clones to one whose Cust2 is
            ' still Nothing, and readers of the copy must allow for that.
            Dim Copy As ClassItemType

            Copy.BaseId = BaseId
            Copy.Base = Me.Base
            ' Array.Clone gives a new String array of the same length with shared string
            ' references. Because strings are immutable, that behaves the same as copying each
            ' element.
            If Not Cat Is Nothing Then Copy.Cat = Cat.Clone
            Copy.C_Type = C_Type
            If Not Cust1 Is Nothing Then Copy.Cust1 = Cust1.Clone
            If Not Cust2 Is Nothing Then Copy.Cust2 = Cust2.Clone
            Copy.NCust1 = NCust1
            Copy.NCust2 = NCust2
            Copy.NumCat = NumCat

            Return Copy
        End Function
    End Structure


    <System.Serializable()> _
    Partial Structure BoxCoxType
        Implements System.ICloneable
        Public SampleCount As Integer
        Public NumFiltered As Integer
        Public NumNotMissing As Integer
        Public NumPositive As Integer
        Public NumTotalRows As Integer
        Public YMinimum As Double
        Public YMaximum As Double
        Public XMinimum As Double
        Public XMaximum As Double
        Public YLambda() As Double
        Public Lambda As Double        ' transformed value
        Public SumOfSquares As Double
        Public StandardDeviation As Double
        Public Delta As Double
        Public DeltaType As Double
        Public Mean As Double
        Public NumGroups As Integer
        Public GroupCount() As Integer
        Public GroupMean() As Double
        Public Resid() As Double
        Public RSquared As Double
        Public Sum As Double
        Public SumCnt As Integer
        Public GeoMean As Double
        Public GeoCnt As Double
        Public GeoMeanLambda As Double
        Public SWilk As Double
        Public SWilkProb As Double
        Public Levene As TestResultTypes.EqualVarianceType

        ''' <summary>
        ''' Scalar fields are copied first and arrays after, but each assignment stands alone, so
        ''' the order of steps has no effect on the result.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As BoxCoxType
            Copy.SampleCount = SampleCount
            Copy.NumFiltered = NumFiltered
            Copy.NumNotMissing = NumNotMissing
            Copy.NumPositive = NumPositive
            Copy.NumTotalRows = NumTotalRows
            Copy.XMinimum = XMinimum
            Copy.XMaximum = XMaximum
            Copy.YMinimum = YMinimum
            Copy.YMaximum = YMaximum
            ' YLambda, GroupCount, GroupMean and Resid hold value types, so Array.Clone gives
            ' independent contents. Setting Copy.Resid(0) = 1.5 leaves the original Resid(0) as it
            ' was.
            If Not YLambda Is Nothing Then Copy.YLambda = YLambda.Clone()
            Copy.Lambda = Lambda
            Copy.SumOfSquares = SumOfSquares
            Copy.StandardDeviation = StandardDeviation
            Copy.Delta = Delta
            Copy.DeltaType = DeltaType
            Copy.Mean = Mean
            Copy.NumGroups = NumGroups
            If Not GroupCount Is Nothing Then Copy.GroupCount = GroupCount.Clone()
            If Not GroupMean Is Nothing Then Copy.GroupMean = GroupMean.Clone()
            If Not Resid Is Nothing Then Copy.Resid = Resid.Clone()
            Copy.RSquared = RSquared
            Copy.Sum = Sum
            Copy.SumCnt = SumCnt
            Copy.GeoMean = GeoMean
            Copy.GeoCnt = GeoCnt
            Copy.GeoMeanLambda = GeoMeanLambda
            Copy.SWilk = SWilk
            Copy.SWilkProb = SWilkProb
            ' How deep this copy goes is decided by the Clone of
            ' TestResultTypes.EqualVarianceType, not by this method.
            Copy.Levene = Levene.Clone

            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' Holds many counters beside their arrays, such as NumLevels with Levels and NumContrasts with
    ''' Contrast. Clone copies each pair without comparing count to length.
    ''' </summary>
    <System.Serializable()> _
    Structure FactorType
        Implements System.ICloneable
        Public CatVarIdUsed As Integer
        Public Contrast(,) As Double
        Public C_Type As Integer
        Public CTypeDef As Integer
        Public DecimalPlaces As Integer
        Public Fixed As Integer
        Public Codes() As Object
        Public ColumnIndexes() As Integer
        Public ColumnIndexSet() As Integer
        Public MixedModelInput As MxM_InVarType
        Public HasMissing As Integer
        Public inputtype As Integer
        Public IntervalIndex As Integer
        Public IntervalMin As Double
        Public IntervalWidth As Double
        Public Levels() As Integer
        Public MixedContrast(,) As Double
        Public NumValues As Integer
        Public Mean As Double
        Public MeanCnt As Double
        Public NumCs As Integer
        Public NumIntervals As Integer
        Public NumVLs As Integer
        Public NumLevels As Integer
        Public NumMixedContrasts As Integer
        Public NumContrasts As Integer
        Public RefIndex As Integer
        Public RefFlag As Integer
        Public RefDef As Integer
        Public Ref As Object
        Public SubjectType As Integer
        Public UpperLimits As String
        Public Var As ValueModule.ValueType
        Public VarName As String
        Public VarLabel As String
        Public Varin As Object
        Public Values() As Double


        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As FactorType
            Copy.CatVarIdUsed = CatVarIdUsed
            ' Contrast and MixedContrast are two-dimensional, and Array.Clone keeps both
            ' dimensions and their bounds. A 3-by-2 Contrast clones to a new 3-by-2 array.
            If Not Contrast Is Nothing Then Copy.Contrast = Contrast.Clone()
            Copy.C_Type = C_Type
            Copy.CTypeDef = CTypeDef
            Copy.DecimalPlaces = DecimalPlaces
            Copy.Fixed = Fixed
            ' Codes has Object elements, so only the array is new. Each element in the copy is the
            ' same object reference as in the original.
            If Not Codes Is Nothing Then Copy.Codes = Codes.Clone()
            If Not ColumnIndexes Is Nothing Then Copy.ColumnIndexes = ColumnIndexes.Clone()
            If Not ColumnIndexSet Is Nothing Then Copy.ColumnIndexSet = ColumnIndexSet.Clone()
            ' MixedModelInput is copied through its own Clone rather than by assignment, as Var is
            ' further down.
            Copy.MixedModelInput = MixedModelInput.Clone()
            Copy.HasMissing = HasMissing
            Copy.inputtype = inputtype
            Copy.IntervalIndex = IntervalIndex
            Copy.IntervalMin = IntervalMin
            Copy.IntervalWidth = IntervalWidth
            If Not Levels Is Nothing Then Copy.Levels = Levels.Clone()
            If Not MixedContrast Is Nothing Then Copy.MixedContrast = MixedContrast.Clone()
            Copy.NumValues = NumValues
            Copy.Mean = Mean
            Copy.MeanCnt = MeanCnt
            Copy.NumCs = NumCs
            Copy.NumIntervals = NumIntervals
            Copy.NumVLs = NumVLs
            Copy.NumLevels = NumLevels
            Copy.NumMixedContrasts = NumMixedContrasts
            Copy.NumContrasts = NumContrasts
            Copy.RefIndex = RefIndex
            Copy.RefFlag = RefFlag
            Copy.RefDef = RefDef
            ' Ref, and Varin below, are Object fields assigned directly. The copy and the original
            ' then refer to the same object, and a change made through one is seen through the
            ' other.
            Copy.Ref = Ref
            Copy.SubjectType = SubjectType
            Copy.UpperLimits = UpperLimits
            Copy.Var = Var.Clone()
            Copy.VarName = VarName
            Copy.VarLabel = VarLabel
            Copy.Varin = Varin
            If Not Values Is Nothing Then Copy.Values = Values.Clone()

            Return Copy
        End Function
    End Structure


    ''' <summary>
    ''' Alpha, MaxOutliers and HypoType sit beside the data arrays Values2, GroupIndexes and
    ''' GroupName. Clone treats all of them alike.
    ''' </summary>
    <System.Serializable()> _
    Structure OutlierType
        Implements System.ICloneable
        Public Alpha As Double
        Public MaxOutliers As Integer
        Public SampleCount As Integer
        Public NObs As Integer
        Public Values2() As Double
        Public SumOfSquares As Double
        Public StandardDeviation As Double
        Public Mean As Double
        Public NumGroups As Integer
        Public GroupIndexes() As Integer
        Public GroupName() As Object
        Public Sum As Double
        Public SumCnt As Integer
        Public HypoType As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As OutlierType
            Copy.MaxOutliers = MaxOutliers
            Copy.SampleCount = SampleCount
            Copy.Alpha = Alpha
            Copy.NObs = NObs
            ' GroupName is an Object array, so, as with Codes, only the array is duplicated and
            ' its elements stay shared with the original.
            If Not GroupName Is Nothing Then Copy.GroupName = GroupName.Clone
            If Not Values2 Is Nothing Then Copy.Values2 = Values2.Clone
            ' GroupIndexes holds Integers, so its clone shares nothing with the original array.
            If Not GroupIndexes Is Nothing Then Copy.GroupIndexes = GroupIndexes.Clone
            Copy.SumOfSquares = SumOfSquares
            Copy.StandardDeviation = StandardDeviation
            Copy.Mean = Mean
            Copy.NumGroups = NumGroups
            Copy.Sum = Sum
            Copy.SumCnt = SumCnt
            Copy.HypoType = HypoType

            Return Copy
        End Function
    End Structure

End Module
End Namespace
