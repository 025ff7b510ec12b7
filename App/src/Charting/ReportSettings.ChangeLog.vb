Namespace Charting
Partial Module ReportSettings

    ''' <summary>The data cells written since the data was loaded, by 1-based row and column.</summary>
    Friend NotInheritable Class CellChangeLog
        Private ReadOnly _cells As New System.Collections.Generic.HashSet(Of System.Drawing.Point)

        ''' <summary>Logs the cell at row and column (1-based) as changed; a cell is logged once.</summary>
        Friend Sub MarkCell(ByVal row As Integer, ByVal column As Integer)
            _cells.Add(New System.Drawing.Point(column, row))
        End Sub
    End Class

    Friend ReadOnly ChangeLog As New CellChangeLog

End Module
End Namespace
