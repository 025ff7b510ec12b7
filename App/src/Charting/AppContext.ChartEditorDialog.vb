Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _chartEditorDialog As BRAVATRO.BarChart3DFrm

        ''' <summary>The 3-D bar chart editor; the same window on every call until it is disposed.</summary>
        Public Function ChartEditorDialog() As BRAVATRO.BarChart3DFrm
            If _chartEditorDialog Is Nothing OrElse _chartEditorDialog.IsDisposed Then _chartEditorDialog = New BRAVATRO.BarChart3DFrm
            Return _chartEditorDialog
        End Function
    End Class
End Module
End Namespace
