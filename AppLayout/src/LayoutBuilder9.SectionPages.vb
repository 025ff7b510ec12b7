' Builds the controls for two kinds of pages on a shared panel: a section page for sections 1 to
' 3, and a list page for a numbered section row. Each builder places list boxes, combo boxes, text
' boxes and labels at pixel columns derived from a left margin and fixed widths. It stores the
' name returned by each panel call in controlNames at a fixed base offset plus the section number,
' so different sections fill different slots of the same array. Captions and item lists are built
' by joining StringTable lookups. Both builders bracket groups of additions between
' panel.Deactivate and panel.Activate calls.
Partial Module LayoutBuilder9


    ''' <summary>
    ''' The section number selects one of three sets of lookups. Any other value leaves sectionCode,
    ''' itemPrefix, unitItems and listItems empty, and the controls are still added with those empty
    ''' parts. controlNames must reach index 286 plus section, so section 3 needs at least 290
    ''' entries.
    ''' </summary>
    Private Sub BuildSectionPage(ByVal section As Integer, ByRef panel As LabelLayout.PanelState, ByRef controlNames As String())
        Dim listWidth As Integer
        Dim itemPrefix As String
        Dim unitItems As String = ""
        Dim listItems As String = ""
        itemPrefix = ""
        Dim sectionCode As String = ""
        Select Case section
            Case 1
                sectionCode = StringTable.Lookup(742623)
                itemPrefix = StringTable.Lookup(742930)
                unitItems = StringTable.Lookup(742993)
                ' listItems joins four entries, and each one is preceded by the same itemPrefix.
                listItems = itemPrefix + StringTable.Lookup(743153) + itemPrefix + StringTable.Lookup(743186) + itemPrefix + StringTable.Lookup(743241) + itemPrefix + StringTable.Lookup(743274)
            Case 2
                sectionCode = StringTable.Lookup(742635)
                itemPrefix = StringTable.Lookup(743305)
                unitItems = StringTable.Lookup(743368)
                listItems = itemPrefix + StringTable.Lookup(743526) + itemPrefix + StringTable.Lookup(743559) + itemPrefix + StringTable.Lookup(743614) + itemPrefix + StringTable.Lookup(743647)
            Case 3
                sectionCode = StringTable.Lookup(742647)
                itemPrefix = StringTable.Lookup(743676)
                unitItems = StringTable.Lookup(743739)
                listItems = itemPrefix + StringTable.Lookup(743897) + itemPrefix + StringTable.Lookup(743930) + itemPrefix + StringTable.Lookup(743985) + itemPrefix + StringTable.Lookup(744018)
        End Select
        ' PushState is called once, before any control is added for the section.
        panel.PushState()
        Dim topOffset As Integer, leftMargin As Integer = 45, secondColumn As Integer, thirdColumn As Integer, fourthColumn As Integer
        topOffset = 100
        listWidth = 130
        ' With leftMargin 45, listWidth 130 and topOffset 100, secondColumn is 45+130+100+15 =
        ' 290, thirdColumn is 430 and fourthColumn is 450. Here topOffset also serves as a
        ' horizontal amount.
        secondColumn = leftMargin + listWidth + topOffset + 15
        thirdColumn = secondColumn + 140
        fourthColumn = thirdColumn + 20
        controlNames(166 + section) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744047) + sectionCode + StringTable.Lookup(332088), 0, 730, 1668, listItems, listWidth, leftMargin, topOffset)
        panel.Deactivate()
        controlNames(186 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744122), StringTable.Lookup(37082), 461, 3346, "", 100, secondColumn, 30)
        controlNames(196 + section) = panel.AddTextBox(PASS_15.Enums._ButtonType.MultiLineTextBox, StringTable.Lookup(744139) + sectionCode + StringTable.Lookup(744210), StringTable.Lookup(671645), 3348, 150, secondColumn, 70)
        controlNames(286 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744235), StringTable.Lookup(647975), 1893, 1671, "", 90, thirdColumn, 25)
        controlNames(256 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744252), StringTable.Lookup(744277), 1890, 3347, "", 265, secondColumn, 30)
        panel.Activate()
        ' This list sits at leftMargin + topOffset - 3 = 142. It is added while the panel is
        ' activated, between the two Deactivate groups.
        controlNames(56 + section) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744308), 0, 1809, 3349, unitItems, 73, leftMargin + topOffset - 3, 60)
        panel.Deactivate()
        ' The label sits at secondColumn, 290, ahead of the combo boxes that follow at
        ' secondColumn and thirdColumn.
        controlNames(206 + section) = panel.AddLabel(StringTable.Lookup(744363), secondColumn)
        controlNames(66 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744402), StringTable.Lookup(1976), 1827, 3333, "", 80, secondColumn, 50)
        controlNames(76 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744445), StringTable.Lookup(20279), 1828, 3334, "", 70, thirdColumn, 45)
        controlNames(86 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744484), StringTable.Lookup(1976), 455, 3350, "", 90, secondColumn, 40)
        controlNames(96 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744519), StringTable.Lookup(1982), 455, 3351, "", 70, thirdColumn, 45)
        controlNames(236 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) + sectionCode + StringTable.Lookup(744554), StringTable.Lookup(326682), 1894, 3352, "", 265, secondColumn, 40)
        panel.Activate()
    End Sub

    ''' <summary>
    ''' The section number indexes the 20-entry suffixes array, so it must be 0 to 19. Entry 0 is
    ''' empty, so section 0 gives a row with an empty label. Slots written reach 360 plus section,
    ''' so section 19 needs at least 380 entries in controlNames.
    ''' </summary>
    Private Sub BuildListPage(ByVal section As Integer, ByRef panel As LabelLayout.PanelState, ByRef controlNames As String())
        Dim rangeText As String, endText As String
        Dim suffixes As String() = New String() {"", StringTable.Lookup(744595), StringTable.Lookup(744606), StringTable.Lookup(744617), StringTable.Lookup(744628), StringTable.Lookup(744639), StringTable.Lookup(744650), StringTable.Lookup(744661), StringTable.Lookup(744672), StringTable.Lookup(744683), StringTable.Lookup(744694), StringTable.Lookup(744705) _
            , StringTable.Lookup(744716), StringTable.Lookup(744727), StringTable.Lookup(744738), StringTable.Lookup(744749), StringTable.Lookup(744760), StringTable.Lookup(744771), StringTable.Lookup(744782), StringTable.Lookup(744793)}
        Dim level As Integer = panel.CurrentLevel
        ' For section 2, rangeText is "-342", then a lookup, then "-362", and endText is "-322".
        ' The magnitudes equal the controlNames offsets 340, 360 and 320 plus section used for
        ' this row's controls.
        rangeText = (-340 - section).ToString & StringTable.Lookup(78786) & (-360 - section).ToString
        endText = (-320 - section).ToString
        Dim labelLeft As Integer = 45, listLeft As Integer, comboLeft As Integer, nextLeft As Integer, lastLeft As Integer, listWidth As Integer = 185, tempValue1 As Integer, tempValue2 As Integer
        ' Columns for this row: listLeft is 105, comboLeft is 105+185+14 = 304, nextLeft is 374
        ' and lastLeft is 411.
        listLeft = labelLeft + 60
        comboLeft = listLeft + listWidth + 14
        nextLeft = comboLeft + 70
        lastLeft = nextLeft + 37
        controlNames(260 + section) = panel.AddLabel(suffixes(section), labelLeft)
        panel.Deactivate()
        ' The items of this list are rangeText and endText joined by a looked-up separator.
        controlNames(300 + section) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(320103) + suffixes(section) + StringTable.Lookup(744804), 1, 1816, 3332, rangeText & StringTable.Lookup(34324) & endText, listWidth, listLeft, 3)
        ' This combo box and the next one share comboLeft, 304, and a width of 100.
        controlNames(320 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(320103) + suffixes(section) + StringTable.Lookup(744869), StringTable.Lookup(20279), 739, 3325, "", 100, comboLeft, 1)
        controlNames(340 + section) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(320103) + suffixes(section) + StringTable.Lookup(744940), StringTable.Lookup(37089), 1815, 3326, "", 100, comboLeft, 1)
        ' This list is added with no items and sits at lastLeft, 411.
        controlNames(360 + section) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(320103) + suffixes(section) + StringTable.Lookup(744995), 3, 1814, 3327, "", 85, lastLeft, 20)
        panel.Activate()
    End Sub

End Module
