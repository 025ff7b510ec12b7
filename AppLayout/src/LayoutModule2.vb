''' <summary>
''' Fills a caller-supplied entries array and drives one panel object for two layout ids, passing
''' every result back through ByRef parameters. Each case sets the title and count, creates a new
''' array, then makes a fixed series of panel calls. Each returned entry is stored at a fixed slot.
''' Partway through, the partly filled array and the panel go to LabelLayout.LoadEntryValues, and
''' further entries are added after that call. The two cases share most calls but differ in some
''' arguments and in which slots they fill.
''' </summary>
Module LayoutModule2
    ''' <summary>
    ''' Only layout ids 424 and 425 do anything. Any other id leaves title, entryCount, entries
    ''' and panel exactly as the caller passed them, because the Select has no Case Else.
    ''' </summary>
    Public Sub BuildLayout(ByRef layoutId As Integer, ByRef title As String, ByRef entryCount As Integer, ByRef entries As String(), ByRef panel As _
    LabelLayout.PanelState)
        ' layoutId is only read here; although it is passed ByRef it is never assigned, so the
        ' caller's variable keeps its value.
        Select Case layoutId
            Case 424
                title = ResourceStrings.Lookup(596287)
                entryCount = 170
                ' ReDim without Preserve replaces the caller's array with a new one of entryCount
                ' + 1 slots, indices 0 to 170, all Nothing. The highest slot written below is 167,
                ' so every index fits. Slots this method never assigns stay Nothing unless a
                ' LabelLayout helper fills them.
                ReDim entries(entryCount)
                With panel

                    ' Every call below acts on the same panel in the written order. Several later
                    ' arguments read .Indent and .Margin from the panel when the call is made, so
                    ' reordering calls can change what those arguments receive.
                    .Add(265, 270, True)

                    ' Slot numbers are not sequential. An entry is identified by the index it is
                    ' stored at, not by where its call sits, so any code reading the array must
                    ' use the same indices.
                    entries(1) = .BuildRow(0, 2619, 643, ResourceStrings.Lookup(778214), 300)

                    entries(91) = .BuildHeading(ResourceStrings.Lookup(315051))

                    entries(6) = .ProcessRange(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(327082), 309, 1027)

                    entries(37) = .BuildHeading(ResourceStrings.Lookup(559349))

                    entries(39) = .BuildHeading(ResourceStrings.Lookup(778257))

                    entries(8) = .ProcessRange(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(778288), 518, 625)

                    entries(2) = .ProcessRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(778307), ResourceStrings.Lookup(619847), 518, 627)

                    entries(38) = .BuildHeading(ResourceStrings.Lookup(778390))

                    entries(9) = .ProcessRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(778465), ResourceStrings.Lookup(559404), 1286, 628)

                    entries(10) = .ProcessRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(778520), ResourceStrings.Lookup(778571), 1286, 637)

                    .Add(60, 60)

                    entries(96) = .BuildHeading(ResourceStrings.Lookup(563484))

                    entries(11) = .AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))

                    ' .Indent + 20 is computed at this point from the panel's state after all
                    ' earlier calls. Here a number is the fourth argument, where the AddCheckBox
                    ' calls on either side pass a looked-up string.
                    entries(161) = .AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, .Indent + 20)

                    entries(47) = .AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, .Indent + 20)

                    entries(28) = .AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                    ' Deactivate and Activate enclose only the ProcessComboSingle call, so slot 46
                    ' is the only entry built between them.
                    .Deactivate()

                    entries(46) = .ProcessComboSingle(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)

                    .Activate()
                End With

                ' LoadEntryValues gets the array and panel as they stand now. Of the slots this
                ' method sets, only those assigned above are filled at this point. Those assigned
                ' further down are still Nothing from the ReDim unless this call fills them.
                LabelLayout.LoadEntryValues(
                    Layouts.PageKinds.Primary, entries, panel)
                With panel
                    ' AddDefaultCheckBox is called only after LoadEntryValues returns, so it works
                    ' on the panel as that call left it.
                    entries(90) = .AddDefaultCheckBox()
                End With
                With panel
                    entries(97) = .BuildHeading(ResourceStrings.Lookup(563854))

                    entries(160) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778594), 4, 234, 1040)

                    entries(162) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778605), 4, 234, 1040)

                    entries(20) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)

                    entries(22) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1040)

                    entries(98) = .BuildHeading(ResourceStrings.Lookup(564143))

                    entries(13) = .ProcessTextBoxSingle(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)

                    ' AddStandardRow is given the whole array and the panel rather than a single
                    ' slot. Its first argument is 2617 here and 2623 in case 425.
                    LabelLayout.AddStandardRow(2617, entries, panel, 150)

                    .Add(140, 150)

                    entries(18) = .BuildHeading(ResourceStrings.Lookup(564322))

                    ' Each of the two SetBounds calls comes right before a group: 60, 60 before
                    ' the second set of list boxes and 120, 300 before the combo links.
                    .SetBounds(60, 60)

                    entries(164) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778594), 4, 234, 1041)

                    entries(167) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778605), 4, 234, 1041)

                    entries(149) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)

                    entries(166) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 3, 234, 1041)

                    entries(19) = .BuildHeading(ResourceStrings.Lookup(564588))

                    .SetBounds(120, 300)
                    entries(150) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778618), ResourceStrings.Lookup(778699))

                    entries(155) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))

                    entries(159) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778720), ResourceStrings.Lookup(778594))

                    entries(151) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778749), ResourceStrings.Lookup(778605))

                    entries(153) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778780), ResourceStrings.Lookup(559413))

                    ' Slots 158 and 166 are set only in this case; case 425 sets 154 instead and
                    ' has no 166. Code reading the array must therefore expect the filled slots to
                    ' differ by layout.
                    entries(158) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778811), ResourceStrings.Lookup(559391))

                End With
            Case 425
                ' This case repeats case 424's steps with the same title lookup, count and array
                ' size. The differences are in the first Add, the first BuildRow and a few slots
                ' and arguments.
                title = ResourceStrings.Lookup(596287)
                entryCount = 170
                ReDim entries(entryCount)
                With panel

                    ' The first argument is 190 where case 424 passes 265; the other two arguments
                    ' are the same.
                    .Add(190, 270, True)

                    entries(1) = .BuildRow(0, 2620, 626, ResourceStrings.Lookup(778842), 120)

                    entries(91) = .BuildHeading(ResourceStrings.Lookup(315051))

                    entries(6) = .ProcessRange(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(327082), 309, 1027)

                    ' These headings go to slots 40 and 36, where case 424 used 37 and 39.
                    entries(40) = .BuildHeading(ResourceStrings.Lookup(778881))

                    entries(36) = .BuildHeading(ResourceStrings.Lookup(778946))

                    entries(8) = .ProcessRange(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(778288), 518, 625)

                    ' Slot 4, built with the Int_0to100 range type, takes the place of case 424's
                    ' slot 2 built with Corr_GT_P5.
                    entries(4) = .ProcessRange(PASS_15.Enums._RangeType.Int_0to100, ResourceStrings.Lookup(778991), ResourceStrings.Lookup(1976), 2605, 675)

                    entries(38) = .BuildHeading(ResourceStrings.Lookup(779046))

                    entries(9) = .ProcessRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(778465), ResourceStrings.Lookup(559404), 1286, 628)

                    ' Slot 41 exists only in this case. It is also the only AddCheckBox call that
                    ' passes 0 as its second argument.
                    entries(41) = .AddCheckBox(ResourceStrings.Lookup(779069), 0, 676, ResourceStrings.Lookup(779188))

                    ' The four extra arguments set this apart from case 424's slot 10. .Indent +
                    ' 25 and .Margin - 25 are read after the check box above has been added.
                    entries(10) = .ProcessRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(778520), ResourceStrings.Lookup(778571), 1286, 637, "", 0, .Indent + 25, .Margin - 25)

                    .Add(60, 60)

                    entries(96) = .BuildHeading(ResourceStrings.Lookup(563484))

                    entries(11) = .AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))

                    entries(161) = .AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, .Indent + 20)

                    entries(47) = .AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, .Indent + 20)

                    entries(28) = .AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                    .Deactivate()

                    entries(46) = .ProcessComboSingle(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)

                    .Activate()
                End With

                LabelLayout.LoadEntryValues(
                    Layouts.PageKinds.Primary, entries, panel)
                With panel
                    entries(90) = .AddDefaultCheckBox()
                End With
                With panel
                    entries(97) = .BuildHeading(ResourceStrings.Lookup(563854))

                    entries(160) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778594), 4, 234, 1040)

                    entries(162) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778605), 4, 234, 1040)

                    entries(20) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)

                    entries(22) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1040)

                    entries(98) = .BuildHeading(ResourceStrings.Lookup(564143))

                    entries(13) = .ProcessTextBoxSingle(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)

                    ' Same helper as in case 424, but with 2623 as its first argument.
                    LabelLayout.AddStandardRow(2623, entries, panel, 150)

                    .Add(140, 150)

                    entries(18) = .BuildHeading(ResourceStrings.Lookup(564322))

                    .SetBounds(60, 60)

                    entries(164) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778594), 4, 234, 1041)

                    entries(167) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(778605), 4, 234, 1041)

                    ' There is no slot 166 call after this one, so that slot keeps whatever it
                    ' held after the ReDim and the helper calls.
                    entries(149) = .ProcessListSingle(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)

                    entries(19) = .BuildHeading(ResourceStrings.Lookup(564588))

                    .SetBounds(120, 300)
                    entries(150) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778618), ResourceStrings.Lookup(778699))

                    entries(155) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))

                    entries(159) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778720), ResourceStrings.Lookup(778594))

                    entries(151) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778749), ResourceStrings.Lookup(778605))

                    entries(153) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(778780), ResourceStrings.Lookup(559413))

                    ' Slot 154 replaces case 424's slot 158 as the last combo link. After the End
                    ' Select the method returns, and the caller gets the array, title, count and
                    ' panel back through the ByRef parameters.
                    entries(154) = .ProcessComboLink(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(779199), ResourceStrings.Lookup(779222))

                End With


        End Select
    End Sub

End Module
