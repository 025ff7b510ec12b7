Imports Charting

Namespace BRAVATRO
''' <summary>The text layout dialog: the text line to edit and the chart group it belongs to.</summary>
Public Class TextLayoutFrm
    Inherits ChartFormatDialog
    Friend TextLine As ChartStructures.TextLineStructure
    Friend FormatIndex As Integer
    Friend EditMode As Integer
    Friend AllowTextEdit As Boolean
    Friend ItemIndex As Integer
    Friend SeriesIndex As Integer
    Friend LabelText As String
    Friend FormType As Integer
    Friend GroupCount As Integer
    Friend CurrentGroup As Integer
End Class
End Namespace
