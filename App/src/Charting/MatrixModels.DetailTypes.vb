' Declares three serializable structures for the matrix model code, each with a public
' ICloneable.Clone that builds an independent copy. Numeric arrays are duplicated with
' Array.Clone, while arrays of MxM_DerivViiType and MxM_GElementType are rebuilt element by
' element through each element's own Clone. Arrays that are Nothing stay Nothing in the copy.
Namespace Charting
Partial Module MatrixModels
<System.Serializable()> _
Public Structure MxM_ViiDetailType ': ICloneable
    Implements System.ICloneable
    Public Formula As Integer
    Public Parm() As MxM_DerivViiType
    Public DataMatrix(,) As Double
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim VDOut As New MxM_ViiDetailType
        VDOut.Formula = Me.Formula
        Dim I, NumP As Integer
        ' Parm is resized to the source's upper bound: an empty source gives bound -1 and an empty
        ' copy, and a three-element source gives indices 0 to 2.
        If Me.Parm IsNot Nothing Then
            NumP = Me.Parm.GetUpperBound(0)
            ReDim VDOut.Parm(NumP)
            For I = 0 To NumP
                VDOut.Parm(I) = DirectCast(Me.Parm(I).Clone, MxM_DerivViiType)
            Next 'I
        End If
        If Me.DataMatrix IsNot Nothing Then VDOut.DataMatrix = DirectCast(Me.DataMatrix.Clone, Double(,))
        Return VDOut
    End Function
End Structure

<System.Serializable()> _
Public Structure MxM_DerivType ': ICloneable
    Implements System.ICloneable
    Public Index As Integer
    Public Prec As Double
    Public Values() As Double
    Public CovarianceVector() As Double '(4) ' Var(C)
    Public InverseCovarianceVector() As Double '(4) ' Var(C)^-1
    Public CovarianceDeterminant As Double
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim DOut As New MxM_DerivType
        DOut.Index = Me.Index
        DOut.Prec = Me.Prec
        ' Each vector is copied on its own, so later changes to the source's vectors don't show in
        ' the copy.
        If Me.Values IsNot Nothing Then DOut.Values = DirectCast(Me.Values.Clone, Double())
        If Me.CovarianceVector IsNot Nothing Then DOut.CovarianceVector = DirectCast(Me.CovarianceVector.Clone, Double())
        If Me.InverseCovarianceVector IsNot Nothing Then DOut.InverseCovarianceVector = DirectCast(Me.InverseCovarianceVector.Clone, Double())
        DOut.CovarianceDeterminant = Me.CovarianceDeterminant
        Return DOut
    End Function
End Structure

<System.Serializable()> _
Public Structure NonZeroData ': ICloneable
    Implements System.ICloneable
    Public MaxNZ As Integer
    Public NumNonZero As Integer
    Public NonZero() As MxM_GElementType
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim GnzOut As New NonZeroData
        GnzOut.MaxNZ = Me.MaxNZ
        ' Both counts are copied as stored; the whole NonZero array is cloned whatever NumNonZero
        ' says, so slots past that count are duplicated too.
        GnzOut.NumNonZero = Me.NumNonZero
        Dim I, NumNZ As Integer
        If Me.NonZero IsNot Nothing Then
            NumNZ = Me.NonZero.GetUpperBound(0)
            ReDim GnzOut.NonZero(NumNZ)
            For I = 0 To NumNZ
                GnzOut.NonZero(I) = DirectCast(Me.NonZero(I).Clone, MxM_GElementType)
            Next 'I
        End If
        Return GnzOut
    End Function
End Structure
End Module 'MatrixModels
End Namespace 'Charting
