Imports Charting

Namespace BRAVATRO
''' <summary>
''' The dialog of a 3-D bar chart (procedures 56 and 57): FormType is the variant, Plot the chart's
''' settings, Frm the plot input (settings SPL, input text InString, data).
''' </summary>
Public Class BarChart3DFrm
    Inherits ChartFormatDialog
    Friend FormType As Enums._FormType
    Friend Plot As BarChart3DBuilder.BarChart3DStructure
    Friend Frm As BoxPlotModule.BoxPlotInStructure
End Class
End Namespace
