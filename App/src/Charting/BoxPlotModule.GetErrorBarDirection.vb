Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>Which way an error bar reaches from its centre (both ways, up or down), as its line direction setting says.</summary>
    Private Function GetErrorBarDirection(ByVal errorBar As ErrorBarStructure) As _EBarDirection
        Return CType(errorBar.LineDirection, _EBarDirection)
    End Function

End Module
End Namespace
