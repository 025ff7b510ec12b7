' Defines two serializable value types for the Cox regression module. One holds a model's
' coefficient, derivative, variance and MinMaxType residual arrays alongside scalar fit values;
' the other holds one observation's time, censor, weight, covariate and residual values. Both
' implement ICloneable with a field-by-field copy, because assigning a structure copies only its
' array references, so two copies would otherwise share the same arrays. Arrays that are Nothing
' stay Nothing in the copy.
Option Strict On
Option Explicit On
Option Compare Binary
Imports Charting.Statistics
Namespace Charting
Partial Module CoxRegression
<System.Serializable()> _
Public Structure CoxModelType ': ICloneable
    Implements ICloneable
    Public CoefficientsA() As Double '(5)
    Public Active() As Integer '(5)
    Public CoefficientsB() As Double '(5)
    Public Convergence As Double
    Public FirstDerivatives() As Double '(5)
    Public SecondDerivatives(,) As Double '(5, 5)
    Public GradientNorm As Double
    Public HessianDiagonal() As Double '(5)
    Public Iterations As Integer
    Public LLBest As Double
    Public LogLike As Double
    Public LogLike0 As Double
    Public MaxResidC As MinMaxType
    Public MaxResidD As MinMaxType
    Public MaxResidM As MinMaxType
    Public MaxResidS() As MinMaxType '(5)
    Public MaxResidSS() As MinMaxType '(5)
    Public NumActiveXs As Integer
    Public Status() As Integer '(5)
    Public SumX() As Double '(5)
    Public Var(,) As Double '(5, 5)
    Public XDNumbers() As Integer '(5)
    ''' <summary>
    ''' Friend access means code outside the assembly reaches this only through an ICloneable
    ''' reference. New CoxModelType starts with every array Nothing and every number zero, so each
    ''' array is copied only when the source has one.
    ''' </summary>
    Friend Function Clone() As Object Implements ICloneable.Clone
        Dim COut As New CoxModelType
        If Me.CoefficientsA IsNot Nothing Then COut.CoefficientsA = DirectCast(Me.CoefficientsA.Clone, Double())
        If Me.Active IsNot Nothing Then COut.Active = DirectCast(Me.Active.Clone, Integer())
        If Me.CoefficientsB IsNot Nothing Then COut.CoefficientsB = DirectCast(Me.CoefficientsB.Clone, Double())
        COut.Convergence = Me.Convergence
        If Me.FirstDerivatives IsNot Nothing Then COut.FirstDerivatives = DirectCast(Me.FirstDerivatives.Clone, Double())
        ' Clone on a two-dimensional Double array copies every element and keeps both bounds, so
        ' SecondDerivatives and Var keep their row and column shape.
        If Me.SecondDerivatives IsNot Nothing Then COut.SecondDerivatives = DirectCast(Me.SecondDerivatives.Clone, Double(,))
        COut.GradientNorm = Me.GradientNorm
        If Me.HessianDiagonal IsNot Nothing Then COut.HessianDiagonal = DirectCast(Me.HessianDiagonal.Clone, Double())
        COut.Iterations = Me.Iterations
        COut.LLBest = Me.LLBest
        COut.LogLike = Me.LogLike
        COut.LogLike0 = Me.LogLike0
        ' MinMaxType values go through their own Clone and are cast back, so the copy gets
        ' whatever that method produces rather than a plain assignment.
        COut.MaxResidC = DirectCast(Me.MaxResidC.Clone, MinMaxType)
        COut.MaxResidD = DirectCast(Me.MaxResidD.Clone, MinMaxType)
        COut.MaxResidM = DirectCast(Me.MaxResidM.Clone, MinMaxType)
        Dim I, NumMxRS, NumMxRSS As Integer
        If Me.MaxResidS IsNot Nothing Then
            ' GetUpperBound is one less than the length: five elements give 4, ReDim(4) recreates
            ' five slots, and the loop runs 0 through 4. A zero-length array gives -1, so ReDim
            ' makes an empty array and the loop does not run.
            NumMxRS = Me.MaxResidS.GetUpperBound(0)
            ReDim COut.MaxResidS(NumMxRS)
            For I = 0 To NumMxRS
                COut.MaxResidS(I) = DirectCast(Me.MaxResidS(I).Clone, MinMaxType)
            Next 'I
        End If
        ' Sized by its own bound, since MaxResidSS need not match MaxResidS in length.
        If Me.MaxResidSS IsNot Nothing Then
            NumMxRSS = Me.MaxResidSS.GetUpperBound(0)
            ReDim COut.MaxResidSS(NumMxRSS)
            For I = 0 To NumMxRSS
                COut.MaxResidSS(I) = DirectCast(Me.MaxResidSS(I).Clone, MinMaxType)
            Next 'I
        End If
        COut.NumActiveXs = Me.NumActiveXs
        If Me.Status IsNot Nothing Then COut.Status = DirectCast(Me.Status.Clone, Integer())
        If Me.SumX IsNot Nothing Then COut.SumX = DirectCast(Me.SumX.Clone, Double())
        If Me.Var IsNot Nothing Then COut.Var = DirectCast(Me.Var.Clone, Double(,))
        If Me.XDNumbers IsNot Nothing Then COut.XDNumbers = DirectCast(Me.XDNumbers.Clone, Integer())
        Return COut
    End Function
End Structure '\.......CoxModelType
<System.Serializable()> _
Public Structure CoxRegDataType ': ICloneable
    Implements ICloneable
    Public Alpha As Double
    Public CensorIndices() As Integer '(5)            'Flag for Censored
    Public Censor As Integer 'RIND          'Censor flag
    Public TimeDelta As Double
    Public ExpXB As Double
    Public ExpXBR As Double
    Public BaselineHazard As Double
    Public Order As Integer
    Public ResidC As Double
    Public ResidM As Double
    Public ResidM0 As Double
    Public ResidD As Double
    Public ResidS() As Double '(5)
    Public ResidSS() As Double '(5)
    Public Row As Integer
    Public Row1 As Integer
    Public Row2 As Integer
    Public S0 As Double
    Public Time As Double
    Public TMin As Double
    Public TMax As Double
    Public Weight As Double  'w weight weight value
    Public Covariates() As Double '(5)            'the actual values
    Public LinearPredictor As Double
    Public CovariateDeltas() As Double '(5) 'Xd if R has an X value whose risk set Xr
    Public XDiff() As Double '(5)
    Public Time0 As Double
    ''' <summary>
    ''' Same pattern as CoxModelType.Clone, but every array here holds Integer or Double, so
    ''' Array.Clone alone gives an independent copy and no element-by-element loop is needed.
    ''' </summary>
    Friend Function Clone() As Object Implements ICloneable.Clone
        Dim Out As New CoxRegDataType
        Out.Alpha = Me.Alpha
        If Me.CensorIndices IsNot Nothing Then Out.CensorIndices = DirectCast(Me.CensorIndices.Clone, Integer())
        Out.Censor = Me.Censor
        Out.TimeDelta = Me.TimeDelta
        Out.ExpXB = Me.ExpXB
        Out.ExpXBR = Me.ExpXBR
        Out.BaselineHazard = Me.BaselineHazard
        Out.Order = Me.Order
        Out.ResidC = Me.ResidC
        Out.ResidM = Me.ResidM
        Out.ResidM0 = Me.ResidM0
        Out.ResidD = Me.ResidD
        If Me.ResidS IsNot Nothing Then Out.ResidS = DirectCast(Me.ResidS.Clone, Double())
        If Me.ResidSS IsNot Nothing Then Out.ResidSS = DirectCast(Me.ResidSS.Clone, Double())
        Out.Row = Me.Row
        Out.Row1 = Me.Row1
        Out.Row2 = Me.Row2
        Out.S0 = Me.S0
        Out.Time = Me.Time
        Out.TMin = Me.TMin
        Out.TMax = Me.TMax
        Out.Weight = Me.Weight 'w weight weight value
        If Me.Covariates IsNot Nothing Then Out.Covariates = DirectCast(Me.Covariates.Clone, Double())
        Out.LinearPredictor = Me.LinearPredictor
        If Me.CovariateDeltas IsNot Nothing Then Out.CovariateDeltas = DirectCast(Me.CovariateDeltas.Clone, Double())
        If Me.XDiff IsNot Nothing Then Out.XDiff = DirectCast(Me.XDiff.Clone, Double())
        Out.Time0 = Me.Time0
        Return Out
    End Function
End Structure '\.....CoxRegDataType
End Module 'CoxRegression
End Namespace 'Charting
