Namespace Charting
Partial Module CurveFit

    ''' <summary>
    ''' One group of a curve fit: its data (D), the model text and its parsed form (U), the
    ''' parameters with their bounds, start values and standard errors, the search state, the sums
    ''' of squares and fit statistics, the steps of the search (CI) and its bootstrap (BT).
    ''' </summary>
    <Serializable()> _
    Partial Public Structure CFGroupType
        Implements ICloneable
        Public Alpha As Double
        Public Azero As Double
        Public Beta() As Double
        Public BName() As String
        Public BName0() As String
        Public CantCompute As Integer
        Public CI() As CFIterStepType
        Public Corr(,) As Double
        Public CorrInv(,) As Double
        Public D() As CFDataType
        Public DerivStep As Double
        Public FBeta() As Double
        Public FBnd() As Double
        Public FMessage As String
        Public FormError As String
        Public Grad() As Double
        Public GroupLabel As String
        Public iter As Integer
        Public Jcb() As Double
        Public Km As Double
        Public Lambda As Double
        Public LambdaDecrease As Double
        Public LambdaIncrease As Double
        Public LBnd() As Double
        Public LogSgm2 As Double
        Public Mdl As String
        Public MMCnt As Double
        Public Model As String
        Public Model0 As String
        Public MSError As Double
        Public NashPhi As Double
        Public NM As Integer
        Public NumNmObs As Integer
        Public NumObs As Integer
        Public NumParms As Integer
        Public NumParmsNM As Integer
        Public R2 As Double
        Public SdErr As Double
        Public Sgm2 As Double
        Public Sigma2 As Double
        Public SSCP() As Double
        Public SSCTotal As Double
        Public SSError As Double
        Public SSMean As Double
        Public SSModel As Double
        Public SSReg As Double
        Public SSTotal As Double
        Public StdErr() As Double
        Public SumCnt As Double
        Public SumSquares As Double
        Public SV() As Double
        Public SVFlag() As Integer
        Public T() As Double
        Public TV As Double
        Public U As CFFormulaType
        Public UBnd() As Double
        Public VarKm As Double
        Public VarVmax As Double
        Public Vmax As Double
        Public Warning1 As String
        Public YTotal As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Arrays and nested structures are copied too, so the copy shares nothing that
            ' a change to it could reach in the original.
            Dim C As CFGroupType = DirectCast(MemberwiseClone(), CFGroupType)
            C.Beta = CopyOf(Beta)
            C.BName = CopyOf(BName)
            C.BName0 = CopyOf(BName0)
            C.CI = CopyOf(CI)
            C.Corr = CopyOf(Corr)
            C.CorrInv = CopyOf(CorrInv)
            C.D = CopyOf(D)
            C.FBeta = CopyOf(FBeta)
            C.FBnd = CopyOf(FBnd)
            C.Grad = CopyOf(Grad)
            C.Jcb = CopyOf(Jcb)
            C.LBnd = CopyOf(LBnd)
            C.SSCP = CopyOf(SSCP)
            C.StdErr = CopyOf(StdErr)
            C.SV = CopyOf(SV)
            C.SVFlag = CopyOf(SVFlag)
            C.T = CopyOf(T)
            C.UBnd = CopyOf(UBnd)
            C.U.Post = CopyOf(U.Post)
            C.U.Value = CopyOf(U.Value)
            If CI IsNot Nothing Then
                For I As Integer = 0 To CI.GetUpperBound(0)
                    C.CI(I).Beta = CopyOf(CI(I).Beta)
                Next
            End If
            Return C
        End Function
    End Structure

    ''' <summary>
    ''' One step of a group's search: its betas, its error sum of squares and its count.
    ''' </summary>
    <Serializable()> _
    Public Structure CFIterStepType
        Public Beta() As Double
        Public SSError As Double
        Public SumObs As Double
    End Structure

    ''' <summary>
    ''' A parsed model formula: its text, its postfix tokens (Post, NumPost of them), the
    ''' evaluation stack (Value, M places), its variable count and its parse error.
    ''' </summary>
    <Serializable()> _
    Public Structure CFFormulaType
        Public FormStr As String
        Public FormError As String
        Public M As Integer
        Public NumPost As Integer
        Public NumFormVars As Integer
        Public Post() As CFParmType
        Public Value() As Double
    End Structure

End Module
End Namespace
