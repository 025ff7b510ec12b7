Imports Charting

Namespace BRAVATRO
''' <summary>The text format dialog: the text line to edit, which of its layouts (FormatIndex), whether its text may be edited.</summary>
Public Class TextLabelFormatFrm
    Inherits ChartFormatDialog
    Friend TextLine As ChartStructures.TextLineStructure
    Friend FormatIndex As Integer
    Friend EditMode As Integer
    Friend AllowTextEdit As Boolean
    Friend ItemIndex As Integer
    Friend SeriesIndex As Integer
End Class
End Namespace
