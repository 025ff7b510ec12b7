Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' The values of row in the columns of variables 1 up (those with a column) into rowValues, at
    ''' each column's number, as GetRowValue reads them (missing values as their missing marks).
    ''' status is 0 once the row is read.
    ''' </summary>
    Public Sub ReadRow(ByVal row As Integer, ByVal sheet As FarPoint.Win.Spread.SheetView, ByRef variables() As StatisticalTypes.FactorType, ByRef rowValues() As Object, ByRef status As Integer)
        For index As Integer = 1 To variables.GetUpperBound(0)
            With variables(index).Var
                If .VarNo > 0 Then
                    .Row = row
                    rowValues(.VarNo) = GetRowValue(variables(index).Var)
                End If
            End With
        Next index
        status = 0
    End Sub

End Module
End Namespace
