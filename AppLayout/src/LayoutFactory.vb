''' <summary>
''' Builds a panel's control layout for layout identifiers 300 to 304 and returns a title, a slot
''' count and an array of the strings the panel returns for each control, each stored at a fixed
''' slot index. PopulateLayout drives the whole process. It resizes the items array, then adds
''' headings, boxes and labels to the shared PanelState in a fixed order, calling AddEntryRow twenty
''' times for numbered rows and BuildTermList once for the content of one list box. Layout 300 takes
''' different branches from 301 to 304 at a few points, so each group leaves some slots filled and
''' others as Nothing. Every Deactivate call is matched by an Activate before the next section. Slot
''' numbers interleave between sections, so a new control needs an index no other call writes.
''' </summary>
Module LayoutFactory
    ''' <summary>
    ''' Adds numbered row entryNumber. It adds one wide combo box stored in nameSlot, then three
    ''' narrow ones stored in valueSlot, lowSlot and highSlot. The parameter order differs from the
    ''' order the boxes are added. items must already reach every slot passed and also slots 41, 53,
    ''' 60, 61 and 62. PopulateLayout does this by redimensioning it to 0 to 237 before its first
    ''' call.
    ''' </summary>
    Private Sub AddEntryRow(ByVal valueSlot As Integer, ByVal lowSlot As Integer, ByVal nameSlot As Integer, ByVal entryNumber As Integer, ByVal highSlot As Integer, ByVal defaultName As String, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        Dim xBtn As String
        Dim xOffX As Integer = 34
        Dim xOffY As Integer = 3
        Const C_EDIT_WIDTH As Integer = 80
        Const C_LINE_WIDTH As Integer = 450
        Const C_COMBO_LEFT_MARGIN As Integer = 5
        Const C_LABEL_LEFT_MARGIN As Integer = 35

        Dim yPosEdit As Integer
        Dim xPosDDLeft As Integer
        Dim xPosCombo As Integer
        Dim yPosDD As Integer
        Dim yPosLabel As Integer
        Dim xPosDDRight As Integer

        Dim iDD2 As Integer

        ' Worked values: xPosCombo = 45 + 5 = 50, yPosLabel = 45 + 35 = 80, and xPosDDRight = 45 +
        ' 450 + 42 = 537. yPosEdit and yPosDD both copy 537, so the last three header labels and
        ' all three narrow combo boxes receive the same position argument.
        xPosDDLeft = 45
        xPosCombo = xPosDDLeft + C_COMBO_LEFT_MARGIN
        yPosLabel = xPosDDLeft + C_LABEL_LEFT_MARGIN
        xPosDDRight = xPosDDLeft + C_LINE_WIDTH + 42
        yPosEdit = xPosDDRight
        yPosDD = xPosDDRight
        iDD2 = 3405
        ' The entry number as text is built into every caption below. For entryNumber 7 the name
        ' caption is Lookup(745094) & "7" & Lookup(745113) & "7", with the number appearing twice.
        xBtn = CStr(entryNumber)

        ' The header labels are added only on the call with entryNumber 1, ahead of that row's
        ' boxes, so they appear once above the whole table. The first label sits at 45 - 10 = 35
        ' and the rest follow inside a Deactivate/Activate bracket at 80 and 537.
        If entryNumber = 1 Then
            items(61) = panel.AddLabelTitle(ResourceStrings.Lookup(745054), xPosDDLeft - 10)
            panel.Deactivate()
            items(60) = panel.AddLabelTitle(ResourceStrings.Lookup(745067), yPosLabel)
            items(41) = panel.AddLabelTitle(ResourceStrings.Lookup(652484), yPosEdit)
            items(62) = panel.AddLabelTitle(ResourceStrings.Lookup(730400), yPosDD)
            items(53) = panel.AddLabelTitle(ResourceStrings.Lookup(730423), yPosDD)
            panel.Activate()
        End If

        ' The name box gets width 450, position 50 and offset 34. PopulateLayout later passes
        ' these same three values to its twenty stand-alone combo boxes through i_3401CS, i_3401lf
        ' and i_5673C.
        items(nameSlot) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(745094) & xBtn & ResourceStrings.Lookup(745113) & xBtn, defaultName, 893, 3401, "", C_LINE_WIDTH, xPosCombo, xOffX)
        ' The three narrow boxes are added inside one Deactivate/Activate bracket following the
        ' name box. Activate has to come after the last of them so the bracket is closed before
        ' the next row starts.
        panel.Deactivate()
        ' All three narrow boxes are 80 wide at 537 with offset 3. The value box passes iDD2
        ' (3405), while the low and high boxes pass 3409 and 3408.
        items(valueSlot) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(745094) & xBtn & ResourceStrings.Lookup(730475), ResourceStrings.Lookup(20279), 1934, iDD2, "", C_EDIT_WIDTH, yPosDD, xOffY)
        items(lowSlot) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(745094) & xBtn & ResourceStrings.Lookup(730541), ResourceStrings.Lookup(1982), 1938, 3409, "", C_EDIT_WIDTH, yPosDD, xOffY)
        items(highSlot) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(745094) & xBtn & ResourceStrings.Lookup(730506), ResourceStrings.Lookup(1987), 1937, 3408, "", C_EDIT_WIDTH, yPosDD, xOffY)

        panel.Activate()

    End Sub

    ''' <summary>
    ''' Returns eighteen strings joined by the separator from Lookup(34324) and closed by
    ''' Lookup(320198). Each string begins with iSum5. Set 0 appends all seventeen parts in the
    ''' order F, S, T through AH, and each later set drops the final part of the one before it. So
    ''' set 16 is iSum5 &amp; F and set 17 is iSum5 alone, with the longest string coming first.
    ''' </summary>
    Private Function BuildTermList() As String
        Dim i_3401F As String
        Dim i_3401S As String
        Dim i_3401T As String
        Dim i_3401U As String
        Dim i_3401V As String
        Dim i_3401W As String
        Dim i_3401X As String
        Dim i_3401Y As String
        Dim i_3401Z As String
        Dim i_3401AA As String
        Dim i_3401AB As String
        Dim i_3401AC As String
        Dim i_3401AD As String
        Dim i_3401AE As String
        Dim i_3401AF As String
        Dim i_3401AG As String
        Dim i_3401AH As String

        Dim sAdd As String

        sAdd = ""

        i_3401AH = ResourceStrings.Lookup(745160)
        i_3401AG = ResourceStrings.Lookup(745209)
        i_3401AF = ResourceStrings.Lookup(745258)
        i_3401AE = ResourceStrings.Lookup(745307)
        i_3401AD = ResourceStrings.Lookup(745356)
        i_3401AC = ResourceStrings.Lookup(745405)
        i_3401AB = ResourceStrings.Lookup(745454)
        i_3401AA = ResourceStrings.Lookup(745503)
        i_3401Z = ResourceStrings.Lookup(745552)
        i_3401Y = ResourceStrings.Lookup(745601)
        i_3401X = ResourceStrings.Lookup(745650)
        i_3401W = ResourceStrings.Lookup(745699)
        i_3401V = ResourceStrings.Lookup(745748)
        i_3401U = ResourceStrings.Lookup(745797)
        i_3401T = ResourceStrings.Lookup(745846)
        i_3401S = ResourceStrings.Lookup(745897)
        i_3401F = ResourceStrings.Lookup(745948)
        Dim iSum5 As String = ResourceStrings.Lookup(745999)

        ' Each set equals the previous one minus its last term. A new term keeps this pattern only
        ' if it is appended to set 0 and the sets are extended by one.
        Dim i_3401fxSet0 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB & i_3401AC & i_3401AD & i_3401AE & i_3401AF & i_3401AG & i_3401AH
        Dim i_3401fxSet1 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB & i_3401AC & i_3401AD & i_3401AE & i_3401AF & i_3401AG
        Dim i_3401fxSet2 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB & i_3401AC & i_3401AD & i_3401AE & i_3401AF
        Dim i_3401fxSet3 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB & i_3401AC & i_3401AD & i_3401AE
        Dim i_3401fxSet4 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB & i_3401AC & i_3401AD
        Dim i_3401fxSet5 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB & i_3401AC
        Dim i_3401fxSet6 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA & i_3401AB
        Dim i_3401fxSet7 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z & i_3401AA
        Dim i_3401fxSet8 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y & i_3401Z
        Dim i_3401fxSet9 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X & i_3401Y
        Dim i_3401fxSet10 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W & i_3401X
        Dim i_3401fxSet11 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V & i_3401W
        Dim i_3401fxSet12 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U & i_3401V
        Dim i_3401fxSet13 As String = iSum5 & i_3401F & i_3401S & i_3401T & i_3401U
        Dim i_3401fxSet14 As String = iSum5 & i_3401F & i_3401S & i_3401T
        Dim i_3401fxSet15 As String = iSum5 & i_3401F & i_3401S
        Dim i_3401fxSet16 As String = iSum5 & i_3401F
        Dim i_3401fxSet17 As String = iSum5

        ' There are seventeen separators between the eighteen sets, and none after set 17;
        ' Lookup(320198) closes the string instead.
        sAdd = i_3401fxSet0 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet1 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet2 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet3 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet4 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet5 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet6 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet7 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet8 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet9 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet10 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet11 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet12 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet13 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet14 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet15 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet16 &
        ResourceStrings.Lookup(34324) &
        i_3401fxSet17 &
        ResourceStrings.Lookup(320198)
        ' Assigning to the function name sets the return value.
        BuildTermList = sAdd
    End Function

    ''' <summary>
    ''' layoutId is only read, even though it is passed ByRef. title, entryCount and items are
    ''' written as outputs only inside the handled range.
    ''' </summary>
    Public Sub PopulateLayout(ByRef layoutId As Integer, ByRef title As String, ByRef entryCount As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        ' Only study types 300 to 304 are handled. Any other value returns with title, entryCount
        ' and items unchanged.
        Select Case layoutId
            Case 300, 301, 302, 303, 304

                ' Layout 300 gets the title from Lookup(746050); 301 to 304 share Lookup(746177).
                Select Case layoutId
                    Case 300
                        title = ResourceStrings.Lookup(746050)
                    Case Else
                        title = ResourceStrings.Lookup(746177)
                End Select

                ' This must be at least the highest slot written below, which is 237 at the combo
                ' box near the end. ReDim gives indices 0 to 237, and without Preserve it drops
                ' whatever the caller had in items.
                entryCount = 237
                ReDim items(entryCount)

                panel.Add(100, 270, -2, True)
                ' xH (60) is the last argument for both edit box 9 and range box 8, so both use
                ' the same value.
                Dim xH As Integer = 60
                ' For layout 300 only heading 38 is added. Slots 1, 48 and 9 therefore stay
                ' Nothing from the ReDim, and callers must tolerate that.
                Select Case layoutId
                    Case 300
                        items(38) = panel.BuildHeading(ResourceStrings.Lookup(746280))
                    Case Else
                        Dim i_3401C As String
                        i_3401C = ResourceStrings.Lookup(746323)
                        items(1) = panel.BuildRow(0, 944, 2003, i_3401C, 150)
                        items(38) = panel.BuildHeading(ResourceStrings.Lookup(746280))
                        items(48) = panel.BuildHeading(ResourceStrings.Lookup(746362))
                        items(9) = panel.AddEditBox(ResourceStrings.Lookup(600758), ResourceStrings.Lookup(559404), 1286, 2747, "", 0, 0, xH)
                End Select
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 908, 1029, "", 0, 0, xH)

                panel.Deactivate()
                ' Combo 163 is bracketed by Deactivate/Activate right after range box 8, which is
                ' added for every layout.
                items(163) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559324), ResourceStrings.Lookup(2041), 888, 2004, "", 100, 430, 86)
                panel.Activate()

                items(49) = panel.BuildHeading(ResourceStrings.Lookup(746421))
                ' The list content is rebuilt on each call. List box 42 passes 1 as its third
                ' argument, while list boxes 30 and 31 pass 0.
                Dim iLists As String = BuildTermList()

                ' 125 is the last argument shared by list boxes 42, 30 and 31 and range boxes 5, 6
                ' and 7.
                Dim iPosNameTerms As Integer = 125
                items(42) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(66390), 1, 1922, 3099, iLists, 50, 0, iPosNameTerms)

                ' The three pieces ic01, ic11 and ic21 are concatenated in different orders to
                ' form list contents. The order itself defines each list, so rearranging a
                ' concatenation changes what the list holds.
                Dim ic01 As String = ResourceStrings.Lookup(746508)
                Dim ic11 As String = ResourceStrings.Lookup(746672)
                Dim ic21 As String = ResourceStrings.Lookup(746844)
                Dim i_3401S8 As String
                ' ic01 appears twice, ic21 three times and ic11 twice, separated by three further
                ' lookups. islr then prefixes ic01, a lookup, ic21, ic11 and Lookup(734719) to it.
                i_3401S8 = ResourceStrings.Lookup(747048) &
               ic01 &
               ic21 &
               ic11 &
               ResourceStrings.Lookup(734595) &
               ic11 &
               ic21 &
               ResourceStrings.Lookup(747075) &
               ic01 &
               ic21 &
               ResourceStrings.Lookup(747100)

                Dim islr As String
                islr = ic01 &
                ResourceStrings.Lookup(747113) &
                ic21 &
                ic11 &
                ResourceStrings.Lookup(734719) &
                i_3401S8

                ' islr reaches the panel only here. For layout 300, slot 30 stays Nothing.
                If layoutId <> 300 Then
                    items(30) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1932, 3397, islr, 170, 0, iPosNameTerms)
                End If

                Dim ie3 As String

                ' ie3 feeds list box 31, which every layout gets. iStraments1 opens with ic11 &
                ' ic01, where islr opens with ic01, so the two lists start differently.
                ie3 = ResourceStrings.Lookup(747134) &
                ic01 &
                ic21 &
                ic11 &
                ResourceStrings.Lookup(734595) &
                ic21 &
                ic11 &
                ResourceStrings.Lookup(747173) &
                ic21 &
                ic01 &
                ResourceStrings.Lookup(747206) &
                ic11 &
                ic01 &
                ResourceStrings.Lookup(747241)

                Dim iStraments1 As String
                iStraments1 = ic11 &
                ic01 &
                ResourceStrings.Lookup(747113) &
                ic21 &
                ResourceStrings.Lookup(734719) &
                ie3
                ' List boxes 30 and 31 share the caption Lookup(652750) and the third argument 0.
                ' They differ in content and in the 170 and 300 arguments.
                items(31) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1933, 3398, iStraments1, 300, 0, iPosNameTerms)
                ' Range boxes 5 and 6 are both NGroup with 351 and the same default, differing
                ' only in 3406 and 3404. Range box 7 uses N_GE3 with 1936.
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(747278), ResourceStrings.Lookup(1982), 351, 3406, "", 300, 0, iPosNameTerms)
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(747311), ResourceStrings.Lookup(1982), 351, 3404, "", 300, 0, iPosNameTerms)
                items(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(747342), ResourceStrings.Lookup(2002), 1936, 3407, "", 300, 0, iPosNameTerms)

                Const i_4567I4 As Integer = 80
                Const i_3401BDet As Integer = 45
                Const i_3401Ac As Integer = 30
                Const i_3401AdT As Integer = 185
                Const i_3401AeA As Integer = 170
                Const i_5673BB As Integer = 32
                Const i_3401lJ As Integer = 5
                Const i_3401ATableTopLeft As Integer = 45
                Const i_3401ATableTopRight As Integer = i_3401ATableTopLeft + 32
                Const i_3401AmH As Integer = 50
                Const i_3401AsumNameCombo As Integer = 165
                Const i_3401Ac_ As Integer = 30
                Const i_3401AssNameCombo As Integer = i_3401AsumNameCombo - i_5673BB - 10
                Const i_3401Atl As Integer = 3
                Const i_3401AswY As Integer = 80
                Const i_3401AswS As Integer = 450

                ' SetRange receives 45, then 32 + 73 = 105, then 200.
                panel.SetRange(i_3401ATableTopLeft, i_5673BB + 73, 200)

                items(40) = panel.BuildHeading(ResourceStrings.Lookup(747373))

                ' Arguments run value, low, name, entry, high. Value slots run 64 to 83 and high
                ' slots 84 to 103. Entry 1 names slot 4, entry 2 names slot 167, and entries 3 to
                ' 9 use names 180 to 192 in steps of 2 with lows 194 to 202. Low slot 203 is
                ' skipped because the check boxes added later write to it.
                AddEntryRow(64, 194, 4, 1, 84, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(65, 195, 167, 2, 85, ResourceStrings.Lookup(747433), items, panel)
                AddEntryRow(66, 196, 180, 3, 86, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(67, 197, 182, 4, 87, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(68, 198, 184, 5, 88, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(69, 199, 186, 6, 89, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(70, 200, 188, 7, 90, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(71, 201, 190, 8, 91, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(72, 202, 192, 9, 92, ResourceStrings.Lookup(747406), items, panel)
                ' Entries 10 to 20 take low/name pairs 204/205 through 224/225. Entry 2 is the
                ' only row whose default name is Lookup(747433).
                AddEntryRow(73, 204, 205, 10, 93, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(74, 206, 207, 11, 94, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(75, 208, 209, 12, 95, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(76, 210, 211, 13, 96, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(77, 212, 213, 14, 97, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(78, 214, 215, 15, 98, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(79, 216, 217, 16, 99, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(80, 218, 219, 17, 100, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(81, 220, 221, 18, 101, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(82, 222, 223, 19, 102, ResourceStrings.Lookup(747406), items, panel)
                AddEntryRow(83, 224, 225, 20, 103, ResourceStrings.Lookup(747406), items, panel)

                items(52) = panel.BuildSubHeading(ResourceStrings.Lookup(747460))

                ' PushState saves the panel state before SetBounds(105, 200). PopState restores
                ' it, so only the first group of three pairs is laid out under those bounds.
                panel.PushState()
                panel.SetBounds(105, 200)

                Dim iL11 As Integer
                Dim iL12 As Integer
                Dim iL13 As Integer
                Dim iL14 As Integer
                Const iluY As Integer = 35
                Const iluR As Integer = 90
                Const iluW As Integer = 340
                Const iluS As Integer = 395
                Const iSteps As Integer = 3

                ' Both groups use 45 and 230 for their boxes. They differ only in the position
                ' values 35/90 versus 340/395.
                iL11 = 45
                iL12 = 230
                iL13 = 45
                iL14 = 230

                ' List boxes below pass iluY (35) and range boxes pass iluR (90), the same values
                ' as titles 44 and 43. The second group repeats both caption lookups at 340 and
                ' 395.
                items(44) = panel.AddLabelTitle(ResourceStrings.Lookup(288925), iluY)
                panel.Deactivate()
                items(43) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), iluR)
                panel.Activate()

                ' Each pair is a list box followed by an Unbounded range box inside a
                ' Deactivate/Activate bracket, all with iSteps 3.
                items(160) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(747541), 0, 1927, 3399, "", iL11, iluY, iSteps)
                panel.Deactivate()
                items(161) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560859), ResourceStrings.Lookup(20279), 308, 3400, "", iL12, iluR, iSteps)
                panel.Activate()

                items(172) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(747588), 0, 1928, 3399, "", iL11, iluY, iSteps)
                panel.Deactivate()
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560984), ResourceStrings.Lookup(9032), 308, 3400, "", iL12, iluR, iSteps)
                panel.Activate()

                items(169) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(747635), 0, 1929, 3399, "", iL11, iluY, iSteps)
                panel.Deactivate()
                items(164) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(561109), ResourceStrings.Lookup(9032), 308, 3400, "", iL12, iluR, iSteps)
                panel.Activate()

                panel.PopState()
                ' The third argument is iL11, which is 45.
                panel.SetRange(i_3401Atl, 356, iL11)

                items(45) = panel.AddLabelTitle(ResourceStrings.Lookup(288925), iluW)
                panel.Deactivate()
                items(104) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), iluS)
                panel.Activate()

                items(170) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(747682), 0, 1930, 3399, "", iL13, iluW, iSteps)
                panel.Deactivate()
                ' Range boxes in this second group pass 307, where the first group passed 308.
                items(165) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(604807), ResourceStrings.Lookup(9032), 307, 3400, "", iL14, iluS, iSteps)
                panel.Activate()

                items(171) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(747729), 0, 1931, 3400, "", iL13, iluW, iSteps)
                panel.Deactivate()
                items(152) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(747776), ResourceStrings.Lookup(9032), 307, 3400, "", iL14, iluS, iSteps)
                panel.Activate()

                items(168) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(747831), 0, 1926, 3399, "", iL13, iluW, iSteps)
                panel.Deactivate()
                items(162) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(747878), ResourceStrings.Lookup(20279), 307, 3400, "", iL14, iluS, iSteps)
                panel.Activate()

                ' The array holds the twelve slot indices just filled, in the order they were
                ' added: list box, then range box, for each pair. Renumbering any of these slots
                ' means updating this array too.
                panel.AddRow(New Integer() {160, 161, 172, 3, 169, 164, 170, 165, 171, 152, 168, 162})

                Dim i_5673C As Integer = 35
                Dim i_3401k As Integer = 245

                Const i_3401CS As Integer = 450
                Dim i_3401lf As Integer = 50
                ' i_5673C is overwritten before use, so the combo boxes below receive 34.
                i_5673C = 34
                items(193) = panel.BuildHeading(ResourceStrings.Lookup(747933))
                Dim ii3027 As String
                ii3027 = ResourceStrings.Lookup(747966)
                Dim ie7003 As String
                ' The list content is ii3027 three times, separated by Lookup(734719) and
                ' Lookup(748184) and closed by Lookup(748201). Lookup(734719) is also the
                ' separator used in islr and iStraments1.
                ie7003 = ii3027 &
                ResourceStrings.Lookup(734719) &
                ii3027 &
                ResourceStrings.Lookup(748184) &
                ii3027 &
                ResourceStrings.Lookup(748201)

                ' List box 106 and combo 107 pass the same 390, 35 and 180.
                items(106) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(748218), 0, 1935, 3403, ie7003, 390, 35, 180)
                items(107) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748275), ResourceStrings.Lookup(747406), 892, 3402, "", 390, 35, 180)

                ' These titles repeat AddEntryRow's header lookups 745054 and 745067 at 35 and 80,
                ' the same values AddEntryRow computes as 45 - 10 and 45 + 35.
                items(63) = panel.AddLabelTitle(ResourceStrings.Lookup(745054), 35)
                panel.Deactivate()
                items(105) = panel.AddLabelTitle(ResourceStrings.Lookup(745067), 80)
                panel.Activate()
                ' Twenty combo boxes follow, each with its own caption lookup, the same default
                ' and the same 892/3402. Their slots (2, 166, 179, the odd numbers 181 to 191, and
                ' 226 to 236) never overlap any slot written by AddEntryRow.
                items(2) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748328), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(166) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748397), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(179) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748466), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(181) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748535), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(183) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748604), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(185) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748673), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(187) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748742), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(189) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748811), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(191) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748880), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)

                items(226) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(748949), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)

                items(227) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749022), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(228) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749095), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(229) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749168), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(230) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749241), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(231) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749314), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(232) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749387), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(233) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749460), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(234) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749533), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(235) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749606), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                items(236) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(749679), ResourceStrings.Lookup(747406), 892, 3402, "", i_3401CS, i_3401lf, i_5673C)
                ' Add(180, 120) comes before heading 50 and combo 153. Add(170, 60) at the next
                ' section follows the same pattern.
                panel.Add(180, 120)
                items(50) = panel.BuildHeading(ResourceStrings.Lookup(563228))
                items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563294), ResourceStrings.Lookup(749752), 904, 2025, "", 100, 0, 173)

                panel.Add(170, 60)
                items(55) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' Both branches write slots 47, 203 and 46 with identical calls. Layout 300 adds
                ' 173. The others add 11 (with the extra Lookup(749810)), 178 and 28, plus combo
                ' 112 and the entry values loaded below.
                Select Case layoutId
                    Case 300
                        items(173) = panel.AddCheckBox(ResourceStrings.Lookup(616880), 1, 1032)
                        items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450)
                        items(203) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104)
                        items(46) = panel.AddCheckBox(ResourceStrings.Lookup(749771), 1, 1032)

                    Case Else
                        items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(749810))
                        items(178) = panel.AddCheckBox(ResourceStrings.Lookup(749835), 1, 1032)

                        items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450)
                        items(203) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104)
                        items(46) = panel.AddCheckBox(ResourceStrings.Lookup(749771), 1, 1032)

                        items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                        panel.Deactivate()
                        items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(604814), ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
                        panel.Activate()
                        ' The three numbers 135, 136 and 137 lie within 0 to 237, and no other
                        ' call in this method writes those slots.
                        Dim lii1 As New LabelLayout.EntryScope
                        lii1.Slot102 = 135
                        lii1.Slot104 = 136
                        lii1.Slot107 = 137
                        LabelLayout.LoadEntryValues(Layouts.PageKinds.Warning, lii1, items, panel)
                End Select

                ' Added for every layout, after either branch.
                items(140) = panel.AddDefaultCheckBox()

                items(56) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                ' All seven list boxes pass 234. Boxes 20 and 32 pass 3 and 1040, box 33 passes 1
                ' and 1040, and boxes 22, 34, 35 and 36 pass 1 and 1042.
                items(20) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 3, 234, 1040)
                items(32) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)
                items(33) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(749934), 1, 234, 1040)

                items(22) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(565440), 1, 234, 1042)
                items(34) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(656983), 1, 234, 1042)
                items(35) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(749951), 1, 234, 1042)
                items(36) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(749998), 1, 234, 1042)

                items(57) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Layout 300 builds this section call by call. The others go through
                ' AddStandardRow, whose slot list includes 58 and 59, the same slots the 300
                ' branch fills with headings. 1939 and 195 match the 300 branch's list-box
                ' argument and its Add(170, 195).
                Select Case layoutId
                    Case 300
                        panel.Add(170, 195)
                        items(58) = panel.BuildHeading(ResourceStrings.Lookup(617222))
                        items(174) = panel.AddCheckBox(ResourceStrings.Lookup(654284), 1, 1032)
                        items(17) = panel.ScatterPlotButton()
                        panel.Deactivate()
                        items(25) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                        panel.Activate()

                        items(59) = panel.BuildHeading(ResourceStrings.Lookup(321322))
                        items(15) = panel.AddLabel(ResourceStrings.Lookup(605984))
                        panel.Deactivate()
                        ' The position is read from panel.Indent + panel.Margin - 3 at the moment
                        ' of the call, inside the Deactivate bracket.
                        items(27) = panel.AddLabel(ResourceStrings.Lookup(606033), panel.Indent + panel.Margin - 3)
                        panel.Activate()

                        items(23) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(606099), 0, 1939, 1043)
                        items(24) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(606175), 0, 1939, 1044)
                    Case Else
                        ' The values 108 to 111 and 113 to 122 skip 112, because this same branch
                        ' already wrote combo 112 above.
                        Dim i_3401ONonListItems As New LabelLayout.ControlIds
                        i_3401ONonListItems.Slot50 = 58
                        i_3401ONonListItems.Slot52 = 59
                        i_3401ONonListItems.Slot53 = 108
                        i_3401ONonListItems.Slot55 = 109
                        i_3401ONonListItems.Slot60 = 110
                        i_3401ONonListItems.Slot61 = 111
                        i_3401ONonListItems.Slot62 = 113
                        i_3401ONonListItems.Slot63 = 114
                        i_3401ONonListItems.Slot64 = 115
                        i_3401ONonListItems.Slot70 = 116
                        i_3401ONonListItems.Slot71 = 117
                        i_3401ONonListItems.Slot72 = 118
                        i_3401ONonListItems.Slot80 = 119
                        i_3401ONonListItems.Slot81 = 120
                        i_3401ONonListItems.Slot82 = 121
                        i_3401ONonListItems.Slot83 = 122
                        LabelLayout.AddStandardRow(1939, i_3401ONonListItems, items, panel, 195)
                End Select

                panel.Add(170, 150)

                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' SetBounds(90, 60) applies to list box 21. The next PushState/SetBounds(145, 140)
                ' pair governs the final four combo boxes, all of which pass 1132.
                panel.SetBounds(90, 60)
                items(21) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595603), 2, 234, 1041)
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                panel.SetBounds(145, 140)
                items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564702), ResourceStrings.Lookup(556297), 942, 1132)
                ' Slot 237 is the highest index written and equals entryCount. Writing a higher
                ' slot throws IndexOutOfRangeException unless entryCount is raised first.
                items(237) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(615740), ResourceStrings.Lookup(319997), 147, 1132)
                items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559349), 395, 1132)
                items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)

        End Select
    End Sub


End Module
