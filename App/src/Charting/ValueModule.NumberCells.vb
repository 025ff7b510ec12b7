Namespace Charting
Partial Module ValueModule

    ''' <summary>The cell type of a numeric column: shows numbers in the column's format and reads typed numbers.</summary>
    Public Class ComboCellType
        Inherits FarPoint.Win.Spread.CellType.BaseCellType
        Public NumberFormat As String
        Public Column As Integer

        Public Sub New(ByVal NumberFormat As String, ByVal Column As Integer)
            Me.NumberFormat = NumberFormat
            Me.Column = Column
        End Sub

        Public Overrides Function Format(ByVal value As Object) As String
            If TypeOf value Is Double AndAlso Len(NumberFormat) > 0 Then Return CDbl(value).ToString(NumberFormat)
            Return MyBase.Format(value)
        End Function
    End Class

    ''' <summary>The editor of numeric cells; SearchText is the text it offers for a search.</summary>
    Public Class SearchState
        Inherits FarPoint.Win.Spread.CellType.GeneralEditor
        Public SearchText As String
    End Class

End Module
End Namespace
