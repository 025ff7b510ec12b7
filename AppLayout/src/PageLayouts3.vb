Imports PASS_15.Enums

''' <summary>
''' Lays out the input pages numbered 25, 26, 316 to 321 and 323 by filling a string array of
''' entries, one slot per control, through a shared LabelLayout.PanelState. ConfigurePage picks the
''' page, sets sectionName and entryCount, and recreates entries. It then calls the panel builders
''' in a fixed sequence: a top section of headings and range or list boxes, an options section of
''' check boxes, LoadEntryValues, a default check box, list buttons, a text box with a standard row,
''' and a final block of combo boxes. The order of calls matters, because the panel's state carries
''' from one call to the next; PushState and PopState save and restore it, and Deactivate and
''' Activate switch it. Only page 323 calls BuildCumulativeList, for one option list, and
''' AddGroupBoxes, twenty times in ascending group order, to add a grid of combo boxes.
''' </summary>
Module PageLayouts3

    ''' <summary>
    ''' Builds eighteen preset options, each a prefix of the same part sequence, with the longest
    ''' first. The first option holds part1 through part18, the next holds part1 through part17, and
    ''' so on down to part1 alone. The options are joined by the Lookup(34324) separator, and the
    ''' list ends with Lookup(320198).
    ''' </summary>
    Private Function BuildCumulativeList() As String
        ' result gets its only value in the single long assignment just before Return, so this
        ' empty starting text never reaches the caller.
        Dim result As String = ""

        ' Only parts 10 to 18 get this suffix, and parts 1 to 9 are used bare. So list9 and every
        ' shorter option hold no suffix, and listN for N of 10 or more holds it N - 9 times. For
        ' example, list12 carries the suffix after part10, part11 and part12.
        Dim suffix = StringTable.Lookup(729400)

        ' Each part is looked up once here and then reused in every option that contains it, so
        ' the eighteen options need only nineteen part and suffix lookups in all.
        Dim part18 = StringTable.Lookup(729443) + suffix
        Dim part17 = StringTable.Lookup(729494) + suffix
        Dim part16 = StringTable.Lookup(729545) + suffix
        Dim part15 = StringTable.Lookup(729596) + suffix
        Dim part14 = StringTable.Lookup(729647) + suffix
        Dim part13 = StringTable.Lookup(729698) + suffix
        Dim part12 = StringTable.Lookup(729749) + suffix

        Dim part11 = StringTable.Lookup(729800) + suffix

        Dim part10 = StringTable.Lookup(729853) + suffix

        Dim part9 = StringTable.Lookup(729906)

        Dim part8 = StringTable.Lookup(729959)

        Dim part7 = StringTable.Lookup(730012)

        Dim part6 = StringTable.Lookup(730065)

        Dim part5 = StringTable.Lookup(730118)

        Dim part4 = StringTable.Lookup(730171)

        Dim part3 = StringTable.Lookup(730224)

        Dim part2 = StringTable.Lookup(730277)

        ' part1 opens every one of the eighteen options and is also the whole of list1, so any
        ' change to its text appears eighteen times in the result.
        Dim part1 = StringTable.Lookup(730330)

        ' Every option repeats the same part order from part1. Changing the order of the terms
        ' here changes all eighteen options at once, which together hold 171 part copies (18 × 19
        ' / 2).
        Dim list18 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12 + part13 + part14 + part15 + part16 + part17 + part18

        ' Each option below drops the last part of the one above it. Adding a nineteenth part
        ' would need a new part variable, a list19, and one more term and separator in the join,
        ' with list19 placed first to keep the longest-first order.
        Dim list17 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12 + part13 + part14 + part15 + part16 + part17

        Dim list16 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12 + part13 + part14 + part15 + part16

        Dim list15 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12 + part13 + part14 + part15

        Dim list14 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12 + part13 + part14

        Dim list13 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12 + part13

        Dim list12 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11 + part12

        Dim list11 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + part11

        ' list10 holds the nine bare parts followed by part10, which is the first term in the
        ' chain to end with the suffix.
        Dim list10 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10

        Dim list9 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9

        Dim list8 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8

        Dim list7 = part1 + part2 + part3 + part4 + part5 + part6 + part7

        Dim list6 = part1 + part2 + part3 + part4 + part5 + part6

        Dim list5 = part1 + part2 + part3 + part4 + part5

        Dim list4 = part1 + part2 + part3 + part4

        Dim list3 = part1 + part2 + part3

        Dim list2 = part1 + part2

        ' list1 is the last option in the result and the only one followed by the end text rather
        ' than a separator.
        Dim list1 = part1

        ' There are 17 separators, placed only between options. Lookup(320198) is appended once,
        ' after list1, and not after each option.
        result = list18 + StringTable.Lookup(34324) + list17 + StringTable.Lookup(34324) + list16 + StringTable.Lookup(34324) + list15 + StringTable.Lookup(34324) + list14 + StringTable.Lookup(34324) + list13 + StringTable.Lookup(34324) + list12 + StringTable.Lookup(34324) + list11 + StringTable.Lookup(34324) + list10 + StringTable.Lookup(34324) + list9 + StringTable.Lookup(34324) + list8 + StringTable.Lookup(34324) + list7 + StringTable.Lookup(34324) + list6 + StringTable.Lookup(34324) + list5 + StringTable.Lookup(34324) + list4 + StringTable.Lookup(34324) + list3 + StringTable.Lookup(34324) + list2 + StringTable.Lookup(34324) + list1 + StringTable.Lookup(320198)

        ' Nothing is kept between calls, so each call repeats all thirty-seven lookups: the
        ' suffix, eighteen parts, seventeen separators and the end text.
        Return result
    End Function

    ''' <summary>
    ''' Adds the four combo boxes of one group and appends their four slots to groupIndexes. Groups
    ''' must be added in ascending order starting at 1. Group 1 writes the shared column titles and
    ''' pushes the panel state, and group 11 pops that state. Starting anywhere else leaves group 11
    ''' popping a state this method never pushed.
    ''' </summary>
    Private Sub AddGroupBoxes(groupNumber As Integer, ByRef entries As String(), ByRef panel As LabelLayout.PanelState, ByRef groupIndexes As Integer())

        ' MethodNumString ends in the group number, so for group 7 it is Lookup(2766) followed by
        ' "7". That text goes into the names of all four boxes of the group, and appears twice in
        ' the first box's name.
        Dim MethodNumString As String

        ' Slots per group are 90 + g, 110 + g, 170 + g and 190 + g. For groups 1 to 20 these cover
        ' 91–110, 111–130, 171–190 and 191–210, so the four ranges never overlap. A group 21 would
        ' put its first box in slot 111, which group 1 already uses for its second box. Page 323
        ' fills no slot in 91–130 or 171–210 directly, and its entries run from 0 to 311.
        Dim index_B_group_property = 90 + groupNumber
        ' For group 12 the four slots are 102, 122, 182 and 202, and the same four numbers are
        ' appended to groupIndexes in that order at the end of the call.
        Dim index_low_PROP = 110 + groupNumber
        Dim index_B_group_property_3 = 170 + groupNumber
        Dim index_low_PROP_3 = 190 + groupNumber

        ' The first box of the group gets height (34) in its last argument. The other three boxes
        ' get vertical_spacing (3) in that same position.
        Dim height = 34
        Dim vertical_spacing = 3

        ' Hbox (110) is passed in the same argument position to all four boxes of every group, so
        ' the whole grid shares that value.
        Dim Hbox = 110
        Dim LeftBox = 15
        ' TopBox feeds both the first column title (TopBox + 40) and the first box's position
        ' (TopBox + 8), so changing it moves both together.
        Dim TopBox = 30
        ' LeftBoxLine2 is 30 + 40 = 70 and is used only for the first column title. TopBox3 (190)
        ' places the other three titles and the lower three boxes of each group.
        Dim LeftBoxLine2 = TopBox + 40
        Dim TopBox3 = 190
        Dim LeftBoxLine2_3 = TopBox3
        Dim HelpId = 3405

        ' The group number is appended to this text, and the result is built into every box name,
        ' so the twenty groups get distinct names. Only the first box takes the group number
        ' itself as its default.
        MethodNumString = StringTable.Lookup(2766) + groupNumber.ToString

        ' Groups 11 to 20 move down by 290 and form a second block. Their first box moves from 38
        ' (30 + 8) to 328, and their other three boxes move from 190 to 480. Groups 1 to 10 keep
        ' an offset of 0.
        Dim extra_box3_stuff_space As Integer

        extra_box3_stuff_space = 0
        Dim extra_box3 = 290

        ' The test is strict. Group 10 stays in the first block with offset 0, and group 11 is the
        ' first to take the 290 shift.
        If groupNumber > 10 Then
            extra_box3_stuff_space = extra_box3
        End If

        ' The column titles for both blocks are built once, in group 1. Slots 74–77 go at 70 and
        ' 190, and slots 85–88 go at the same places plus 290, which gives 360 and 480. The slots
        ' are fixed, so writing them for every group would only overwrite the same entries.
        If groupNumber = 1 Then

            entries(74) = panel.AddLabelTitle(StringTable.Lookup(730383), LeftBoxLine2)
            ' Only slot 74 is added before this Deactivate. Slots 75 to 77 and all of 85 to 88,
            ' including the second block's first title, are added between it and the Activate
            ' below.
            panel.Deactivate()

            ' Slots 75, 76 and 77 all receive the same position argument, 190, and differ only in
            ' their text.
            entries(75) = panel.AddLabelTitle(StringTable.Lookup(652484), TopBox3)

            entries(76) = panel.AddLabelTitle(StringTable.Lookup(730400), TopBox3)
            entries(77) = panel.AddLabelTitle(StringTable.Lookup(730423), TopBox3)

            ' second group

            entries(85) = panel.AddLabelTitle(StringTable.Lookup(730383), LeftBoxLine2 + extra_box3)
            entries(86) = panel.AddLabelTitle(StringTable.Lookup(652484), TopBox3 + extra_box3)

            entries(87) = panel.AddLabelTitle(StringTable.Lookup(730400), TopBox3 + extra_box3)
            entries(88) = panel.AddLabelTitle(StringTable.Lookup(730423), TopBox3 + extra_box3)

            ' This Activate comes before the PushState that follows, so PushState is called with
            ' the panel active again.
            panel.Activate()

        End If

        ' The push comes after the titles and before group 1's first box. Group 11 restores it, so
        ' the second block starts from the same panel state as the first block did.
        If groupNumber = 1 Then
            panel.PushState()
        End If

        If groupNumber = 11 Then
            ' Only group 11 pops. Groups 2 to 10 and 12 to 20 each continue from whatever state
            ' the previous group left, while group 11 returns to the state saved before group 1's
            ' first box.
            panel.PopState()
        End If

        ' The first box's name holds MethodNumString twice, around Lookup(730450), and its default
        ' is the bare group number, so group 3 defaults to "3".
        entries(index_B_group_property) = panel.AddInputBox(
           _ButtonType.ComboBox2,
           StringTable.Lookup(320103) + MethodNumString + StringTable.Lookup(730450) + MethodNumString, groupNumber.ToString, 296, 3092, "", Hbox, TopBox + 8 + extra_box3_stuff_space, height)

        ' The lower three boxes are added between this Deactivate and the Activate below. The
        ' first box is added before it.
        panel.Deactivate()

        ' These three boxes use the same id pairs in every group (1934 and 3091, 1937 and 2133,
        ' 1938 and 2134), so only their names and slots tell the twenty groups apart.
        entries(index_low_PROP) = panel.AddInputBox(
            _ButtonType.ComboBox2,
            StringTable.Lookup(320103) + MethodNumString + StringTable.Lookup(730475), StringTable.Lookup(20279), 1934, 3091, "", Hbox, TopBox3 + extra_box3_stuff_space, vertical_spacing)

        entries(index_B_group_property_3) = panel.AddInputBox(
            _ButtonType.ComboBox2,
            StringTable.Lookup(320103) + MethodNumString + StringTable.Lookup(730506),
            StringTable.Lookup(1982), 1937, 2133, "", Hbox, TopBox3 + extra_box3_stuff_space, vertical_spacing)

        entries(index_low_PROP_3) = panel.AddInputBox(
            _ButtonType.ComboBox2,
            StringTable.Lookup(320103) + MethodNumString + StringTable.Lookup(730541), StringTable.Lookup(1979), 1938, 2134, "", Hbox, TopBox3 + extra_box3_stuff_space, vertical_spacing)

        ' The Deactivate and Activate pair is balanced inside every call, so the panel is active
        ' again when the next group starts.
        panel.Activate()

        ' groupIndexes grows by four on each call, in the order the boxes were added. When Nothing
        ' is passed the upper bound is taken as -1, so the first call creates positions 0 to 3.
        ' After twenty calls the array holds 80 slots, with group g at positions 4(g - 1) to 4g -
        ' 1. ByRef is needed because ReDim Preserve replaces the array, and the caller must
        ' receive the new one.
        Dim np = If(groupIndexes IsNot Nothing, groupIndexes.GetUpperBound(0), -1)
        ' On the second call np is 3, so the array grows to positions 0 to 7, and Preserve keeps
        ' the four values written by group 1.
        ReDim Preserve groupIndexes(np + 4)
        ' The values are stored in the order the boxes were added, so when the calls start from
        ' Nothing and run in group order, position 4(g - 1) always holds group g's first box.
        groupIndexes(np + 1) = index_B_group_property
        groupIndexes(np + 2) = index_low_PROP
        groupIndexes(np + 3) = index_B_group_property_3
        groupIndexes(np + 4) = index_low_PROP_3

    End Sub

    ''' <summary>
    ''' Fills in the layout for one page. Each case sets sectionName and entryCount, then replaces
    ''' entries with a new array of entryCount + 1 elements (0 to entryCount). The highest slot a
    ''' page may use is therefore entryCount itself. A page number with no case leaves all the ByRef
    ''' arguments unchanged.
    ''' </summary>
    Public Sub ConfigurePage(ByRef pageNumber As Integer, _
                             ByRef sectionName As String, _
                             ByRef entryCount As Integer, _
                             ByRef entries() As String, _
                             ByRef panel As LabelLayout.PanelState)


        ' pageNumber is only read here, never assigned. Every case sets sectionName to the same
        ' Lookup(596287) text, so the pages differ only in entryCount, in the slots they fill and
        ' in the arguments they pass.
        Select Case pageNumber

            ' Page 25 uses AddSimpleBox where the later pages use AddListButton, AddInputBox and
            ' AddTextInput, and its final block has two columns of four combo boxes each.
            Case 25

                sectionName = StringTable.Lookup(596287)
                ' Slot 308 is assigned below, so entryCount cannot drop below 308 on this page.
                entryCount = 308

                ' ReDim without Preserve discards what entries held before. Every slot not
                ' assigned below stays Nothing.
                ReDim entries(entryCount)

                ' Every page opens with a panel.Add whose third argument is True. The first
                ' argument is page-specific, 248 here; the second is 270 on pages 25 to 320 and
                ' 273 on pages 321 and 323.
                Call panel.Add(248, 270, True)

                ' Page 25 builds slot 1 with 0, id 1597 and no fourth argument. Pages 26 and 316
                ' to 318 pass 2 and add a trailing 250, pages 319 to 321 pass 2 without it, and
                ' page 323 passes 1.
                entries(1) = panel.BuildRow(0, 1597, panel.NormalizeSelection(StringTable.Lookup(730574), ""))

                ' The Lookup(722523) heading lands in slot 303 here, in 304 on pages 26 and 316 to
                ' 318, in 31 on page 320 and in 309 on page 321.
                entries(303) = panel.BuildHeading(StringTable.Lookup(722523))

                ' The Lookup(722609) text also appears in the list button in slot 306 on pages 26
                ' and 316 to 320 and in slot 10 on page 321. Those pages build it with
                ' AddListButton instead.
                entries(164) = panel.AddSimpleBox(_ButtonType.ListBox,
                                       StringTable.Lookup(730621),
                                       StringTable.Lookup(722609), 120)

                ' Headings 292, 293 and 294 carry the same three texts (717370, 315051 and 676221)
                ' on pages 25 to 320. Page 321 moves the first to slot 38 and the third to slot
                ' 292.
                entries(292) = panel.BuildHeading(StringTable.Lookup(717370))

                ' This CL range box is the same on every page except for its last id, which is
                ' 2992 here and 2956 elsewhere. Pages 321 and 323 put it in slot 7 instead of slot
                ' 3.
                entries(3) = panel.AddRangeBox(_RangeType.CL,
                                       StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2992)

                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))

                ' On page 25, slot 2 holds this N_GE3 box with ids 309 and 1027. Pages 26 to 320
                ' reuse that id pair for an N_GE4 box in slot 5, and page 321 pairs 1027 with 351
                ' for an AtLeastOne box.
                entries(2) = panel.AddRangeBox(_RangeType.N_GE3,
                                       StringTable.Lookup(255454), StringTable.Lookup(715512), 309, 1027)

                entries(294) = panel.BuildHeading(StringTable.Lookup(676221))

                ' This box uses first id 519, slots 5, 6, 8 and 163 use 545, and slot 9 uses 385.
                ' The second ids of slots 3, 4, 5, 6, 8, 9 and 163 run from 2992 to 2998 in the
                ' order the boxes are added.
                entries(4) = panel.AddRangeBox(_RangeType.GT0,
                                       StringTable.Lookup(730642),
                                       StringTable.Lookup(20279), 519, 2993)

                ' This heading is followed by three subheadings, in slots 306, 307 and 302, each
                ' placed before the box or boxes it introduces.
                entries(308) = panel.BuildHeading(StringTable.Lookup(549422))

                entries(306) = panel.BuildSubHeading(StringTable.Lookup(715539))

                entries(5) = panel.AddRangeBox(_RangeType.GT0,
                                       StringTable.Lookup(716152), StringTable.Lookup(37082), 545, 2994)

                entries(307) = panel.BuildSubHeading(StringTable.Lookup(715633))

                entries(6) = panel.AddRangeBox(_RangeType.SD,
                                       StringTable.Lookup(715684), StringTable.Lookup(20279), 545, 2995)

                entries(302) = panel.BuildSubHeading(StringTable.Lookup(715747))

                ' Slot 7 uses the List_42 button type, which no other page in this module uses.
                entries(7) = panel.AddSimpleBox(_ButtonType.List_42,
                                       StringTable.Lookup(715806), StringTable.Lookup(715827))

                ' Slots 8, 9 and 163 take panel.Indent + 10 and panel.Margin - 10, so they follow
                ' the panel's current indent and margin rather than fixed values.
                entries(8) = panel.AddRangeBox(_RangeType.SD,
                                       StringTable.Lookup(715922), StringTable.Lookup(20279), 545, 2996, "", 0, panel.Indent + 10, panel.Margin - 10)


                ' Slot 8 is added before this Deactivate, and slots 9 and 163 between it and the
                ' Activate, although all three take the same indent and margin arguments.
                panel.Deactivate()

                entries(9) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                       StringTable.Lookup(622394), StringTable.Lookup(37082), 385, 2997, "", 0, panel.Indent + 10, panel.Margin - 10)


                entries(163) = panel.AddRangeBox(_RangeType.SD,
                                       StringTable.Lookup(715981), StringTable.Lookup(20279), 545, 2998, "", 0, panel.Indent + 10, panel.Margin - 10)

                panel.Activate()

                ' Each page starts its options section with a panel.Add whose second argument is
                ' 60. The first argument is 185 on pages 25 to 320, 126 on page 321 and 166 on
                ' page 323.
                panel.Add(185, 60)

                ' The options section opens with the Lookup(563484) heading in slot 296 on every
                ' page.
                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                ' Slot 11's label and last argument vary by page. Page 25 uses Lookup(563541) with
                ' Lookup(611309); pages 26 and 316 to 320 use Lookup(565304) with Lookup(632092);
                ' pages 321 and 323 use Lookup(565304) with Lookup(611309).
                entries(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(611309))

                entries(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                ' Slot 47 is the same check box on every page, indented 20 past the panel's
                ' current indent like the check box before it.
                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                ' Slot 28 ends with Lookup(605755) on pages 25 to 320 and with Lookup(599391) on
                ' pages 321 and 323.
                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                panel.Deactivate()

                ' Page 25 builds slot 112 with AddSimpleBox and a trailing 0 and 205. The other
                ' pages pass the same 205 through AddInputBox, with ids 371 and 1121.
                entries(112) = panel.AddSimpleBox(
                                            _ButtonType.ComboBox2,
                                            StringTable.Lookup(599402),
                                            "", 0, 205)

                panel.Activate()

                ' On every page this runs at the same point: after the options section and its
                ' closing Activate, and before the default check box in slot 90.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entries, panel)

                ' On every page the default check box goes into slot 90, right after
                ' LoadEntryValues.
                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' On pages 25 to 320, SetBounds(145, 60) comes before the first list of this
                ' section; pages 321 and 323 have no such call at this point.
                panel.SetBounds(145, 60)

                ' Slots 20 and 22 share the default Lookup(730707), which slot 21 below also uses.
                entries(20) = panel.AddSimpleBox(
                    _ButtonType.ListBox,
                    StringTable.Lookup(619080),
                    StringTable.Lookup(730707))

                entries(22) = panel.AddSimpleBox(
                    _ButtonType.ListBox,
                    StringTable.Lookup(586836),
                    StringTable.Lookup(730750))

                ' Heading 301 introduces the text box in slot 13. From page 26 on, that box's
                ' label is the same Lookup(564143) text as the heading.
                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))

                entries(13) = panel.AddSimpleBox(
                    _ButtonType.TextBox2,
                    StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)


                ' The last argument matches the second argument of the panel.Add that follows it.
                ' That value is 150 on pages 25, 321 and 323 and 160 on pages 26 and 316–320.
                Call LabelLayout.AddStandardRow(1596, entries, panel, 150)


                panel.Add(170, 150)

                ' Heading 18, with Lookup(564322), opens this section on every page.
                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                ' This page narrows the bounds to 140 here after using 145 for slot 20's section;
                ' pages 26 and 316 to 320 use 145 both times.
                panel.SetBounds(140, 60)

                entries(21) = panel.AddSimpleBox(_ButtonType.ListBox,
                                       StringTable.Lookup(564405), StringTable.Lookup(730707))

                ' Heading 19, with Lookup(564588), comes before the final combo box block on every
                ' page.
                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' This PushState is matched by the PopState before SetRange, and the first column
                ' of combo boxes is added between the two calls.
                panel.PushState()

                ' These bounds set up the first column for slots 150, 154, 155 and 157. Pages 26
                ' to 320 use 120 and 140, page 321 uses 126 and 140, and page 323 uses 166 and
                ' 160.
                panel.SetBounds(115, 140)

                entries(150) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                        StringTable.Lookup(730793),
                                        StringTable.Lookup(564702))


                entries(154) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                           StringTable.Lookup(723493), StringTable.Lookup(255454))

                entries(155) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                               StringTable.Lookup(717659), StringTable.Lookup(717391))

                entries(157) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                               StringTable.Lookup(730834),
                                               StringTable.Lookup(723565))



                ' PopState returns the panel to the state saved before the first column. SetRange
                ' then moves the start across for the second column, which holds slots 151, 152,
                ' 153 and 158.
                panel.PopState()
                ' SetRange places the second column at 325 (170 + 155). Pages 26 and 316–318 use
                ' 305 (170 + 135), and pages 319 and 320 use 335 (170 + 165).
                panel.SetRange(170 + 155, 105, 140)


                entries(151) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                               StringTable.Lookup(716131), StringTable.Lookup(716152))


                entries(152) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                         StringTable.Lookup(730883), StringTable.Lookup(716196))


                entries(153) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                         StringTable.Lookup(730908), StringTable.Lookup(716246))


                entries(158) = panel.AddSimpleBox(_ButtonType.ComboBox2,
                                         StringTable.Lookup(730933), StringTable.Lookup(622394))


            ' Pages 26, 316 and 317 share one layout, with two inner switches on pageNumber: one
            ' for the opening panel.Add, and one for the slot 305 heading together with slot 6's
            ' range box.
            Case 26, 316, 317
                sectionName = StringTable.Lookup(596287)
                ' The highest slot this case assigns directly is 307, so slots 308 and 309 stay
                ' Nothing unless a LabelLayout call fills them.
                entryCount = 309

                ReDim entries(entryCount)

                ' Pages 26, 316 and 317 share this layout. They differ only in the first panel.Add
                ' argument and in the heading, label and last argument for slot 6.
                Select Case pageNumber
                    Case 26
                        panel.Add(188, 270, True)
                    Case 316
                        panel.Add(258, 270, True)
                    Case 317
                        panel.Add(236, 270, True)
                End Select

                ' Pages 26 and 316 to 318 build slot 1 the same way, from the normalized
                ' Lookup(725639) text with a trailing 250.
                entries(1) = panel.BuildRow(2, 1598, panel.NormalizeSelection(StringTable.Lookup(725639), ""), 250)


                entries(304) = panel.BuildHeading(StringTable.Lookup(722523))

                ' This list button (ids 2036 and 2948, default Lookup(725682), last argument 140)
                ' is the same on pages 26 and 316 to 320.
                entries(306) = panel.AddListButton(_ButtonType.ListBox,
                                      StringTable.Lookup(722609),
                                      0, 2036, 2948, StringTable.Lookup(725682), 140)


                entries(292) = panel.BuildHeading(StringTable.Lookup(717370))


                entries(3) = panel.AddRangeBox(_RangeType.CL,
                                       StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2956)


                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))

                ' Slot 5's N_GE4 box keeps page 25's ids 309 and 1027 but takes a different
                ' default, Lookup(615785).
                entries(5) = panel.AddRangeBox(_RangeType.N_GE4,
                                       StringTable.Lookup(255454), StringTable.Lookup(615785), 309, 1027)

                entries(294) = panel.BuildHeading(StringTable.Lookup(676221))

                ' Slot 2 passes 3433 here, while pages 318 to 321 pass 3432 for the same box type
                ' and label.
                entries(2) = panel.AddRangeBox(_RangeType.Corr_GT0_LT2,
                                                 StringTable.Lookup(730956), StringTable.Lookup(37068), 1562, 3433)

                ' Slot 307 (Corr_GT0_LT1 with ids 1562 and 3395) is shared with page 318. Pages
                ' 319 to 321 keep 3395 but use 2038 as the first id.
                entries(307) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                      StringTable.Lookup(731015), StringTable.Lookup(559426), 1562, 3395)

                Select Case pageNumber
                    Case 26
                        entries(305) = panel.BuildHeading(StringTable.Lookup(731066))
                        entries(6) = panel.AddRangeBox(_RangeType.Corr_GTNeg1_LT1,
                      StringTable.Lookup(731123), StringTable.Lookup(37082), 1599, 3101)
                    Case 316
                        entries(305) = panel.BuildHeading(StringTable.Lookup(731170))
                        ' The last argument, 258, equals this page's first panel.Add argument.
                        ' Page 317 passes 236 the same way.
                        entries(6) = panel.AddRangeBox(_RangeType.Corr_GTNeg1_LT1,
                      StringTable.Lookup(731259), StringTable.Lookup(37082), 1599, 3101, "", 0, 0, 258)
                    Case 317
                        entries(305) = panel.BuildHeading(StringTable.Lookup(731338))
                        entries(6) = panel.AddRangeBox(_RangeType.Corr_GTNeg1_LT1,
                       StringTable.Lookup(731423), StringTable.Lookup(37082), 1599, 3101, "", 0, 0, 236)
                End Select


                panel.Add(185, 60)

                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))

                ' This check box (563607, 2104) sits in slot 162 on pages 26 and 316–320, but in
                ' slot 161 on pages 25, 321 and 323. On page 323, slot 162 holds a different box.
                entries(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                ' As on page 25, only slot 112 sits inside this Deactivate and Activate pair.
                panel.Deactivate()

                ' This combo (371, 1121) uses slot 112 on pages 26 and 316–320 and slot 46 on
                ' pages 321 and 323. On page 25, slot 112 holds a simple box instead.
                entries(112) = panel.AddInputBox(
                                            _ButtonType.ComboBox2,
                                            "",
                                            StringTable.Lookup(20279),
                                                371, 1121, "", 0, 0, 205)

                panel.Activate()


                ' LoadEntryValues runs after the options section's Activate has closed. Pages 25
                ' and 316 to 321 use the same ScreenIds kind here.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                panel.SetBounds(145, 60)
                ' Slots 20, 22 and 26 all pass 3, 234 and 1040 and differ only in their label. The
                ' matching boxes in the lower group, slots 21, 29 and 30, pass 2 instead of 3.
                entries(20) = panel.AddListButton(
                  _ButtonType.ListBox,
                  StringTable.Lookup(717507),
                3, 234, 1040)


                entries(22) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(725508),
                    3, 234, 1040)

                entries(26) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(703846),
                    3, 234, 1040)


                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                ' From page 26 on, AddTextInput gets ids 1034, 510, 0 and 80 on every page, and
                ' reuses the slot 301 heading text as its label.
                entries(13) = panel.AddTextInput(
                                            _ButtonType.TextBox2,
                                            StringTable.Lookup(564143),
                                            "", 1034, 510, 0, 80)

                ' Id 1601 belongs to this shared layout. Pages 318, 319 and 320 pass 1959, 2035
                ' and 2045, and page 25 passes 1596.
                Call LabelLayout.AddStandardRow(1601, entries, panel, 160)


                panel.Add(170, 160)

                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(145, 60)

                ' In this group only slot 21 passes 1041 as its last id; slots 29 and 30 pass 1040
                ' like the upper group. The same split holds on every page from 26 on.
                entries(21) = panel.AddListButton(
                  _ButtonType.ListBox,
                  StringTable.Lookup(717507),
                  2, 234, 1041)


                entries(29) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(725508),
                   2, 234, 1040)

                entries(30) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(703846),
                   2, 234, 1040)


                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' The first column, between this PushState and the PopState below, holds slots
                ' 150, 153 and 152, in that order.
                panel.PushState()

                panel.SetBounds(120, 140)

                ' From page 26 on, every combo box in this final block passes 1132 as its last id;
                ' only the first id and the texts change.
                entries(150) = panel.AddInputBox(_ButtonType.ComboBox2,
                                       StringTable.Lookup(717603),
                                        StringTable.Lookup(731498),
                                       1602, 1132)


                entries(153) = panel.AddInputBox(_ButtonType.ComboBox2,
                   StringTable.Lookup(255454),
                   StringTable.Lookup(319997), 1506, 1132)

                entries(152) = panel.AddInputBox(_ButtonType.ComboBox2,
                     StringTable.Lookup(717391),
                      StringTable.Lookup(558305), 1507, 1132)


                panel.PopState()

                ' The second column here holds slots 151 and 154; page 318 adds a third, slot 156.
                panel.SetRange(170 + 135, 165, 140)

                entries(151) = panel.AddInputBox(_ButtonType.ComboBox2,
                                                       StringTable.Lookup(726028),
                                                      StringTable.Lookup(731531),
                                                      1603, 1132)

                entries(154) = panel.AddInputBox(_ButtonType.ComboBox2,
                                                       StringTable.Lookup(731552),
                                                      StringTable.Lookup(731585),
                                                      1604, 1132)


            ' Page 318 follows the shared layout of pages 26, 316 and 317 and adds four controls:
            ' a Prop01 range box in slot 7, list buttons in slots 31 and 32, and a third combo
            ' box, slot 156, in the second column.
            Case 318
                sectionName = StringTable.Lookup(596287)

                entryCount = 309

                ReDim entries(entryCount)

                panel.Add(230, 270, True)

                entries(1) = panel.BuildRow(2, 1598, panel.NormalizeSelection(StringTable.Lookup(725639), ""), 250)

                entries(304) = panel.BuildHeading(StringTable.Lookup(722523))


                entries(306) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(722609),
                                                                                 0, 2036, 2948, StringTable.Lookup(725682), 140)


                entries(292) = panel.BuildHeading(StringTable.Lookup(717370))

                entries(3) = panel.AddRangeBox(_RangeType.CL,
                                       StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2956)


                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))

                entries(5) = panel.AddRangeBox(_RangeType.N_GE4,
                                       StringTable.Lookup(255454), StringTable.Lookup(615785), 309, 1027)

                entries(294) = panel.BuildHeading(StringTable.Lookup(676221))

                ' On this page slots 2 and 307 both take the default Lookup(325602), where pages
                ' 26, 316 and 317 use Lookup(37068) and Lookup(559426).
                entries(2) = panel.AddRangeBox(_RangeType.Corr_GT0_LT2,
                                        StringTable.Lookup(730956), StringTable.Lookup(325602), 1562, 3432)


                entries(307) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                      StringTable.Lookup(731015), StringTable.Lookup(325602), 1562, 3395)

                entries(305) = panel.BuildHeading(StringTable.Lookup(731588))

                ' Slot 6 and the slot 7 box after it share the default Lookup(324042).
                entries(6) = panel.AddRangeBox(_RangeType.Corr_GTNeg1_LT1,
                                                StringTable.Lookup(731635), StringTable.Lookup(324042), 1599, 3101)


                entries(7) = panel.AddRangeBox(_RangeType.Prop01,
                                                StringTable.Lookup(731712), StringTable.Lookup(324042), 341, 3430)


                panel.Add(185, 60)

                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))

                entries(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)


                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                panel.Deactivate()

                entries(112) = panel.AddInputBox(
                                            _ButtonType.ComboBox2,
                                            "",
                                            StringTable.Lookup(20279),
                                                371, 1121, "", 0, 0, 205)

                panel.Activate()


                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                panel.SetBounds(145, 60)

                entries(20) = panel.AddListButton(
                _ButtonType.ListBox,
                StringTable.Lookup(717507),
                3, 234, 1040)

                entries(22) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(725508),
                    3, 234, 1040)

                entries(26) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(703846),
                    3, 234, 1040)


                ' Slot 31 passes 2 where slots 20, 22 and 26 above pass 3; its partner in the
                ' lower group is slot 32.
                entries(31) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(595603),
                    2, 234, 1040)


                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                entries(13) = panel.AddTextInput(
                                            _ButtonType.TextBox2,
                                            StringTable.Lookup(564143),
                                            "", 1034, 510, 0, 80)

                Call LabelLayout.AddStandardRow(1959, entries, panel, 160)

                panel.Add(170, 160)

                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(145, 60)
                entries(21) = panel.AddListButton(
                _ButtonType.ListBox,
                StringTable.Lookup(717507),
                2, 234, 1041)


                entries(29) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(725508),
                   2, 234, 1040)

                entries(30) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(703846),
                    2, 234, 1040)

                entries(32) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(595603),
                    2, 234, 1040)

                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))


                panel.PushState()

                panel.SetBounds(120, 140)


                entries(150) = panel.AddInputBox(_ButtonType.ComboBox2,
                                    StringTable.Lookup(717603),
                                    StringTable.Lookup(731498), 1602, 1132)

                entries(153) = panel.AddInputBox(_ButtonType.ComboBox2,
                   StringTable.Lookup(255454),
                   StringTable.Lookup(319997), 1506, 1132)

                entries(152) = panel.AddInputBox(_ButtonType.ComboBox2,
                     StringTable.Lookup(717391),
                     StringTable.Lookup(558305), 1507, 1132)

                panel.PopState()
                panel.SetRange(170 + 135, 165, 140)

                entries(151) = panel.AddInputBox(_ButtonType.ComboBox2,
                                                       StringTable.Lookup(726028),
                                                      StringTable.Lookup(731531),
                                                      1603, 1132)

                entries(154) = panel.AddInputBox(_ButtonType.ComboBox2,
                                                       StringTable.Lookup(731552),
                                                      StringTable.Lookup(731585),
                                                                     1604, 1132)

                ' Slot 156 adds id 1880 to the second column; page 321 uses the same Lookup(33429)
                ' default in its slot 151.
                entries(156) = panel.AddInputBox(_ButtonType.ComboBox2,
                                                       StringTable.Lookup(731781),
                                                      StringTable.Lookup(33429),
                                                                     1880, 1132)


            ' Page 319 reorders the top section: a heading in slot 31 and a list button in slot 32
            ' come before slot 306, slot 5's label changes to Lookup(647676), and an N_GE2 box is
            ' added in slot 7. Its final block has four boxes in the first column and three in the
            ' second.
            Case 319
                sectionName = StringTable.Lookup(596287)

                entryCount = 309

                ReDim entries(entryCount)

                panel.Add(212, 270, True)

                ' Pages 319 and 320 build slot 1 the same way, from Lookup(731808) with id 2034
                ' and no trailing 250.
                entries(1) = panel.BuildRow(2, 2034, panel.NormalizeSelection(StringTable.Lookup(731808), ""))

                entries(31) = panel.BuildHeading(StringTable.Lookup(731843))

                ' Slot 32 passes an empty default text, where the list button in slot 306 after it
                ' passes Lookup(725682).
                entries(32) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(731936),
                                                                                  0, 2033, 3431, "", 200)

                entries(306) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(722609),
                                                                                  0, 2036, 2948, StringTable.Lookup(725682), 140)


                entries(292) = panel.BuildHeading(StringTable.Lookup(717370))

                entries(3) = panel.AddRangeBox(_RangeType.CL,
                                       StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2956)


                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))

                entries(5) = panel.AddRangeBox(_RangeType.N_GE4,
                                       StringTable.Lookup(647676), StringTable.Lookup(615785), 309, 1027)

                entries(7) = panel.AddRangeBox(_RangeType.N_GE2,
                                                       StringTable.Lookup(710228),
                                                       StringTable.Lookup(710287), 2037, 3393)

                entries(294) = panel.BuildHeading(StringTable.Lookup(676221))

                entries(2) = panel.AddRangeBox(_RangeType.Corr_GT0_LT2,
                                        StringTable.Lookup(730956), StringTable.Lookup(37068), 2038, 3432)

                entries(307) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                      StringTable.Lookup(731015), StringTable.Lookup(559426), 2038, 3395)


                entries(305) = panel.BuildHeading(StringTable.Lookup(731971))

                ' Slot 6 uses Corr_GE0_LT1 with id 3394. Pages 26 and 316 to 318 use
                ' Corr_GTNeg1_LT1 with 3101, and page 320 uses Corr_GT0_LT1 with 3434.
                entries(6) = panel.AddRangeBox(_RangeType.Corr_GE0_LT1,
                                                StringTable.Lookup(732050), StringTable.Lookup(37082), 2038, 3394)


                panel.Add(185, 60)

                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))

                entries(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                panel.Deactivate()

                entries(112) = panel.AddInputBox(
                                            _ButtonType.ComboBox2,
                                            "",
                                            StringTable.Lookup(20279),
                                                371, 1121, "", 0, 0, 205)

                panel.Activate()


                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                panel.SetBounds(145, 60)

                entries(20) = panel.AddListButton(
                 _ButtonType.ListBox,
                 StringTable.Lookup(717507),
                 3, 234, 1040)

                entries(22) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(725508),
                    3, 234, 1040)

                entries(26) = panel.AddListButton(
                _ButtonType.ListBox,
                StringTable.Lookup(703846),
                3, 234, 1040)


                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                entries(13) = panel.AddTextInput(
                                            _ButtonType.TextBox2,
                                            StringTable.Lookup(564143),
                                            "", 1034, 510, 0, 80)

                Call LabelLayout.AddStandardRow(2035, entries, panel, 160)

                panel.Add(170, 160)

                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(145, 60)
                entries(21) = panel.AddListButton(
                 _ButtonType.ListBox,
                 StringTable.Lookup(717507),
                 2, 234, 1041)


                entries(29) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(725508),
                   2, 234, 1040)

                entries(30) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(703846),
                   2, 234, 1040)


                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))


                panel.PushState()

                panel.SetBounds(120, 140)


                ' Slot 150 takes the default Lookup(732119) and id 2040 here; page 320 uses
                ' Lookup(732494) and 2044 in the same place.
                entries(150) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(717603),
                                       StringTable.Lookup(732119),
                                                           2040, 1132)

                ' Slots 153 and 152 match pages 26 to 318, except that slot 153's label here and
                ' on page 320 is Lookup(710473) instead of Lookup(255454).
                entries(153) = panel.AddInputBox(_ButtonType.ComboBox2,
                   StringTable.Lookup(710473),
                   StringTable.Lookup(319997), 1506, 1132)

                entries(152) = panel.AddInputBox(_ButtonType.ComboBox2,
                     StringTable.Lookup(717391),
                      StringTable.Lookup(558305), 1507, 1132)

                ' On this page and on page 320, slot 151 is added in the first column, before the
                ' PopState, instead of opening the second column.
                entries(151) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(732136),
                                     StringTable.Lookup(80044),
                                                           1603, 1132)

                panel.PopState()
                ' The second argument is 80 here and on page 320, against 105 on page 25 and 165
                ' on pages 26 and 316 to 318.
                panel.SetRange(170 + 165, 80, 140)

                entries(156) = panel.AddInputBox(
                                  _ButtonType.ComboBox2,
                                                            StringTable.Lookup(732159),
                                                            StringTable.Lookup(732180),
                                  1798, 1132)

                entries(154) = panel.AddInputBox(
                                 _ButtonType.ComboBox2,
                                                           StringTable.Lookup(732199),
                                                           StringTable.Lookup(389805),
                                 2039, 1132)

                entries(155) = panel.AddInputBox(
                                 _ButtonType.ComboBox2,
                                                             StringTable.Lookup(732216),
                                                             StringTable.Lookup(330300),
                                 2032, 1132)


            ' Page 320 mirrors page 319 with different texts and ids. It puts the Lookup(722523)
            ' heading in slot 31, has no list button in slot 32, and makes slot 6 a Corr_GT0_LT1
            ' box with id 3434.
            Case 320
                sectionName = StringTable.Lookup(596287)

                entryCount = 309

                ReDim entries(entryCount)

                panel.Add(198, 270, True)

                entries(1) = panel.BuildRow(2, 2034, panel.NormalizeSelection(StringTable.Lookup(731808), ""))

                entries(31) = panel.BuildHeading(StringTable.Lookup(722523))

                entries(306) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(722609),
                                                                                  0, 2036, 2948, StringTable.Lookup(725682), 140)


                entries(292) = panel.BuildHeading(StringTable.Lookup(717370))

                entries(3) = panel.AddRangeBox(_RangeType.CL,
                                       StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2956)


                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))

                entries(5) = panel.AddRangeBox(_RangeType.N_GE4,
                                       StringTable.Lookup(647676), StringTable.Lookup(615785), 309, 1027)

                ' Slot 7 keeps page 319's N_GE2 type but passes ids 2047 and 3396, where page 319
                ' has 2037 and 3393.
                entries(7) = panel.AddRangeBox(_RangeType.N_GE2,
                                                           StringTable.Lookup(732239),
                                                           StringTable.Lookup(732284), 2047, 3396)

                entries(294) = panel.BuildHeading(StringTable.Lookup(676221))

                entries(2) = panel.AddRangeBox(_RangeType.Corr_GT0_LT2,
                                        StringTable.Lookup(730956), StringTable.Lookup(37068), 2038, 3432)

                entries(307) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                       StringTable.Lookup(732311), StringTable.Lookup(559426), 2038, 3395)


                entries(305) = panel.BuildHeading(StringTable.Lookup(732364))

                entries(6) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                        StringTable.Lookup(732433), StringTable.Lookup(37082), 2038, 3434)


                panel.Add(185, 60)

                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))

                entries(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                panel.Deactivate()

                entries(112) = panel.AddInputBox(
                                            _ButtonType.ComboBox2,
                                            "",
                                            StringTable.Lookup(20279),
                                                371, 1121, "", 0, 0, 205)

                panel.Activate()


                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                panel.SetBounds(145, 60)

                entries(20) = panel.AddListButton(
                 _ButtonType.ListBox,
                 StringTable.Lookup(717507),
                 3, 234, 1040)

                entries(22) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(725508),
                    3, 234, 1040)

                ' Slot 26's label here is Lookup(686108), which slot 30 below also uses; pages 26
                ' to 319 use Lookup(703846) for both.
                entries(26) = panel.AddListButton(
                _ButtonType.ListBox,
                StringTable.Lookup(686108),
                3, 234, 1040)


                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                entries(13) = panel.AddTextInput(
                                            _ButtonType.TextBox2,
                                            StringTable.Lookup(564143),
                                            "", 1034, 510, 0, 80)


                Call LabelLayout.AddStandardRow(2045, entries, panel, 160)

                panel.Add(170, 160)

                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(145, 60)
                entries(21) = panel.AddListButton(
                 _ButtonType.ListBox,
                 StringTable.Lookup(717507),
                 2, 234, 1041)


                entries(29) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(725508),
                   2, 234, 1040)

                entries(30) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(686108),
                   2, 234, 1040)


                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))


                panel.PushState()

                panel.SetBounds(120, 140)


                entries(150) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(717603),
                                       StringTable.Lookup(732494),
                                                           2044, 1132)

                entries(153) = panel.AddInputBox(_ButtonType.ComboBox2,
                   StringTable.Lookup(710473),
                   StringTable.Lookup(319997), 1506, 1132)

                entries(152) = panel.AddInputBox(_ButtonType.ComboBox2,
                     StringTable.Lookup(717391),
                      StringTable.Lookup(558305), 1507, 1132)

                entries(151) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(732136),
                                     StringTable.Lookup(80044),
                                                           1603, 1132)

                panel.PopState()
                ' This matches page 319 except for the last argument, which is 132 here instead of
                ' 140.
                panel.SetRange(170 + 165, 80, 132)

                entries(156) = panel.AddInputBox(
                                  _ButtonType.ComboBox2,
                                                            StringTable.Lookup(732521),
                                                            StringTable.Lookup(732544),
                                  2046, 1132)

                entries(154) = panel.AddInputBox(
                                 _ButtonType.ComboBox2,
                                                           StringTable.Lookup(732565),
                                                           StringTable.Lookup(732572),
                                 2043, 1132)

                entries(155) = panel.AddInputBox(
                                 _ButtonType.ComboBox2,
                                                             StringTable.Lookup(732577),
                                                             StringTable.Lookup(330300),
                                 2032, 1132)

            ' Page 321 reassigns many slots compared with pages 26 to 320. Its top section adds
            ' tool buttons, subheadings and variable selector combos, and its final block adds
            ' nine combo boxes, slots 150 to 158, in one run.
            Case 321
                sectionName = StringTable.Lookup(596287)

                ' Slot 309 is assigned below, so entryCount must stay at 309 or more.
                entryCount = 311

                ReDim entries(entryCount)

                panel.Add(185, 273, True)

                entries(1) = panel.BuildRow(2, 2052, panel.NormalizeSelection(StringTable.Lookup(732598), ""))

                entries(309) = panel.BuildHeading(StringTable.Lookup(722523))

                ' The list button that sits in slot 306 on pages 26 to 320 goes to slot 10 here,
                ' with the Lookup(732639) default instead of Lookup(725682).
                entries(10) = panel.AddListButton(_ButtonType.ListBox,
                                                  StringTable.Lookup(722609),
                                                  0, 2036, 2948, StringTable.Lookup(732639), 140)

                ' The headings shift on this page: Lookup(717370) goes to slot 38 rather than 292,
                ' and slot 292 takes the Lookup(676221) heading that other pages put in slot 294.
                entries(38) = panel.BuildHeading(StringTable.Lookup(717370))

                entries(7) = panel.AddRangeBox(_RangeType.CL,
                                       StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2956)

                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))

                ' An AtLeastOne box with first id 351 takes the place of the N_GE4 box with id 309
                ' that pages 26 to 320 put in slot 5.
                entries(5) = panel.AddRangeBox(_RangeType.AtLeastOne,
                                       StringTable.Lookup(255454), StringTable.Lookup(610996), 351, 1027)

                entries(292) = panel.BuildHeading(StringTable.Lookup(676221))

                entries(8) = panel.AddRangeBox(_RangeType.Corr_GT0_LT2,
                                       StringTable.Lookup(730956), StringTable.Lookup(37068), 2038, 3432)

                entries(307) = panel.AddRangeBox(_RangeType.Corr_GT0_LT1,
                                       StringTable.Lookup(732660), StringTable.Lookup(559426), 2038, 3395)

                ' Slot 294 heads a new block here, under Lookup(732711), holding the tool buttons,
                ' subheadings, range boxes and selectors that follow.
                entries(294) = panel.BuildHeading(StringTable.Lookup(732711))

                ' The same value, 604, is passed to all three tool buttons on this page (slots 41,
                ' 40 and 45).
                Dim c_2_of_eff_width As Integer
                c_2_of_eff_width = 604
                ' The Kappa tool button in slot 41 uses id 3445 and is the only tool button on
                ' this page with an id other than 3353.
                entries(41) = panel.AddToolButton(_ToolButton.Kappa, c_2_of_eff_width, 3445)


                ' Four options are joined by the same Lookup(34324) separator that
                ' BuildCumulativeList uses, then normalized before going to slot 32.
                Dim tText = panel.NormalizeSelection(
                    StringTable.Lookup(732748) + StringTable.Lookup(34324) +
                    StringTable.Lookup(732803) + StringTable.Lookup(34324) +
                    StringTable.Lookup(732858) + StringTable.Lookup(34324) +
                    StringTable.Lookup(732901), "")

                ' tText becomes this list's options, with ids 2053 and 3438 and a last argument of
                ' 330.
                entries(32) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(732948),
                                                                                0, 2053, 3438, tText, 330)

                ' Four subheadings, in slots 43, 44, 35 and 42, are added back to back with no
                ' control between them.
                entries(43) = panel.BuildSubHeading(StringTable.Lookup(733001))
                entries(44) = panel.BuildSubHeading(StringTable.Lookup(733062))

                entries(35) = panel.BuildSubHeading(StringTable.Lookup(733123))

                entries(42) = panel.BuildSubHeading(StringTable.Lookup(733206))

                ' Slots 40 and 45 receive identical calls (InputSpreadsheet, 604 and 3353), so
                ' they differ only in where they are stored.
                entries(40) = panel.AddToolButton(_ToolButton.InputSpreadsheet, c_2_of_eff_width, 3353)

                entries(45) = panel.AddToolButton(_ToolButton.InputSpreadsheet, c_2_of_eff_width, 3353)

                ' Slots 9, 39 and 33 share the default Lookup(611095) and the first id 1310; their
                ' second ids are 3442, 3440 and 3441.
                entries(9) = panel.AddRangeBox(_RangeType.Corr_Kappa_NE0,
                             StringTable.Lookup(733297), StringTable.Lookup(611095), 1310, 3442)


                entries(39) = panel.AddRangeBox(_RangeType.Prop01,
                                             StringTable.Lookup(733332), StringTable.Lookup(611095), 1310, 3440)

                entries(33) = panel.AddRangeBox(_RangeType.Prop01,
                                             StringTable.Lookup(733383), StringTable.Lookup(611095), 1310, 3441)


                entries(4) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(733434),
                                                                                0, 2048, 3443, StringTable.Lookup(733487), 210)

                ' Slots 6 and 36 share the label, default and id 2050. Only their last argument
                ' differs, 3436 here and 3444 below.
                entries(6) = panel.AddInputBox(_ButtonType.Combo_VarSel_N_81,
                                              StringTable.Lookup(733506),
                                              StringTable.Lookup(611267),
                                              2050, 3436)

                entries(3) = panel.AddInputBox(_ButtonType.ComboBox2,
                                          StringTable.Lookup(733547),
                                          StringTable.Lookup(611286),
                                                   2051, 3437)

                entries(36) = panel.AddInputBox(_ButtonType.Combo_VarSel_N_81,
                                              StringTable.Lookup(733506),
                                              StringTable.Lookup(611267),
                                              2050, 3444)

                panel.Add(126, 60)

                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))

                entries(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()

                entries(46) = panel.AddInputBox(
                                            _ButtonType.ComboBox2,
                                            "",
                                            StringTable.Lookup(20279),
                                                371, 1121, "", 0, 0, 205)

                panel.Activate()


                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' Unlike on pages 25 to 320, no SetBounds call comes before this first list
                ' button, either here or on page 323.
                entries(20) = panel.AddListButton(
                 _ButtonType.ListBox,
                 StringTable.Lookup(717507),
                 3, 234, 1040)

                ' Slot 22 passes 2 here, while the other list buttons in this group pass 3.
                entries(22) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(611326),
                    2, 234, 1040)

                ' This group fills slots 20, 22, 118, 30, 48, 49 and 56, seven list buttons in
                ' all, where pages 26 to 320 fill three or four.
                entries(118) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(611351),
                    3, 234, 1040)


                entries(30) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(733602),
                    3, 234, 1040)


                entries(48) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(733617),
                    3, 234, 1040)
                entries(49) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(733628),
                    3, 234, 1040)
                entries(56) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(615465),
                    3, 234, 1040)

                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                entries(13) = panel.AddTextInput(
                                            _ButtonType.TextBox2,
                                            StringTable.Lookup(564143),
                                            "", 1034, 510, 0, 80)

                ' All five keys hold 2057. With this structure the first AddStandardRow argument
                ' is 0, where other pages pass their single id directly.
                Dim c_VARSEL_box_data_3 As LabelLayout.ControlIds
                With c_VARSEL_box_data_3
                    .PrimaryKey1 = 2057
                    .PrimaryKey2 = 2057
                    .PrimaryKey3 = 2057
                    .PrimaryKey4 = 2057
                    .PrimaryKey5 = 2057
                End With

                Call LabelLayout.AddStandardRow(0, c_VARSEL_box_data_3, entries, panel, 150)


                panel.Add(170, 150)

                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                ' SetBounds uses 126, the same first value as this page's options-section
                ' panel.Add.
                panel.SetBounds(126, 60)
                entries(21) = panel.AddListButton(
                _ButtonType.ListBox,
                StringTable.Lookup(717507),
                2, 234, 1041)


                entries(26) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(611326),
                   2, 234, 1040)

                entries(29) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(733643),
                    2, 234, 1040)

                entries(31) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(733602),
                    2, 234, 1040)

                entries(57) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(733617),
                   2, 234, 1040)

                entries(58) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(733628),
                   2, 234, 1040)


                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' After this PushState, the nine combo boxes in slots 150 to 158 are added in one
                ' run, with no SetRange between them.
                panel.PushState()

                panel.SetBounds(126, 140)


                ' The first ids for slots 150 to 158 are 44, 1307, 1306, 1507, 1603, 1304, 2054,
                ' 2055 and 2056, and every one of them passes 1132 as its second id.
                entries(150) = panel.AddInputBox(_ButtonType.ComboBox2,
                    StringTable.Lookup(733658),
                    StringTable.Lookup(733677), 44, 1132)

                entries(151) = panel.AddInputBox(_ButtonType.ComboBox2,
                      StringTable.Lookup(611326),
                      StringTable.Lookup(33429), 1307, 1132)

                entries(152) = panel.AddInputBox(_ButtonType.ComboBox2,
                   StringTable.Lookup(255454),
                   StringTable.Lookup(319997), 1306, 1132)

                entries(153) = panel.AddInputBox(_ButtonType.ComboBox2,
                     StringTable.Lookup(733694),
                    StringTable.Lookup(558305), 1507, 1132)

                entries(154) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(732136),
                                      StringTable.Lookup(330306),
                                                           1603, 1132)

                entries(155) = panel.AddInputBox(_ButtonType.ComboBox2,
                            StringTable.Lookup(611351),
                            StringTable.Lookup(653199),
                                                           1304, 1132)

                entries(156) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(78404),
                                      StringTable.Lookup(733719),
                                                           2054, 1132)


                entries(157) = panel.AddInputBox(_ButtonType.ComboBox2,
                                             StringTable.Lookup(78359),
                                      StringTable.Lookup(733724),
                                       2055, 1132)

                entries(158) = panel.AddInputBox(_ButtonType.ComboBox2,
                                                                                                  StringTable.Lookup(565701),
                                      StringTable.Lookup(218378),
                                       2056, 1132)


            ' Page 323 has the largest layout. It has the cumulative option list in slot 43, two
            ' context lists, a block of range boxes, and twenty AddGroupBoxes groups filling slots
            ' 74 to 77, 85 to 88, 91 to 130 and 171 to 210, followed by the usual options, list
            ' and combo sections.
            Case 323

                sectionName = StringTable.Lookup(596287)

                entryCount = 311

                ReDim entries(entryCount)

                ' leftPos is also the last argument of slots 40, 41, 65, 66 and 67 below, so those
                ' boxes follow any change made here.
                Dim leftPos = 205

                panel.Add(leftPos, 273, True)

                Dim tText As String
                ' Unlike on the other pages, this option text goes to BuildRow without passing
                ' through NormalizeSelection.
                tText = StringTable.Lookup(733729)

                entries(1) = panel.BuildRow(1, 2063, tText)

                ' As on page 321, the Lookup(717370) heading sits in slot 38. Heading 293 here
                ' carries Lookup(733788) instead of Lookup(315051).
                entries(38) = panel.BuildHeading(StringTable.Lookup(717370))

                entries(7) = panel.AddRangeBox(_RangeType.CL,
                           StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2956)


                entries(293) = panel.BuildHeading(StringTable.Lookup(733788))


                ' Eighteen options, longest first; see BuildCumulativeList.
                Dim co_PAR_uni_list = BuildCumulativeList()

                ' The cumulative list goes to slot 43 with first argument 1, ids 1922 and 3098,
                ' and a trailing 50, 0 and 0, so unlike slots 40 and 41 it is not tied to leftPos.
                entries(43) = panel.AddListButton(_ButtonType.ListBox,
                                                  StringTable.Lookup(733879),
                                                  1,
                                                  1922, 3098, co_PAR_uni_list, 50, 0, 0)

                ' Both lists below share these three fragments. Each list is assembled in two
                ' passes: the body first, then a prefix placed in front of it. The prefix pieces
                ' therefore come first in the final text.
                Dim CTXT_ARG = StringTable.Lookup(733932)
                Dim CTXT_ARG_DES_NUM = StringTable.Lookup(734136)
                Dim CTXT_ARG_DES_CAT = StringTable.Lookup(734340)

                ' After the opening Lookup(734544) the body runs: CTXT_ARG, both descriptions with
                ' the categorical first, Lookup(734595), both descriptions with the numeric first,
                ' Lookup(734602), CTXT_ARG with the categorical description, and finally
                ' Lookup(734643).
                Dim CTXT = StringTable.Lookup(734544) +
                  CTXT_ARG +
                   CTXT_ARG_DES_CAT + CTXT_ARG_DES_NUM +
                   StringTable.Lookup(734595) +
                   CTXT_ARG_DES_NUM +
                   CTXT_ARG_DES_CAT +
                   StringTable.Lookup(734602) +
                   CTXT_ARG +
                   CTXT_ARG_DES_CAT +
                  StringTable.Lookup(734643)

                ' The final order is CTXT_ARG, Lookup(734680), CTXT_ARG_DES_CAT, CTXT_ARG_DES_NUM,
                ' Lookup(734719), and then the body built above.
                CTXT = CTXT_ARG +
                   StringTable.Lookup(734680) +
                   CTXT_ARG_DES_CAT +
                   CTXT_ARG_DES_NUM +
                 StringTable.Lookup(734719) + CTXT

                ' Slots 40 and 41 share the label Lookup(734726). Slot 40 takes CTXT with ids 2071
                ' and 3096 and passes 350 before leftPos.
                entries(40) = panel.AddListButton(_ButtonType.ListBox,
                                                         StringTable.Lookup(734726),
                                                         0, 2071, 3096, CTXT, 350, 0, leftPos)

                Dim CTXT2 As String

                ' Besides its own opening and joining texts, CTXT2 adds a fourth piece,
                ' Lookup(734903) with the numeric description and CTXT_ARG, before it closes with
                ' Lookup(734958).
                CTXT2 = _
                 StringTable.Lookup(734783) +
                 CTXT_ARG +
                  CTXT_ARG_DES_CAT + CTXT_ARG_DES_NUM +
                  StringTable.Lookup(734595) +
                 CTXT_ARG_DES_CAT +
                  CTXT_ARG_DES_NUM +
                  StringTable.Lookup(734850) +
                  CTXT_ARG +
                   CTXT_ARG_DES_CAT +
                  StringTable.Lookup(734903) +
                  CTXT_ARG_DES_NUM +
                  CTXT_ARG +
                  StringTable.Lookup(734958)

                ' In this prefix CTXT_ARG_DES_NUM comes before CTXT_ARG, the reverse of CTXT. In
                ' the body, after Lookup(734595), the two descriptions also swap places compared
                ' with CTXT.
                CTXT2 = CTXT_ARG_DES_NUM +
                  CTXT_ARG +
          StringTable.Lookup(734680) +
                  CTXT_ARG_DES_CAT +
                StringTable.Lookup(734719) +
                  CTXT2


                ' Slot 41 takes CTXT2 with ids 2072 and 3097, one above each of slot 40's ids, and
                ' passes 370 before leftPos.
                entries(41) = panel.AddListButton(_ButtonType.ListBox,
                                                                                 StringTable.Lookup(734726),
                                                                                  0, 2072, 3097, CTXT2, 370, 0, leftPos)


                ' These three range boxes all take 300, 0 and leftPos as their last three
                ' arguments.
                entries(65) = panel.AddRangeBox(_RangeType.AtLeastOne,
                                                                                            StringTable.Lookup(735017),
                                                                                            StringTable.Lookup(1982),
                    351, 3093, "", 300, 0, leftPos)

                entries(66) = panel.AddRangeBox(_RangeType.NGroup,
                                                                                            StringTable.Lookup(735052),
                                                                                            StringTable.Lookup(1982),
                    351, 3095, "", 300, 0, leftPos)

                ' Slot 67 differs from slots 65 and 66 in type, label, default and first id
                ' (1936), and the second ids 3093, 3095 and 3094 do not follow slot order.
                entries(67) = panel.AddRangeBox(_RangeType.N_GE3,
                                                       StringTable.Lookup(615740), StringTable.Lookup(2002), 1936, 3094, "", 300, 0, leftPos)

                ' Heading 298 starts five range boxes whose second ids run from 2135 to 2139 in
                ' the order they are added, with first ids alternating between 1310 and 2038.
                entries(298) = panel.BuildHeading(StringTable.Lookup(735119))
                entries(9) = panel.AddRangeBox(_RangeType.SD,
                                                       StringTable.Lookup(735140), StringTable.Lookup(1992), 1310, 2135)

                entries(8) = panel.AddRangeBox(_RangeType.SD,
                                                        StringTable.Lookup(735189), StringTable.Lookup(20279), 2038, 2136)

                ' Slot 39 holds the only Unbounded range box in this module.
                entries(39) = panel.AddRangeBox(_RangeType.Unbounded,
                                                       StringTable.Lookup(735252), StringTable.Lookup(1982), 1310, 2137)

                entries(14) = panel.AddRangeBox(_RangeType.SD,
                                                        StringTable.Lookup(735301), StringTable.Lookup(20279), 2038, 2138)

                entries(33) = panel.AddRangeBox(_RangeType.SD,
                                                       StringTable.Lookup(735360), StringTable.Lookup(1987), 1310, 2139)

                ' Heading 35 introduces the grid that the AddGroupBoxes loop builds below.
                entries(35) = panel.BuildHeading(StringTable.Lookup(735419))

                ' The array starts as Nothing. AddGroupBoxes grows it by four per group, so after
                ' the loop it holds 80 slots in group order, which AddRow then receives.
                Dim i2_array() As Integer

                ' The loop must run from 1 upward, because group 1 pushes the panel state and
                ' group 11 pops it.
                For i2 = 1 To 20
                    ' Each pass writes four boxes into entries and appends their slots to
                    ' i2_array. The same variable is passed back in on every pass, because
                    ' AddGroupBoxes replaces the array it receives.
                    AddGroupBoxes(i2, entries, panel, i2_array)
                Next

                ' AddRow receives all 80 grid slots at once, after the last group, in group order.
                panel.AddRow(i2_array)
                panel.Add(166, 60)

                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))

                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                ' This page alone adds two check boxes here: slot 162 with Lookup(735534) and id
                ' 2140, and then slot 161 with the Lookup(563607) box.
                entries(162) = panel.AddCheckBox(StringTable.Lookup(735534), 1, 2140, panel.Indent + 20)

                entries(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()

                entries(46) = panel.AddInputBox(
                                            _ButtonType.ComboBox2,
                                            "",
                                            StringTable.Lookup(20279),
                                                371, 1121, "", 0, 0, 205)

                panel.Activate()

                ' Three fields, Slot102, Slot104 and Slot107, are set to 135, 136 and 137 before
                ' the structure goes to LoadEntryValues.
                Dim entryScope As LabelLayout.EntryScope
                entryScope.Slot102 = 135
                entryScope.Slot104 = 136
                entryScope.Slot107 = 137

                ' This page uses the GroupScreenIds form with entryScope rather than ScreenIds.
                ' The call comes after the twenty groups and their AddRow.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.GroupScreenIds, entryScope, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' This group fills seven list buttons. Slots 20, 22, 45 and 30 pass 3, and slots
                ' 48, 49 and 56 pass 1, where page 321 passes 3.
                entries(20) = panel.AddListButton(
                 _ButtonType.ListBox,
                 StringTable.Lookup(717507),
                 3, 234, 1040)

                entries(22) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(735581),
                    3, 234, 1040)

                entries(45) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(735628),
                    3, 234, 1040)

                entries(30) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(631309),
                    3, 234, 1040)


                entries(48) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(735667),
                    1, 234, 1040)
                entries(49) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(619179),
                    1, 234, 1040)
                entries(56) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(595666),
                    1, 234, 1040)

                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                entries(13) = panel.AddTextInput(
                                            _ButtonType.TextBox2,
                                            StringTable.Lookup(564143),
                                            "", 1034, 510, 0, 80)

                ' All five keys hold 2095, the same pattern page 321 follows with 2057.
                Dim c_PCA_box_data As LabelLayout.ControlIds
                With c_PCA_box_data
                    .PrimaryKey1 = 2095
                    .PrimaryKey2 = 2095
                    .PrimaryKey3 = 2095
                    .PrimaryKey4 = 2095
                    .PrimaryKey5 = 2095
                End With

                Call LabelLayout.AddStandardRow(0, c_PCA_box_data, entries, panel, 150)


                panel.Add(170, 150)

                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))

                ' As on page 321, SetBounds repeats the first value of this page's options-section
                ' panel.Add, here 166.
                panel.SetBounds(166, 60)
                entries(21) = panel.AddListButton(
                _ButtonType.ListBox,
                StringTable.Lookup(717507),
                2, 234, 1041)


                entries(26) = panel.AddListButton(
                     _ButtonType.ListBox,
                     StringTable.Lookup(735581),
                     2, 234, 1040)

                entries(29) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(735628),
                    2, 234, 1040)

                entries(31) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(631309),
                    2, 234, 1040)

                entries(57) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(561745),
                   2, 234, 1040)

                entries(58) = panel.AddListButton(
                    _ButtonType.ListBox,
                    StringTable.Lookup(619179),
                    2, 234, 1040)

                ' Slot 68 is a seventh list button in the lower group, which page 321 does not
                ' have.
                entries(68) = panel.AddListButton(
                   _ButtonType.ListBox,
                   StringTable.Lookup(595666),
                   2, 234, 1040)


                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))

                panel.PushState()

                ' The bounds here are 166 and 160, and 160 is larger than the 140 second value
                ' used on every other page.
                panel.SetBounds(166, 160)


                ' The eight combo boxes go in slots 150, 157, 153, 151, 152, 154, 155 and 156, in
                ' that order, all with 1132 as their second id; slot 158 is not used on this page.
                entries(150) = panel.AddInputBox(_ButtonType.ComboBox2,
                    StringTable.Lookup(733658),
                    StringTable.Lookup(735676),
                    2064, 1132)

                entries(157) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(13452),
                                      StringTable.Lookup(319997),
                                       2070, 1132)


                entries(153) = panel.AddInputBox(_ButtonType.ComboBox2,
                     StringTable.Lookup(733694),
                    StringTable.Lookup(558305), 1507, 1132)


                entries(151) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(735719),
                                    StringTable.Lookup(735730),
                                                           2065, 1132)


                entries(152) = panel.AddInputBox(_ButtonType.ComboBox2,
                                       StringTable.Lookup(735739),
                                       StringTable.Lookup(735768),
                                                              2066, 1132)


                entries(154) = panel.AddInputBox(_ButtonType.ComboBox2,
                                      StringTable.Lookup(735795),
                                      StringTable.Lookup(735802),
                                     2068, 1132)

                entries(155) = panel.AddInputBox(_ButtonType.ComboBox2,
                                     StringTable.Lookup(735807),
                                     StringTable.Lookup(735832),
                                     2067, 1132)

                ' The page ends with this box. Its label, Lookup(631309), is the same text that
                ' slots 30 and 31 use in the list sections above.
                entries(156) = panel.AddInputBox(_ButtonType.ComboBox2,
                                     StringTable.Lookup(631309),
                                     StringTable.Lookup(631375),
                                     2069, 1132)


        End Select

    End Sub

End Module
