Imports Charting

Namespace BRAVATRO
''' <summary>
''' The dialog of a pie chart (procedure 89), a chart dialog as the others in PanelPlotDialogs.vb: it holds
''' the pie input to edit (PieInput) and is read back after ShowDialog when not Cancelled.
''' </summary>
Public Class PieChartFrm
    Inherits ChartFormatDialog
    Friend PieInput As ChartStructures.PieChartInType
End Class
End Namespace
