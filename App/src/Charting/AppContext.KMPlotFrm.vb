Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _kmPlotFrm As BRAVATRO.KMPlotFrm

        ''' <summary>The life-data chart editor; a new one is made when none is open.</summary>
        Public ReadOnly Property KMPlotForm As BRAVATRO.KMPlotFrm
            Get
                If _kmPlotFrm Is Nothing OrElse _kmPlotFrm.IsDisposed Then _kmPlotFrm = New BRAVATRO.KMPlotFrm
                Return _kmPlotFrm
            End Get
        End Property
    End Class
End Module
End Namespace
