Imports BRAVATRO.Enums

Namespace Charting
Partial Module DendrogramTypes

    ''' <summary>Dendrogram defaults: shown, distances across, cluster lines and fills on, other links drawn as black lines.</summary>
    Friend Sub SetDefault(ByRef D As BoxPlotModule.DendroParmsStructure)
        With D
            .Version = 0
            .Active = 1
            .DistanceDirection = 1
            .LineDirection = 0
            .LineSource = _ParentCustom.Parent
            .ShowClusterFill = 1
            .ShowClusterLine = 1
            .ShowNonClusterLine = 1
            .ShowNonClusterFill = 0
            .NonClusterTransparency = 0
            .ClusterFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.White, 0)
            LineRenderer.InitializeLine(_LineDirection.Horizontal, _ObjectFormatSource.Group, Color.Black, .ClusterLine)
            .NonClusterLine.DefineLine(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.Black)
            .NonClusterLineAddEnds.DefineAddEnds(0)
            .NonClusterFill.Initialize(Color.White)
        End With
    End Sub

    ''' <summary>Sets on each of the four axes what is not stored with the plot (which axis it is, its counts and limits from their text), as the other chart types do before drawing.</summary>
    Friend Sub InitAxisParms(ByRef D As BoxPlotModule.DendroStructure)
        Dim i As Integer
        For i = 0 To 3
            ChartAxisHelpers.InitAxis(i, D.Axis(i))
        Next i
    End Sub

End Module
End Namespace
