Imports Charting

Namespace BRAVATRO
''' <summary>The fill format dialog: the fill groups to edit (InitialGroups), where their fills come from, and the transparency choice.</summary>
Public Class FillFormatFrm
    Inherits ChartFormatDialog
    Friend FormTitle As String
    Friend FormType As Integer
    Friend SourceType As BRAVATRO.Enums._SourceType
    Friend AllowMultiple As Boolean
    Friend AllowTransparent As Boolean
    Friend ShowTransparency As Boolean
    Friend InitialFill As String
    Friend InitialGroups As ChartStructures.FillGroupsStructure
    Friend ChangeGroups As ChartStructures.FillGroupsStructure
End Class
End Namespace
