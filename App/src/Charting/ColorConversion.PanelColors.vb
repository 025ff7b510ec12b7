Namespace Charting
Partial Module ColorConversion

    ''' <summary>
    ''' Turns a channel value typed into the panel (0 to 255) into the value stored for channel
    ''' <paramref name="channel"/> of colour form <paramref name="form"/>. Every form keeps its
    ''' channels on the 0 to 255 scale, so the value is rounded to a whole number in that range.
    ''' </summary>
    Public Sub ScaleChannelValue(ByVal form As Integer, ByVal channel As Short, ByVal inputValue As Single, ByRef channelValue As Double, ByRef panel As BRAVATRO.PanelFrm)
        channelValue = Math.Round(inputValue)
        If channelValue < 0 Then channelValue = 0
        If channelValue > 255 Then channelValue = 255
    End Sub

    ''' <summary>Writes the three channels of the colour's current form into the panel's channel boxes.</summary>
    Public Sub LoadColorGrid(ByRef color As PlotData.ColorType, ByRef panel As BRAVATRO.PanelFrm)
        ConvertColorSpace(-1, color.ColorCount, color)
        Dim channel As Short
        For channel = 0 To 2
            CallByName(CObj(panel.Controls(ResourceStrings.GetString(532561)))(channel), ResourceStrings.GetString(45174), CallType.Let, CStr(color.Colors(color.ColorCount).Values(channel)))
        Next
    End Sub

    ''' <summary>Shows the colour in the panel's sample.</summary>
    Public Sub DrawColorSample(ByRef color As PlotData.ColorType, ByRef panel As BRAVATRO.PanelFrm)
        CallByName(CObj(panel.Controls(ResourceStrings.GetString(532572)))(0), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(color.ExtraValue))
    End Sub

    ''' <summary>Shows the colour in the first swatch of the panel's colour bar.</summary>
    Public Sub ShowColorBar(ByRef color As PlotData.ColorType, ByRef panel As BRAVATRO.PanelFrm)
        CallByName(CObj(panel.Controls(ResourceStrings.GetString(532647)))(1), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(color.ExtraValue))
    End Sub

    ''' <summary>Fills the colour's RGB, HSV, HSI and XYZ forms from its stored (packed) value.</summary>
    Public Sub UpdateColor(ByRef color As PlotData.ColorType)
        If color.Colors Is Nothing Then
            Dim stored As Integer = color.ExtraValue
            InitializeColor(color)
            color.ExtraValue = stored
        End If
        ConvertColorSpace(-1, 3, color)
        ConvertRgbToHsi(color)
        ConvertRgbToXyz(color)
    End Sub

    ''' <summary>
    ''' Brings an item's colour up to date: a set <paramref name="colorValue"/> replaces the stored
    ''' value, the colour's forms follow it, and the stored value and the form
    ''' <paramref name="Ic"/> (the item's ColorCount) are handed back.
    ''' </summary>
    Public Sub GetItemColors(ByRef Ic As Integer, ByRef colorValue As Integer, ByRef item As PlotData.ColorType)
        If colorValue <> Tolerances.UnsetValue Then item.ExtraValue = colorValue
        UpdateColor(item)
        colorValue = item.ExtraValue
        Ic = item.ColorCount
    End Sub

End Module

''' <summary>The redraws of the colour panel after its current colour changes.</summary>
Module PanelActions

    ''' <summary>Copies the RGB channels of every region's colour into the panel's bitmap data.</summary>
    Public Sub UpdateRegionColors(ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        If state.RegionColors Is Nothing OrElse state.BitMapData Is Nothing Then Exit Sub
        Dim region As Integer
        For region = 0 To Math.Min(state.RegionColors.GetUpperBound(0), state.BitMapData.GetUpperBound(0))
            ColorConversion.ConvertColorSpace(-1, 1, state.RegionColors(region))
            state.BitMapData(region) = CType(state.RegionColors(region).Colors(1).Clone(), PlotData.Color3Type)
        Next
    End Sub

    ''' <summary>Repaints the panel's chart.</summary>
    Public Sub RedrawChart(ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        panel.Invalidate(True)
    End Sub

    ''' <summary>Shows the current colour in sample <paramref name="index"/> of the hue view.</summary>
    Public Sub UpdateHueView(ByVal index As Short, ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        CallByName(CObj(panel.Controls(ResourceStrings.GetString(532665)))(index), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(state.RegionColors(state.iColorRegion).ExtraValue))
    End Sub

    ''' <summary>Shows the current colour in sample <paramref name="index"/> of the saturation view.</summary>
    Public Sub UpdateSaturationView(ByVal index As Short, ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        CallByName(CObj(panel.Controls(ResourceStrings.GetString(532572)))(index), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(state.RegionColors(state.iColorRegion).ExtraValue))
    End Sub

    ''' <summary>Shows the current colour in the custom view's swatch.</summary>
    Public Sub UpdateCustomView(ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        CallByName(CObj(panel.Controls(ResourceStrings.GetString(532647)))(0), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(state.RegionColors(state.iColorRegion).ExtraValue))
    End Sub

    ''' <summary>Shows the current colour in the panel's sample.</summary>
    Public Sub UpdateColorPreview(ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        ColorConversion.DrawColorSample(state.RegionColors(state.iColorRegion), panel)
    End Sub

    ''' <summary>Shows the current colour in the colour bar.</summary>
    Public Sub UpdateSwatchPanel(ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        ColorConversion.ShowColorBar(state.RegionColors(state.iColorRegion), panel)
    End Sub

End Module
End Namespace
