Imports Charting

Namespace BRAVATRO
''' <summary>
''' The dialog of a mosaic plot (procedure 86), drawn by the bar chart renderer: FormType is the variant,
''' Plot the chart's settings, Frm the plot input (settings SPL and input text InString).
''' </summary>
Public Class MosaicPlotFrm
    Inherits ChartFormatDialog
    Friend FormType As Enums._FormType
    Friend Plot As BarChartRenderer.BarChartStructure
    Friend Frm As BoxPlotModule.BoxPlotInStructure
End Class
End Namespace
