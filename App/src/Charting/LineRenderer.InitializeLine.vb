Imports System.Drawing
Imports BRAVATRO

Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Sets a chart line to its defaults: active, one width, solid, in color, its groups formatted
    ''' as source says, running in direction.
    ''' </summary>
    Friend Sub InitializeLine(ByVal direction As Enums._LineDirection, ByVal source As Enums._ObjectFormatSource, ByVal color As Color, ByRef line As ChartStructures.LineType)
        line.Active = 1
        line.Line.InitGroups(Enums._ObjectNumType.Group, source, direction, 0, 0, 1, 1, color)
    End Sub

    ''' <summary>InitializeLine with every group taking the base format.</summary>
    Friend Sub InitializeLine(ByVal direction As Enums._LineDirection, ByVal color As Color, ByRef line As ChartStructures.LineType)
        InitializeLine(direction, Enums._ObjectFormatSource.SingleBase, color, line)
    End Sub

End Module
End Namespace
