Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _barChartFrm As BRAVATRO.BarChartFrm

        ''' <summary>The bar chart editor; the same window on every call until it is disposed.</summary>
        Public Function GetBarChartForm() As BRAVATRO.BarChartFrm
            If _barChartFrm Is Nothing OrElse _barChartFrm.IsDisposed Then _barChartFrm = New BRAVATRO.BarChartFrm
            Return _barChartFrm
        End Function
    End Class
End Module
End Namespace
