Namespace Charting
Partial Module MixedModelTypes

    ''' <summary>
    ''' One subject's record in the mixed-model work file: its design rows Xi and responses Yi.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_SDataType
        Public Xi(,) As Double
        Public Yi() As Double
    End Structure

    ''' <summary>
    ''' The projection matrix and tolerance used to decide which rows of an L matrix are estimable.
    ''' </summary>
    <Serializable()> _
    Public Structure EstimableFlags
        Public validRowsCount As Integer
        Public Tolerance As Double
        Public Projection(,) As Double
    End Structure

    ''' <summary>
    ''' The terms of one parameter: P and its products, the H2r/H3r pieces and gradient terms G1-G3.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_PvecType
        Implements ICloneable
        Public P(,) As Double
        Public H2r(,) As Double
        Public H3r(,) As Double
        Public CP(,) As Double
        Public CPC(,) As Double
        Public G1 As Double
        Public G2 As Double
        Public G3 As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MxM_PvecType = DirectCast(MemberwiseClone(), MxM_PvecType)
            If P IsNot Nothing Then copy.P = DirectCast(P.Clone(), Double(,))
            If H2r IsNot Nothing Then copy.H2r = DirectCast(H2r.Clone(), Double(,))
            If H3r IsNot Nothing Then copy.H3r = DirectCast(H3r.Clone(), Double(,))
            If CP IsNot Nothing Then copy.CP = DirectCast(CP.Clone(), Double(,))
            If CPC IsNot Nothing Then copy.CPC = DirectCast(CPC.Clone(), Double(,))
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' The terms of one pair of parameters for the Hessian: Hrs2/Hrs3 and the H1rs-H3rs sums, S and Q.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_PmatType
        Implements ICloneable
        Public Hrs2(,) As Double
        Public Hrs3(,) As Double
        Public S(,) As Double
        Public Q(,) As Double
        Public H1rs As Double
        Public H2rs As Double
        Public H3rs As Double
        Public Hessian As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MxM_PmatType = DirectCast(MemberwiseClone(), MxM_PmatType)
            If Hrs2 IsNot Nothing Then copy.Hrs2 = DirectCast(Hrs2.Clone(), Double(,))
            If Hrs3 IsNot Nothing Then copy.Hrs3 = DirectCast(Hrs3.Clone(), Double(,))
            If S IsNot Nothing Then copy.S = DirectCast(S.Clone(), Double(,))
            If Q IsNot Nothing Then copy.Q = DirectCast(Q.Clone(), Double(,))
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' The per-subject work matrices (V, its inverse V1, V1X, C, CP, CStar), the parameter terms
    ''' Pvec and Pmat, and the gradient, Hessian and its inverse Vc.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_SData2Type
        Implements ICloneable
        Public Ni As Integer
        Public V(,) As Double
        Public V1(,) As Double
        Public V1X(,) As Double
        Public C(,) As Double
        Public CP(,) As Double
        Public CStar(,) As Double
        Public Pvec() As MxM_PvecType
        Public Pmat(,) As MxM_PmatType
        Public H(,) As Double
        Public W(,) As Double
        Public Gradient() As Double
        Public Hessian(,) As Double
        Public Vc(,) As Double
        Public HessWarning As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MxM_SData2Type = DirectCast(MemberwiseClone(), MxM_SData2Type)
            If V IsNot Nothing Then copy.V = DirectCast(V.Clone(), Double(,))
            If V1 IsNot Nothing Then copy.V1 = DirectCast(V1.Clone(), Double(,))
            If V1X IsNot Nothing Then copy.V1X = DirectCast(V1X.Clone(), Double(,))
            If C IsNot Nothing Then copy.C = DirectCast(C.Clone(), Double(,))
            If CP IsNot Nothing Then copy.CP = DirectCast(CP.Clone(), Double(,))
            If CStar IsNot Nothing Then copy.CStar = DirectCast(CStar.Clone(), Double(,))
            If H IsNot Nothing Then copy.H = DirectCast(H.Clone(), Double(,))
            If W IsNot Nothing Then copy.W = DirectCast(W.Clone(), Double(,))
            If Gradient IsNot Nothing Then copy.Gradient = DirectCast(Gradient.Clone(), Double())
            If Hessian IsNot Nothing Then copy.Hessian = DirectCast(Hessian.Clone(), Double(,))
            If Vc IsNot Nothing Then copy.Vc = DirectCast(Vc.Clone(), Double(,))
            If Pvec IsNot Nothing Then
                copy.Pvec = New MxM_PvecType(Pvec.GetUpperBound(0)) {}
                For i As Integer = 0 To Pvec.GetUpperBound(0)
                    copy.Pvec(i) = DirectCast(Pvec(i).Clone(), MxM_PvecType)
                Next
            End If
            If Pmat IsNot Nothing Then
                copy.Pmat = New MxM_PmatType(Pmat.GetUpperBound(0), Pmat.GetUpperBound(1)) {}
                For i As Integer = 0 To Pmat.GetUpperBound(0)
                    For j As Integer = 0 To Pmat.GetUpperBound(1)
                        copy.Pmat(i, j) = DirectCast(Pmat(i, j).Clone(), MxM_PmatType)
                    Next
                Next
            End If
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' The G parameters of one level of a random-effects group.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_GLevelType
        Public GOkay As Integer
        Public ParmG() As Double
    End Structure

    ''' <summary>
    ''' The levels of one random-effects group.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_GRType
        Public Grp() As MxM_GLevelType
    End Structure

    ''' <summary>
    ''' The R (residual) parameters of one block: its dimension, the diagonal and correlation terms.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_RGrpType
        Public RDim As Integer
        Public NDiag As Integer
        Public NCorr As Integer
        Public Diag() As Double
        Public Corr() As Double
    End Structure

    ''' <summary>
    ''' The groups of one R block.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_ParmRType
        Public NGrps As Integer
        Public Grp() As MxM_RGrpType
    End Structure

    ''' <summary>
    ''' One candidate solution of the mixed model: its parameters T, its G and R parameters, the
    ''' work matrices Hy, XvX1 and its likelihood.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_PoolType
        Implements ICloneable
        Public T() As Double
        Public GOkay As Integer
        Public ROKay As Integer
        Public GR() As MxM_GRType
        Public ParmR() As MxM_ParmRType
        Public Hy As MxM_SData2Type
        Public XvX1(,) As Double
        Public Likelihood As Double
        Public LikeTrouble As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MxM_PoolType = DirectCast(MemberwiseClone(), MxM_PoolType)
            If T IsNot Nothing Then copy.T = DirectCast(T.Clone(), Double())
            If XvX1 IsNot Nothing Then copy.XvX1 = DirectCast(XvX1.Clone(), Double(,))
            If GR IsNot Nothing Then
                copy.GR = DirectCast(GR.Clone(), MxM_GRType())
                For i As Integer = 0 To GR.GetUpperBound(0)
                    If GR(i).Grp IsNot Nothing Then
                        copy.GR(i).Grp = DirectCast(GR(i).Grp.Clone(), MxM_GLevelType())
                        For k As Integer = 0 To GR(i).Grp.GetUpperBound(0)
                            If GR(i).Grp(k).ParmG IsNot Nothing Then copy.GR(i).Grp(k).ParmG = DirectCast(GR(i).Grp(k).ParmG.Clone(), Double())
                        Next
                    End If
                Next
            End If
            If ParmR IsNot Nothing Then
                copy.ParmR = DirectCast(ParmR.Clone(), MxM_ParmRType())
                For i As Integer = 0 To ParmR.GetUpperBound(0)
                    If ParmR(i).Grp IsNot Nothing Then
                        copy.ParmR(i).Grp = DirectCast(ParmR(i).Grp.Clone(), MxM_RGrpType())
                        For k As Integer = 0 To ParmR(i).Grp.GetUpperBound(0)
                            If ParmR(i).Grp(k).Diag IsNot Nothing Then copy.ParmR(i).Grp(k).Diag = DirectCast(ParmR(i).Grp(k).Diag.Clone(), Double())
                            If ParmR(i).Grp(k).Corr IsNot Nothing Then copy.ParmR(i).Grp(k).Corr = DirectCast(ParmR(i).Grp(k).Corr.Clone(), Double())
                        Next
                    End If
                Next
            End If
            copy.Hy = DirectCast(Hy.Clone(), MxM_SData2Type)
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' One unit of a G structure and the nonzero terms (Trm) it covers.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_GUnitType
        Public NumTrms As Integer
        Public Trm() As MatrixModels.MxM_GElementType
    End Structure

    ''' <summary>
    ''' The G structure of one random-effects group: its units GU, their nonzero elements Gnz and
    ''' the derivative matrices GD of each unit.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_GStructureType
        Public NumGU As Integer
        Public NumGUDiag As Integer
        Public NumGrpLevels As Integer
        Public OffDiag As Integer
        Public GU() As MxM_GUnitType
        Public Gnz As MatrixModels.NonZeroData
        Public GD() As MatrixModels.MxM_DerivViiType
    End Structure

    ''' <summary>
    ''' The number of rows one subject contributes; for the plots of a repeated-measures analysis
    ''' also its rows' X and time values and their row numbers (innerLoop), 1-based.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_SubjectType
        Public validRowsCount As Integer
        Public X() As Double
        Public TimeValues() As Double
        Public innerLoop() As Integer
    End Structure

    ''' <summary>
    ''' The best likelihood reached in the fit.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_FitType
        Public MaxLikelihood As Double
    End Structure

End Module
End Namespace
