Imports Charting

Namespace BRAVATRO
''' <summary>The border histogram dialog.</summary>
Public Class BorderHistoFrm
    Inherits ChartFormatDialog
    Friend HeaderText As String
    Friend BorderHisto As ChartStructures.BorderHistoType
    Friend ValueCount As Integer
End Class
End Namespace
