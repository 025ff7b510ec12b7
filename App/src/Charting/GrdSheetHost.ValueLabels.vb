Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _valueLabels As BRAVATRO.ValueLabelFrm

        ''' <summary>The value-label window, which also reads a variable's value-label field (ParseLabelSpec).</summary>
        Public Function ValueLabels() As BRAVATRO.ValueLabelFrm
            If _valueLabels Is Nothing OrElse _valueLabels.IsDisposed Then _valueLabels = New BRAVATRO.ValueLabelFrm
            Return _valueLabels
        End Function
    End Class
End Module
End Namespace
