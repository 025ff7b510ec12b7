Imports System.Drawing

Namespace Charting
Partial Module AxisGeometry

    ''' <summary>
    ''' The room a side label takes when it stands turned (reading up or down the page): width is
    ''' the room across the page (the text's height) and height the room along the side (the
    ''' text's width); 0 by 0 for an empty label.
    ''' </summary>
    Public Sub LabelRotExtent(ByVal label As ChartStructures.TextLineStructure, ByRef width As Single, ByRef height As Single, ByRef g As Graphics)
        Dim w, h As Single
        width = 0 : height = 0
        If String.IsNullOrEmpty(label.Text) Then Exit Sub
        TextMeasurer.MeasureText(label, w, h, g)
        width = h
        height = w
    End Sub

End Module
End Namespace
