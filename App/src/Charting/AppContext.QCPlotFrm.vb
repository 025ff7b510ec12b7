Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _qcPlotFrm As BRAVATRO.QCPlotFrm

        ''' <summary>The control chart editor; the same window on every call until it is disposed.</summary>
        Public Function GetQCPlotFrm() As BRAVATRO.QCPlotFrm
            If _qcPlotFrm Is Nothing OrElse _qcPlotFrm.IsDisposed Then _qcPlotFrm = New BRAVATRO.QCPlotFrm
            Return _qcPlotFrm
        End Function
    End Class
End Module
End Namespace
