Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    Partial Public Structure PTileStructure
        ''' <summary>Whether the percentile plot is drawn (1) or not (0).</summary>
        Public ShowPercentilePlot As Integer
    End Structure

    ''' <summary>
    ''' Sets one band of the percentile plot: active or not, percentWidth of the group's width, the
    ''' percentile it reaches up to (its lower end is the next active band's upper end), its shape,
    ''' and its fill in color, formatted as source says.
    ''' </summary>
    Private Sub LoadSeg(ByRef segment As PTileSegmentStructure, ByVal active As Integer, ByVal percentWidth As Integer, ByVal upperBoundary As Integer, ByVal shape As _PtileSegType, ByVal source As _ObjectFormatSource, ByVal color As Color)
        segment.Active = active
        segment.PercentWidth = percentWidth
        segment.UpperBoundary = upperBoundary
        segment.LowerBoundary = 0
        segment.Shape = shape
        segment.FillGroups.Initialize(_ObjectNumType.Group, source, color, 0)
    End Sub

End Module
End Namespace
