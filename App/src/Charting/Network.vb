Namespace Charting
Partial Module Network

    ''' <summary>
    ''' Bootstrap distributions of a two-proportion comparison: the difference (D), the odds
    ''' ratio (O) and the ratio (r).
    ''' </summary>
    Public Structure P2BootType
        Public D As StatisticalRecords.BootDetailType
        Public O As StatisticalRecords.BootDetailType
        Public r As StatisticalRecords.BootDetailType
    End Structure

    ''' <summary>
    ''' Bootstrap distributions of a two-sample comparison: the two means and their difference.
    ''' </summary>
    Public Structure T2BootType
        Public M1 As StatisticalRecords.BootDetailType
        Public M2 As StatisticalRecords.BootDetailType
        Public Diff As StatisticalRecords.BootDetailType
    End Structure

    ''' <summary>
    ''' Settings and results of a bootstrap: Nb samples (j is the current one, Redos the retries
    ''' of a failed sample, Trouble the failure code), the confidence levels Alpha (NAlphas of
    ''' them), the limit type and percentile method, and the distributions of a linear
    ''' regression (LRB), two proportions (P2B) or two means (T2B).
    ''' </summary>
    Public Structure BootType
        Implements ICloneable
        Public Active As Integer
        Public Nb As Integer
        Public j As Integer
        Public Redos As Integer
        Public Trouble As Integer
        Public Method As Integer
        Public Azero As Double
        Public NAlphas As Integer
        Public Alpha() As Double
        Public Percentiles As Integer
        Public CL_Type As Integer
        Public N As Integer
        Public NoInt As Integer
        Public Beta() As Double
        Public NXVals As Integer
        Public XVals() As Double
        Public LRB As StatisticalRecords.LRBootType
        Public MRB As StatisticalRecords.MRBootType
        Public P2B As P2BootType
        Public T2B As T2BootType

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As BootType = DirectCast(MemberwiseClone(), BootType)
            If Alpha IsNot Nothing Then copy.Alpha = DirectCast(Alpha.Clone(), Double())
            If Beta IsNot Nothing Then copy.Beta = DirectCast(Beta.Clone(), Double())
            If XVals IsNot Nothing Then copy.XVals = DirectCast(XVals.Clone(), Double())
            copy.LRB = CType(LRB.Clone(), StatisticalRecords.LRBootType)
            copy.MRB = CType(MRB.Clone(), StatisticalRecords.MRBootType)
            copy.P2B.D = CType(P2B.D.Clone(), StatisticalRecords.BootDetailType)
            copy.P2B.O = CType(P2B.O.Clone(), StatisticalRecords.BootDetailType)
            copy.P2B.r = CType(P2B.r.Clone(), StatisticalRecords.BootDetailType)
            copy.T2B.M1 = CType(T2B.M1.Clone(), StatisticalRecords.BootDetailType)
            copy.T2B.M2 = CType(T2B.M2.Clone(), StatisticalRecords.BootDetailType)
            copy.T2B.Diff = CType(T2B.Diff.Clone(), StatisticalRecords.BootDetailType)
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' A two-sample statistic with its bootstrap: the observations of each sample, their
    ''' summaries and the bootstrap settings and results.
    ''' </summary>
    Public Structure PairedStatistic
        Public Observations1() As Double
        Public Observations2() As Double
        Public Sample1 As TestResultTypes.MeanType
        Public Sample2 As TestResultTypes.MeanType
        Public Descriptive_1 As TestResultTypes.MeanType
        Public Bootstrap As BootType
    End Structure

End Module
End Namespace
