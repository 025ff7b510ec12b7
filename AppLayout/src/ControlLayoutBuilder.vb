''' <summary>
''' Builds layout row strings for a few procedure pages. One Sub picks a branch by procedureId, sets
''' the title from StringTable, resizes strC with ReDim, and then drives the shared PanelState oLRF
''' through a fixed sequence of calls. Each returned string is stored at an index chosen per branch.
''' The 124 and 125 branches first derive column offsets in locals from a few base values.
''' Deactivate/Activate, PushState/PopState, Add, SetBounds and SetRange are mixed in with the row
''' calls, so each row's position relative to them is part of the layout. Procedures 235 to 238
''' share one body and differ only through nested Select Case blocks on procedureId.
''' </summary>
Module ControlLayoutBuilder
    ''' <summary>
    ''' Fills the row strings for one procedure, chosen by procedureId. The title, lastIndex and strC are outputs.
    ''' oLRF is called strictly in source order, so moving a line also moves it relative to the
    ''' Deactivate/Activate and PushState/PopState calls around it. Each row is stored at a fixed
    ''' strC index chosen per procedure.
    ''' </summary>
    Sub BuildPageLayout(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef strC() As String, ByRef oLRF As LabelLayout.PanelState)
        ' Y is read only in the 124 branch, where it supplies 270 to AddRangeItem for strC(25).
        ' The 125 branch also sets Y but passes a literal 270 at its matching call, so editing Y
        ' there changes nothing.
        Dim Y As Integer
        Dim tY As Integer
        ' Ctl is 110 in both the 124 and 125 branches. It is passed as a size argument to list and
        ' combo items, copied into TailWidth, and added into Col3Left. Like every local here it
        ' starts at 0 on each call, and the 235 to 238 branch never assigns it.
        Dim Ctl As Integer
        Dim lY As Integer
        ' Only the 124 branch fills Pass and passes it on: Slot102, Slot104 and Slot107 receive
        ' 34, 45 and 51 just before LoadEntryValues. The other branches leave it untouched.
        Dim Pass As LabelLayout.EntryScope
        ' GroupHeight is 270 and GroupHeight2 is 185 in both sized branches. GroupHeight2 serves
        ' both as a size argument and as the step from Col2Left to Col4Left.
        Dim GroupHeight As Integer
        Dim GroupHeight2 As Integer
        Dim GroupHeight3 As Integer
        Dim ButtonHeight As Integer
        Dim LeadWidth As Integer
        Dim TailWidth As Integer
        Dim SpanWidth As Integer
        ' Column offsets are computed once per branch from earlier locals. Col3Left and Col4Left
        ' both read Col2Left, so Col2Left must be assigned before them.
        Dim Col2Left As Integer
        Dim Col3Left As Integer
        Dim Col4Left As Integer
        Dim ToolLeft As Integer
        ' The option sizes and positions are assigned only near the end of the 124 and 125
        ' branches, right before the alternating list items that use them.
        Dim OptWidth As Integer
        Dim OptHeight As Integer
        Dim OptLeft As Integer
        Dim OptLeft2 As Integer
        Dim OptTop As Integer
        Dim OptTop2 As Integer
        ' Only the 235 to 238 branch assigns ItemId, mapping each procedureId to the id it passes
        ' to LabelLayout.AddStandardRow.
        Dim ItemId As Integer
        Dim Caption As String
        ' Temp, Temp2 and Temp3 hold StringTable pieces that are joined into list text. Only the
        ' 124 branch builds and uses ItemText.
        Dim Temp As String
        Dim Temp2 As String
        Dim Temp3 As String
        Dim ItemText As String
        ' Only procedureId values 124, 125 and 235 to 238 are handled. Any other value changes nothing:
        ' title, lastIndex and strC keep whatever the caller passed, and oLRF receives no calls.
        Select Case procedureId
            ' The 124 and 125 branches build the same kinds of rows in nearly the same order, but
            ' store them at different strC indices. An index cannot be copied from one branch to
            ' the other unchanged.
            Case 124
                ' The 124 and 125 branches both take their title from StringTable key 666535. The
                ' 235 to 238 branch uses key 596287.
                title = StringTable.Lookup(666535)
                lastIndex = 79
                ' ReDim without Preserve discards the caller's array and creates indices 0 to
                ' lastIndex, all Nothing. lastIndex must be at least the highest index written. 79 is
                ' exactly the largest index used in this case (strC(79)), so any higher index
                ' needs lastIndex raised too. Index 0 is never written.
                ReDim strC(lastIndex)
                ' Because strC is ByRef, the ReDim above replaces the caller's own array variable,
                ' so the rows stored here reach the caller; with ByVal the caller would keep its
                ' old array. This Add is the first call made on oLRF in this branch, before any
                ' row is built.
                oLRF.Add(75, 270, 0, True)
                Ctl = 110
                lY = 45
                tY = Ctl
                Y = 270
                GroupHeight = 270
                GroupHeight2 = 185
                SpanWidth = 70
                TailWidth = Ctl
                LeadWidth = 70
                ' With LeadWidth 70 and lY 45, Col2Left = 70 + 45 + 5 = 120. Each column start is
                ' the previous offset plus a width plus a gap.
                Col2Left = LeadWidth + lY + 5
                ' Col3Left = 120 + 110 + 5 = 235, one Ctl-wide column to the right of Col2Left.
                Col3Left = Col2Left + Ctl + 5
                ' Col4Left starts from Col2Left, not Col3Left, and steps by GroupHeight2: 120 +
                ' 185 + 5 = 310. The checkbox blocks use it, and their first list item sits at
                ' Col2Left with size GroupHeight2.
                Col4Left = Col2Left + GroupHeight2 + 5
                ButtonHeight = 155
                ' GroupHeight3 = 235 + 185 + 7 = 427. It is passed in the same argument slot as
                ' Col2Left and Col4Left, for the last list item of each checkbox block.
                GroupHeight3 = Col3Left + GroupHeight2 + 7
                Caption = StringTable.Lookup(705366)
                ' BuildRow takes its numeric settings as strings, hence CStr(110), CStr(0) and
                ' CStr(0). The 125 branch passes CStr(130) in the same place.
                strC(19) = oLRF.BuildRow(1, 1819, 3371, Caption, CStr(110), CStr(0), CStr(0))
                ' Each PushState in this Sub has exactly one PopState later in the same branch,
                ' here three lines below. The label and list item inside the pair take explicit
                ' position numbers: 245 and 220, then 70 and 355.
                oLRF.PushState()
                strC(27) = oLRF.AddLabel(StringTable.Lookup(705421), 245, 7, 0, 220)
                strC(21) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(705450), 0, 1902, 3359, "", 70, 355, 1, 0, 6, 0)
                oLRF.PopState()
                ' Both headings come before the two combo items. The 125 branch uses the same two
                ' keys but stores them at strC(50) and strC(49).
                strC(50) = oLRF.BuildHeading(StringTable.Lookup(559360))
                strC(56) = oLRF.BuildHeading(StringTable.Lookup(559349))
                ' The primary combo and AddSecondaryCombo take the same argument shape, both with
                ' 100 and 0 and with ButtonHeight 155 last.
                strC(48) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(671074), StringTable.Lookup(559404), 1286, 3318, "", 100, 0, ButtonHeight)
                strC(18) = oLRF.AddSecondaryCombo(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(671103), StringTable.Lookup(559426), 908, 3319, "", 100, 0, ButtonHeight)
                strC(41) = oLRF.BuildHeading(StringTable.Lookup(671144))
                ' ItemText is built from four StringTable keys. Write T for key 705491, A for
                ' 705588, S for 34324 and U for 1976. Temp2 is T & A, so ItemText = T & A & S & T
                ' & S & U: T appears twice and S separates the three parts.
                Temp = StringTable.Lookup(705491)
                Temp2 = Temp & StringTable.Lookup(705588)
                Temp3 = StringTable.Lookup(1976)
                ItemText = Temp2 & StringTable.Lookup(34324) & Temp & StringTable.Lookup(34324) & Temp3
                strC(55) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(671271), 1, 1901, 3365, ItemText, 60, 0, ButtonHeight)
                strC(42) = oLRF.BuildSubHeading(StringTable.Lookup(705679))
                ' AddToolButton is called here without a left position. The 125 branch passes
                ' ToolLeft 610 to each of its AddToolButton calls.
                strC(54) = oLRF.AddToolButton(PASS_15.Enums._ToolButton.SDMeans)
                strC(46) = oLRF.AddLabelTitle(StringTable.Lookup(634667), LeadWidth)
                ' Each Deactivate in this Sub is followed by an Activate in the same branch before
                ' the next active row, so every branch ends with oLRF active. The calls between a
                ' pair are the rows created while deactivated.
                oLRF.Deactivate()
                strC(47) = oLRF.AddLabelTitle(StringTable.Lookup(565440), Col2Left)
                oLRF.Activate()
                ' Three parallel blocks follow. Block k (1 to 3) writes an active label at left 0
                ' to strC(k). Then come four deactivated items: a combo sized lY at LeadWidth to
                ' strC(7 + k), a list sized Ctl at Col2Left to strC(56 + k), and two combos at
                ' Col3Left to strC(10 + k) and strC(60 + k). For k = 2 that gives indices 2, 9,
                ' 58, 12 and 62.
                strC(1) = oLRF.AddLabel(StringTable.Lookup(2806), 0)

                oLRF.Deactivate()
                strC(8) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705704), StringTable.Lookup(9032), 366, 1110, "", lY, LeadWidth, 3)
                strC(57) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(705749), 1, 1812, 3324, StringTable.Lookup(705792), Ctl, Col2Left, 3)
                strC(11) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705807), StringTable.Lookup(325673), 1889, 3366, "", GroupHeight, Col3Left, 3)
                strC(61) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705866), StringTable.Lookup(20279), 1904, 3325, "", Ctl, Col3Left, 3)

                oLRF.Activate()
                strC(2) = oLRF.AddLabel(StringTable.Lookup(2786), 0)
                oLRF.Deactivate()
                strC(9) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705931), StringTable.Lookup(9032), 366, 1110, "", lY, LeadWidth, 3)
                strC(58) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(705976), 1, 1812, 3324, StringTable.Lookup(706019), Ctl, Col2Left, 3)
                strC(12) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706034), StringTable.Lookup(325673), 1889, 3366, "", GroupHeight, Col3Left, 3)
                strC(62) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706093), StringTable.Lookup(20279), 1904, 3325, "", Ctl, Col3Left, 3)
                oLRF.Activate()
                strC(3) = oLRF.AddLabel(StringTable.Lookup(2766), 0)

                oLRF.Deactivate()
                strC(10) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706158), StringTable.Lookup(9032), 366, 1110, "", lY, LeadWidth, 3)
                strC(59) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(706203), 1, 1812, 3324, StringTable.Lookup(706246), Ctl, Col2Left, 3)
                strC(13) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706261), StringTable.Lookup(325673), 1889, 3366, "", GroupHeight, Col3Left, 3)
                strC(63) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706320), StringTable.Lookup(20279), 1904, 3325, "", Ctl, Col3Left, 3)
                oLRF.Activate()
                ' The next sub-section has a heading, an SDMeans tool button and a column title at
                ' Col2Left, followed by four checkbox blocks.
                strC(43) = oLRF.BuildSubHeading(StringTable.Lookup(637410))
                strC(53) = oLRF.AddToolButton(PASS_15.Enums._ToolButton.SDMeans)
                strC(49) = oLRF.AddLabelTitle(StringTable.Lookup(706385), Col2Left)
                ' Four checkbox blocks follow. Block k (1 to 4) writes its active checkbox to
                ' strC(3 + k). Its deactivated items go to: a list sized GroupHeight2 at Col2Left,
                ' strC(66 + k); two combos at Col4Left, strC(13 + k) and strC(69 + 2k); a list
                ' sized SpanWidth at GroupHeight3, strC(70 + 2k). For k = 3 that is 6, 69, 16, 75
                ' and 76.
                strC(4) = oLRF.AddCheckBox(StringTable.Lookup(706402), 1, 3367, StringTable.Lookup(706451))

                oLRF.Deactivate()
                strC(67) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(706492), 0, 1816, 3368, StringTable.Lookup(706553), GroupHeight2, Col2Left, 3)
                strC(14) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706576), StringTable.Lookup(20279), 1904, 3370, "", Ctl, Col4Left, 3)
                strC(71) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706659), StringTable.Lookup(37089), 1815, 3326, "", TailWidth, Col4Left, 3)
                strC(72) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(706726), 0, 1903, 3327, "", SpanWidth, GroupHeight3, 20)
                oLRF.Activate()
                strC(5) = oLRF.AddCheckBox(StringTable.Lookup(706797), 1, 3367, StringTable.Lookup(706846))

                oLRF.Deactivate()
                strC(68) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(706887), 0, 1816, 3368, StringTable.Lookup(706948), GroupHeight2, Col2Left, 3)
                strC(15) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706971), StringTable.Lookup(20279), 1904, 3370, "", Ctl, Col4Left, 3)
                strC(73) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(707054), StringTable.Lookup(37089), 1815, 3326, "", TailWidth, Col4Left, 3)
                strC(74) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(707121), 0, 1903, 3327, "", SpanWidth, GroupHeight3, 20)
                oLRF.Activate()
                strC(6) = oLRF.AddCheckBox(StringTable.Lookup(707192), 1, 3367, StringTable.Lookup(707241))

                oLRF.Deactivate()
                strC(69) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(707282), 0, 1816, 3368, StringTable.Lookup(707343), GroupHeight2, Col2Left, 3)
                strC(16) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(707366), StringTable.Lookup(20279), 1904, 3370, "", Ctl, Col4Left, 3)
                strC(75) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(707449), StringTable.Lookup(37089), 1815, 3326, "", TailWidth, Col4Left, 3)
                strC(76) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(707516), 0, 1903, 3327, "", SpanWidth, GroupHeight3, 20)

                oLRF.Activate()
                strC(7) = oLRF.AddCheckBox(StringTable.Lookup(707587), 1, 3367, StringTable.Lookup(707644))

                oLRF.Deactivate()
                strC(70) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(707679), 0, 1816, 3368, StringTable.Lookup(707744), GroupHeight2, Col2Left, 3)
                strC(17) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(707767), StringTable.Lookup(20279), 1904, 3370, "", Ctl, Col4Left, 3)
                strC(77) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(707854), StringTable.Lookup(37089), 1815, 3326, "", TailWidth, Col4Left, 3)
                strC(78) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(707925), 0, 1903, 3327, "", SpanWidth, GroupHeight3, 20)
                oLRF.Activate()
                strC(44) = oLRF.BuildHeading(StringTable.Lookup(549505))
                strC(33) = oLRF.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                strC(26) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(708000), StringTable.Lookup(20279), 367, 3369, "", 120, 0, ButtonHeight)
                strC(40) = oLRF.BuildHeading(StringTable.Lookup(315051))
                ' The range item gets Y (270) as its size argument and ButtonHeight 155 last. At
                ' the matching call the 125 branch uses the N_GE2 range type and a literal 270.
                strC(25) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.NGroup_GT0, StringTable.Lookup(671754), StringTable.Lookup(708049), 368, 3364, "", Y, 0, ButtonHeight)
                ' Add(185, 60) is the second Add in this branch. The 125 branch makes the same
                ' call at the same point, just before the heading of the checkbox group.
                oLRF.Add(185, 60)
                strC(37) = oLRF.BuildHeading(StringTable.Lookup(563484))

                strC(36) = oLRF.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                strC(35) = oLRF.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                ' Only the third of these checkboxes takes a fourth, string argument. The combo
                ' after it is created deactivated, with an empty caption and 205 as its last
                ' argument.
                strC(52) = oLRF.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(708066))
                oLRF.Deactivate()
                strC(31) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 60, 0, 205)
                oLRF.Activate()
                ' The slots are set immediately before LoadEntryValues so that call receives them.
                ' The Warning section kind and the Pass argument appear only in this branch; the
                ' 235 to 238 branch calls the overload without Pass and uses Standard.
                Pass.Slot102 = 34
                Pass.Slot104 = 45
                Pass.Slot107 = 51
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, Pass, strC, oLRF)
                ' Here and in the 235 to 238 branch, AddDefaultCheckBox follows LoadEntryValues.
                ' The 125 branch makes no LoadEntryValues call and adds its default checkbox
                ' straight after reactivating.
                strC(65) = oLRF.AddDefaultCheckBox()
                OptWidth = 234
                OptHeight = 60
                OptLeft = 35
                ' OptLeft2 = 35 + 160 = 195. Active list items below sit at OptLeft 35 and OptTop
                ' 60, and deactivated ones at OptLeft2 195 and OptTop2 85. All are sized OptWidth
                ' 234 by OptHeight 60.
                OptLeft2 = OptLeft + 160
                OptTop = 60
                OptTop2 = 85
                strC(38) = oLRF.BuildHeading(StringTable.Lookup(563854))
                ' Seven list items alternate between active and deactivated, and each deactivated
                ' one takes the second position pair. Swapping two of these lines therefore moves
                ' an item between positions as well as between states. The third arguments run 4,
                ' 3, 2, 3, 2, 3, 0.
                strC(28) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, OptWidth, 364, "", OptHeight, OptLeft, OptTop)

                oLRF.Deactivate()
                strC(32) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(646604), 3, OptWidth, 364, "", OptHeight, OptLeft2, OptTop2)
                oLRF.Activate()
                strC(22) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, OptWidth, 364, "", OptHeight, OptLeft, OptTop)
                oLRF.Deactivate()
                strC(79) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(697560), 3, OptWidth, 364, "", OptHeight, OptLeft2, OptTop2)
                oLRF.Activate()
                strC(23) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(600531), 2, OptWidth, 364, "", OptHeight, OptLeft, OptTop)
                oLRF.Deactivate()
                strC(29) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 3, OptWidth, 364, "", OptHeight, OptLeft2, OptTop2)
                oLRF.Activate()
                strC(24) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601611), 0, OptWidth, 364, "", OptHeight, OptLeft, OptTop)
                strC(39) = oLRF.BuildHeading(StringTable.Lookup(564143))
                ' The closing text box row is the same call in all three branch groups. It is
                ' stored at strC(30) here and at strC(13) in the other two.
                strC(30) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            Case 125
                title = StringTable.Lookup(666535)
                lastIndex = 55
                ' lastIndex 55 equals the largest index written in this case (strC(55)). A higher index
                ' without raising lastIndex would throw IndexOutOfRangeException.
                ReDim strC(lastIndex)
                ' These values match branch 124: Col2Left 120, Col3Left 235, Col4Left 310,
                ' GroupHeight3 427. Only SpanWidth (40 instead of 70) and ButtonHeight (135
                ' instead of 155) differ. These assignments touch only locals, so Add is still the
                ' first oLRF call even though it comes after them.
                Ctl = 110
                lY = 45
                tY = Ctl
                Y = 270
                GroupHeight = 270
                GroupHeight2 = 185
                SpanWidth = 40
                TailWidth = Ctl
                LeadWidth = 70
                Col2Left = LeadWidth + lY + 5
                Col3Left = Col2Left + Ctl + 5
                Col4Left = Col2Left + GroupHeight2 + 5
                ButtonHeight = 135
                GroupHeight3 = Col3Left + GroupHeight2 + 7
                oLRF.Add(130, 270, 0, True)
                Caption = StringTable.Lookup(708077)
                ' As in branch 124, the Add above and this BuildRow come before the PushState
                ' pair. Here the row goes to strC(34), and its caption key and numbers differ.
                strC(34) = oLRF.BuildRow(1, 1908, 3372, Caption, CStr(130), CStr(0), CStr(0))
                oLRF.PushState()
                ' The label and list item inside the pair use 265 and 375 where branch 124 uses
                ' 245 and 355. The list's size argument is 60 instead of 70.
                strC(27) = oLRF.AddLabel(StringTable.Lookup(705421), 265, 7, 0, 220)
                strC(33) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(705450), 0, 1906, 3359, "", 60, 375, 1, 0, 6, 0)
                oLRF.PopState()
                strC(50) = oLRF.BuildHeading(StringTable.Lookup(559360))
                strC(49) = oLRF.BuildHeading(StringTable.Lookup(559349))
                strC(45) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(671074), StringTable.Lookup(559404), 1286, 3318, "", 100, 0, ButtonHeight)
                strC(12) = oLRF.AddSecondaryCombo(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(671103), StringTable.Lookup(559426), 908, 3319, "", 100, 0, ButtonHeight)
                strC(29) = oLRF.BuildHeading(StringTable.Lookup(671144))
                ' ToolLeft is set once and passed to all three AddToolButton calls in this branch,
                ' for strC(54), strC(55) and strC(23).
                ToolLeft = 610
                Temp = StringTable.Lookup(708142)
                ' Only two pieces are joined here: the key 708142 string followed by the key
                ' 320198 string. Temp3 and ItemText stay unset in this branch.
                Temp2 = Temp & StringTable.Lookup(320198)
                strC(52) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(671271), 1, 1907, 3365, Temp2, 60, 0, ButtonHeight)
                strC(30) = oLRF.BuildSubHeading(StringTable.Lookup(705679))
                strC(54) = oLRF.AddToolButton(PASS_15.Enums._ToolButton.SDMeans, ToolLeft)
                strC(46) = oLRF.AddLabelTitle(StringTable.Lookup(634667), LeadWidth)
                oLRF.Deactivate()
                strC(47) = oLRF.AddLabelTitle(StringTable.Lookup(565440), Col2Left)
                oLRF.Activate()
                ' This branch has two parallel label blocks instead of three, with the same
                ' argument layout as in branch 124. Block 1 writes strC(1), 4, 14, 6 and 9, and
                ' block 2 writes strC(2), 5, 17, 7 and 10.
                strC(1) = oLRF.AddLabel(StringTable.Lookup(2806), 0)

                oLRF.Deactivate()
                strC(4) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705704), StringTable.Lookup(9032), 366, 1110, "", lY, LeadWidth, 3)
                strC(14) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(705749), 1, 1812, 3324, StringTable.Lookup(708237), Ctl, Col2Left, 3)
                strC(6) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705807), StringTable.Lookup(325673), 1889, 3366, "", GroupHeight, Col3Left, 3)
                strC(9) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705866), StringTable.Lookup(20279), 1904, 3325, "", Ctl, Col3Left, 3)
                oLRF.Activate()
                strC(2) = oLRF.AddLabel(StringTable.Lookup(2786), 0)
                oLRF.Deactivate()
                strC(5) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(705931), StringTable.Lookup(9032), 366, 1110, "", lY, LeadWidth, 3)
                strC(17) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(705976), 1, 1812, 3324, StringTable.Lookup(708248), Ctl, Col2Left, 3)

                strC(7) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706034), StringTable.Lookup(325673), 1889, 3366, "", GroupHeight, Col3Left, 3)
                strC(10) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706093), StringTable.Lookup(20279), 1904, 3325, "", Ctl, Col3Left, 3)
                oLRF.Activate()
                strC(31) = oLRF.BuildSubHeading(StringTable.Lookup(708261))
                strC(55) = oLRF.AddToolButton(PASS_15.Enums._ToolButton.SDMeans, ToolLeft)
                strC(51) = oLRF.AddLabelTitle(StringTable.Lookup(706385), Col2Left)
                ' A single checkbox block replaces the four of branch 124. Its checkbox passes
                ' 1109 where branch 124 passes 3367, and its deactivated items go to strC(20), 8,
                ' 11 and 26.
                strC(3) = oLRF.AddCheckBox(StringTable.Lookup(706402), 1, 1109, StringTable.Lookup(708284))
                oLRF.Deactivate()
                strC(20) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(706492), 0, 1816, 3368, StringTable.Lookup(708325), GroupHeight2, Col2Left, 3)
                strC(8) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706576), StringTable.Lookup(20279), 1904, 3370, "", Ctl, Col4Left, 3)
                strC(11) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(706659), StringTable.Lookup(37089), 1815, 3326, "", TailWidth, Col4Left, 3)
                strC(26) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(706726), 0, 1905, 3327, "", SpanWidth, GroupHeight3, 20)
                oLRF.Activate()
                strC(32) = oLRF.BuildHeading(StringTable.Lookup(549505))
                strC(23) = oLRF.AddToolButton(PASS_15.Enums._ToolButton.StdDev, ToolLeft)
                ' Compared with strC(26) in branch 124, this combo passes 1114 instead of 3369 and
                ' a fixed 205 instead of ButtonHeight.
                strC(16) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(708346), StringTable.Lookup(20279), 367, 1114, "", 120, 0, 205)
                strC(28) = oLRF.BuildHeading(StringTable.Lookup(315051))
                strC(15) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(708411), StringTable.Lookup(708049), 368, 1113, "", 270, 0, ButtonHeight)
                oLRF.Add(185, 60)
                strC(37) = oLRF.BuildHeading(StringTable.Lookup(672630))

                strC(25) = oLRF.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                strC(24) = oLRF.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                strC(53) = oLRF.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(708446))
                oLRF.Deactivate()
                strC(21) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 60, 0, 205)
                oLRF.Activate()
                strC(40) = oLRF.AddDefaultCheckBox()
                OptWidth = 234
                OptHeight = 60
                OptLeft = 35
                OptLeft2 = OptLeft + 160
                OptTop = 60
                OptTop2 = 85
                strC(38) = oLRF.BuildHeading(StringTable.Lookup(708457))

                ' This first option list is the only one that passes 3363 as its fifth argument.
                ' The other six here, and all seven in branch 124, pass 364.
                strC(18) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, OptWidth, 3363, "", OptHeight, OptLeft, OptTop)
                oLRF.Deactivate()
                strC(19) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(646604), 3, OptWidth, 364, "", OptHeight, OptLeft2, OptTop2)
                oLRF.Activate()
                strC(22) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, OptWidth, 364, "", OptHeight, OptLeft, OptTop)
                oLRF.Deactivate()
                strC(35) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(697560), 3, OptWidth, 364, "", OptHeight, OptLeft2, OptTop2)
                oLRF.Activate()
                strC(36) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(600531), 2, OptWidth, 364, "", OptHeight, OptLeft, OptTop)
                oLRF.Deactivate()
                strC(48) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 3, OptWidth, 364, "", OptHeight, OptLeft2, OptTop2)
                oLRF.Activate()
                strC(44) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(708486), 0, OptWidth, 364, "", OptHeight, OptLeft, OptTop)
                strC(39) = oLRF.BuildHeading(StringTable.Lookup(564143))
                strC(13) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

            Case 235, 236, 237, 238
                title = StringTable.Lookup(596287)
                lastIndex = 312
                ' lastIndex is 312 and the highest index written is 311. Indices a given procedureId skips
                ' stay Nothing. 235 and 237 leave strC(6), strC(7), strC(43), strC(143),
                ' strC(159), strC(160) and strC(182) unset. 236 and 238 leave strC(4), strC(5),
                ' strC(152), strC(153) and strC(183) unset.
                ReDim strC(lastIndex)
                ' Add is the first oLRF call for these procedures, and its first argument depends
                ' on procedureId: 220 for 235, 190 for 236 and 238, 205 for 237. Its third
                ' argument is -2, where the 124 and 125 branches pass 0.
                Select Case procedureId
                    Case 235
                        oLRF.Add(220, 270, -2, True)
                    Case 236
                        oLRF.Add(190, 270, -2, True)
                    Case 237
                        oLRF.Add(205, 270, -2, True)
                    Case 238
                        oLRF.Add(190, 270, -2, True)
                End Select
                ' This BuildRow overload takes the value returned by NormalizeSelection as its
                ' third argument and 150 last, instead of the string arguments used in the 124 and
                ' 125 branches.
                strC(1) = oLRF.BuildRow(0, 749, oLRF.NormalizeSelection(StringTable.Lookup(708501), ""), 150)
                strC(303) = oLRF.BuildHeading(StringTable.Lookup(653334))
                strC(30) = oLRF.AddListItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(653369), 1, 2354, 162, StringTable.Lookup(708538), 185)
                strC(163) = oLRF.AddComboItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(708551), StringTable.Lookup(2023), 758, 3388, "", 110, 0, 220)
                strC(38) = oLRF.BuildHeading(StringTable.Lookup(559349))
                strC(292) = oLRF.BuildHeading(StringTable.Lookup(559360))
                ' The Power and Alpha range items, the heading at strC(293) and the N_GE3 range
                ' item at strC(164) are identical for all four procedureId values.
                strC(142) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                strC(9) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1704)
                strC(293) = oLRF.BuildHeading(StringTable.Lookup(315051))
                strC(164) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(255454), StringTable.Lookup(708620), 309, 1705)
                strC(294) = oLRF.BuildHeading(StringTable.Lookup(559948))
                ' Procedures 235 and 237 share subheading key 620232 and write Prop01 and
                ' PDiff_Full items to strC(4) and strC(5). Procedures 236 and 238 share key 283216
                ' and write Ratio items to strC(6) and strC(7). Within each pair only some label
                ' keys and the last numbers differ, for example 163 and 165 for 235 against 2050
                ' and 2051 for 237.
                Select Case procedureId
                    Case 235
                        strC(307) = oLRF.BuildSubHeading(StringTable.Lookup(620232))
                        strC(4) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(708651), StringTable.Lookup(37068), 759, 163)
                        strC(5) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.PDiff_Full, StringTable.Lookup(708722), StringTable.Lookup(26057), 760, 165)
                    Case 236
                        strC(307) = oLRF.BuildSubHeading(StringTable.Lookup(283216))
                        strC(6) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Ratio_LT1, StringTable.Lookup(708769), StringTable.Lookup(622847), 761, 164)
                        strC(7) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(708826), StringTable.Lookup(37089), 762, 2049)
                    Case 237
                        strC(307) = oLRF.BuildSubHeading(StringTable.Lookup(620232))
                        strC(4) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(708863), StringTable.Lookup(37068), 759, 2050)
                        strC(5) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.PDiff_Full, StringTable.Lookup(708722), StringTable.Lookup(26057), 760, 2051)
                    Case 238
                        strC(307) = oLRF.BuildSubHeading(StringTable.Lookup(283216))
                        strC(6) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Ratio_LT1, StringTable.Lookup(708924), StringTable.Lookup(622847), 761, 2048)
                        strC(7) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(708826), StringTable.Lookup(37089), 762, 2049)
                End Select
                ' From here the calls are again the same for all four procedures until the label
                ' at strC(183) or strC(182).
                strC(310) = oLRF.BuildSubHeading(StringTable.Lookup(708971))
                strC(2) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(709010), StringTable.Lookup(585884), 336, 1697)
                strC(311) = oLRF.BuildSubHeading(StringTable.Lookup(709061))
                strC(161) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(709098), StringTable.Lookup(709119), 200)
                strC(162) = oLRF.AddRangeItem(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(709168), StringTable.Lookup(37068), 748, 1707)
                strC(295) = oLRF.BuildSubHeading(StringTable.Lookup(709219))
                ' From here to the next Add the calls form a grid. BuildItemList calls with -22,
                ' -13, -17, -15, -22 and -13 fill strC(110) to strC(115) in order. Between them
                ' come runs of labels at lefts 125, 165, 205 and 255, with 40 and 325 in one run.
                ' The first one or two labels of each run are active and the rest are created
                ' deactivated.
                strC(3) = oLRF.AddLabel(StringTable.Lookup(709240), 165)
                strC(10) = oLRF.AddLabel(StringTable.Lookup(709267), 165)
                oLRF.Deactivate()
                strC(165) = oLRF.AddLabel(StringTable.Lookup(709284), 205)
                strC(166) = oLRF.AddLabel(StringTable.Lookup(709299), 255)
                oLRF.Activate()
                strC(110) = oLRF.BuildItemList(-22)
                ' Both BuildSubHeading("", 130, 165) calls, strC(305) and strC(306), sit between a
                ' -22 item list and a -13 item list.
                strC(305) = oLRF.BuildSubHeading("", 130, 165)
                strC(111) = oLRF.BuildItemList(-13)
                ' Label keys repeat across runs: 709267 here and at strC(10), 709284 at strC(165)
                ' and strC(168), and 709299 at strC(166) and strC(169).
                strC(167) = oLRF.AddLabel(StringTable.Lookup(709267), 125)
                oLRF.Deactivate()
                strC(171) = oLRF.AddLabel(StringTable.Lookup(709320), 165)
                strC(173) = oLRF.AddLabel(StringTable.Lookup(709337), 205)
                strC(175) = oLRF.AddLabel(StringTable.Lookup(709354), 255)
                oLRF.Activate()
                strC(112) = oLRF.BuildItemList(-17)
                strC(170) = oLRF.AddLabel(StringTable.Lookup(709369), 40)
                oLRF.Deactivate()
                ' Exactly one of strC(183) and strC(182) is filled, depending on procedureId.
                Select Case procedureId
                    Case 235, 237
                        strC(183) = oLRF.AddLabel(StringTable.Lookup(709398), 325)
                    Case 236, 238
                        strC(182) = oLRF.AddLabel(StringTable.Lookup(709491), 325)
                End Select
                oLRF.Activate()
                strC(113) = oLRF.BuildItemList(-15)
                strC(168) = oLRF.AddLabel(StringTable.Lookup(709284), 125)
                oLRF.Deactivate()
                strC(172) = oLRF.AddLabel(StringTable.Lookup(709572), 165)
                strC(174) = oLRF.AddLabel(StringTable.Lookup(709589), 205)
                strC(176) = oLRF.AddLabel(StringTable.Lookup(709606), 255)
                oLRF.Activate()
                strC(114) = oLRF.BuildItemList(-22)
                strC(306) = oLRF.BuildSubHeading("", 130, 165)
                strC(115) = oLRF.BuildItemList(-13)
                strC(169) = oLRF.AddLabel(StringTable.Lookup(709299), 125)
                oLRF.Deactivate()
                strC(177) = oLRF.AddLabel(StringTable.Lookup(709625), 165)
                strC(178) = oLRF.AddLabel(StringTable.Lookup(709640), 205)
                strC(179) = oLRF.AddLabel(StringTable.Lookup(709659), 255)
                oLRF.Activate()
                ' Add(90, 60) opens the checkbox group. The same 90 and 60 are passed to SetBounds
                ' after Add(170, 170) further down.
                oLRF.Add(90, 60)
                strC(296) = oLRF.BuildHeading(StringTable.Lookup(563484))
                strC(11) = oLRF.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(709672))
                ' Indent is read when each call is made, so the value passed for strC(47) reflects
                ' any change the strC(184) call makes to oLRF. Both checkboxes are offset 20
                ' beyond it.
                strC(184) = oLRF.AddCheckBox(StringTable.Lookup(563607), 1, 2104, oLRF.Indent + 20)
                strC(47) = oLRF.AddCheckBox(StringTable.Lookup(563638), 1, 1450, oLRF.Indent + 20)
                strC(28) = oLRF.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                oLRF.Deactivate()
                ' This deactivated combo button passes an empty string as its third argument and 0
                ' and 205 as its last two. It sits between the checkbox group and LoadEntryValues.
                strC(46) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                oLRF.Activate()
                ' LoadEntryValues runs here with the Standard section kind and no EntryScope. It
                ' comes after the checkbox group and before AddDefaultCheckBox, the same relative
                ' position as in branch 124.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, strC, oLRF)
                strC(90) = oLRF.AddDefaultCheckBox()
                strC(300) = oLRF.BuildHeading(StringTable.Lookup(563854))
                ' strC(40) and strC(22) share first-text key 595582. Procedures 236 and 238 add a
                ' fourth list button at strC(143).
                strC(20) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
                strC(40) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(559413))
                strC(22) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(615465))
                Select Case procedureId
                    Case 236, 238
                        strC(143) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(619179))
                End Select
                strC(301) = oLRF.BuildHeading(StringTable.Lookup(564143))
                strC(13) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' ItemId is set for all four procedureId values this outer case admits, so it never
                ' reaches AddStandardRow as 0.
                Select Case procedureId
                    Case 235
                        ItemId = 2351
                    Case 236
                        ItemId = 2352
                    Case 237
                        ItemId = 2009
                    Case 238
                        ItemId = 2010
                End Select
                ' AddStandardRow receives strC and oLRF together with ItemId (2351, 2352, 2009 or
                ' 2010 for 235 to 238) and 150. Whatever it does to oLRF happens at this point:
                ' after the text box row and before Add(170, 170).
                LabelLayout.AddStandardRow(ItemId, strC, oLRF, 150)
                ' The heading at strC(18) is built between Add(170, 170) and SetBounds(90, 60), so
                ' it comes before the bounds call.
                oLRF.Add(170, 170)
                strC(18) = oLRF.BuildHeading(StringTable.Lookup(564322))
                oLRF.SetBounds(90, 60)
                ' All procedures get three list buttons that share first-text key 595758.
                ' Procedures 236 and 238 add a fourth at strC(43) with key 619179, mirroring
                ' strC(143) above.
                strC(21) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(559391))
                strC(41) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(559413))
                strC(42) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(615465))
                Select Case procedureId
                    Case 236, 238
                        strC(43) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(619179))
                End Select
                strC(19) = oLRF.BuildHeading(StringTable.Lookup(564588))
                ' The four shared items between PushState and PopState are placed after
                ' SetBounds(115, 140). SetRange(325, 120, 140) is called only after PopState,
                ' ahead of the items that differ by procedureId.
                oLRF.PushState()
                ' SetBounds(115, 140) comes before the four shared combo buttons, and the
                ' PushState pair encloses only these five calls.
                oLRF.SetBounds(115, 140)
                strC(154) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709689), StringTable.Lookup(255454))
                strC(151) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709710), StringTable.Lookup(709733))
                strC(156) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                strC(158) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                oLRF.PopState()
                oLRF.SetRange(325, 120, 140)
                ' strC(150) is filled for every procedureId. 235 and 237 add strC(152) and strC(153). 236
                ' and 238 add strC(159) and strC(160).
                Select Case procedureId
                    ' Labels vary by pair and by id. strC(150) uses key 709740 for 235 and 236 and
                    ' key 709925 for 237 and 238, with 564702 for all four. strC(153) and
                    ' strC(160) repeat the same keys within their pairs.
                    Case 235
                        strC(150) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709740), StringTable.Lookup(564702))
                        strC(152) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709785), StringTable.Lookup(709816))
                        strC(153) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709829), StringTable.Lookup(709852))
                    Case 236
                        strC(150) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709740), StringTable.Lookup(564702))
                        strC(159) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709859), StringTable.Lookup(709886))
                        strC(160) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709895), StringTable.Lookup(709918))
                    Case 237
                        strC(150) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709925), StringTable.Lookup(564702))
                        strC(152) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709964), StringTable.Lookup(709991))
                        strC(153) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709829), StringTable.Lookup(709852))
                    Case 238
                        strC(150) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709925), StringTable.Lookup(564702))
                        strC(159) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(710002), StringTable.Lookup(710025))
                        strC(160) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(709895), StringTable.Lookup(709918))
                End Select
                ' strC(155) is written for every procedureId after the varying items, so it is the
                ' final oLRF call in this branch and in the Sub.
                strC(155) = oLRF.AddButtonItem(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(710032), StringTable.Lookup(710063))
        End Select
    End Sub
End Module
