' Converts colours between RGB and two hue-based forms (an HSV-style one and HSI), each kept as a
' 0–255 triple in a Colors slot of a PlotData.ColorType, and loads, saves and briefly flashes
' colour settings. Each conversion reads one slot and writes another: ConvertRgbToHsv goes from
' Colors(1) to Colors(3), ConvertHsvToRgb from Colors(3) back to Colors(1), and ConvertHsiToRgb
' from Colors(4) to Colors(1). The caller picks the direction by which slot it filled last. Colour
' tables in ReportSettings go to and from the settings store through DpiScaler, under keys made of
' a text prefix plus a 1-based index.
Imports System.Math
Imports VB = Microsoft.VisualBasic

Namespace Charting
Partial Module ColorConversion
    ''' <summary>
    ''' Reads hue, saturation and value from Colors(3) and writes RGB to Colors(1). Example: (85,
    ''' 255, 255) gives hue 120, which is sector 2 with fraction 0, so V1 = 0 and V3 = 0, and the
    ''' result is RGB (0, 255, 0).
    ''' </summary>
    Public Sub ConvertHsvToRgb(ByRef ColorMode As PlotData.ColorType) 'NOTE: HSL contains HSI
        Dim TempNumberL As Integer
        Dim RValue As Double
        Dim GValue As Double
        Dim BValue As Double
        Dim H As Double
        Dim S As Double
        Dim HSLV As Double
        Dim V1 As Double
        Dim V2 As Double
        Dim V3 As Double
        Dim FValue As Double
        With ColorMode.Colors(3)
            ' Hue is rescaled from 0–255 to 0–360 degrees, so a stored 255 lands on 360 and wraps
            ' to the same colour as 0.
            H = .Values(0) / 255 * 360
            S = .Values(1) / 255
            HSLV = .Values(2) / 255
        End With
        ' With zero saturation, V1, V2 and V3 all equal HSLV, so the sector switch below produces
        ' the same grey these lines set.
        If S = 0 Then
            RValue = HSLV
            GValue = HSLV
            BValue = HSLV
        End If
        H = H / 60
        ' Only a hue of exactly 360 degrees reaches 6 after the division, and it is folded back to
        ' sector 0.
        If H >= 6 Then H = H - 6
        ' Int truncates to the sector number 0–5, and FValue is the position inside that 60-degree
        ' sector.
        TempNumberL = Int(H)
        FValue = H - TempNumberL
        V1 = HSLV * (1 - S)
        V2 = HSLV * (1 - S * FValue)
        V3 = HSLV * (1 - S * (1 - FValue))
        ' Each sector assigns the full value to one channel, the floor V1 to another, and the
        ' rising (V3) or falling (V2) ramp to the third.
        Select Case TempNumberL
            Case 0
                RValue = HSLV
                GValue = V3
                BValue = V1
            Case 1
                RValue = V2
                GValue = HSLV
                BValue = V1
            Case 2
                RValue = V1
                GValue = HSLV
                BValue = V3
            Case 3
                RValue = V1
                GValue = V2
                BValue = HSLV
            Case 4
                RValue = V3
                GValue = V1
                BValue = HSLV
            Case Else
                RValue = HSLV
                GValue = V1
                BValue = V2
        End Select
        ' CShort rounds to the nearest whole number rather than truncating; the clamps below then
        ' keep each channel within 0–255.
        RValue = CShort(RValue * 255)
        GValue = CShort(GValue * 255)
        BValue = CShort(BValue * 255)
        If RValue > 255 Then RValue = 255
        If GValue > 255 Then GValue = 255
        If BValue > 255 Then BValue = 255
        If RValue < 0 Then RValue = 0
        If GValue < 0 Then GValue = 0
        If BValue < 0 Then BValue = 0
        With ColorMode.Colors(1)
            .Values(0) = CInt(RValue)
            .Values(1) = CInt(GValue)
            .Values(2) = CInt(BValue)
        End With
    End Sub

    ''' <summary>
    ''' Colors(4) holds hue, saturation and intensity; the result
    ''' goes to Colors(1). Example: (0, 255, 85) gives intensity 1/3, Hold 0, boosted 1/3 × (1 +
    ''' 1/0.5) = 1, remainder 0, so RGB (255, 0, 0).
    ''' </summary>
    Public Sub ConvertHsiToRgb(ByRef ColorMode As PlotData.ColorType)
        Dim Hold As Double
        Dim RValue As Double
        Dim GValue As Double
        Dim BValue As Double
        Dim Hue As Double
        Dim Saturation As Double
        Dim Intensity As Double
        Dim H As Double
        Dim Y As Double
        Dim D3 As Double
        Dim W As Double
        Dim Z As Double
        With ColorMode.Colors(4)
            Hue = .Values(0) / 255
            Saturation = .Values(1) / 255
            Intensity = .Values(2) / 255
        End With
        H = Hue * 360
        ' W is the hue in radians, one full turn for 0–255. Each of the three 120-degree branches
        ' shifts W back to the start of its own sector.
        W = Hue * 6.28318530717958
        If H < 120 Then
            Hold = Intensity * (1 - Saturation)
            Z = Saturation * Cos(W)
            ' Y is cos(60° − W). At the exact point where it is zero, the boosted channel falls
            ' back to plain intensity instead of dividing.
            Y = Cos(1.0471975511965967 - W)
            If Y = 0 Then
                BValue = Intensity
            Else
                BValue = Intensity * (1 + Z / Y)
            End If
            ' Because the three channels must sum to three times the intensity, the last channel
            ' is whatever remains after the floor and the boosted channel.
            D3 = 3 * Intensity - (Hold + BValue)
            RValue = BValue
            GValue = D3
            BValue = Hold
        ElseIf H <= 240 Then
            ' Shifts by 120 degrees so the same formula serves the green-dominant sector. The
            ' channel roles then rotate to floor, boosted and remainder.
            W = W - 2.094395102393193
            Hold = Intensity * (1 - Saturation)
            Z = Saturation * Cos(W)
            Y = Cos(1.0471975511965967 - W)
            If Y = 0 Then
                BValue = Intensity
            Else
                BValue = Intensity * (1 + Z / Y)
            End If
            D3 = 3 * Intensity - (Hold + BValue)
            RValue = Hold
            GValue = BValue
            BValue = D3
        Else
            W = W - 4.188790204786386
            Hold = Intensity * (1 - Saturation)
            Z = Saturation * Cos(W)
            Y = Cos(1.0471975511965967 - W)
            If Y = 0 Then
                BValue = Intensity
            Else
                BValue = Intensity * (1 + Z / Y)
            End If
            D3 = 3 * Intensity - (Hold + BValue)
            RValue = D3
            GValue = Hold
            BValue = BValue
        End If
        ' Scaling, rounding and clamping here match the HSV conversion, so an out-of-range
        ' remainder ends up at 0 or 255.
        RValue = CShort(RValue * 255)
        GValue = CShort(GValue * 255)
        BValue = CShort(BValue * 255)
        If RValue > 255 Then RValue = 255
        If GValue > 255 Then GValue = 255
        If BValue > 255 Then BValue = 255
        If RValue < 0 Then RValue = 0
        If GValue < 0 Then GValue = 0
        If BValue < 0 Then BValue = 0
        With ColorMode.Colors(1)
            .Values(0) = CInt(RValue)
            .Values(1) = CInt(GValue)
            .Values(2) = CInt(BValue)
        End With
    End Sub

    ''' <summary>
    ''' Returns one 0–255 channel from two levels R and G and a hue offset B in turns. Example: R =
    ''' 0, G = 1, B = 0.1 falls in the first sixth, giving 0.6 and then 153. B is ByRef, so its wrap
    ''' into 0–1 is also seen by the caller.
    ''' </summary>
    Public Function HueToChannel(ByRef R As Double, ByRef G As Double, ByRef B As Double) As Integer
        Dim rtnValue As Integer
        Dim Value As Double
        Dim TempNumberZ As Integer
        ' A single add or subtract of 1 wraps offsets only slightly outside 0–1. An offset beyond
        ' −1 or 2 stays out of range.
        If B < 0 Then B = B + 1
        If B > 1 Then B = B - 1
        ' The four bands are a rising ramp below 1/6, G up to 1/2, a falling ramp up to 2/3, and R
        ' beyond that.
        If (6 * B) < 1 Then
            Value = R + ((G - R) * B * 6)
        Else
            If (2 * B) < 1 Then
                Value = G
            Else
                If (3 * B) < 2 Then
                    Value = R + ((G - R) * (0.6666666666666666 - B) * 6)
                Else
                    Value = R
                End If
            End If
        End If
        TempNumberZ = CShort(Value * 255)
        If TempNumberZ > 255 Then TempNumberZ = 255
        If TempNumberZ < 0 Then TempNumberZ = 0
        rtnValue = TempNumberZ
        Return rtnValue
    End Function

    ''' <summary>
    ''' Saves the current colour of one indexed control, shows it as black, waits for Delay seconds,
    ''' and then restores it. Only the third kind of s1 adds a second timed step with
    ''' StandardColors(15). An s1 that matches no case changes nothing but still waits once.
    ''' </summary>
    Public Sub SetPanelColorWithDelay(ByRef s1 As String, ByRef Index As Short, ByRef Delay As Double, ByRef frm As BRAVATRO.PanelFrm)
        Dim prevColorMode As Integer
        Dim tmpTime As Double
        Dim IntVar As Integer
        Dim tmpTime2 As Double
        ' The control array and property are reached by name through CallByName, so the s1 case
        ' decides which array on frm is touched.
        Select Case s1
            Case StringTable2.GetText(532665)
                prevColorMode = CInt(CallByName(CObj(frm.Controls(StringTable2.GetText(532665)))(Index), StringTable2.GetText(532579), CallType.Get))
            Case StringTable2.GetText(532670)
                prevColorMode = CInt(CallByName(CObj(frm.Controls(StringTable2.GetText(532572)))(Index), StringTable2.GetText(532579), CallType.Get))
            Case StringTable2.GetText(532677)
                prevColorMode = CInt(CallByName(CObj(frm.Controls(StringTable2.GetText(532647)))(Index), StringTable2.GetText(532579), CallType.Get))
        End Select
        Select Case s1
            Case StringTable2.GetText(532665)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532665)))(Index), StringTable2.GetText(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(0))
            Case StringTable2.GetText(532670)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532572)))(Index), StringTable2.GetText(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(0))
            Case StringTable2.GetText(532677)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532647)))(Index), StringTable2.GetText(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(0))
        End Select
        ' DoEvents lets the form repaint the new colour before the busy wait blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()
        ' VB.Timer counts seconds, so Delay is in seconds. The loop also stops after a million
        ' reads, whichever comes first.
        tmpTime = VB.Timer
        For IntVar = 1 To 1000000
            tmpTime2 = VB.Timer
            If Math.Abs(tmpTime2 - tmpTime) > Delay Then
                Exit For
            End If
        Next IntVar
        ' The first two cases are empty and skip this step.
        Select Case s1
            Case StringTable2.GetText(532665)
            Case StringTable2.GetText(532670)
            Case StringTable2.GetText(532677)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532647)))(Index), StringTable2.GetText(532579), CallType.Let, ReportSettings.StandardColors(15))
                System.Windows.Forms.Application.DoEvents()
                tmpTime = VB.Timer
                For IntVar = 1 To 1000000
                    tmpTime2 = VB.Timer
                    If Math.Abs(tmpTime2 - tmpTime) > Delay Then
                        Exit For
                    End If
                Next IntVar
        End Select
        ' Restores the colour saved at the start, turned back into a Color through FromOle.
        Select Case s1
            Case StringTable2.GetText(532665)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532665)))(Index), StringTable2.GetText(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(prevColorMode))
            Case StringTable2.GetText(532670)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532572)))(Index), StringTable2.GetText(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(prevColorMode))
            Case StringTable2.GetText(532677)
                CallByName(CObj(frm.Controls(StringTable2.GetText(532647)))(Index), StringTable2.GetText(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(prevColorMode))
        End Select
    End Sub

    ''' <summary>
    ''' Reads one stored record for entry TempNumber and, when it has exactly 21 fields, fills
    ''' LinkMatrix from it. Fields 1–10 become variable numbers, 11–20 become item colour values,
    ''' and 21 becomes the style number. Any other field count leaves LinkMatrix unchanged.
    ''' </summary>
    Public Sub LoadColorData(ByRef TempNumber As Integer, ByRef LinkMatrix As PlotData.ColorItem, ByRef StYle As PlotData.ColorItem)
        Dim s2 As String
        Dim s1 As String
        Dim IntVar As Integer
        Dim Temp As Integer
        Dim TempArray() As String
        ' The key is a fixed prefix followed by the entry number with surrounding spaces trimmed.
        s2 = StringTable2.GetText(532686) & Trim(TempNumber)
        s1 = DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(127941), s2, StringTable2.GetText(532701), 500)
        Temp = LineParser.GetColumnCount(s1, StringTable2.GetText(76844), TempArray)
        If Temp = 21 Then
            'Get Variable Numbers
            For IntVar = 1 To 10
                LinkMatrix.VariableNumbers(IntVar) = CInt(MathHelper.ParseIntegerPart(TempArray(IntVar)))
            Next IntVar
            'Get Colors
            For IntVar = 1 To 10
                LinkMatrix.ItemColors(IntVar).ExtraValue = CInt(MathHelper.ParseIntegerPart(TempArray(IntVar + 10)))
                ' UpdateColor is called after each ExtraValue is set, so it acts on the new value.
                Call UpdateColor(LinkMatrix.ItemColors(IntVar))
            Next IntVar
            ' LinkSource comes from StYle rather than from the stored record.
            LinkMatrix.LinkSource = StYle.LinkSource
            LinkMatrix.StyleNumber = CInt(MathHelper.ParseIntegerPart(TempArray(21)))
        End If
    End Sub

    ''' <summary>
    ''' Sizes the ThemeColors page and row arrays to their counts and fills indexes 1..count from
    ''' settings. Index 0 is never read.
    ''' </summary>
    Public Sub InitializeColorTables()
        Dim s2 As String
        Dim s1 As String
        Dim IntVar As Integer
        ' The default is the number RGB(255, 255, 255) as text, so a missing key loads as white.
        s1 = Trim(CStr(RGB(255, 255, 255)))
        ReDim ReportSettings.ThemeColors.VariableFntValues(ReportSettings.ThemeColors.intTablePages)
        For IntVar = 1 To ReportSettings.ThemeColors.intTablePages
            s2 = StringTable2.GetText(262569) & Trim(IntVar)
            ' Val turns non-numeric text into 0, so an unreadable entry loads as 0 rather than
            ' raising an error.
            ReportSettings.ThemeColors.VariableFntValues(IntVar) = Val(DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(532925), s2, s1, 500))
        Next IntVar
        ReDim ReportSettings.ThemeColors.DataFntValues(ReportSettings.ThemeColors.intTableRows)
        For IntVar = 1 To ReportSettings.ThemeColors.intTableRows
            s2 = StringTable2.GetText(532636) & Trim(IntVar)
            ReportSettings.ThemeColors.DataFntValues(IntVar) = Val(DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(532925), s2, s1, 500))
        Next IntVar
    End Sub

    ''' <summary>
    ''' Keys follow the same prefix-plus-index scheme that InitializeColorTables reads, pages first,
    ''' then rows. A count of 0 writes nothing.
    ''' </summary>
    ''' <summary>
    ''' Stores one colour value of the link matrix table under section and key, as the text that
    ''' InitializeColorTables reads back with Val.
    ''' </summary>
    Private Sub SaveLinkColor(ByVal section As String, ByVal key As String, ByVal value As Double)
        ' The Double is written as trimmed text, one key per table cell.
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, section, key, Trim(CStr(value)), True)
    End Sub

    ''' <summary>SaveLinkColor for the line colour table.</summary>
    Private Sub SaveLineColor(ByVal section As String, ByVal key As String, ByVal value As Double)
        SaveLinkColor(section, key, value)
    End Sub

    ''' <summary>SaveLinkColor for the line column colour table.</summary>
    Private Sub SaveColumnColor(ByVal section As String, ByVal key As String, ByVal value As Double)
        SaveLinkColor(section, key, value)
    End Sub

    ''' <summary>
    ''' Writes every page and row value of LinkMatrixColors under its own section. Page keys use the
    ''' same prefix as the ones InitializeColorTables reads, and row keys likewise.
    ''' </summary>
    Public Sub SaveLinkMatrixColors()
        Dim s2 As String
        Dim s1 As String
        Dim IntVara As Integer
        For IntVara = 1 To ReportSettings.LinkMatrixColors.intTablePages
            s2 = StringTable2.GetText(262569) & Trim(IntVara)
            s1 = StringTable2.GetText(532942)
            Call SaveLinkColor(s1, s2, ReportSettings.LinkMatrixColors.VariableFntValues(IntVara))
        Next IntVara
        For IntVara = 1 To ReportSettings.LinkMatrixColors.intTableRows
            s2 = StringTable2.GetText(532636) & Trim(IntVara)
            s1 = StringTable2.GetText(532942)
            Call SaveLinkColor(s1, s2, ReportSettings.LinkMatrixColors.DataFntValues(IntVara))
        Next IntVara
    End Sub

    ''' <summary>
    ''' Same key scheme as SaveLinkMatrixColors, applied to LineColors under a section of its own.
    ''' </summary>
    Public Sub SaveLineColors()
        Dim s2 As String
        Dim s1 As String
        Dim IntVarb As Integer
        For IntVarb = 1 To ReportSettings.LineColors.intTablePages
            s2 = StringTable2.GetText(262569) & Trim(IntVarb)
            s1 = StringTable2.GetText(532957)
            Call SaveLineColor(s1, s2, ReportSettings.LineColors.VariableFntValues(IntVarb))
        Next IntVarb
        For IntVarb = 1 To ReportSettings.LineColors.intTableRows
            s2 = StringTable2.GetText(532636) & Trim(IntVarb)
            s1 = StringTable2.GetText(532957)
            Call SaveLineColor(s1, s2, ReportSettings.LineColors.DataFntValues(IntVarb))
        Next IntVarb
    End Sub

    ''' <summary>
    ''' Same key scheme again, applied to LineColumnColors under a section of its own.
    ''' </summary>
    Public Sub SaveLineColumnColors()
        Dim s2 As String
        Dim s1 As String
        Dim IntVarb As Integer
        For IntVarb = 1 To ReportSettings.LineColumnColors.intTablePages
            s2 = StringTable2.GetText(262569) & Trim(IntVarb)
            s1 = StringTable2.GetText(532980)
            Call SaveColumnColor(s1, s2, ReportSettings.LineColumnColors.VariableFntValues(IntVarb))
        Next IntVarb
        For IntVarb = 1 To ReportSettings.LineColumnColors.intTableRows
            s2 = StringTable2.GetText(532636) & Trim(IntVarb)
            s1 = StringTable2.GetText(532980)
            Call SaveColumnColor(s1, s2, ReportSettings.LineColumnColors.DataFntValues(IntVarb))
        Next IntVarb
    End Sub

    ''' <summary>
    ''' Converts Colors(1) RGB into Colors(3) hue, saturation and value. Example: (255, 0, 255) has
    ''' red as its maximum, so H = (0 − 1) / 1 = −1, which becomes −60 and then 300 degrees. Stored
    ''' hue is Int(300 / 360 × 255) = 212, with 255 for both saturation and value.
    ''' </summary>
    Public Sub ConvertRgbToHsv(ByRef HSLI As PlotData.ColorType) ' changed to HS*I
        Dim R As Double
        Dim G As Double
        Dim B As Double
        Dim H As Double
        Dim S As Double
        Dim i As Double
        Dim Max As Double
        Dim Min As Double
        Dim Delta As Double
        With HSLI.Colors(1)
            R = .Values(0) / 255
            G = .Values(1) / 255
            B = .Values(2) / 255
        End With
        Max = MathHelper.Larger(R, G)
        Max = MathHelper.Larger(Max, B)

        Min = MathHelper.MinOf(R, G)
        Min = MathHelper.MinOf(Min, B)

        Delta = Max - Min

        i = Max

        ' Black gives zero saturation and hue, and a grey (Delta = 0) gives zero hue, so neither
        ' case divides by zero.
        If Max = 0 Then
            S = 0
            H = 0
        Else
            S = Delta / (Max)
            If Delta = 0 Then
                H = 0
            Else
                ' The maximum channel picks the base sector: red around 0, green at 2 and blue at
                ' 4. The difference of the other two sets the offset within it.
                If R = Max Then
                    H = (G - B) / Delta
                Else
                    If G = Max Then
                        H = 2 + (B - R) / Delta
                    Else
                        H = 4 + (R - G) / Delta
                    End If
                End If
            End If
            H = 60 * H
            Do While H < 0
                H = H + 360
            Loop
            H = H / 360
        End If

        With HSLI.Colors(3)
            ' Int truncates here while ConvertHsvToRgb rounds, so a round trip can drift by one
            ' step.
            .Values(0) = Int(H * 255)
            .Values(1) = Int(S * 255)
            .Values(2) = Int(i * 255)
        End With
    End Sub
End Module
End Namespace
