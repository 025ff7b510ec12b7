Imports Charting

Namespace BRAVATRO
''' <summary>The border dot plot dialog.</summary>
Public Class BorderDotFrm
    Inherits ChartFormatDialog
    Friend HeaderText As String
    Friend BorderDotPlot As ChartStructures.BorderDotPlotType
    Friend ValueCount As Integer
End Class
End Namespace
