Imports Charting

Namespace BRAVATRO
''' <summary>
''' The editor of a life-data (Kaplan-Meier) chart that the chart code opens with the chart's settings and data and reads back
''' after ShowDialog (the settings text, when not Cancelled).
''' </summary>
Public Class KMPlotFrm
    Inherits ChartFormatDialog
    Friend KMPlot As KMPlotHelpers.KMPlotType
    Friend KMInParms As KMPlotHelpers.KMPlotInType
End Class
End Namespace
