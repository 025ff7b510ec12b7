Namespace Charting
Module RecordHelper
    ''' <summary>Gives records 0 to count their value slot 0, where the selected rows are marked.</summary>
    Public Sub InitRecords(ByVal count As Integer, ByRef records() As PlotData.SelectedRecord)
        For i As Integer = 0 To count
            ReDim records(i).Values(0)
        Next i
    End Sub
End Module
End Namespace
