Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _pieChartFrm As BRAVATRO.PieChartFrm

        ''' <summary>The pie chart editor; the same window on every call until it is disposed.</summary>
        Public Function GetPieChartForm() As BRAVATRO.PieChartFrm
            If _pieChartFrm Is Nothing OrElse _pieChartFrm.IsDisposed Then _pieChartFrm = New BRAVATRO.PieChartFrm
            Return _pieChartFrm
        End Function
    End Class
End Module
End Namespace
