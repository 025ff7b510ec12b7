Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' Puts back a text line's own text after a plot is drawn: BuildLabelText keeps it in TextTemp
    ''' before it spreads the plot's values into the text.
    ''' </summary>
    Public Sub ClearLabelText(ByRef textLine As ChartStructures.TextLineStructure)
        textLine.Text = textLine.TextTemp
    End Sub

End Module
End Namespace
