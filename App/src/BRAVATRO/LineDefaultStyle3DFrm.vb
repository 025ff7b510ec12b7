Imports Charting

Namespace BRAVATRO
''' <summary>The default line style dialog of the 3-D charts and of titles (IsTitle, TitleNo).</summary>
Public Class LineDefaultStyle3DFrm
    Inherits ChartFormatDialog
    Friend Line As ChartStructures.LineGroupsStructure
    Friend LineAddEnds As ChartStructures.LineAddEndsType
    Friend LineChange As LineRenderer.LineChangeAllStructure
    Friend LineChangeEnabled As Boolean
    Friend Color As ChartStructures.FillGroupsStructure
    Friend CommaString As String
    Friend FormType As Integer
    Friend MultiType As Boolean
    Friend IsTitle As Boolean
    Friend TitleNo As Integer
    Friend LineDefaultStyle3DButton As Integer
    Friend LineDefaultStyle3DFrmSampleText As String
End Class
End Namespace
