''' <summary>
''' Builds the control definitions and panel layout for the dialog screens numbered 306 through 310,
''' with 310 as a reduced variant. PopulateLayout is the only public entry point. It sets the
''' caption and maxControl, resizes the caller's array, then works down the screen, storing the
''' string each PanelState builder returns at a fixed control index. AddRangeRow adds one row of
''' name, min, max and units entry boxes per call, and BuildPrefixList supplies the item list for
''' the range button. Every call goes through the one panel passed ByRef, and placement calls such
''' as SetRange, SetBounds, PushState and Add come before the controls they lead, so the call order
''' is kept as written.
''' </summary>
Module ControlBuilder
    ''' <summary>
    ''' Adds one row to the range table: a wide name entry box, then min, max and units entry boxes,
    ''' each stored at the control index the caller passes. The caller must have sized controls to
    ''' hold every index (PopulateLayout ReDims it to 237 first). Only row 1 also adds the column
    ''' header labels, so the rows must be added starting at 1 for the headers to appear once, above
    ''' the first row.
    ''' </summary>
    Private Sub AddRangeRow(ByVal minIndex As Integer, ByVal maxIndex As Integer, ByVal nameIndex As Integer, ByVal rowNumber As Integer, ByVal unitsIndex As Integer, ByVal defaultName As String, ByRef controls() As String, ByRef panel As LabelLayout.PanelState)
        Dim rowText As String
        Dim nameTop As Integer = 34 'Vertical distance between name and numeric entries
        Dim entryTop As Integer = 3 'VERTICAL DISTANCE BETWEEN THE NUMERIC ENTRY AND THE ALPHA BUTTON
        ' minKey is the only key held in a variable. The name, max and units boxes pass their keys
        ' (3401, 3409, 3408) as literals.
        Dim headerLeft As Integer, alphaLeft As Integer, rangeButtonLeft As Integer, maxLeft As Integer, minLeft As Integer, unitsLeft As Integer, minKey As Integer
        Dim numericWidth As Integer = 80 'Width of Numeric entry box
        Dim nameWidth As Integer = 450
        headerLeft = 45 'Horizontal distance between the NAME entry and the beginning of the HEADERS DIVIDING LINE

        rangeButtonLeft = headerLeft + 5 'Horizontal distance from the beginning of the HEADERS DIVIDING LINE to the beginning of the Range Button
        minLeft = headerLeft + 35 'Horizontal distance from the beginning of the HEADERS DIVIDING LINE  to the beginning of the Numeric box that shows the minimum value

        ' With the values above, alphaLeft = 45 + 450 + 42 = 537. That is just past the right end
        ' of the 450-wide name box, which starts at rangeButtonLeft = 50.
        alphaLeft = headerLeft + nameWidth + 42 'Horizontal distance from the beginning of the HEADERS DIVIDING LINE  to the beginning of the alpha field
        maxLeft = alphaLeft 'Horizontal distance from the beginning of the HEADERS DIVIDING LINE  to the beginning of the Numeric box that shows the maximum value
        unitsLeft = 50 'Horizontal distance from the beginning of the HEADERS DIVIDING LINE  to the beginning of the units entry
        minKey = 3405

        ' The row number goes into every caption built below. Row 12, for example, puts "12" into
        ' each of its four captions.
        rowText = rowNumber.ToString
        ' Header labels are placed at headerLeft - 10 = 35, minLeft = 80 and alphaLeft = 537,
        ' passed in the same slot of AddLabelTitle. PopulateLayout repeats the first two labels at
        ' 35 and 80 for its range-limit panel.
        If rowNumber = 1 Then
            controls(61) = panel.AddLabelTitle(StringTable.Lookup(745054), headerLeft - 10)
            'NAMES TEXTBOX
            panel.Deactivate()
            controls(60) = panel.AddLabelTitle(StringTable.Lookup(745067), minLeft) 'TO SHOW THE MIN LABEL
            'UNITS TEXTBOX
            controls(41) = panel.AddLabelTitle(StringTable.Lookup(652484), alphaLeft)
            controls(62) = panel.AddLabelTitle(StringTable.Lookup(730400), alphaLeft) 'UNITS Caption
            controls(53) = panel.AddLabelTitle(StringTable.Lookup(730423), alphaLeft) 'UNITS BUTTON
            panel.Activate()
        End If

        ' The name caption contains the row number twice. Row 3 gives Lookup(745094) & "3" &
        ' Lookup(745113) & "3". The width, left and top go in the last three arguments, here 450,
        ' 50 and 34.
        controls(nameIndex) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(745094) & rowText & StringTable.Lookup(745113) & rowText, _
                defaultName, 893, 3401, "", _
                nameWidth, rangeButtonLeft, nameTop)
        'THE INPUT BOX THAT REPRESENTS THE LOWER CONSTRAIN or min
        panel.Deactivate()
        controls(minIndex) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(745094) & rowText & StringTable.Lookup(730475), StringTable.Lookup(20279), 1934, minKey, "", numericWidth, maxLeft, entryTop)
        'THE INPUT BOX THAT REPRESENTS THE UPPER CONSTRAIN or max
        controls(maxIndex) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(745094) & rowText & StringTable.Lookup(730541), StringTable.Lookup(1982), 1938, 3409, "", numericWidth, maxLeft, entryTop)

        'FOR THE UNITS OF THE NUMERIC RANGE IF ANY
        controls(unitsIndex) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(745094) & rowText & StringTable.Lookup(730506), StringTable.Lookup(1987), 1937, 3408, "", numericWidth, maxLeft, entryTop)
        ' Restores the activated state so the caller's next control is not added inside this row's
        ' bracket.
        panel.Activate()
    End Sub

    ''' <summary>
    ''' Returns an 18-item list of nested prefixes, longest first, joined by Lookup(34324) and ended
    ''' by Lookup(320198). Each item is the first N of the 18 looked-up parts. With three parts A, B
    ''' and C, the same scheme would give "ABC" sep "AB" sep "A" end.
    ''' </summary>
    Private Function BuildPrefixList() As String
        Dim prefix1 As String, prefix2 As String, prefix3 As String, prefix4 As String, prefix5 As String, prefix6 As String, prefix7 As String, prefix8 As String, prefix9 As String, prefix10 As String, prefix11 As String, prefix12 As String, prefix13 As String, prefix14 As String, prefix15 As String, prefix16 As String, prefix17 As String, prefix18 As String
        Dim result As String = ""
        ' The parts are looked up in descending order of key, so part1 comes from the highest key
        ' (745999) and part18 from the lowest (745160). Order matters because part1 starts every
        ' item.
        Dim part18 As String = StringTable.Lookup(745160)
        Dim part17 As String = StringTable.Lookup(745209)
        Dim part16 As String = StringTable.Lookup(745258)
        Dim part15 As String = StringTable.Lookup(745307)
        Dim part14 As String = StringTable.Lookup(745356)
        Dim part13 As String = StringTable.Lookup(745405)
        Dim part12 As String = StringTable.Lookup(745454)
        Dim part11 As String = StringTable.Lookup(745503)
        Dim part10 As String = StringTable.Lookup(745552)
        Dim part9 As String = StringTable.Lookup(745601)
        Dim part8 As String = StringTable.Lookup(745650)
        Dim part7 As String = StringTable.Lookup(745699)
        Dim part6 As String = StringTable.Lookup(745748)
        Dim part5 As String = StringTable.Lookup(745797)
        Dim part4 As String = StringTable.Lookup(745846)
        Dim part3 As String = StringTable.Lookup(745897)
        Dim part2 As String = StringTable.Lookup(745948)
        Dim part1 As String = StringTable.Lookup(745999)

        ' prefixN is always part1 through partN in order. prefix18 holds all parts, and each
        ' shorter prefix drops the last part of the one above it.
        prefix18 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12 & part13 & part14 & part15 & part16 & part17 & part18
        prefix17 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12 & part13 & part14 & part15 & part16 & part17
        prefix16 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12 & part13 & part14 & part15 & part16
        prefix15 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12 & part13 & part14 & part15
        prefix14 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12 & part13 & part14
        prefix13 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12 & part13
        prefix12 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11 & part12
        prefix11 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10 & part11
        prefix10 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9 & part10
        prefix9 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8 & part9
        prefix8 = part1 & part2 & part3 & part4 & part5 & part6 & part7 & part8
        prefix7 = part1 & part2 & part3 & part4 & part5 & part6 & part7
        prefix6 = part1 & part2 & part3 & part4 & part5 & part6
        prefix5 = part1 & part2 & part3 & part4 & part5
        prefix4 = part1 & part2 & part3 & part4
        prefix3 = part1 & part2 & part3
        prefix2 = part1 & part2
        prefix1 = part1

        ' The separator appears 17 times, between the 18 prefixes. The terminator appears only
        ' once, after prefix1, so the list has no trailing separator.
        result = prefix18 & StringTable.Lookup(34324) & prefix17 & StringTable.Lookup(34324) & prefix16 & StringTable.Lookup(34324) & prefix15 & StringTable.Lookup(34324) & prefix14 & StringTable.Lookup(34324) & prefix13 & StringTable.Lookup(34324) & prefix12 & StringTable.Lookup(34324) & prefix11 & StringTable.Lookup(34324) & prefix10 & StringTable.Lookup(34324) & prefix9 & StringTable.Lookup(34324) & prefix8 & StringTable.Lookup(34324) & prefix7 & StringTable.Lookup(34324) & prefix6 & StringTable.Lookup(34324) & prefix5 & StringTable.Lookup(34324) & prefix4 & StringTable.Lookup(34324) & prefix3 & StringTable.Lookup(34324) & prefix2 & StringTable.Lookup(34324) & prefix1 & StringTable.Lookup(320198)

        Return result
    End Function

    ''' <summary>
    ''' Fills controls for the given screenId and reports the caption and the highest control index
    ''' back through the ByRef arguments. Each builder call returns a definition string, which is
    ''' stored at a fixed index. Other code is expected to look those indices up, so renumbering an
    ''' index changes what it refers to.
    ''' </summary>
    Public Sub PopulateLayout(ByRef screenId As Integer, ByRef caption As String, ByRef maxControl As Integer, ByRef controls() As String, ByRef panel As LabelLayout.PanelState)

        'screenId contains the screen's index number.
        'This routine populates the control array with properties that are unique to this dialog.

        'FOR THIS SUBROUTINE:
        'caption = used to pass the Caption of this screen to the dialog menu format
        'maxControl = the maximum control number for this screen.  When you add a control number, you must increment maxControl!
        'controls() = the array of control definitions for this screen
        Dim iconWidth As Integer, fineHeight As Integer, fineIconLeft As Integer, fineLeft As Integer, rangeTop As Integer, entryWidth As Integer, columnLeft As Integer
        Dim regionText As String, prefixList As String, nameList As String, segmentC As String, segmentB As String, segmentA As String, unitList As String, regionList As String
        Dim gap As Integer, colorStyle As Integer, rangeButtonWidth As Integer, Fo_Tp_Tx_Wd As Integer, rowSpacing As Integer, buttonStyle As Integer, buttonHeight As Integer, firstLeft As Integer, iconLeft As Integer, secondLeft As Integer
        Dim rowPos1 As Integer, rowPos2 As Integer, rowPos3 As Integer, rowPos4 As Integer, unitsLeft As Integer, panelTop As Integer, buttonLeft As Integer, colorColumn As Integer, rangeWidth As Integer
        Dim leftColumn1 As Integer, leftColumn2 As Integer, leftColumn3 As Integer, leftColumn4 As Integer, panelWidth As Integer, buttonWidth As Integer
        Dim rowCaption As String

        ' Only ids 306 through 310 are handled. For any other screenId, caption, maxControl and
        ' controls are returned unchanged.
        Select Case screenId

            Case 306 To 310

                ' Screen 310 gets its own caption. Screens 306 through 309 share one caption and,
                ' below, one layout.
                If screenId = 310 Then caption = StringTable.Lookup(746050) Else caption = StringTable.Lookup(746177) 'pass the name of this screen to the dialog menu format
                maxControl = 237  'This is the highest control number for this screen
                ' ReDim without Preserve drops whatever the caller had in controls and leaves
                ' indices 0 through 237, all Nothing. The highest index written below is 237, at
                ' the conversion buttons. A control above 237 needs maxControl raised first, or
                ' the assignment throws IndexOutOfRangeException.
                ReDim controls(maxControl) 'adjust the array to the number of controls of this screen
                ' This is the first panel call, so it comes before any control is built for these
                ' screens.
                panel.Add(100, 270, -2, True)

                ' This width of 60 is passed as the last argument to controls 9 and 8 only.
                Fo_Tp_Tx_Wd = 60 'width of the value display textbox
                ' Screen 310 gets heading 38 only. Indices 1, 48 and 9 stay Nothing for it, which
                ' matters to any code that reads them back.
                If screenId = 310 Then
                    controls(38) = panel.BuildHeading(StringTable.Lookup(746280))
                Else
                    rowCaption = StringTable.Lookup(746323)
                    controls(1) = panel.BuildRow(0, 944, 2003, rowCaption, 150)
                    controls(38) = panel.BuildHeading(StringTable.Lookup(746280))

                    controls(48) = panel.BuildHeading(StringTable.Lookup(746362))

                    controls(9) = panel.AddValueBox(StringTable.Lookup(600758), StringTable.Lookup(559404), 1286, 2747, "", 0, 0, Fo_Tp_Tx_Wd) 'the value textbox
                End If

                ' Control 8 is added for every screen from 306 through 310, after the branch
                ' above.
                controls(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 1029, "", 0, 0, Fo_Tp_Tx_Wd) 'the ABSMIN for the color

                ' Control 163 gets explicit values of 100, 430 and 86 in its last three arguments,
                ' inside its own Deactivate/Activate bracket.
                panel.Deactivate()
                controls(163) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559324), StringTable.Lookup(2041), 888, 2004, "", 100, 430, 86)
                panel.Activate()

                controls(49) = panel.BuildHeading(StringTable.Lookup(746421))

                ' The 18-item nested-prefix list becomes the item list of range button 42, which
                ' is 125 wide (rangeButtonWidth).
                prefixList = BuildPrefixList()
                rangeButtonWidth = 125 'Width of the Range Button
                controls(42) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(66390), 1, 1922, 3099, prefixList, 50, 0, rangeButtonWidth) 'ADD THE RANGE BUTTON
                ' These three looked-up segments are reused in different orders to build both the
                ' names list and the units list.
                segmentA = StringTable.Lookup(746508)
                segmentB = StringTable.Lookup(746672)
                segmentC = StringTable.Lookup(746844)

                'FIRST NAMES
                nameList = StringTable.Lookup(747048) & segmentA & segmentC & segmentB & StringTable.Lookup(734595) & segmentB & segmentC & StringTable.Lookup(747075) & segmentA & segmentC & StringTable.Lookup(747100)
                ' Prepending gives nameList the order A, L(747113), C, B, L(734719), then the
                ' string built on the line above. Segment order differs from unitList, which
                ' begins B, A.
                nameList = segmentA & StringTable.Lookup(747113) & segmentC & segmentB & StringTable.Lookup(734719) & nameList

                ' Only screens 306 through 309 get the names list, so controls(30) stays Nothing
                ' on screen 310. The units list at 31 is added for every screen.
                If screenId <> 310 Then controls(30) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(652750), 0, 1932, 3397, nameList, 170, 0, rangeButtonWidth)    'ADD THE RANGE LIST (OF NAMES)
                'UNITS
                unitList = StringTable.Lookup(747134) & segmentA & segmentC & segmentB & StringTable.Lookup(734595) & segmentC & segmentB & StringTable.Lookup(747173) & segmentC & segmentA & StringTable.Lookup(747206) & segmentB & segmentA & StringTable.Lookup(747241)
                ' As with nameList, the second assignment prepends to the first, so this prefix
                ' leads the units list.
                unitList = segmentB & segmentA & StringTable.Lookup(747113) & segmentC & StringTable.Lookup(734719) & unitList
                controls(31) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(652750), 0, 1933, 3398, unitList, 300, 0, rangeButtonWidth)        'ADD THE RANGE LIST (OF UNITS)
                'first names
                controls(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(747278), StringTable.Lookup(1982), 351, 3406, "", 300, 0, rangeButtonWidth)
                'FIRST UNITS
                controls(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(747311), StringTable.Lookup(1982), 351, 3404, "", 300, 0, rangeButtonWidth)
                'FIRST GROUPS (OF NAMES)
                controls(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(747342), StringTable.Lookup(2002), 1936, 3407, "", 300, 0, rangeButtonWidth)
                'The colored Fine buttons
                buttonWidth = 80
                buttonLeft = 45
                buttonHeight = 30
                panelWidth = 185
                panelTop = 170
                iconWidth = 32
                gap = 5
                firstLeft = 45
                secondLeft = firstLeft + gap
                iconLeft = firstLeft + 32
                unitsLeft = 50
                fineLeft = 165
                fineHeight = 30
                fineIconLeft = fineLeft - iconWidth - 10
                colorStyle = 3
                entryWidth = 80
                columnLeft = 450

                ' SetRange comes before heading 40 and the twenty range rows, so it affects all of
                ' them.
                panel.SetRange(45, 105, 200)
                controls(40) = panel.BuildHeading(StringTable.Lookup(747373))
                colorColumn = 2058 'to set the color column
                ' Twenty rows, numbered 1 through 20. Min indices run 64 to 83 and units indices
                ' run 84 to 103 without gaps. Row 2 alone gets the default name Lookup(750048).
                ' Row 1 also writes header labels 60, 61, 41, 62 and 53 inside AddRangeRow.
                AddRangeRow(64, 194, 4, 1, 84, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(65, 195, 167, 2, 85, StringTable.Lookup(750048), controls, panel)
                AddRangeRow(66, 196, 180, 3, 86, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(67, 197, 182, 4, 87, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(68, 198, 184, 5, 88, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(69, 199, 186, 6, 89, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(70, 200, 188, 7, 90, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(71, 201, 190, 8, 91, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(72, 202, 192, 9, 92, StringTable.Lookup(750021), controls, panel)
                ' From row 10 on, each row's max and name indices form a consecutive pair (204/205
                ' up to 224/225). Index 203 is passed over because it holds a check box added
                ' later.
                AddRangeRow(73, 204, 205, 10, 93, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(74, 206, 207, 11, 94, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(75, 208, 209, 12, 95, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(76, 210, 211, 13, 96, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(77, 212, 213, 14, 97, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(78, 214, 215, 15, 98, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(79, 216, 217, 16, 99, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(80, 218, 219, 17, 100, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(81, 220, 221, 18, 101, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(82, 222, 223, 19, 102, StringTable.Lookup(750021), controls, panel)
                AddRangeRow(83, 224, 225, 20, 103, StringTable.Lookup(750021), controls, panel)

                ' This sub-heading follows the last range row and comes before the saved-state
                ' block below.
                controls(52) = panel.BuildSubHeading(StringTable.Lookup(747460))

                ' PushState is paired with PopState after the third fine button. The
                ' SetBounds(105, 200) in between applies to the fine-button block only.
                panel.PushState()

                panel.SetBounds(105, 200)
                'THE UNCOLORED FINE BUTTONS and PRINT BUTTONS and THEIR ADDITIONAL FUNCTION BUTTON (IF ANY)
                leftColumn1 = 45
                ' Columns 1 and 3 both start at 45, and columns 2 and 4 both sit 185 further right
                ' at 230. The two blocks line up vertically.
                leftColumn2 = leftColumn1 + 185 'left of the SECOND FINE button 230
                leftColumn3 = leftColumn1   'left of the THIRD FINE button 45
                leftColumn4 = leftColumn3 + 185 'left of the FOURTH FINE button
                rowPos1 = 35
                rowPos2 = 90 'top of the THIRD FINE button 90
                ' rowPos3 and rowPos4 lie 305 beyond rowPos1 and rowPos2 (35 + 305 = 340, 90 + 305
                ' = 395). The second block's label pair therefore repeats the first pair's
                ' spacing.
                rowPos3 = 260 + 80 'right of third  340
                rowPos4 = rowPos3 + 55 'left of fourth 395
                buttonStyle = 3

                'THE FIRST UNCOLORED FINE BUTTON
                controls(44) = panel.AddLabelTitle(StringTable.Lookup(288925), rowPos1)
                panel.Deactivate()
                controls(43) = panel.AddLabelTitle(StringTable.Lookup(560566), rowPos2)
                panel.Activate()
                ' List boxes alternate with range boxes. Each range box sits in its own
                ' Deactivate/Activate bracket and is placed at leftColumn2 and rowPos2, while each
                ' list box is placed at leftColumn1 and rowPos1.
                controls(168) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747541), 0, 1940, 3399, "", leftColumn1, rowPos1, buttonStyle)
                panel.Deactivate()
                ' 300 + 7 evaluates to 307, and the 300 + 8 sums below evaluate to 308. They go in
                ' the same argument slot as the keys in other calls.
                controls(162) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 300 + 7, 3400, "", leftColumn2, rowPos2, buttonStyle)
                panel.Activate()
                'THE SECOND FINE BUTTON
                controls(160) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747588), 0, 1941, 3399, "", leftColumn1, rowPos1, buttonStyle)
                panel.Deactivate()
                controls(161) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 300 + 8, 3400, "", leftColumn2, rowPos2, buttonStyle)
                panel.Activate()
                controls(172) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747635), 0, 1942, 3399, "", leftColumn1, rowPos1, buttonStyle)
                'THE THIRD FINE BUTTON
                panel.Deactivate()
                controls(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(9032), 300 + 8, 3400, "", leftColumn2, rowPos2, buttonStyle)
                panel.Activate()
                ' Restores the state saved before SetBounds(105, 200), before SetRange sets up the
                ' print block.
                panel.PopState()

                ' The third argument is leftColumn1, which is 45.
                panel.SetRange(3, 356, leftColumn1)
                'THE UNCOLORED FINE PRINT BUTTONS
                controls(45) = panel.AddLabelTitle(StringTable.Lookup(288925), rowPos3)
                panel.Deactivate()
                controls(104) = panel.AddLabelTitle(StringTable.Lookup(560566), rowPos4)
                panel.Activate()
                controls(169) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747682), 0, 1943, 3399, "", leftColumn3, rowPos3, buttonStyle)
                'UNITS
                panel.Deactivate()
                controls(164) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(9032), 300 + 8, 3400, "", leftColumn4, rowPos4, buttonStyle)
                panel.Activate()
                controls(170) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747729), 0, 1944, 3399, "", leftColumn3, rowPos3, buttonStyle)
                panel.Deactivate()
                controls(165) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(747776), StringTable.Lookup(9032), 300 + 7, 3400, "", leftColumn4, rowPos4, buttonStyle)
                panel.Activate()
                controls(171) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747831), 0, 1945, 3400, "", leftColumn3, rowPos3, buttonStyle)
                panel.Deactivate()
                controls(152) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(747878), StringTable.Lookup(9032), 300 + 7, 3400, "", leftColumn4, rowPos4, buttonStyle)
                panel.Activate()

                ' These twelve indices are exactly the list and range boxes built in the two
                ' blocks above, in the order they were created. The labels 44, 43, 45 and 104 are
                ' not included. Any fine button added above needs its index added here in the same
                ' position.
                panel.AddRow(New Integer() {168, 162, 160, 161, 172, 3, 169, 164, 170, 165, 171, 152})

                'END OF THE 8-PANEL FINE
                '9th panel or RANGE LIMITS
                rowSpacing = 35 'the top down distance between TWO adjacent BUTTONS
                rangeWidth = 245
                columnLeft = 450
                rangeTop = 50
                ' This overrides the 35 assigned above, so every range-limit entry box below
                ' receives 34 in its last argument.
                rowSpacing = 35 - 1
                'here we add the 9th panel heading and subject frame
                controls(62 + 0 + 57 + 74) = panel.BuildHeading(StringTable.Lookup(747933))

                regionText = StringTable.Lookup(747966)
                ' regionText appears three times, each followed by a different looked-up suffix,
                ' giving the list box three related items.
                regionList = regionText & StringTable.Lookup(734719) & regionText & StringTable.Lookup(748184) & regionText & StringTable.Lookup(748201)
                controls(106) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(748218), 0, 1935, 3403, regionList, 390, 35, 180)

                ' Control 107 uses the same default text and keys (892, 3402) as the twenty
                ' range-limit boxes below.
                controls(107) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748275), StringTable.Lookup(750021), 892, 3402, "", 390, 35, 180)

                ' This repeats row 1's first two header labels, with the same lookups and the same
                ' positions 35 and 80 that AddRangeRow derives from headerLeft - 10 and minLeft.
                controls(63) = panel.AddLabelTitle(StringTable.Lookup(745054), 35)

                panel.Deactivate()
                controls(105) = panel.AddLabelTitle(StringTable.Lookup(745067), 80)

                panel.Activate()

                ' Twenty entry boxes share one default, the same keys and one placement, and
                ' differ only in caption and index. Indices 166 and 179 to 191 are odd and fall
                ' between the name indices used by range rows 2 to 9 (167, 180, 182 … 192), so no
                ' slot is written twice.
                controls(2) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748328), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(166) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748397), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(179) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748466), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(181) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748535), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(183) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748604), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(185) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748673), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)

                controls(187) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748742), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(189) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748811), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)

                controls(191) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748880), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                'the maxes, so as to generate final error messages
                controls(226) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(748949), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(227) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749022), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(228) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749095), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(229) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749168), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(230) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749241), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)

                controls(231) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749314), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(232) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749387), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(233) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749460), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)

                controls(234) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749533), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(235) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749606), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)
                controls(236) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(749679), StringTable.Lookup(750021), 892, 3402, "", columnLeft, rangeTop, rowSpacing)

                ' Starts the lower part of the screen. Everything below is added after the
                ' range-limit panel.
                panel.Add(180, 120)
                'NOW WE SKIP TO THE BOTTOM PART OF THE SCREEN THAT MAY BE SCROLLED LATER ON

                controls(50) = panel.BuildHeading(StringTable.Lookup(563228))
                ' Control 153 passes 100, 0 and 173 in the same three trailing slots that other
                ' entry boxes use for placement.
                controls(153) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563294), StringTable.Lookup(749752), 904, 2025, "", 100, 0, 173)
                panel.Add(170, 60)
                controls(55) = panel.BuildHeading(StringTable.Lookup(563484))
                ' This is the first of two splits on the screen id. Both branches add check boxes
                ' 47, 203 and 46, with the same lookups and keys.
                Select Case screenId
                    Case 310
                        ' Screen 310 adds only four check boxes here. Indices 11, 178, 28 and 112
                        ' stay Nothing for it.
                        controls(173) = panel.AddCheckBox(StringTable.Lookup(616880), 1, 1032)
                        controls(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450)

                        controls(203) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                        controls(46) = panel.AddCheckBox(StringTable.Lookup(749771), 1, 1032) 'TEXT FRAME FOR THE NAME OF NONFORMULA INPUTS

                    Case Else
                        ' Controls 11 and 28 pass an extra looked-up string as a fourth argument,
                        ' which no other check box here does.
                        controls(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(749810))
                        controls(178) = panel.AddCheckBox(StringTable.Lookup(749835), 1, 1032)
                        controls(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                        controls(203) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                        controls(46) = panel.AddCheckBox(StringTable.Lookup(749771), 1, 1032) 'TEXT FRAME FOR THE NAME OF NONFORMULA INPUTS
                        controls(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                        panel.Deactivate()
                        'MAIN TEXT INPUT BOX
                        controls(112) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                        panel.Activate()

                        ' Ids 135, 136 and 137 are not written directly anywhere in this routine.
                        ' LoadEntryValues receives them together with controls and panel.
                        Dim entries As New LabelLayout.EntryScope
                        entries.Slot102 = 135
                        entries.Slot104 = 136
                        entries.Slot107 = 137
                        LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, entries, controls, panel)

                End Select

                ' Control 140 is added for every screen, after the branch closes.
                controls(140) = panel.AddDefaultCheckBox()
                controls(56) = panel.BuildHeading(StringTable.Lookup(563854))
                ' All seven list boxes pass 234. They split into a 1040 group (20, 32, 33) and a
                ' 1042 group (22, 34, 35, 36).
                controls(20) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 3, 234, 1040)
                controls(32) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                controls(33) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(749934), 1, 234, 1040)
                controls(22) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565440), 1, 234, 1042)
                controls(34) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(656983), 1, 234, 1042)

                controls(35) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(749951), 1, 234, 1042)
                controls(36) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(749998), 1, 234, 1042)

                controls(57) = panel.BuildHeading(StringTable.Lookup(564143))
                ' 2 ^ 3 * 10 evaluates to 80. The ^ operator yields a Double, so the value is 80.0
                ' before it is passed.
                controls(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 2 ^ 3 * 10)

                ' This second split decides the section after the text box. Screen 310 builds its
                ' own headings at 58 and 59, while the other screens hand those two ids to
                ' AddStandardRow.
                Select Case screenId
                    Case 310
                        panel.Add(170, 195)
                        controls(58) = panel.BuildHeading(StringTable.Lookup(617222))
                        controls(174) = panel.AddCheckBox(StringTable.Lookup(654284), 1, 1032)

                        ' ScatterPlotButton takes no arguments. Its result goes to index 17 like
                        ' any other definition.
                        controls(17) = panel.ScatterPlotButton()

                        panel.Deactivate()
                        ' 2 * 83 evaluates to 166 and is passed as the fourth argument.
                        controls(25) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 2 * 83)
                        panel.Activate()

                        controls(59) = panel.BuildHeading(StringTable.Lookup(321322))
                        controls(15) = panel.AddLabel(StringTable.Lookup(605984))
                        panel.Deactivate()
                        ' The position is derived from the panel's Indent plus Margin, less 3,
                        ' instead of being a literal.
                        controls(27) = panel.AddLabel(StringTable.Lookup(606033), panel.Indent + panel.Margin - 3)
                        panel.Activate()

                        controls(23) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(606099), 0, 1939, 1043)
                        controls(24) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(606175), 0, 1939, 1044)

                    Case Else
                        ' The fifteen ids 58, 59, 108 to 111 and 113 to 122 are handed to
                        ' AddStandardRow. Id 112 is left out because the main text box above
                        ' occupies it.
                        Dim slots As New LabelLayout.ControlIds
                        slots.Slot50 = 58
                        slots.Slot52 = 59
                        slots.Slot53 = 108
                        slots.Slot55 = 109
                        slots.Slot60 = 110
                        slots.Slot61 = 111
                        slots.Slot62 = 113
                        slots.Slot63 = 114
                        slots.Slot64 = 115
                        slots.Slot70 = 116
                        slots.Slot71 = 117
                        slots.Slot72 = 118
                        slots.Slot80 = 119
                        slots.Slot81 = 120
                        slots.Slot82 = 121
                        slots.Slot83 = 122

                        ' 230 - 35 evaluates to 195 and is passed as the last argument.
                        LabelLayout.AddStandardRow(2014, slots, controls, panel, 230 - 35)
                End Select

                'Textboxes on the bottom reserved for unit conversions
                panel.Add(170, 150)
                controls(18) = panel.BuildHeading(StringTable.Lookup(564322))

                ' These bounds are set before list box 21 is added.
                panel.SetBounds(90, 60) 'Raised buttons
                controls(21) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595603), 2, 234, 1041)


                controls(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' The state is saved before SetBounds(145, 140) takes effect for the conversion
                ' entry boxes below.
                panel.PushState()

                panel.SetBounds(145, 140)
                'DEFINE THE PREDEFINED CONVERSION BUTTONS
                controls(150) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564702), StringTable.Lookup(556297), 942, 1132)
                ' 300 - 153 evaluates to 147. Index 237 equals maxControl, so it is the last index
                ' the ReDim allows.
                controls(237) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(615740), StringTable.Lookup(319997), 300 - 153, 1132) 'add the coefficients of performance
                controls(154) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                controls(157) = panel.AddEntryBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
        End Select

    End Sub

End Module
