Namespace BRAVATRO
Partial Public NotInheritable Class DescTables11

    ''' <summary>
    ''' Copies one layer of a stacked table (source row (row-1)*LayerCount + layer) into target with
    ''' the source columns as target rows: target(col, row).
    ''' </summary>
    Private Sub CopyLayerColumns(ByVal layer As Integer, ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim row, col As Integer
        For row = 1 To table.RowCount
            For col = 1 To table.ColumnCount
                target(col, row) = CType(table.Cells((row - 1) * table.LayerCount + layer, col).Clone, Charting.ResultTypes.Cell2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies one layer of a stacked table into target with the source rows kept as rows:
    ''' target(row, col).
    ''' </summary>
    Private Sub CopyLayerGroupColumns(ByVal layer As Integer, ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim row, col As Integer
        For row = 1 To table.RowCount
            For col = 1 To table.ColumnCount
                target(row, col) = CType(table.Cells((row - 1) * table.LayerCount + layer, col).Clone, Charting.ResultTypes.Cell2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies one layer of a stacked table into the single column of target, the source columns
    ''' innermost: target((row-1)*ColumnCount + col, 1).
    ''' </summary>
    Private Sub CopyLayerRows(ByVal layer As Integer, ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim row, col As Integer
        For row = 1 To table.RowCount
            For col = 1 To table.ColumnCount
                target((row - 1) * table.ColumnCount + col, 1) = CType(table.Cells((row - 1) * table.LayerCount + layer, col).Clone, Charting.ResultTypes.Cell2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies one layer of a stacked table into the single column of target, the source rows
    ''' innermost: target((col-1)*RowCount + row, 1).
    ''' </summary>
    Private Sub CopyLayerGroupRows(ByVal layer As Integer, ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim row, col As Integer
        For col = 1 To table.ColumnCount
            For row = 1 To table.RowCount
                target((col - 1) * table.RowCount + row, 1) = CType(table.Cells((row - 1) * table.LayerCount + layer, col).Clone, Charting.ResultTypes.Cell2)
            Next
        Next
    End Sub

End Class
End Namespace
