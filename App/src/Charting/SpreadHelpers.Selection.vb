Namespace Charting
    Partial Friend Module SpreadHelpers

        ''' <summary>
        ''' The selected range at index (0-based) of the sheet's selections, as selected: -1 in Row or
        ''' Column still marks whole columns or rows (NormalizeCellRange resolves it). With no
        ''' selection at index the active cell is returned as a one-cell range.
        ''' </summary>
        Public Function GetSelectionRange(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal index As Integer) As FarPoint.Win.Spread.Model.CellRange
            Dim range As FarPoint.Win.Spread.Model.CellRange = sheet.GetSelection(index)
            If range Is Nothing Then
                range = New FarPoint.Win.Spread.Model.CellRange(sheet.ActiveRowIndex, sheet.ActiveColumnIndex, 1, 1)
            End If
            Return range
        End Function

        Public Function GetSelection(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal index As Integer) As FarPoint.Win.Spread.Model.CellRange
            Return GetSelectionRange(sheet, index)
        End Function

        Public Function FirstCellOf(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal index As Integer) As FarPoint.Win.Spread.Model.CellRange
            Return GetSelectionRange(sheet, index)
        End Function

    End Module
End Namespace
