Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

    ''' <summary>
    ''' The 2 x 2 table of CopyResultsToGrid as percentages of each row's total (column totals as
    ''' percentages of the grand total). Param6 True yields formatted text, False numbers.
    ''' </summary>
    Private Sub FillSummedPercentages(ByRef Param2(,) As Object, ByRef Param3 As Object, ByRef Param4() As Object, ByRef Param5() As Object, Optional ByVal Param6 As Boolean = True)
        FillShares(1, Param2, Param3, Param4, Param5, Param6)
    End Sub

    ''' <summary>As FillSummedPercentages, as percentages of each column's total (row totals of the grand total).</summary>
    Private Sub FillCrossPercentages(ByRef Param2(,) As Object, ByRef Param3 As Object, ByRef Param4() As Object, ByRef Param5() As Object, Optional ByVal Param6 As Boolean = True)
        FillShares(2, Param2, Param3, Param4, Param5, Param6)
    End Sub

    ''' <summary>As FillSummedPercentages, every cell and total as a percentage of the grand total.</summary>
    Private Sub FillPercentages(ByRef Param2(,) As Object, ByRef Param3 As Object, ByRef Param4() As Object, ByRef Param5() As Object, Optional ByVal Param6 As Boolean = True)
        FillShares(3, Param2, Param3, Param4, Param5, Param6)
    End Sub

    ' kind 1: shares of the row totals, 2: of the column totals, 3: of the grand total. A zero
    ' total gives 0.
    Private Sub FillShares(ByVal kind As Integer, ByRef cells(,) As Object, ByRef total As Object, ByRef rowTotals() As Object, ByRef columnTotals() As Object, ByVal asText As Boolean)
        Dim table(,) As Double = {{Totals.Cell11, Totals.Cell12}, {Totals.Cell21, Totals.Cell22}}
        Dim rows() As Double = {Totals.Row1Total, Totals.Row2Total}
        Dim columns() As Double = {Totals.Col1Total, Totals.Col2Total}
        Dim whole As Double = Totals.GrandTotal
        For r As Integer = 0 To 1
            For c As Integer = 0 To 1
                Dim base As Double = If(kind = 1, rows(r), If(kind = 2, columns(c), whole))
                cells(r + 1, c + 1) = Share(table(r, c), base, asText)
            Next c
            rowTotals(r + 1) = Share(rows(r), If(kind = 1, rows(r), whole), asText)
            columnTotals(r + 1) = Share(columns(r), If(kind = 2, columns(r), whole), asText)
        Next r
        total = Share(whole, whole, asText)
    End Sub

    Private Function Share(ByVal part As Double, ByVal base As Double, ByVal asText As Boolean) As Object
        Dim value As Double = If(base <> 0, 100.0 * part / base, 0.0)
        If asText Then Return FormatHelpers.FormatNumber(value, Totals.PercentFormat)
        Return value
    End Function

End Class
End Namespace
