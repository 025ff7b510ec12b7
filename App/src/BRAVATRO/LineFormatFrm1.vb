Imports Charting

Namespace BRAVATRO
''' <summary>The line format dialog: the line groups with their added ends and fills.</summary>
Public Class LineFormatFrm1
    Inherits ChartFormatDialog
    Friend Lines As ChartStructures.LineGroupsStructure
    Friend LineAddEnds As ChartStructures.LineAddEndsType
    Friend Color As ChartStructures.FillGroupsStructure
    Friend CommaString As String
    Friend FormType As Integer
    Friend ImportType As BRAVATRO.Enums._SourceType
    Friend MultiType As Boolean
    Friend Sight As Boolean
    Friend SightArrow As Boolean
End Class
End Namespace
