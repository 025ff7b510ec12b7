Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _surfacePlot3DFrm As BRAVATRO.SurfacePlot3DFrm

        ''' <summary>The 3-D surface plot editor; the same window on every call until it is disposed.</summary>
        Public Function SurfacePlot3DForm() As BRAVATRO.SurfacePlot3DFrm
            If _surfacePlot3DFrm Is Nothing OrElse _surfacePlot3DFrm.IsDisposed Then _surfacePlot3DFrm = New BRAVATRO.SurfacePlot3DFrm
            Return _surfacePlot3DFrm
        End Function
    End Class
End Module
End Namespace
