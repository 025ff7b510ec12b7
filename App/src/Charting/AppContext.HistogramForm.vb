Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _histogramFrm As BRAVATRO.HistogramFrm

        ''' <summary>The histogram editor; the same window on every call until it is disposed.</summary>
        Public Function HistogramForm() As BRAVATRO.HistogramFrm
            If _histogramFrm Is Nothing OrElse _histogramFrm.IsDisposed Then _histogramFrm = New BRAVATRO.HistogramFrm
            Return _histogramFrm
        End Function
    End Class
End Module
End Namespace
