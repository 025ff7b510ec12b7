Imports Charting

Namespace BRAVATRO
''' <summary>The scatter plot dialog with error bars: the plot's settings, data and input text to edit (Frm).</summary>
Public Class ScatterPlotErrorFrm
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class
End Namespace
