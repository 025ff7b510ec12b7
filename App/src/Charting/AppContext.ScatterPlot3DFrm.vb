Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _scatterPlot3DFrm As BRAVATRO.ScatterPlot3DFrm

        ''' <summary>The 3-D scatter plot editor; the same window on every call until it is disposed.</summary>
        Public Function GetScatterPlot3DFrm() As BRAVATRO.ScatterPlot3DFrm
            If _scatterPlot3DFrm Is Nothing OrElse _scatterPlot3DFrm.IsDisposed Then _scatterPlot3DFrm = New BRAVATRO.ScatterPlot3DFrm
            Return _scatterPlot3DFrm
        End Function
    End Class
End Module
End Namespace
