Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _contourPlotFrm As BRAVATRO.ContourPlotFrm

        ''' <summary>The contour plot editor; the same window on every call until it is disposed.</summary>
        Public Function ContourPlotForm() As BRAVATRO.ContourPlotFrm
            If _contourPlotFrm Is Nothing OrElse _contourPlotFrm.IsDisposed Then _contourPlotFrm = New BRAVATRO.ContourPlotFrm
            Return _contourPlotFrm
        End Function
    End Class
End Module
End Namespace
