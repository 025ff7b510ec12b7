' Converts a colour between a packed integer and RGB, HSV, HSI and XYZ channel sets held in
' numbered slots of a ColorType, and drives the colour panel and the recent-item lists around it.
' RGB in Colors(1) is the hub: ConvertColorSpace decodes the source form into it, then encodes the
' target form from it. UpdateChannelValue and RefreshChannelValues edit the current region's
' colour in a ColorPanelState, re-derive its packed value and redraw the panel's views and
' swatches. The Push routines keep move-to-front lists in Tolerances, and the palette routines
' reorder and save Tolerances.PaletteSlots for cells of Kind 2 and Kind 1.
Namespace Charting
Partial Module ColorConversion

    ''' <summary>
    ''' Reads RGB (0 to 255) from Colors(1) and writes hue, saturation and intensity, each scaled to
    ''' 0 to 255, into Colors(4). For example, pure red (255,0,0) gives (0,255,85), and pure blue
    ''' (0,0,255) gives (170,255,85).
    ''' </summary>
    Public Sub ConvertRgbToHsi(ByRef color As PlotData.ColorType)
        Dim blueRatio As Double
        Dim greenRatio As Double
        Dim greenBlue As Double
        Dim hue As Double
        Dim numerator As Double
        Dim denominator As Double
        Dim intensity As Double
        Dim minRatio As Double
        Dim redRatio As Double
        Dim redBlue As Double
        Dim redGreen As Double
        Dim saturation As Double
        Dim total As Double
        ' The channel ratios below are fractions of this sum, so they add up to 1. A zero sum
        ' (black) takes the Else branch, which avoids dividing by zero.
        total = color.Colors(1).Values(0) + color.Colors(1).Values(1) + color.Colors(1).Values(2)
        If (total > 0) Then
            redRatio = color.Colors(1).Values(0) / total
            greenRatio = color.Colors(1).Values(1) / total
            blueRatio = color.Colors(1).Values(2) / total
            minRatio = MathHelper.Min(redRatio, greenRatio)
            minRatio = MathHelper.Min(minRatio, blueRatio)
            ' The smallest ratio is 1/3 only when all channels are equal, so greys get saturation
            ' 0. A colour with one channel at zero gets 1.
            saturation = 1 - 3 * minRatio
            intensity = total / 3 / 255
            redGreen = redRatio - greenRatio
            redBlue = redRatio - blueRatio
            greenBlue = greenRatio - blueRatio
            numerator = (redGreen + redBlue) / 2
            ' Abs keeps Sqrt from receiving a slightly negative sum caused by rounding.
            denominator = System.Math.Sqrt(System.Math.Abs(redGreen * redGreen + redBlue * greenBlue))
            ' The cosine argument is guarded when the denominator is 0. Both the numerator and the
            ' denominator vanish only when the three ratios are equal.
            If (denominator <> 0) Then
                hue = numerator / denominator
            ElseIf (numerator = 0) Then
                hue = 0
            Else
                hue = 1
            End If
            hue = MathHelper.ArcCos(hue)
            ' ArcCos only covers half a turn, so hues where blue exceeds green are mirrored to 2π
            ' minus the angle before being turned into a fraction of a full turn. For blue, 2π/3
            ' becomes 4π/3, then 2/3, then 170.
            If (blueRatio > greenRatio) Then
                hue = 6.28318530717958 - hue
            End If
            hue = hue / 6.28318530717958
            ' CShort rounds to the nearest whole number. The results stay in Double variables
            ' until the clamps below.
            hue = CShort(hue * 255)
            saturation = CShort(saturation * 255)
            intensity = CShort(intensity * 255)
        Else
            ' Black (zero total) gets hue, saturation and intensity of 0.
            hue = 0
            saturation = 0
            intensity = 0
        End If
        ' These clamps keep each result within 0 to 255 before it is stored as an Integer.
        If (hue > 255) Then
            hue = 255
        End If
        If (saturation > 255) Then
            saturation = 255
        End If
        If (intensity > 255) Then
            intensity = 255
        End If
        If (hue < 0) Then
            hue = 0
        End If
        If (saturation < 0) Then
            saturation = 0
        End If
        If (intensity < 0) Then
            intensity = 0
        End If
        color.Colors(4).Values(0) = CInt(hue)
        color.Colors(4).Values(1) = CInt(saturation)
        color.Colors(4).Values(2) = CInt(intensity)
    End Sub

    ''' <summary>
    ''' Applies the common linear RGB-to-XYZ matrix for a D65 white point to Colors(1), scaled to 0
    ''' to 1. No gamma step is applied. The results are stored, rescaled to 0 to 255, in Colors(5).
    ''' </summary>
    Public Sub ConvertRgbToXyz(ByRef color As PlotData.ColorType)
        Dim blue As Double
        Dim green As Double
        Dim red As Double
        Dim xValue As Double
        Dim yValue As Double
        Dim zValue As Double
        red = (color.Colors(1).Values(0) / 255)
        green = (color.Colors(1).Values(1) / 255)
        blue = (color.Colors(1).Values(2) / 255)
        xValue = (0.412453 * red + 0.35758 * green + 0.180423 * blue)
        yValue = (0.212671 * red + 0.71516 * green + 0.072169 * blue)
        zValue = (0.019334 * red + 0.119193 * green + 0.950227 * blue)
        ' White (255,255,255) gives X = 0.950456·255 → 242, Y = 1.0·255 → 255 and Z = 1.088754·255
        ' → 278. Z is then clamped to 255, so only Z can exceed the range.
        xValue = CShort(xValue * 255)
        yValue = CShort(yValue * 255)
        zValue = CShort(zValue * 255)
        If (xValue > 255) Then
            xValue = 255
        End If
        If (yValue > 255) Then
            yValue = 255
        End If
        If (zValue > 255) Then
            zValue = 255
        End If
        If (xValue < 0) Then
            xValue = 0
        End If
        If (yValue < 0) Then
            yValue = 0
        End If
        If (zValue < 0) Then
            zValue = 0
        End If
        color.Colors(5).Values(0) = CInt(xValue)
        color.Colors(5).Values(1) = CInt(yValue)
        color.Colors(5).Values(2) = CInt(zValue)
    End Sub

    ''' <summary>
    ''' Moves newValue to the front of the Kind-2 palette entries, with slot 182 receiving it, and
    ''' pushes the earlier entries down by one. For example, with Kind-2 values [A,B,C,D] and
    ''' newValue C, position is 3, so entries 2 and 3 become A and B, D stays, and slot 182 becomes
    ''' C. The slot argument is not read.
    ''' </summary>
    Public Sub ShiftPaletteSlot(ByRef slot As Integer, ByRef newValue As Integer)
        ' Nothing changes if newValue is already in slot 182.
        If (newValue = Tolerances.PaletteSlots(182)) Then
            Exit Sub
        End If
        Dim position As Integer = 0
        Dim previous(30) As Integer
        Dim counter As Integer = 0
        Dim index As Integer
        ' The first pass copies the Kind-2 values in cell order into previous, 1-based, and
        ' records where newValue sits. With duplicates, the last match wins.
        For index = 1 To Tolerances.Cells.Count
            If (Tolerances.Cells.Items(index).Kind = 2) Then
                counter = (counter + 1)
                previous(counter) = Tolerances.PaletteSlots(index)
                If (newValue = Tolerances.PaletteSlots(index)) Then
                    position = counter
                End If
            End If
        Next
        ' A value not found is treated as sitting at entry 45, so up to 45 entries shift and the
        ' one at 45 drops off.
        If (position = 0) Then
            position = 45
        End If
        counter = 0
        Dim firstIndex As Integer = 0
        ' The second pass walks the same Kind-2 cells and gives each, up to position, the value of
        ' the entry before it from the saved copy.
        For index = 1 To Tolerances.Cells.Count
            If (Tolerances.Cells.Items(index).Kind = 2) Then
                counter = (counter + 1)
                If (firstIndex = 0) Then
                    firstIndex = index
                End If
                If (counter > position) Then
                    Exit For
                End If
                Tolerances.PaletteSlots(index) = previous((counter - 1))
            End If
        Next
        Tolerances.PaletteSlots(182) = newValue
    End Sub

    ''' <summary>
    ''' Writes every Kind-2 palette slot, then every Kind-1 slot, to settings under one section.
    ''' Each key is a resource prefix plus a running number.
    ''' </summary>
    Public Sub SavePaletteEntries()
        Dim key As String
        Dim entryCount As Integer = 0
        Dim index As Integer
        For index = 1 To Tolerances.Cells.Count
            If (Tolerances.Cells.Items(index).Kind = 2) Then
                entryCount = (entryCount + 1)
                key = (ResourceStrings.GetString(262569) + Trim(CStr(entryCount)))
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, ResourceStrings.GetString(127941), key, Trim(CStr(Tolerances.PaletteSlots(index))), True)
            End If
        Next
        ' Numbering restarts so that the Kind-1 keys also begin at 1.
        entryCount = 0
        For index = 1 To Tolerances.Cells.Count
            If (Tolerances.Cells.Items(index).Kind = 1) Then
                entryCount = (entryCount + 1)
                key = (ResourceStrings.GetString(63822) + Trim(CStr(entryCount)))
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, ResourceStrings.GetString(127941), key, Trim(CStr(Tolerances.PaletteSlots(index))), True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scales inputValue for one channel of the active form into the current region's colour, then
    ''' re-derives its packed value and refreshes the panel. ColorCount is used as the active form
    ''' number passed to ConvertColorSpace.
    ''' </summary>
    Public Sub UpdateChannelValue(ByRef state As PlotData.ColorPanelState, ByRef channel As Short, ByRef inputValue As Single, ByRef panel As BRAVATRO.PanelFrm)
        Dim channelValue As Double
        ScaleChannelValue(state.RegionColors(state.iColorRegion).ColorCount, channel, inputValue, channelValue, panel)
        state.RegionColors(state.iColorRegion).Colors(state.RegionColors(state.iColorRegion).ColorCount).Values(channel) = CInt(channelValue)
        ' Writing one channel leaves ExtraValue stale, so the colour is re-packed from the active
        ' form before anything is drawn.
        ConvertColorSpace(state.RegionColors(state.iColorRegion).ColorCount, -1, state.RegionColors(state.iColorRegion))
        ' PaintMode is 1 only while the control value is written.
        state.PaintMode = 1
        CallByName(CObj(panel.Controls(ResourceStrings.GetString(532561)))(channel), ResourceStrings.GetString(45174), CallType.Let, CStr(state.RegionColors(state.iColorRegion).Colors(state.RegionColors(state.iColorRegion).ColorCount).Values(channel)))
        state.PaintMode = 0
        ' Views are redrawn according to state.Mode. Modes 1 to 3 and any unlisted mode leave the
        ' views alone.
        Select Case state.Mode
            Case 0
                ' FromOle reads the packed value with red in the low byte, which is the same
                ' layout that ConvertColorSpace decodes.
                CallByName(CObj(panel.Controls(ResourceStrings.GetString(532572)))(0), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(state.RegionColors(state.iColorRegion).ExtraValue))
            Case 1, 2, 3
            Case 4
                PanelActions.UpdateHueView(0, state, panel)
            Case 5, 6
                PanelActions.UpdateSaturationView(0, state, panel)
            Case 8
                PanelActions.UpdateCustomView(state, panel)
        End Select
        PanelActions.UpdateColorPreview(state, panel)
        ' The swatches are rebuilt only when SkipSwatchUpdate is 0.
        If (state.SkipSwatchUpdate = 0) Then
            PanelActions.UpdateSwatchPanel(state, panel)
            BuildColorSwatches(state, panel)
        End If
    End Sub

    ''' <summary>
    ''' Takes a packed colour, makes it the current region's colour and feeds its three channels
    ''' back through UpdateChannelValue. Each channel therefore causes its own re-pack and redraw.
    ''' </summary>
    Public Sub RefreshChannelValues(ByRef colorValue As Integer, ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        System.Windows.Forms.Application.DoEvents()
        state.RegionColors(state.iColorRegion).ExtraValue = colorValue
        Dim channel As Short
        Dim channelValue As Single
        ' Decodes the packed value into the active form's channels, which the loop then reads back
        ' one by one.
        ConvertColorSpace(-1, state.RegionColors(state.iColorRegion).ColorCount, state.RegionColors(state.iColorRegion))
        For channel = 0 To 2
            channelValue = state.RegionColors(state.iColorRegion).Colors(state.RegionColors(state.iColorRegion).ColorCount).Values(channel)
            UpdateChannelValue(state, channel, channelValue, panel)
        Next
    End Sub

    ''' <summary>
    ''' Converts a colour between its forms: -1 is the packed colour in ExtraValue, 1 the RGB channels
    ''' in Colors(1), 3 hue/saturation/value in Colors(3), 4 hue/saturation/intensity in Colors(4) and
    ''' 5 the XYZ channels in Colors(5). Every conversion goes through RGB; a form not listed is
    ''' left as it is.
    ''' </summary>
    Public Sub ConvertColorSpace(ByVal fromForm As Integer, ByVal toForm As Integer, ByRef color As PlotData.ColorType)
        If fromForm = toForm Then Exit Sub
        Select Case fromForm
            Case -1
                ' The packed layout is red in bits 0 to 7, green in bits 8 to 15 and blue in bits
                ' 16 to 23. For example, &H0080FF decodes to R 255, G 128, B 0.
                color.Colors(1).Values(0) = color.ExtraValue And &HFF
                color.Colors(1).Values(1) = (color.ExtraValue \ &H100) And &HFF
                color.Colors(1).Values(2) = (color.ExtraValue \ &H10000) And &HFF
            Case 3
                ConvertHsvToRgb(color)
            Case 4
                ConvertHsiToRgb(color)
            Case 5
                ' ConvertColorToRgb leaves the RGB channels in Colors(5).
                ConvertColorToRgb(color)
                color.Colors(1) = CType(color.Colors(5).Clone(), PlotData.Color3Type)
        End Select
        Select Case toForm
            Case -1
                ' RGB packs the channels back into the same layout that is decoded above.
                color.ExtraValue = CInt(RGB(color.Colors(1).Values(0), color.Colors(1).Values(1), color.Colors(1).Values(2)))
            Case 3
                ConvertRgbToHsv(color)
            Case 4
                ConvertRgbToHsi(color)
            Case 5
                ConvertRgbToXyz(color)
        End Select
    End Sub

    ''' <summary>
    ''' A cleared colour: slots 0 to 5 of Colors (the colour of each kind, 1 and 2 for points and
    ''' lines, and the converted forms the converters read from slots 3 to 5), each with three
    ''' channel values of 0, no kind and picture number 0.
    ''' </summary>
    Public Sub InitializeColor(ByRef color As PlotData.ColorType)
        color.ColorCount = 0
        color.ExtraValue = 0
        ReDim color.Colors(5)
        Dim slot As Integer
        For slot = 0 To 5
            ' ReDim without Preserve drops any earlier channel values, so a reused colour is reset
            ' as well.
            ReDim color.Colors(slot).Values(2)
        Next
    End Sub

    ''' <summary>
    ''' Builds a set of swatch colours from the current region's packed colour. Each swatch is
    ''' paired with that base colour as the two ends of a gradient, which is handed to
    ''' BuildGradientPalette.
    ''' </summary>
    Public Sub BuildColorSwatches(ByRef state As PlotData.ColorPanelState, ByRef panel As BRAVATRO.PanelFrm)
        Dim swatchIndex As Integer
        Dim swatches(Tolerances.Cells.SwatchCount) As PlotData.ColorType
        InitializeColor(swatches(0))
        Dim index As Integer
        For index = 1 To Tolerances.Cells.SwatchCount
            swatches(index) = swatches(0)
        Next
        Dim gradient(2) As PlotData.ColorType
        Dim palette() As Integer
        InitializeColor(gradient(0))
        For index = 1 To 2
            swatches(index) = swatches(0)
        Next
        Dim baseValue As Integer = state.RegionColors(state.iColorRegion).ExtraValue
        ' Swatch 0 holds the base colour. Only swatch 0 and the first ActiveSwatchCount swatches
        ' are decoded to RGB.
        swatches(0).ExtraValue = baseValue
        ConvertColorSpace(-1, 1, swatches(0))
        For index = 1 To Tolerances.Cells.ActiveSwatchCount
            ConvertColorSpace(-1, 1, swatches(index))
        Next
        ' For each swatch, gradient(1) is the swatch and gradient(2) the base colour, with 15 and
        ' 2 passed as the first two arguments.
        For swatchIndex = 1 To Tolerances.Cells.SwatchCount
            gradient(1) = swatches(swatchIndex)
            gradient(2) = swatches(0)
            BuildGradientPalette(15, 2, gradient, palette)
        Next
    End Sub

    ''' <summary>
    ''' Keeps Row1 of ColorPalettes as a 1-based most-recent-first list. From [A,B,C,D], pushing C
    ''' gives [C,A,B,D], and pushing E gives [E,A,B,C], dropping the last entry. An entry already
    ''' first leaves the list unchanged.
    ''' </summary>
    Public Sub PushRecentColorIndex(ByRef colorValue As Integer)
        Dim foundIndex As Integer = 0
        Dim index As Integer
        For index = 1 To Tolerances.ColorPalettes.Row1Count
            If (Tolerances.ColorPalettes.Row1(index) = colorValue) Then
                foundIndex = index
                Exit For
            End If
        Next
        Dim position As Integer
        ' For a new value, every entry moves down one place, so the entry at Row1Count is lost.
        If (foundIndex = 0) Then
            For position = Tolerances.ColorPalettes.Row1Count To 2 Step -1
                Tolerances.ColorPalettes.Row1(position) = Tolerances.ColorPalettes.Row1((position - 1))
            Next
            Tolerances.ColorPalettes.Row1(1) = colorValue
        ElseIf (foundIndex <> 1) Then
            ' For a value already present, only the entries above it shift, which overwrites its
            ' old place.
            For position = foundIndex To 2 Step -1
                Tolerances.ColorPalettes.Row1(position) = Tolerances.ColorPalettes.Row1((position - 1))
            Next
            Tolerances.ColorPalettes.Row1(1) = colorValue
        End If
    End Sub

    ''' <summary>
    ''' Same move-to-front as PushRecentColorIndex, with the colour compared by its ToArgb integer.
    ''' The same RGB with a different alpha is therefore a separate entry.
    ''' </summary>
    Public Sub PushRecentColor(ByRef color As System.Drawing.Color)
        Dim argb As Integer = color.ToArgb
        Dim foundIndex As Integer = 0
        Dim index As Integer
        For index = 1 To Tolerances.ColorPalettes.Row1Count
            If (Tolerances.ColorPalettes.Row1(index) = argb) Then
                foundIndex = index
                Exit For
            End If
        Next
        If (foundIndex = 0) Then
            For index = Tolerances.ColorPalettes.Row1Count To 2 Step -1
                Tolerances.ColorPalettes.Row1(index) = Tolerances.ColorPalettes.Row1((index - 1))
            Next
            Tolerances.ColorPalettes.Row1(1) = argb
        ElseIf (foundIndex <> 1) Then
            For index = foundIndex To 2 Step -1
                Tolerances.ColorPalettes.Row1(index) = Tolerances.ColorPalettes.Row1((index - 1))
            Next
            Tolerances.ColorPalettes.Row1(1) = argb
        End If
    End Sub

    ''' <summary>
    ''' Move-to-front list of symbols, matched by their SerializeToString text rather than by
    ''' reference.
    ''' </summary>
    Public Sub PushSymbol(ByRef symbol As ChartStructures.SymbolStructure)
        Dim index As Integer
        Dim foundIndex As Integer = 0
        Dim key As String = symbol.SerializeToString
        Dim entryKey As String
        For index = 1 To Tolerances.LayoutConstants.Row1Count
            entryKey = Tolerances.LayoutConstants.Row1(index).SerializeToString
            If (entryKey = key) Then
                foundIndex = index
                Exit For
            End If
        Next
        If (foundIndex = 0) Then
            For index = Tolerances.LayoutConstants.Row1Count To 2 Step -1
                ' Entries are shifted as clones, and the pushed symbol is stored as a clone rather
                ' than as the caller's object.
                Tolerances.LayoutConstants.Row1(index) = CType(Tolerances.LayoutConstants.Row1((index - 1)).Clone, ChartStructures.SymbolStructure)
            Next
            Tolerances.LayoutConstants.Row1(1) = CType(symbol.Clone, ChartStructures.SymbolStructure)
        ElseIf (foundIndex <> 1) Then
            For index = foundIndex To 2 Step -1
                Tolerances.LayoutConstants.Row1(index) = CType(Tolerances.LayoutConstants.Row1((index - 1)).Clone, ChartStructures.SymbolStructure)
            Next
            Tolerances.LayoutConstants.Row1(1) = CType(symbol.Clone, ChartStructures.SymbolStructure)
        End If
        ' WriteLineNames(1) runs in every case, including when the symbol was already first.
        WriteLineNames(1)
    End Sub

    ''' <summary>
    ''' Move-to-front list of fills. Fills are matched by their Serialize text, except linear
    ''' gradient fills.
    ''' </summary>
    Public Sub PushFill(ByRef fill As ChartStructures.FillStructure)
        Dim index As Integer
        Dim foundIndex As Integer = 0
        Dim key As String = fill.Serialize
        Dim entryKey As String
        ' A linear gradient fill matches the first gradient entry of any settings. When that entry
        ' isn't first, the new fill takes the front place and the old entry is overwritten by the
        ' shift.
        If (fill.BrushType = ChartStructures.BrushTypeEnum.LinearGradientBrush) Then
            For index = 1 To Tolerances.ButtonLayoutCounts.Row1Count
                If (Tolerances.ButtonLayoutCounts.Row1(index).BrushType = ChartStructures.BrushTypeEnum.LinearGradientBrush) Then
                    foundIndex = index
                    Exit For
                End If
            Next
        Else
            For index = 1 To Tolerances.ButtonLayoutCounts.Row1Count
                entryKey = Tolerances.ButtonLayoutCounts.Row1(index).Serialize
                If (entryKey = key) Then
                    foundIndex = index
                    Exit For
                End If
            Next
        End If
        If (foundIndex = 0) Then
            For index = Tolerances.ButtonLayoutCounts.Row1Count To 2 Step -1
                Tolerances.ButtonLayoutCounts.Row1(index) = CType(Tolerances.ButtonLayoutCounts.Row1((index - 1)).Clone, ChartStructures.FillStructure)
            Next
            Tolerances.ButtonLayoutCounts.Row1(1) = CType(fill.Clone, ChartStructures.FillStructure)
        ElseIf (foundIndex <> 1) Then
            For index = foundIndex To 2 Step -1
                Tolerances.ButtonLayoutCounts.Row1(index) = CType(Tolerances.ButtonLayoutCounts.Row1((index - 1)).Clone, ChartStructures.FillStructure)
            Next
            Tolerances.ButtonLayoutCounts.Row1(1) = CType(fill.Clone, ChartStructures.FillStructure)
        End If
        ' WriteLineOptions(1) runs whichever branch was taken.
        WriteLineOptions(1)
    End Sub

End Module
End Namespace
