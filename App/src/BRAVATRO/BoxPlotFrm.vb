Imports Charting

Namespace BRAVATRO
''' <summary>
''' The editor of a box plot that the chart code opens with the chart's settings and data and reads back
''' after ShowDialog (the settings text, when not Cancelled).
''' </summary>
Public Class BoxPlotFrm
    Inherits ChartFormatDialog
    Friend ProcDataInputType As Integer
    Friend FormType As Enums._FormType
    Friend BPStructureIn As BoxPlotModule.BoxPlotInStructure
End Class
End Namespace
