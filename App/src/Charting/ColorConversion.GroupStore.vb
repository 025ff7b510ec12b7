' Keeps most-recently-used tables of lines and gradients with the newest entry in slot 1, and
' writes those and other chart tables to settings one numbered key per slot. InsertLineGroup,
' InsertLine and InsertGradient search the shared Tolerances table for a matching entry and move
' it, or a clone of the new one, to the front. They then rewrite the whole table through
' WriteLineStyles or WriteGradientTable. The Write… routines build each key from a resource-string
' prefix plus the slot number and hand each row to the Save… helpers. The Save… and Load… helpers
' work in the Standard scope. SaveColorRecord and WriteLineValues write to Default2 instead. A
' separate routine converts one stored color triple with a fixed 3×3 matrix.
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread

Namespace Charting
Partial Module ColorConversion


    '　ラインデータ保存  2001/03/22
    Public Sub InsertLineGroup(ByRef lineGroups As ChartStructures.LineGroupsStructure)

        ' The stored entry is the currently selected group, Group(Grp); the ByRef argument itself
        ' is not changed.
        Dim index As Integer
        Dim foundIndex As Integer
        Dim targetKey As String
        Dim currentKey As String

        foundIndex = 0
        ' Entries match when their serialized strings are equal, so two groups with identical
        ' settings count as the same entry.
        targetKey = lineGroups.Group(lineGroups.Grp).Serialize()

        '2002/09/18
        For index = 1 To Tolerances.ChartOptions.Row2Count
            currentKey = Tolerances.ChartOptions.Row2(index).Serialize()
            If currentKey = targetKey Then
                foundIndex = index
                Exit For
            End If
        Next index

        '新規作成
        If foundIndex = 0 Then
            ' With no match, every slot moves down one and the last entry is dropped. For example,
            ' A,B,C,D plus a new E becomes E,A,B,C.
            For index = Tolerances.ChartOptions.Row2Count To 2 Step -1
                Tolerances.ChartOptions.Row2(index) = Tolerances.ChartOptions.Row2(index - 1).Clone
            Next index
            Tolerances.ChartOptions.Row2(1) = lineGroups.Group(lineGroups.Grp).Clone

            '更新
        ElseIf foundIndex <> 1 Then
            ' With a match at slot k, only slots 1..k-1 move down, overwriting k. For example,
            ' with A,B,C,D and a match at C (k=3), the result is C,A,B,D. A match already in slot
            ' 1 moves nothing, but the table is still rewritten.
            For index = foundIndex To 2 Step -1
                Tolerances.ChartOptions.Row2(index) = Tolerances.ChartOptions.Row2(index - 1).Clone
            Next index
            Tolerances.ChartOptions.Row2(1) = lineGroups.Group(lineGroups.Grp).Clone
        End If

        '一覧表を保存
        WriteLineStyles(1)

    End Sub

    '　ラインデータ保存　単体  2005/09/13
    Public Sub InsertLine(ByRef line As ChartStructures.LineStructure)

        Dim index As Integer
        Dim foundIndex As Integer
        Dim targetKey As String
        Dim currentKey As String

        foundIndex = 0
        ' Works the same way as InsertLineGroup, but the line passed in is both the search key and
        ' the value stored in slot 1.
        targetKey = line.Serialize()

        '2002/09/18
        For index = 1 To Tolerances.ChartOptions.Row2Count
            currentKey = Tolerances.ChartOptions.Row2(index).Serialize()
            If currentKey = targetKey Then
                foundIndex = index
                Exit For
            End If
        Next index

        '新規作成
        If foundIndex = 0 Then
            For index = Tolerances.ChartOptions.Row2Count To 2 Step -1
                Tolerances.ChartOptions.Row2(index) = Tolerances.ChartOptions.Row2(index - 1).Clone
            Next index
            Tolerances.ChartOptions.Row2(1) = line.Clone

            '更新
        ElseIf foundIndex <> 1 Then
            For index = foundIndex To 2 Step -1
                Tolerances.ChartOptions.Row2(index) = Tolerances.ChartOptions.Row2(index - 1).Clone
            Next index
            Tolerances.ChartOptions.Row2(1) = line.Clone
        End If

        '一覧表を保存
        WriteLineStyles(1)

    End Sub

    '　グラデーションデータ保存 2001/03/22
    Public Sub InsertGradient(ByRef gradient As ChartStructures.GradientStructure)

        Dim index As Integer
        Dim foundIndex As Integer

        foundIndex = 0

        For index = 1 To Tolerances.GradientSet.Row2Count        'IndexはPlotIndex
            ' Equality here comes from ChartHelpers.GradientsEqual2 rather than a
            ' serialized-string comparison.
            If ChartHelpers.GradientsEqual2(Tolerances.GradientSet.Row2(index), gradient) = True Then
                foundIndex = index
                Exit For
            End If
        Next index

        '新規作成
        If foundIndex = 0 Then
            ' Uses the same front-insert shift as the line tables: a new gradient drops the last
            ' slot, and an existing one is pulled to slot 1.
            For index = Tolerances.GradientSet.Row2Count To 2 Step -1      'IndexはPlotIndex 
                Tolerances.GradientSet.Row2(index) = Tolerances.GradientSet.Row2(index - 1).Clone
            Next index
            Tolerances.GradientSet.Row2(1) = gradient.Clone

            '更新
        ElseIf foundIndex <> 1 Then
            For index = foundIndex To 2 Step -1
                Tolerances.GradientSet.Row2(index) = Tolerances.GradientSet.Row2(index - 1).Clone
            Next index
            Tolerances.GradientSet.Row2(1) = gradient.Clone
        End If

        '一覧表を保存
        WriteGradientTable(1)

    End Sub

    '　一覧表を保存(樹脂・金属・陶磁器）
    Public Sub WriteGradientTable(ByVal tableKind As Integer)

        Dim stepNo As Integer
        Dim plotNo As Integer
        Dim category As String
        Dim keyName As String

        ' Both cases write to the section named by string 532957 and differ only in key prefix,
        ' 262569 for Row2 and 532636 for Row3. Any other tableKind writes nothing.
        Select Case tableKind
            Case 1

                For plotNo = 1 To Tolerances.GradientSet.Row2Count
                    category = ResourceStrings.GetString(532957)
                    ' Trim turns the slot number into text without padding, so slot 3 gets the key
                    ' prefix followed by "3".
                    keyName = ResourceStrings.GetString(262569) & Trim(plotNo)
                    SaveGradient(category, keyName, Tolerances.GradientSet.Row2(plotNo))
                Next plotNo

            Case 2

                For stepNo = 1 To Tolerances.GradientSet.Row3Count
                    keyName = ResourceStrings.GetString(532957)
                    category = ResourceStrings.GetString(532636) & Trim(stepNo)
                    ' The variable names are swapped relative to case 1, but the argument order
                    ' still makes 532957 the section and the 532636-prefixed name the key.
                    SaveGradient(keyName, category, Tolerances.GradientSet.Row3(stepNo))
                Next stepNo

        End Select

    End Sub

    '　一覧表を保存(ローダ）
    Public Sub SaveColorRecord(ByRef recordNo As Short, ByRef item As PlotData.ColorItem)
        Dim keyName As String
        Dim index As Integer

        ' One record per number, under the section named by string 127941 in the Default2 scope
        ' rather than the Standard scope the Save… helpers use.
        keyName = ResourceStrings.GetString(532686) & Trim(CStr(recordNo))

        Dim valueText As String
        valueText = ""
        ' The record is one string: the ten variable numbers, then the ten colors, each followed by
        ' separator 76844, then the style number last, giving 21 fields. Readers must split it in that order.
        For index = 1 To 10
            valueText = valueText & item.VariableNumbers(index) & ResourceStrings.GetString(76844)
        Next index

        For index = 1 To 10
            valueText = valueText & item.ItemColors(index).ExtraValue & ResourceStrings.GetString(76844)
        Next index

        ' The style number carries no trailing separator, so the record ends without one.
        valueText = valueText & item.StyleNumber

        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, ResourceStrings.GetString(127941), keyName, valueText, True)
        valueText = ""
        keyName = valueText

    End Sub

    '　一覧表を保存(ステージ）
    Public Sub WriteLineNames(ByVal tableKind As Integer)
        Dim plotKey As String
        Dim plotNo As Integer
        Dim stepKey As String
        Dim stepNo As Integer
        Dim category As String

        Select Case tableKind
            Case 1

                ' Each LayoutConstants slot is stored as a symbol under section 532617, using the
                ' same key prefixes as the other tables.
                For plotNo = 1 To Tolerances.LayoutConstants.Row2Count
                    plotKey = ResourceStrings.GetString(262569) & Trim(plotNo)
                    category = ResourceStrings.GetString(532617)
                    SaveSymbol(category, plotKey, Tolerances.LayoutConstants.Row2(plotNo))
                Next plotNo

            Case 2

                For stepNo = 1 To Tolerances.LayoutConstants.Row3Count
                    stepKey = ResourceStrings.GetString(532636) & Trim(stepNo)
                    category = ResourceStrings.GetString(532617)
                    SaveSymbol(category, stepKey, Tolerances.LayoutConstants.Row3(stepNo))
                Next stepNo

        End Select

    End Sub

    ''' <summary>
    ''' Rewrites the ChartOptions line table under section 532980. The Insert routines call it with
    ''' 1 after reordering Row2; 2 writes Row3 with 532636-prefixed keys.
    ''' </summary>
    Public Sub WriteLineStyles(ByVal tableKind As Integer)
        Dim plotKey As String
        Dim plotNo As Integer
        Dim stepKey As String
        Dim stepNo As Integer
        Dim category As String

        Select Case tableKind
            Case 1

                For plotNo = 1 To Tolerances.ChartOptions.Row2Count
                    plotKey = ResourceStrings.GetString(262569) & Trim(plotNo)
                    category = ResourceStrings.GetString(532980)
                    SaveLine(category, plotKey, Tolerances.ChartOptions.Row2(plotNo))
                Next plotNo

            Case 2

                For stepNo = 1 To Tolerances.ChartOptions.Row3Count
                    stepKey = ResourceStrings.GetString(532636) & Trim(stepNo)
                    category = ResourceStrings.GetString(532980)
                    SaveLine(category, stepKey, Tolerances.ChartOptions.Row3(stepNo))
                Next stepNo

        End Select

    End Sub

    '　一覧表を保存(温調）
    Public Sub WriteLineOptions(ByVal tableKind As Integer)

        Dim plotKey As String
        Dim plotNo As Integer
        Dim stepKey As String
        Dim stepNo As Integer
        Dim category As String

        Select Case tableKind
            Case 1

                ' Each ButtonLayoutCounts slot is stored as a fill under section 532942. Any other
                ' tableKind writes nothing.
                For plotNo = 1 To Tolerances.ButtonLayoutCounts.Row2Count
                    plotKey = ResourceStrings.GetString(262569) & Trim(plotNo)
                    category = ResourceStrings.GetString(532942)
                    SaveFill(category, plotKey, Tolerances.ButtonLayoutCounts.Row2(plotNo))
                Next plotNo

            Case 2

                For stepNo = 1 To Tolerances.ButtonLayoutCounts.Row3Count
                    stepKey = ResourceStrings.GetString(532636) & Trim(stepNo)
                    category = ResourceStrings.GetString(532942)
                    SaveFill(category, stepKey, Tolerances.ButtonLayoutCounts.Row3(stepNo))
                Next stepNo

        End Select

    End Sub

    '　一覧表を保存(ｴｱｰ、可変抵抗）
    Public Sub WriteLineValues(ByVal tableKind As Integer)
        Dim keyName As String
        Dim plotNo As Integer
        Dim stepNo As Integer

        Select Case tableKind
            Case 1

                For plotNo = 1 To Tolerances.ColorPalettes.Row2Count
                    keyName = ResourceStrings.GetString(262569) & Trim(plotNo)
                    ' Unlike the other tables, these values are written as trimmed plain text in
                    ' the Default2 scope, not through a Save… helper.
                    DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, ResourceStrings.GetString(532925), keyName, Trim(Tolerances.ColorPalettes.Row2(plotNo)), True)
                Next plotNo

            Case 2
                For stepNo = 1 To Tolerances.ColorPalettes.Row3Count
                    keyName = ResourceStrings.GetString(532636) & Trim(stepNo)
                    DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, ResourceStrings.GetString(532925), keyName, Trim(Tolerances.ColorPalettes.Row3(stepNo)), True)
                Next stepNo

        End Select

    End Sub

    '　色入れ替え  2008/09/03  2014/07/15
    Public Sub ConvertColorToRgb(ByRef color As PlotData.ColorType)

        Dim red As Double
        Dim green As Double
        Dim blue As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double

        ' Only Colors(5) is read and rewritten. Its three components are scaled from 0..255 to
        ' 0..1 before the matrix is applied.
        With color
            x = .Colors(5).Values(0) / 255.0
            y = .Colors(5).Values(1) / 255.0
            z = .Colors(5).Values(2) / 255.0

            ' These coefficients are the standard CIE XYZ to linear RGB matrix. For input
            ' 255,255,255, red = 1.204794, green = 0.948292 and blue = 0.908916 before scaling.
            red = 3.240479 * x - 1.53715 * y - 0.498535 * z
            green = -0.969256 * x + 1.875992 * y + 0.041556 * z
            blue = 0.055648 * x - 0.204043 * y + 1.057311 * z

            ' CShort rounds to the nearest integer, with halves going to even. Continuing the
            ' example, this gives 307, 242 and 232.
            red = CShort(red * 255.0)
            green = CShort(green * 255.0)
            blue = CShort(blue * 255.0)

            ' Components are clamped to 0..255 after rounding. In the example, red 307 becomes
            ' 255, so white comes out as 255,242,232.
            If red > 255.0 Then red = 255.0
            If green > 255.0 Then green = 255.0
            If blue > 255.0 Then blue = 255.0

            If red < 0.0 Then red = 0.0
            If green < 0.0 Then green = 0.0
            If blue < 0.0 Then blue = 0.0

            .Colors(5).Values(0) = CInt(red)
            .Colors(5).Values(1) = CInt(green)
            .Colors(5).Values(2) = CInt(blue)
        End With
    End Sub

    ''' <summary>Stores one symbol under section/key in its serialized form.</summary>
    Public Sub SaveSymbol(ByVal section As String, ByVal key As String, ByVal symbol As ChartStructures.SymbolStructure)
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, section, key, symbol.SerializeToString, True)
    End Sub

    ''' <summary>Reads one stored symbol; a missing entry leaves the parser's default symbol.</summary>
    Public Sub ReadSymbol(ByVal section As String, ByVal key As String, ByRef symbol As ChartStructures.SymbolStructure)
        ' Reads from the same Standard scope that SaveSymbol writes. A missing key passes the
        ' empty default straight to the parser.
        symbol.ParseFromString(DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, section, key, "", 2000))
    End Sub

    ''' <summary>Stores one fill under section/key in its serialized form.</summary>
    Public Sub SaveFill(ByVal section As String, ByVal key As String, ByVal fill As ChartStructures.FillStructure)
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, section, key, fill.Serialize, True)
    End Sub

    ''' <summary>Stores one gradient under section/key in its serialized form.</summary>
    Public Sub SaveGradient(ByVal section As String, ByVal key As String, ByVal gradient As ChartStructures.GradientStructure)
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, section, key, gradient.Serialize, True)
    End Sub

    ''' <summary>A linear gradient fill of the given gradient (for drawing a gradient choice on a button).</summary>
    Public Function ToFillStructure(ByVal gradient As ChartStructures.GradientStructure) As ChartStructures.FillStructure
        Dim fill As ChartStructures.FillStructure
        ' Starts from a white fill so any field not set below has a defined value, then switches
        ' it to a linear gradient brush.
        fill.Initialize(Color.White)
        fill.BrushType = ChartStructures.BrushTypeEnum.LinearGradientBrush
        fill.GradientType = 0
        ' Stores a clone, so later changes to the caller's gradient do not reach the returned
        ' fill.
        fill.Gradient = CType(gradient.Clone, ChartStructures.GradientStructure)
        Return fill
    End Function

    ''' <summary>Stores one line under section/key in its serialized form.</summary>
    Public Sub SaveLine(ByVal section As String, ByVal key As String, ByVal line As ChartStructures.LineStructure)
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, section, key, line.Serialize, True)
    End Sub

    Public Sub LoadLine(ByVal section As String, ByVal key As String, ByRef line As ChartStructures.LineStructure)
        ' Counterpart of SaveLine: the same scope, section and key must be used for the stored
        ' string to be found. A missing entry passes the empty default to Deserialize.
        line.Deserialize(DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, section, key, "", 2000))
    End Sub

    Public Sub LoadFill(ByVal section As String, ByVal key As String, ByRef fill As ChartStructures.FillStructure)
        ' Counterpart of SaveFill, which writes in the same Standard scope. A missing entry passes
        ' the empty default to Deserialize.
        fill.Deserialize(DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, section, key, "", 2000))
    End Sub

End Module
End Namespace
