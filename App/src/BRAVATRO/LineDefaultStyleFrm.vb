Imports Charting

Namespace BRAVATRO
''' <summary>The default line style dialog: the lines, their added ends and fills, and the change-all choice.</summary>
Public Class LineDefaultStyleFrm
    Inherits ChartFormatDialog
    Friend Line As ChartStructures.LineGroupsStructure
    Friend LineAddEnds As ChartStructures.LineAddEndsType
    Friend LineChange As LineRenderer.LineChangeAllStructure
    Friend LineChangeEnabled As Boolean
    Friend Color As ChartStructures.FillGroupsStructure
    Friend CommaString As String
    Friend FormType As Integer
    Friend MultiType As Boolean
End Class
End Namespace
