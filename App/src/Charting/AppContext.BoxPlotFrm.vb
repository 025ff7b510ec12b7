Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _boxPlotFrm As BRAVATRO.BoxPlotFrm

        ''' <summary>The box plot editor; the same window on every call until it is disposed.</summary>
        Public Function GetBoxPlotForm() As BRAVATRO.BoxPlotFrm
            If _boxPlotFrm Is Nothing OrElse _boxPlotFrm.IsDisposed Then _boxPlotFrm = New BRAVATRO.BoxPlotFrm
            Return _boxPlotFrm
        End Function
    End Class
End Module
End Namespace
