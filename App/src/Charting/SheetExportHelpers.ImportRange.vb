Namespace Charting
Partial Module SheetExportHelpers

    ''' <summary>
    ''' Reads back into oRange of oSheet the values that ExportRangeToCsv wrote to sFilename: column by
    ''' column, top to bottom. With bClearFirst the range is cleared before, so cells saved empty end
    ''' up empty. Returns False when the file cannot be read.
    ''' </summary>
    Public Function ImportRangeFromCsv(ByVal oSheet As FarPoint.Win.Spread.SheetView,
                                       ByVal oRange As FarPoint.Win.Spread.Model.CellRange,
                                       ByVal sFilename As String,
                                       ByVal bClearFirst As Boolean) As Boolean
        Dim clsRdFromDsk As New DataFile
        Try
            If Not clsRdFromDsk.Open(FileHelpers.StorageFormat.Input, sFilename, False) Then Return False
            If bClearFirst Then oSheet.ClearRange(oRange.Row, oRange.Column, oRange.RowCount, oRange.ColumnCount, True)
            For col_index As Integer = oRange.Column To oRange.Column + oRange.ColumnCount - 1
                For row_index As Integer = oRange.Row To oRange.Row + oRange.RowCount - 1
                    ExportHelpers.ReadVariantToCell(clsRdFromDsk, row_index + 1, col_index + 1, oSheet)
                Next
            Next
            Return True
        Catch ex As Exception
            Return False
        Finally
            clsRdFromDsk.Close()
        End Try
    End Function

    ''' <summary>Reads the filter that ExportFilterCondition wrote to sFilename back into the data window's filter.</summary>
    Public Sub ImportFilterCondition(ByVal sFilename As String)
        Dim clsRdFromDsk As New DataFile
        Try
            If clsRdFromDsk.Open(FileHelpers.StorageFormat.Input, sFilename, False) Then
                ConditionChecker.ReadFilterFromStore(AppContext.ChartFormFactory.ActiveForm().Context.Filter, clsRdFromDsk)
            End If
        Finally
            clsRdFromDsk.Close()
        End Try
    End Sub

End Module
End Namespace
