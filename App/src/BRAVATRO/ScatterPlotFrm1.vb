Imports Charting

Namespace BRAVATRO
''' <summary>The scatter plot dialog: the plot's settings, data and input text to edit (Frm).</summary>
Public Class ScatterPlotFrm1
    Inherits ChartFormatDialog
    Friend Frm As ChartStructures.ScatterPlotInType
End Class
End Namespace
