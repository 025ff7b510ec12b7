Imports Charting

Namespace BRAVATRO
''' <summary>The text layout dialog of the 3-D charts: the text line of an axis label at its position.</summary>
Public Class TextLayout3DFrm
    Inherits ChartFormatDialog
    Friend TextLine As ChartStructures.TextLineStructure
    Friend LabelText As String
    Friend FormType As BRAVATRO.Enums._FormType
    Friend GroupCount As Integer
    Friend Position As AxisBuilder.LabelPosition
End Class
End Namespace
