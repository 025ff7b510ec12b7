Imports Charting

Namespace BRAVATRO
''' <summary>
''' The editor of a control (QC) chart that the chart code opens with the chart's settings and data and reads back
''' after ShowDialog (the settings text, when not Cancelled).
''' </summary>
Public Class QCPlotFrm
    Inherits ChartFormatDialog
    Friend LineData As AxisLayoutModule.QCPlotType
    Friend InFm As AxisLayoutModule.QCPlotInType
End Class
End Namespace
