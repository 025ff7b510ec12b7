Imports Charting

Namespace BRAVATRO
''' <summary>
''' The editor of a bar chart that the chart code opens with the chart's settings and data and reads back
''' after ShowDialog (the settings text, when not Cancelled).
''' </summary>
Public Class BarChartFrm
    Inherits ChartFormatDialog
    Friend FormType As Enums._FormType
    Friend BarChart As BarChartRenderer.BarChartStructure
    Friend PlotIn As BoxPlotModule.BoxPlotInStructure
End Class
End Namespace
