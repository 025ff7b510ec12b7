''' <summary>
''' Builds the controls for one layout page by filling a caller-supplied items array at fixed slot
''' numbers with the values returned by calls on a shared PanelState. BuildPageLayout handles only
''' pageId 408. It resizes items, adds headings, lists, ranges, check boxes and combo buttons, and
''' calls AddTypeRow eleven times, once for each type index from 1 to 11, to add a repeated row of
''' controls. AddTypeRow writes into the same items array and calls the same panel, so every slot it
''' uses must already exist, which is true once BuildPageLayout has resized items to 237. Panel
''' calls such as Deactivate/Activate, SetRange, SetBounds and PushState/PopState are made between
''' additions, so the order of statements is part of the layout.
''' </summary>
Module LayoutBuilder5

    ''' <summary>
    ''' Adds one row for typeIndex, storing each control in the slot the caller passes in. The first
    ''' row (typeIndex 1) also writes the shared header labels at slots 211–217 and 220–225 and slot
    ''' 76, and gets a plain label where later rows get a combo button. typeIndex must lie between 1
    ''' and 11, because typeNames has entries 0 to 11 and later rows index it directly; a larger
    ''' value throws an index exception.
    ''' </summary>
    Private Sub AddTypeRow(ByVal year1Slot As System.Int32, ByVal year2Slot As System.Int32, ByVal typeSlot As System.Int32, ByVal rangeSlot As System.Int32, ByVal typeIndex As System.Int32, ByVal year4Slot As System.Int32, ByRef _
            items As System.String(), ByRef panel As LabelLayout.PanelState)

        Dim rangeCaption As System.String
        Dim typeCaption As System.String
        Dim typeNames As System.String()
        Dim namePrefix As System.String

        Dim yearOffset As System.Int32 = 3
        Dim typeWidth As System.Int32 = 70
        Dim rowHeight As System.Int32
        Dim titleLeft As System.Int32
        Dim typeLeft As System.Int32
        Dim yearColumn As System.Int32
        Dim rangeLeft As System.Int32
        Dim unitLeft As System.Int32
        Dim yearLeft As System.Int32
        Dim rangeHelpId As System.Int32
        Dim typeHelpId As System.Int32

        Dim yearWidth As System.Int32 = 100
        Dim rangeWidth As System.Int32 = 270
        Dim typeListWidth As System.Int32 = 60

        ' Columns are chained from titleLeft. titleLeft is 32, so typeLeft = 33, yearColumn = 33 +
        ' (70 − 4) = 99, rangeLeft = 99 + (60 + 10) = 169 and unitLeft = 169 + (270 + 5) = 444.
        ' The year buttons share unitLeft.
        titleLeft = 32
        typeLeft = (titleLeft + 1)
        yearColumn = (typeLeft + (typeWidth - 4))
        rangeLeft = (yearColumn + (typeListWidth + 10))
        unitLeft = (rangeLeft + (rangeWidth + 5))
        yearLeft = unitLeft
        rowHeight = 50

        typeHelpId = 3692
        ' The range caption has one string each for typeIndex 1 and 2, and one string for every
        ' index from 3 to 11.
        Select Case typeIndex
            Case 1
                rangeCaption = StringTable.Lookup(37068)
            Case 2
                rangeCaption = StringTable.Lookup(666976)
            Case Else
                rangeCaption = StringTable.Lookup(647975)
        End Select

        ' The header labels go in only once, with the first row. Each group starts with one label
        ' at titleLeft, followed by Deactivate, then the remaining labels at columns 99, 166 and
        ' 444, then Activate, so the Deactivate/Activate calls stay paired.
        If typeIndex = 1 Then
            items(220) = panel.AddLabelTitle("", titleLeft)
            panel.Deactivate()
            items(221) = panel.AddLabelTitle("", yearColumn)
            items(222) = panel.AddLabelTitle("", (rangeLeft - 3))
            items(223) = panel.AddLabelTitle("", unitLeft)
            items(224) = panel.AddLabelTitle(StringTable.Lookup(315051), unitLeft)
            items(225) = panel.AddLabelTitle("", unitLeft)
            panel.Activate()

            items(211) = panel.AddLabelTitle("", titleLeft)
            panel.Deactivate()
            items(212) = panel.AddLabelTitle(StringTable.Lookup(9099), yearColumn)
            items(213) = panel.AddLabelTitle(StringTable.Lookup(772421), (rangeLeft - 3))
            items(214) = panel.AddLabelTitle(StringTable.Lookup(652484), unitLeft)
            items(215) = panel.AddLabelTitle(StringTable.Lookup(730400), unitLeft)
            ' Slot 217 is filled before 216 with the same caption as 215. Both slots end up set.
            items(217) = panel.AddLabelTitle(StringTable.Lookup(730400), unitLeft)
            items(216) = panel.AddLabelTitle(StringTable.Lookup(772444), unitLeft)
            panel.Activate()
        End If

        ' Entry 0 is empty, so typeNames(typeIndex) lines up with the type indexes 1 to 11 used by
        ' the callers.
        typeNames = New String() {"", StringTable.Lookup(772477), StringTable.Lookup(2806), StringTable.Lookup(2786), StringTable.Lookup(2766), StringTable.Lookup(2729), StringTable.Lookup(304859), StringTable.Lookup(232842), StringTable.Lookup(296433), StringTable.Lookup(330309), StringTable.Lookup(296442), StringTable.Lookup(327634)}

        ' typeCaption is read only in the combo branch below, which runs for typeIndex 2 and up.
        ' Indexes 2 and 3 get the first caption and 4 to 11 get the second.
        If typeIndex <= 3 Then
            typeCaption = StringTable.Lookup(20279)
        Else
            typeCaption = StringTable.Lookup(1976)
        End If

        ' Row 1 puts a label at typeLeft and a second label in slot 76 at typeLeft + typeWidth =
        ' 103. Its namePrefix is the same string as typeNames(1). Both branches end with
        ' Deactivate, which the Activate at the end of this method balances.
        If typeIndex = 1 Then
            items(typeSlot) = panel.AddLabel(typeNames(1), typeLeft, 0)
            panel.Deactivate()
            items(76) = panel.AddLabel(StringTable.Lookup(20279), (typeLeft + typeWidth), 0)
            namePrefix = StringTable.Lookup(772477)
        Else
            ' Every later row builds its prefix from a fixed lead string plus its own type name,
            ' so each row's range and year controls get names distinct from the other rows.
            namePrefix = StringTable.Lookup(772492) & typeNames(typeIndex)

            ' The combo's settings list this row's own range and year slot numbers, joined by a
            ' separator string. For the typeIndex 2 call that is 167, 65, 195 and 85, in the order
            ' range, year1, year2, year4. The result is normalised and closed with the same suffix
            ' that BuildPageLayout adds to its check-box criteria.
            Dim typeSettings As System.String = StringTable.Lookup(623154) & panel.NormalizeSelection(rangeSlot.ToString & StringTable.Lookup(78786) & year1Slot.ToString & StringTable.Lookup(78786) & year2Slot.ToString & StringTable.Lookup(78786) & year4Slot.ToString, "") & StringTable.Lookup(320198)
            items(typeSlot) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(320103) & namePrefix & StringTable.Lookup(772501) & typeNames(typeIndex), typeCaption, 75, typeHelpId, typeSettings, typeListWidth, typeLeft, typeWidth)
            panel.Deactivate()
        End If

        ' Row 1 uses a different help id for its range control. All other rows share one help id.
        If typeIndex = 1 Then
            rangeHelpId = 3695
        Else
            rangeHelpId = 3694
        End If

        ' The range control goes at column 169, 270 wide, in the slot the caller passed as
        ' rangeSlot. The caption chosen earlier from typeIndex is used here.
        items(rangeSlot) = panel.AddRange(PASS_15.Enums._RangeType.Corr_GT0_LT1, StringTable.Lookup(320103) & namePrefix & StringTable.Lookup(772544), rangeCaption, 893, rangeHelpId, "", rangeWidth, rangeLeft, 1)

        ' All three year buttons use the same left edge (444), width 100 and yearOffset 3. They
        ' differ only in name suffix, caption, help id and target slot.
        items(year1Slot) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(320103) & namePrefix & StringTable.Lookup(730475), StringTable.Lookup(20279), 1934, 3696, "", yearWidth, yearLeft, yearOffset)

        items(year2Slot) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(320103) & namePrefix & StringTable.Lookup(730541), StringTable.Lookup(1982), 1938, 3409, "", yearWidth, yearLeft, yearOffset)

        items(year4Slot) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(320103) & namePrefix & StringTable.Lookup(772575), StringTable.Lookup(1987), 1937, 3697, "", yearWidth, yearLeft, yearOffset)

        ' Balances the Deactivate made in whichever branch ran above.
        panel.Activate()
    End Sub

    ''' <summary>
    ''' title, itemCount and items are outputs. For any pageId other than 408 nothing is assigned,
    ''' so the caller's values pass through unchanged.
    ''' </summary>
    Public Sub BuildPageLayout(ByRef pageId As System.Int32, ByRef title As System.String, ByRef itemCount As System.Int32, ByRef _
            items As System.String(), ByRef panel As LabelLayout.PanelState)

        Dim leftMargin As System.Int32
        Dim panelWidth As System.Int32
        Dim entryScope As LabelLayout.EntryScope
        Dim rowCaption As System.String
        Dim indicatorText As System.String
        Dim compareText As System.String
        Dim sortText As System.String
        Dim reportSettings As System.String
        Dim reportPrefix As System.String
        Dim compareIndex As System.String
        Dim indicatorIndex As System.String
        Dim compareSortIndex As System.String
        Dim sortSettings As System.String
        Dim indexText As System.String
        Dim compareIndicatorText As System.String
        Dim criteria As System.String
        Dim spacing As System.Int32
        Dim columnLeft As System.Int32
        Dim rowTop As System.Int32
        Dim labelTop As System.Int32
        Dim controlTop As System.Int32
        Dim rowHeight As System.Int32
        Dim controlIds As LabelLayout.ControlIds
        Dim helpId As System.Int32
        Dim listWidth As System.Int32

        Select Case pageId
            Case 408

                title = StringTable.Lookup(596287)
                itemCount = 237

                ' ReDim without Preserve drops any previous contents and gives indices 0 to 237.
                ' That range covers every slot written below, the highest being 225 (written by
                ' AddTypeRow).
                ReDim items(itemCount)
                panel.Add(100, 270, True)
                columnLeft = 157

                rowCaption = StringTable.Lookup(772616)

                items(1) = panel.BuildRow(1, 944, 3690, rowCaption, 155)

                items(14) = panel.BuildHeading(StringTable.Lookup(772661))
                items(10) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 3689, "", 110, 0, columnLeft)

                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(48) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRange(PASS_15.Enums._RangeType.Power, StringTable.Lookup(772684), StringTable.Lookup(559404), 1286, 3703, "", 0, 0, columnLeft)

                items(8) = panel.AddRange(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(772723), StringTable.Lookup(559426), 908, 3691, "", 0, 0, columnLeft)

                ' sortSettings and reportSettings below are built from the same three fragments,
                ' concatenated in different orders, with separator strings from the table between
                ' them.
                sortText = StringTable.Lookup(772752)
                indicatorText = StringTable.Lookup(772853)
                compareText = StringTable.Lookup(772964)
                indexText = StringTable.Lookup(773059) & sortText & indicatorText & compareText
                compareIndicatorText = compareText & indicatorText & StringTable.Lookup(773152)

                sortSettings = StringTable.Lookup(773223) & indexText & StringTable.Lookup(734595) & indexText & StringTable.Lookup(773232) & compareIndicatorText & StringTable.Lookup(734595) & indexText & StringTable.Lookup(773243) & compareIndicatorText & StringTable.Lookup(773243) & compareIndicatorText
                ' Adds a header to the front of sortSettings. It is built the same way as the
                ' indexText pieces but in a different order, so the last line decides what the
                ' string starts with.
                sortSettings = sortText & StringTable.Lookup(773256) & indicatorText & compareText & StringTable.Lookup(734719) & sortSettings

                spacing = 10
                rowTop = 45
                controlTop = (rowTop + spacing)
                labelTop = (rowTop + 32)
                rowHeight = 50
                leftMargin = 80
                panelWidth = 480
                panel.SetRange(45, 105, 200)
                items(40) = panel.BuildHeading(StringTable.Lookup(315051))
                listWidth = 410

                ' The list in slot 2 receives the composed sortSettings string, and the list in
                ' slot 31 below receives reportSettings.
                items(2) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(773307), 1, 2636, 3702, sortSettings, 430, 0, columnLeft)

                items(3) = panel.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(773356), StringTable.Lookup(2002), 351, 3704, "", 270, 0, columnLeft)

                ' Each of the four pieces joined into reportSettings starts with a different pair
                ' of fragments, followed by its own closing string.
                reportPrefix = StringTable.Lookup(773395) & sortText & indicatorText & compareText

                compareIndex = indicatorText & compareText & StringTable.Lookup(773502)

                indicatorIndex = indicatorText & sortText & StringTable.Lookup(773579)
                compareSortIndex = compareText & sortText & StringTable.Lookup(773656)

                reportSettings = reportPrefix & StringTable.Lookup(734595) & compareIndex & StringTable.Lookup(734595) & indicatorIndex & StringTable.Lookup(734595) & compareSortIndex

                reportSettings = compareText & sortText & StringTable.Lookup(773741) & indicatorText & StringTable.Lookup(734719) & reportSettings

                items(31) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(652750), 0, 2634, 3701, reportSettings, 410, 0, columnLeft)

                items(5) = panel.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(773782), StringTable.Lookup(8390), 351, 3699, "", 270, 0, columnLeft)

                items(6) = panel.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(773829), StringTable.Lookup(8390), 351, 3698, "", 270, 0, columnLeft)

                items(7) = panel.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(615740), StringTable.Lookup(24543), 1936, 3700, "", 270, 0, columnLeft)

                ' Seven headings share one caption and fill slots 91 to 97. Slot 97 is written
                ' before 96.
                items(91) = panel.BuildHeading(StringTable.Lookup(773876))
                items(92) = panel.BuildHeading(StringTable.Lookup(773876))
                items(93) = panel.BuildHeading(StringTable.Lookup(773876))
                items(94) = panel.BuildHeading(StringTable.Lookup(773876))
                items(95) = panel.BuildHeading(StringTable.Lookup(773876))
                items(97) = panel.BuildHeading(StringTable.Lookup(773876))
                items(96) = panel.BuildHeading(StringTable.Lookup(773876))

                helpId = 2058

                ' The typeIndex 1 call must run first among these, because it alone writes the
                ' shared header slots. Its arguments put the label in slot 142, the range in slot
                ' 4 and the year buttons in 141, 194 and 84.
                AddTypeRow(&H8D, &HC2, &H8E, 4, 1, &H54, items, panel)
                AddTypeRow(&H41, &HC3, &H8F, &HA7, 2, &H55, items, panel)

                AddTypeRow(&H42, &HC4, &H90, &HB4, 3, &H56, items, panel)

                ' The type slots of the rows for indexes 4 to 8 (73, 74, 75, 77, 78) surround slot
                ' 76, which the first row fills with its extra label.
                AddTypeRow(&H43, &HC5, 73, &HB6, 4, &H57, items, panel)

                AddTypeRow(&H44, &HC6, 74, &HB8, 5, &H58, items, panel)

                ' The check box in slot 107 is added between the rows for type 5 and type 6, so it
                ' falls at that point in the panel's sequence. Its criteria end with the same
                ' suffix used in AddTypeRow's combo settings.
                criteria = panel.NormalizeSelection(StringTable.Lookup(773921), "")
                items(107) = panel.AddCheckBox(StringTable.Lookup(287037), 0, 3693, criteria & StringTable.Lookup(320198), 0)

                AddTypeRow(&H45, &HC7, 75, &HBA, 6, &H59, items, panel)

                AddTypeRow(&H7B, &HC8, 77, &HCE, 7, &H62, items, panel)

                AddTypeRow(&H7C, &HC9, 78, &HCF, 8, &H63, items, panel)

                AddTypeRow(&H7D, &HCA, &H4F, &HD0, 9, &H93, items, panel)

                AddTypeRow(&H7E, &HCC, &H91, &HD1, &HA, &H94, items, panel)

                AddTypeRow(&H7F, &HCD, &H92, &HD2, &HB, &H95, items, panel)

                panel.Add(110, 60)

                items(55) = panel.BuildHeading(StringTable.Lookup(563484))
                ' Slot 203 (hex CB) belongs to this group of check boxes. It lies between the
                ' year2 slots 202 and 204 used by the AddTypeRow calls.
                items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(749810))
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                items(&HCB) = panel.AddCheckBox(StringTable.Lookup(563607), 1, &H838)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                ' The combo in slot 112 (hex 70) is added between Deactivate and Activate, the
                ' same bracketing AddTypeRow uses.
                panel.Deactivate()

                items(&H70) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, &HCD)
                panel.Activate()

                ' Slots 135, 136 and 137 are set on entryScope before it goes to LoadEntryValues
                ' together with items and panel. No other statement in this case writes those
                ' slots.
                entryScope.Slot102 = &H87
                entryScope.Slot104 = &H88
                entryScope.Slot107 = &H89

                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, entryScope, items, panel)

                items(&H8C) = panel.AddDefaultCheckBox()

                items(56) = panel.BuildHeading(StringTable.Lookup(563854))

                ' These seven lists share the last two arguments and differ in caption and in the
                ' third argument (6, 4, 2, 2, 4, 5, 4).
                items(34) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(773960), 6, 234, 1040)

                items(22) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040)

                items(37) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(773991), 2, 234, 1040)

                items(39) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(725551), 2, 234, 1040)

                items(32) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(774016), 4, 234, 1040)

                items(20) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 5, 234, 1040)

                items(33) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(615465), 4, 234, 1040)

                items(57) = panel.BuildHeading(StringTable.Lookup(564143))

                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The control slot numbers run 58, 59 and then 108 to 122. Slot 112 is skipped
                ' because the combo above already holds it.
                controlIds.Slot50 = &H3A
                controlIds.Slot52 = &H3B
                controlIds.Slot53 = &H6C
                controlIds.Slot55 = &H6D
                controlIds.Slot60 = &H6E
                controlIds.Slot61 = &H6F
                controlIds.Slot62 = &H71
                controlIds.Slot63 = &H72
                controlIds.Slot64 = &H73
                controlIds.Slot70 = &H74
                controlIds.Slot71 = &H75
                controlIds.Slot72 = &H76
                controlIds.Slot80 = &H77
                controlIds.Slot81 = &H78
                controlIds.Slot82 = &H79
                controlIds.Slot83 = &H7A

                ' AddStandardRow receives the slot map together with items and panel. All sixteen
                ' slot values fall within the 0..237 range.
                LabelLayout.AddStandardRow(&HA4E, controlIds, items, panel, 195)

                panel.Add(170, 150)

                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(90, 60)

                ' These three lists repeat captions from the earlier group but use a count of 2
                ' and a different last argument.
                items(21) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)

                items(35) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1041)

                items(36) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(615465), 2, 234, 1041)

                items(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' SetBounds(155, 140) is made between PushState and PopState, so the combo buttons
                ' added in between (slots 150–157 and 166) are followed by a return to the state
                ' saved before them.
                panel.PushState()
                panel.SetBounds(155, 140)

                items(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564702), StringTable.Lookup(556297), 942, 1132)

                items(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)

                items(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)

                items(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(615740), StringTable.Lookup(319997), 147, 1132)

                items(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(773829), StringTable.Lookup(774047), 2651, 1132)

                ' Slot 166 (hex A6) is written between 154 and 155. All combo buttons from 150 to
                ' 166 share help id 1132.
                items(&HA6) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(773356), StringTable.Lookup(774052), 2639, 1132)

                items(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774061), StringTable.Lookup(774100), 2640, 1132)

                items(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774109), StringTable.Lookup(774136), 2641, 1132)

                items(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774141), StringTable.Lookup(774168), 2642, 1132)

                panel.PopState()

                ' After PopState, SetRange is called before the second group of combo buttons,
                ' slots 158 to 165, which finish the page.
                panel.SetRange(365, 92, 140)
                items(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774173), StringTable.Lookup(762831), 2643, 1132)

                items(159) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774200), StringTable.Lookup(774227), 2644, 1132)

                items(160) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774232), StringTable.Lookup(774259), 2645, 1132)

                items(161) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774264), StringTable.Lookup(774291), 2646, 1132)

                items(162) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774296), StringTable.Lookup(774323), 2647, 1132)

                items(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774328), StringTable.Lookup(774355), 2648, 1132)

                items(164) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774360), StringTable.Lookup(774387), 2649, 1132)

                items(165) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(774392), StringTable.Lookup(774419), 2650, 1132)
        End Select
    End Sub

End Module
