Imports Charting

Namespace BRAVATRO
''' <summary>The border dot trace dialog.</summary>
Public Class BorderDTraceFrm
    Inherits ChartFormatDialog
    Friend HeaderText As String
    Friend BorderDTrace As ChartStructures.BorderDTraceType
    Friend ValueCount As Integer
End Class
End Namespace
