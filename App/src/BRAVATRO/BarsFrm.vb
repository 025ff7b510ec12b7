Imports Charting

Namespace BRAVATRO
''' <summary>The data bar dialog: the bar of one side (BarNumber).</summary>
Public Class BarsFrm
    Inherits ChartFormatDialog
    Friend HeaderText As String
    Friend BarNumber As Integer
    Friend Bars As ChartStructures.BarType
    Friend ValueCount As Integer
End Class
End Namespace
