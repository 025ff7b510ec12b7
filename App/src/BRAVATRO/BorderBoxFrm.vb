Imports Charting

Namespace BRAVATRO
''' <summary>The border box plot dialog.</summary>
Public Class BorderBoxFrm
    Inherits ChartFormatDialog
    Friend DefBorderBox As ChartStructures.BorderBoxPlotType
    Friend ContextHelpId As Integer
End Class
End Namespace
