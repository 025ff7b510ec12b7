Imports Charting

Namespace BRAVATRO
''' <summary>The fill color dialog: the fill to edit.</summary>
Public Class FillColorFrm
    Inherits ChartFormatDialog
    Friend Fill As ChartStructures.FillStructure
    Friend ValueCount As Integer
    Friend FormType As Integer
End Class
End Namespace
