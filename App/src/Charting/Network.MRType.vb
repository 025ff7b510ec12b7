Namespace Charting
Partial Module Network

    ''' <summary>
    ''' Durbin-Watson test of serial correlation: the largest N the table covers, the kind of X
    ''' values, and the probability P with its negative and positive one-sided probabilities.
    ''' </summary>
    <Serializable()> _
    Public Structure MRDWType
        Public MaxN As Integer
        Public XType As Integer
        Public P As Double
        Public NegProb As Double
        Public PosProb As Double
    End Structure

    ''' <summary>
    ''' Settings and iteration history of robust regression: the weight function (RType, C, Cs),
    ''' the iteration limits and the per-iteration betas, MAD, residual quartiles and limits.
    ''' </summary>
    <Serializable()> _
    Public Structure MRRobType
        Implements ICloneable
        Public Active As Boolean
        Public RType As Integer
        Public A As Double
        Public C As Double
        Public Cs As Double
        Public Lambda As Double
        Public FormError As String
        Public iter As Integer
        Public MaxIters As Integer
        Public MaxWeight As Double
        Public MinBetaChng As Double
        Public Beta(,) As Double
        Public LastBeta() As Double
        Public MaxChange() As Double
        Public MAD() As Double
        Public R25() As Double
        Public R50() As Double
        Public R75() As Double
        Public R100() As Double
        Public RobustLimit() As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MRRobType = DirectCast(MemberwiseClone(), MRRobType)
            If Beta IsNot Nothing Then copy.Beta = DirectCast(Beta.Clone(), Double(,))
            If LastBeta IsNot Nothing Then copy.LastBeta = DirectCast(LastBeta.Clone(), Double())
            If MaxChange IsNot Nothing Then copy.MaxChange = DirectCast(MaxChange.Clone(), Double())
            If MAD IsNot Nothing Then copy.MAD = DirectCast(MAD.Clone(), Double())
            If R25 IsNot Nothing Then copy.R25 = DirectCast(R25.Clone(), Double())
            If R50 IsNot Nothing Then copy.R50 = DirectCast(R50.Clone(), Double())
            If R75 IsNot Nothing Then copy.R75 = DirectCast(R75.Clone(), Double())
            If R100 IsNot Nothing Then copy.R100 = DirectCast(R100.Clone(), Double())
            If RobustLimit IsNot Nothing Then copy.RobustLimit = DirectCast(RobustLimit.Clone(), Double())
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Settings and iteration history of the Cochrane-Orcutt fit: rho, the iteration limits, the
    ''' per-iteration betas, the column summaries, the residuals and its Durbin-Watson test.
    ''' </summary>
    <Serializable()> _
    Public Structure MRCOType
        Implements ICloneable
        Public Rho As Double
        Public iter As Integer
        Public MaxIters As Integer
        Public MaxWeight As Double
        Public MinBetaChange As Double
        Public LastRow As Integer
        Public LastResid As Double
        Public Beta(,) As Double
        Public LastBeta() As Double
        Public MaxChange() As Double
        Public Min() As Double
        Public Max() As Double
        Public Mean() As Double
        Public SD() As Double
        Public Resid0() As Double
        Public Resid1() As Double
        Public DW As MRDWType

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MRCOType = DirectCast(MemberwiseClone(), MRCOType)
            If Beta IsNot Nothing Then copy.Beta = DirectCast(Beta.Clone(), Double(,))
            If LastBeta IsNot Nothing Then copy.LastBeta = DirectCast(LastBeta.Clone(), Double())
            If MaxChange IsNot Nothing Then copy.MaxChange = DirectCast(MaxChange.Clone(), Double())
            If Min IsNot Nothing Then copy.Min = DirectCast(Min.Clone(), Double())
            If Max IsNot Nothing Then copy.Max = DirectCast(Max.Clone(), Double())
            If Mean IsNot Nothing Then copy.Mean = DirectCast(Mean.Clone(), Double())
            If SD IsNot Nothing Then copy.SD = DirectCast(SD.Clone(), Double())
            If Resid0 IsNot Nothing Then copy.Resid0 = DirectCast(Resid0.Clone(), Double())
            If Resid1 IsNot Nothing Then copy.Resid1 = DirectCast(Resid1.Clone(), Double())
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' Data rows of a regression: the rows used (Row), those with no missing value (RowNM), those
    ''' with a missing Y (RowNY) and the rows a bootstrap sample draws from (RowUsed).
    ''' </summary>
    <Serializable()> _
    Public Structure MRRowIndexType
        Public Row() As Integer
        Public RowNM() As Integer
        Public RowNY() As Integer
        Public RowUsed() As Integer
    End Structure

    ''' <summary>
    ''' Row counts of a regression: all rows, the rows used and the rows with a missing Y.
    ''' </summary>
    <Serializable()> _
    Public Structure MRNumRowsType
        Public Total As Integer
        Public Used As Integer
        Public YMissing As Integer
    End Structure

    ''' <summary>
    ''' The predicted value and leverage of the current row.
    ''' </summary>
    <Serializable()> _
    Public Structure MRRowType
        Public Yhat As Double
        Public Hat As Double
    End Structure

    ''' <summary>
    ''' A multiple regression: its model and matrices, the index tables IR/IC of the augmented
    ''' matrix, the rows used, the fit statistics, the robust and Cochrane-Orcutt settings, the
    ''' Durbin-Watson test, the subset-search status and the report settings.
    ''' </summary>
    <Serializable()> _
    Partial Public Structure MRType
        Implements ICloneable
        Public Mdl As Statistics.MdlModelType
        Public Mat As RegressionTypes.MRMatType
        Public Rob As MRRobType
        Public CO As MRCOType
        Public DW As MRDWType
        Public A As MRRowIndexType
        Public NumRows As MRNumRowsType
        Public Row As MRRowType
        Public i() As Integer
        Public IR(,) As Integer
        Public IC(,) As Integer
        Public Status() As Integer
        Public PD() As StatisticalRecords.PoisSSDetType
        Public PS() As StatisticalRecords.PoisSSSumType
        Public MC As Integer
        Public MCY As Integer
        Public MaxRIndex As Integer
        Public MaxCIndex As Integer
        Public NNr As Integer
        Public NNc As Integer
        Public NX As Integer
        Public NAX As Integer
        Public NAX1 As Integer
        Public N As Integer
        Public Nobs As Integer
        Public DFe As Integer
        Public YPos As Integer
        Public SumWeights As Double
        Public Si As Double
        Public SST As Double
        Public MSE As Double
        Public R2 As Double
        Public TTValue As Double
        Public BuiltFlag As Integer
        Public ErrorSpec As Integer
        Public Warning As String
        Public ZWarn As Integer
        Public FrmFlag As Integer
        Public DfBetasFlag As Integer
        Public ShowAOVD As Integer
        Public Hierarchical As Integer
        Public SSType As Integer
        Public SSMaxVars As Integer
        Public iPD As Integer
        Public ConfLevelStr As String
        Public AlphaTestsStr As String

        ''' <summary>
        ''' Fills the copy's fields that use record types (CloneRecords is in the fragment with them).
        ''' </summary>
        Partial Private Sub CloneRecords(ByRef copy As MRType)
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MRType = DirectCast(MemberwiseClone(), MRType)
            copy.Mdl = CType(Mdl.Clone(), Statistics.MdlModelType)
            copy.Mat = CType(Mat.Clone(), RegressionTypes.MRMatType)
            copy.Rob = CType(Rob.Clone(), MRRobType)
            copy.CO = CType(CO.Clone(), MRCOType)
            If A.Row IsNot Nothing Then copy.A.Row = DirectCast(A.Row.Clone(), Integer())
            If A.RowNM IsNot Nothing Then copy.A.RowNM = DirectCast(A.RowNM.Clone(), Integer())
            If A.RowNY IsNot Nothing Then copy.A.RowNY = DirectCast(A.RowNY.Clone(), Integer())
            If A.RowUsed IsNot Nothing Then copy.A.RowUsed = DirectCast(A.RowUsed.Clone(), Integer())
            If i IsNot Nothing Then copy.i = DirectCast(i.Clone(), Integer())
            If IR IsNot Nothing Then copy.IR = DirectCast(IR.Clone(), Integer(,))
            If IC IsNot Nothing Then copy.IC = DirectCast(IC.Clone(), Integer(,))
            If Status IsNot Nothing Then copy.Status = DirectCast(Status.Clone(), Integer())
            If PD IsNot Nothing Then copy.PD = DirectCast(PD.Clone(), StatisticalRecords.PoisSSDetType())
            If PS IsNot Nothing Then copy.PS = DirectCast(PS.Clone(), StatisticalRecords.PoisSSSumType())
            CloneRecords(copy)
            Return copy
        End Function
    End Structure

End Module
End Namespace
