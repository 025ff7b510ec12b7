Imports Charting

Namespace BRAVATRO
''' <summary>
''' The editor of a contour plot that the chart code opens with the chart's settings and data and reads back
''' after ShowDialog (the settings text, when not Cancelled).
''' </summary>
Public Class ContourPlotFrm
    Inherits ChartFormatDialog
    Friend ContourPlot As ContourRenderer.ContourPlotType
    Friend ContourInput As ContourRenderer.ContourPlotInType
End Class
End Namespace
