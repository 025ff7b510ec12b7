Namespace Charting
Partial Module MatrixModels

    ''' <summary>
    ''' Pairs a covariate list with a class item, for use as the MxM member of a factor.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_InVarType
        Implements ICloneable
        Public COV As PlotData.CovItemType
        Public Class_Item As PlotData.ClassItemType

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim M As New MxM_InVarType
            M.COV = CType(COV.Clone, PlotData.CovItemType)
            M.Class_Item = CType(Class_Item.Clone, PlotData.ClassItemType)
            Return M
        End Function
    End Structure

    ''' <summary>
    ''' The derivative of the V matrix with respect to one variance parameter, in X.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_DerivViiType
        Implements ICloneable
        Public X(,) As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New MxM_DerivViiType
            If X IsNot Nothing Then Copy.X = DirectCast(X.Clone(), Double(,))
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' A nonzero element of the G matrix: the unit it belongs to, its row and its column.
    ''' </summary>
    <Serializable()> _
    Public Structure MxM_GElementType
        Implements ICloneable
        Public GUid As Integer
        Public GRow As Integer
        Public GCol As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), MxM_GElementType)
        End Function
    End Structure

End Module
End Namespace
