Namespace Charting
Partial Module CurveFit

    ''' <summary>
    ''' A curve fit: the model and its settings (FPT, and FPTs for the search copy), the bounds and
    ''' names of the parameters, the data of the fit in raw and transformed units, the Marquardt
    ''' search state and its iteration log (Iter), the report options and formats, and the
    ''' permutation test results (MC*).
    ''' </summary>
    <Serializable()> _
    Partial Public Structure CFitType
        Implements ICloneable
        Public Alpha As Double
        Public BetaName() As String
        Public Bias As Integer
        Public Bound() As CFBoundType
        Public CLAlpha As String
        Public Corr(,) As Double
        Public Dbl As Integer
        Public FBeta() As Double
        Public FmtB As String
        Public FmtCI As String
        Public FmtLm As String
        Public FmtPct As String
        Public FmtPr As String
        Public FmtR2 As String
        Public FmtSb As String
        Public FmtSS As String
        Public FmtTS As String
        Public FmtX As String
        Public FmtY As String
        Public FormError As String
        Public FPT As FnPlotParmsType
        Public FPTs As FnPlotParmsType
        Public FuncSym() As String
        Public FuncSym0() As String
        Public GroupType As Integer
        Public GrpLabel() As String
        Public GVarName As String
        Public Id As Integer
        Public iP1 As Integer
        Public iP2 As Integer
        Public Iter() As CFIterType
        Public Iteration As Integer
        Public Jacobian() As Double
        Public Lambda As Double
        Public LambdaDecrease As Double
        Public LambdaIncrease As Double
        Public LCL As Double
        Public LowerBound() As Double
        Public MaxBetas As Integer
        Public MaxIterLines As Integer
        Public MaxIters As Integer
        Public MCBB(,,) As Double
        Public MCBBC(,,) As Double
        Public MCCount As Integer
        Public MCIters As Integer
        Public MCNXVals As Integer
        Public MCXVals() As Double
        Public MCXX(,) As Double
        Public MCXXC(,) As Double
        Public Mdl As String
        Public MeanSS As Double
        Public ModelSS As Double
        Public N As Integer
        Public NashPhi As Double
        Public NGrps As Integer
        Public NumEqTests As Integer
        Public NumIterLines As Integer
        Public NumObs As Integer
        Public NumPercentiles As Integer
        Public NumTimes As Integer
        Public NumVars As Integer
        Public NumXs As Integer
        Public numXys As Integer
        Public NXVals As Integer
        Public Percentile() As Double
        Public PrecDbl As Double
        Public PredVal() As Double
        Public ReportType As Integer
        Public ResidRaw() As Double
        Public ResidSng As Double
        Public ResidTran() As Double
        Public ResidVal As Double
        Public Row As Integer
        Public Row1 As Integer
        Public S As Double
        Public ScaleFactor As Double
        Public SdErrYhat As Double
        Public SectionCount As Integer
        Public SectionList() As PlotData.SectionListType
        Public Seed As Integer
        Public ShowAOV As Integer
        Public ShowCorrs As Integer
        Public ShowEstimation As Integer
        Public ShowFTest As Integer
        Public ShowFuncPlotRaw As Integer
        Public ShowFuncPlotTrans As Integer
        Public ShowHighPrecision As Integer
        Public ShowIters As Integer
        Public ShowNormalityTest As Integer
        Public ShowPercentiles As Integer
        Public ShowProbPlotRaw As Integer
        Public ShowProbPlotTrans As Integer
        Public ShowResid As Integer
        Public ShowResidPlotRaw As Integer
        Public ShowResidPlotTrans As Integer
        Public ShowRS As Integer
        Public ShowSearch As Integer
        Public SkipLineAfter As Integer
        Public SSCP() As Double
        Public StdErr() As Double
        Public StepSize As Double
        Public StoreCheck As Integer
        Public StoreFlag As Integer
        Public StoreLCL As Integer
        Public StorePred As Integer
        Public StoreResid As Integer
        Public StoreUCL As Integer
        Public StoreYhat As Integer
        Public T0() As Double
        Public TermName() As String
        Public Time() As Double
        Public TotalSS As Double
        Public UCL As Double
        Public UpperBound() As Double
        Public VariableNames As Integer
        Public Vt() As ValueModule.ValueType
        Public WmfName() As String
        Public XPwr(,) As Double
        Public XRaw() As Double
        Public XTran() As Double
        Public XVals() As Double
        Public XVar As Integer
        Public Yhat0 As Double
        Public YRaw() As Double
        Public YTran() As Double
        Public YVar As Integer
        Public YYHat As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Arrays and nested structures are copied too, so the copy shares nothing that
            ' a change to it could reach in the original.
            Dim C As CFitType = DirectCast(MemberwiseClone(), CFitType)
            C.BetaName = CopyOf(BetaName)
            C.Bound = CopyOf(Bound)
            C.Corr = CopyOf(Corr)
            C.FBeta = CopyOf(FBeta)
            C.FuncSym = CopyOf(FuncSym)
            C.FuncSym0 = CopyOf(FuncSym0)
            C.GrpLabel = CopyOf(GrpLabel)
            C.Iter = CopyOf(Iter)
            C.Jacobian = CopyOf(Jacobian)
            C.LowerBound = CopyOf(LowerBound)
            C.MCBB = CopyOf(MCBB)
            C.MCBBC = CopyOf(MCBBC)
            C.MCXVals = CopyOf(MCXVals)
            C.MCXX = CopyOf(MCXX)
            C.MCXXC = CopyOf(MCXXC)
            C.Percentile = CopyOf(Percentile)
            C.PredVal = CopyOf(PredVal)
            C.ResidRaw = CopyOf(ResidRaw)
            C.ResidTran = CopyOf(ResidTran)
            C.SectionList = CopyOf(SectionList)
            C.SSCP = CopyOf(SSCP)
            C.StdErr = CopyOf(StdErr)
            C.T0 = CopyOf(T0)
            C.TermName = CopyOf(TermName)
            C.Time = CopyOf(Time)
            C.UpperBound = CopyOf(UpperBound)
            C.Vt = CopyOf(Vt)
            C.WmfName = CopyOf(WmfName)
            C.XPwr = CopyOf(XPwr)
            C.XRaw = CopyOf(XRaw)
            C.XTran = CopyOf(XTran)
            C.XVals = CopyOf(XVals)
            C.YRaw = CopyOf(YRaw)
            C.YTran = CopyOf(YTran)
            C.FPT = DirectCast(FPT.Clone(), FnPlotParmsType)
            C.FPTs = DirectCast(FPTs.Clone(), FnPlotParmsType)
            If Iter IsNot Nothing Then
                For I As Integer = 0 To Iter.GetUpperBound(0)
                    C.Iter(I).Beta = CopyOf(Iter(I).Beta)
                Next
            End If
            Return C
        End Function
    End Structure

    ''' <summary>
    ''' The bounds of one parameter: its name (Parm, Parm0 as shown), its lower and upper
    ''' bounds and its starting value with the flag that says whether it was given.
    ''' </summary>
    <Serializable()> _
    Public Structure CFBoundType
        Public Parm As String
        Public Parm0 As String
        Public Lower As Double
        Public Upper As Double
        Public Start As Double
        Public StartFlag As Integer
    End Structure

    ''' <summary>
    ''' One line of the iteration log: its kind and flags, the iteration, the discrepancy and
    ''' lambda then, the betas, and its message texts.
    ''' </summary>
    <Serializable()> _
    Public Structure CFIterType
        Public IterType As Integer
        Public Flag As Integer
        Public Just As Integer
        Public Iteration As Integer
        Public Discrepancy As Double
        Public Lambda As Double
        Public Beta() As Double
        Public Message As String
        Public Text As String
        Public IterData As String
    End Structure

    ''' <summary>
    ''' A copy of an array, or Nothing for an array that was never sized.
    ''' </summary>
    Private Function CopyOf(ByVal source As Array) As Object
        If source Is Nothing Then Return Nothing
        Return source.Clone()
    End Function

End Module
End Namespace
