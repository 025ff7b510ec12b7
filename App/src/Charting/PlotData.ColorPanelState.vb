Namespace Charting
Partial Module PlotData

    ''' <summary>
    ''' The scale of the color panel's chart: its top value and number of divisions.
    ''' </summary>
    Public Structure ColorScaleType
        Public MaxY As Integer
        Public Divisions15 As Integer
    End Structure

    ''' <summary>
    ''' State of the color selection panel: the colors of each region (RegionColors, the current
    ''' one at iColorRegion), the bitmap colors, the view Mode, and PaintMode, which is 1 while
    ''' the panel's controls are written so that their change handling is skipped.
    ''' </summary>
    Public Structure ColorPanelState
        Public RegionColors() As ColorType
        Public iColorRegion As Integer
        Public BitMapData() As Color3Type
        Public ColorScale As ColorScaleType
        Public Mode As Integer
        Public PaintMode As Integer
        Public SkipSwatchUpdate As Integer
    End Structure

End Module
End Namespace
