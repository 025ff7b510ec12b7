Imports Charting

Namespace BRAVATRO
''' <summary>The gradient dialog: the gradient to edit.</summary>
Public Class GradientFrm
    Inherits ChartFormatDialog
    Friend Gradient As ChartStructures.GradientStructure
    Friend ValueCount As Integer
End Class
End Namespace
