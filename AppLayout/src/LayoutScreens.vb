Imports FarPoint.Win

''' <summary>
''' Fills a string table and lays out a panel for one of four settings screens, chosen by screenId
''' 200 to 203. PopulateScreen sets title and upperBound, replaces labels with a fresh array, then
''' calls the panel's builder methods one after another and stores each returned string in a
''' numbered slot. Screens 203 and 202 share one sequence of calls, and screens 201 and 200 share
''' another; within each pair only a few slots, widths, numbers and lookups differ. Calls that fill
''' no slot (Add, SetBounds, SetRange, PushState/PopState, Deactivate/Activate,
''' SaveStart/RestoreStart) sit between the placements, so their position relative to each item is
''' part of the layout. Partway through each case, LabelLayout.LoadEntryValues and a LabelLayout row
''' helper receive the partly filled labels array and the same panel.
''' </summary>
Module LayoutScreens

    ''' <summary>
    ''' Lays out one of screens 200 to 203 on the panel. It fills title and upperBound, and
    ''' resizes labels so each placed item lands in a fixed slot. Slot numbers carry meaning only
    ''' within one screen: the same index can hold different kinds of control on different screens.
    ''' </summary>
    Sub PopulateScreen(ByRef screenId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef labels() As String, ByRef panel As LabelLayout.PanelState)
        ' In Visual Basic, "As String" applies to every name in this list, so all six are strings.
        ' They are reused for separate joins within a case.
        Dim joined, first, second, third, fourth, fifth As String

        ' There is no Case Else. Any other screenId leaves title, upperBound and labels as the
        ' caller passed them and places nothing on the panel.
        Select Case screenId
            ' Each screenId matches at most one Case, so the order of the cases does not matter.
            ' The six strings declared above are locals, so nothing in them carries over from one
            ' call to the next.
            Case 203
                ' All four screens read their settings file name from the same lookup, 616360.
                title = ResourceStrings.Lookup(616360)
                ' upperBound is ByRef, so the caller gets 443 back and can use it as the last
                ' valid index of the new array. Because labels is also ByRef, the ReDim below
                ' hands the caller the new array.
                upperBound = 443
                ' ReDim without Preserve throws away whatever the caller passed in. It gives 444
                ' empty slots, numbered 0 to 443. labels(443), set further down, uses the last
                ' slot, so upperBound must not drop below the highest index this case assigns, or
                ' that assignment throws IndexOutOfRangeException. Slots this case never assigns,
                ' including labels(0), stay Nothing.
                ReDim labels(upperBound)

                ' Each screen opens with an Add call that takes True as its third argument; the
                ' other Add calls take two. Screen 203 passes 155 first, 202 passes 173, 201
                ' passes 115 and 200 passes 150.
                panel.Add(155, 270, True)
                ' first and second are used only for the join below. The join is overwritten
                ' before any later use, so the text it builds reaches only labels(1).
                first = ResourceStrings.Lookup(620316)
                second = ResourceStrings.Lookup(620335)
                ' Lookup 34324 is placed between the two pieces. The joined text goes to
                ' NormalizeSelection with an empty second argument.
                joined = first & ResourceStrings.Lookup(34324) & second
                ' The normalized text is the fourth argument of BuildRow. The trailing 150 matches
                ' the 150 passed to the row helper later in every case, and 1860 differs from the
                ' 890 that screens 201 and 200 pass in this position.
                labels(1) = panel.BuildRow(1, 1860, 2003, panel.NormalizeSelection(joined, ""), 150)
                labels(303) = panel.BuildHeading(ResourceStrings.Lookup(559110))
                ' The width 140 is shared by the three buttons in slots 171, 10 and 163 here and
                ' on screen 201. Screens 202 and 200 use 120 for the same group.
                labels(171) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620352), ResourceStrings.Lookup(620389), 140)
                ' Screens 203 and 202 use prompt lookup 620426 for this list box. Screens 201 and
                ' 200 use 621674, and the second text, 559172, stays the same on all four.
                labels(10) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(620426), ResourceStrings.Lookup(559172), 140)
                ' labels(163) takes the same two lookups on all four screens, and only its width
                ' changes with the screen.
                labels(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620447), ResourceStrings.Lookup(559324), 140)
                ' Two headings follow each other here, 38 and then 292, with no item placed
                ' between them.
                labels(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                labels(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' This Power input takes the same lookups and the numbers 1286 and 2747 on every
                ' screen. Its first text, 559391, is used again later as the second text of
                ' several list and combo boxes.
                labels(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                ' On this screen and 202 the third number is 908. Screens 201 and 200 pass 311
                ' here and keep 1029.
                labels(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 908, 1029)
                ' Everything from heading 293 down to labels(428) is where screens 203 and 202
                ' place grouped lists and inputs. Screens 201 and 200 place one AtLeastOne input
                ' under this heading instead.
                labels(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' These four pieces are fetched before the join so that the join line can read
                ' them in order. Their values are used only by the next join, and first, third and
                ' fourth are overwritten soon after.
                first = ResourceStrings.Lookup(620474)
                second = ResourceStrings.Lookup(620523)
                third = ResourceStrings.Lookup(620558)
                fourth = ResourceStrings.Lookup(620595)
                ' Four pieces joined with three separators. For pieces a, b, c and d and separator
                ' s, the result is a s b s c s d.
                joined = first & ResourceStrings.Lookup(34324) & second & ResourceStrings.Lookup(34324) & third & ResourceStrings.Lookup(34324) & fourth
                ' The joined list is appended to lookup 559614, and the whole string is passed as
                ' the list box's second text.
                labels(413) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & joined, 325)
                ' The NGroup inputs here pass 2002 as second text and 1794 as the third number.
                ' Their last numbers are 3282, 1064 and 3284, so each of these rows is told apart
                ' by that final value.
                labels(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                labels(417) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                labels(117) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                ' The Ratio_Alloc input differs from the NGroup inputs around it: it takes 37089
                ' as second text and 1795 instead of 1794 as the third number.
                labels(118) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                ' The N_GE3 input has no partner in the second group below. Only the first group
                ' carries a 3288 entry.
                labels(429) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                ' The Percent input takes 1997 as second text and 1877 as the third number. Its
                ' partner in the second group, labels(428), keeps both and changes only the last
                ' number.
                labels(430) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                ' second is not reassigned here. The next join reads first, third, fourth and
                ' fifth only, so the four values fetched here are its only inputs.
                first = ResourceStrings.Lookup(620630)
                third = ResourceStrings.Lookup(620669)
                fourth = ResourceStrings.Lookup(620698)
                fifth = ResourceStrings.Lookup(620727)
                ' This join uses first, third, fourth and fifth. second still holds the value from
                ' the earlier join and is not part of this one.
                joined = first & ResourceStrings.Lookup(34324) & third & ResourceStrings.Lookup(34324) & fourth & ResourceStrings.Lookup(34324) & fifth
                ' Like labels(413), this list box prefixes the joined list with lookup 559614 and
                ' uses width 325. Only its prompt, 559925, and the join's pieces differ.
                labels(423) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & joined, 325)
                ' labels(420) and labels(421) repeat the lookups and numbers of labels(417) and
                ' labels(117). The second group differs from the first in its slots and in the
                ' last number of its ratio and percent inputs: 3285 instead of 3283, and 3287
                ' instead of 3289.
                labels(420) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                labels(421) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                labels(422) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                labels(428) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                ' Heading 294 starts a group that is identical on all four screens up to the
                ' SetRange call that follows the first PopState.
                labels(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' The title width 100 here and 360 for labels(324) are the same on every screen.
                labels(323) = panel.AddLabelTitle(ResourceStrings.Lookup(559971), 100)

                ' Each Deactivate here is followed by Activate after exactly one item. Keep the
                ' two calls paired, and keep any new item that should not fall inside the pair
                ' outside it.
                panel.Deactivate()
                ' labels(324) is the single item inside this pair. The title in labels(323),
                ' placed just before it, is outside.
                labels(324) = panel.AddLabelTitle(ResourceStrings.Lookup(560004), 360)
                panel.Activate()

                ' SetBounds(68, 245) is called on every screen just before labels(2). The four
                ' combo boxes in slots 2, 4, 179 and 180 are all placed after it.
                panel.SetBounds(68, 245)
                ' labels(2) and labels(179) take no trailing numbers. Their partners in slots 4
                ' and 180 each take 265, 0, 328 and sit inside their own Deactivate/Activate pair.
                labels(2) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620756), ResourceStrings.Lookup(620799))
                panel.Deactivate()
                ' The numbers 265, 0 and 328 are the same for labels(4) and labels(180) on all
                ' four screens. Only the lookups change from screen to screen.
                labels(4) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620874), ResourceStrings.Lookup(620917), 265, 0, 328)
                panel.Activate()

                ' This is the second pair, built the same way as 2 and 4. On screen 203 each of
                ' the four combo boxes uses its own prompt lookup.
                labels(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620978), ResourceStrings.Lookup(621021))
                panel.Deactivate()
                labels(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(621096), ResourceStrings.Lookup(621139), 265, 0, 328)
                panel.Activate()

                ' This is a sub-heading, not a heading. The only other call to BuildSubHeading is
                ' for labels(320) on screens 201 and 200.
                labels(305) = panel.BuildSubHeading(ResourceStrings.Lookup(560498))
                ' PushState and PopState bracket a SetBounds and the four items after it. SetRange
                ' is called only after PopState. Keep the pair balanced, and keep the inner
                ' SetBounds between them.
                panel.PushState()
                ' The bounds 105 and 200 are set after the push, so the PopState below has both
                ' this call and the SetBounds(68, 245) before it to deal with. The four items up
                ' to labels(3) are placed under them.
                panel.SetBounds(105, 200)
                ' labels(306) takes no width here. Its later twin, labels(311), reuses lookup
                ' 560545 with 353, and labels(321) and labels(322) share lookup 560566 with 138
                ' and 425.
                labels(306) = panel.AddLabelTitle(ResourceStrings.Lookup(560545))
                panel.Deactivate()
                labels(321) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 138)
                panel.Activate()

                ' Both Unbounded inputs pass 308 as the third number. The second texts and last
                ' numbers differ: 1976 with 2009, and 20279 with 2010.
                labels(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560585), ResourceStrings.Lookup(1976), 308, 2009)
                labels(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560686), ResourceStrings.Lookup(20279), 308, 2010)
                ' PopState comes after labels(3), so the two Unbounded inputs are the last items
                ' placed under the inner bounds.
                panel.PopState()
                ' SetRange(3, 356, 60) has the same arguments on every screen and comes directly
                ' after PopState. The titles and the three list/input pairs below are placed after
                ' it.
                panel.SetRange(3, 356, 60)
                ' This title reuses lookup 560545 from labels(306) but passes 353 as its width.
                labels(311) = panel.AddLabelTitle(ResourceStrings.Lookup(560545), 353)
                panel.Deactivate()
                labels(322) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 425)
                panel.Activate()

                ' Each of the three list boxes (168, 169, 170) is followed by one Unbounded input
                ' inside its own Deactivate/Activate pair. AddRow later lists each box next to its
                ' input.
                labels(168) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560787), ResourceStrings.Lookup(560810))
                panel.Deactivate()
                ' The trailing 425 is the same value passed for the title in labels(322). The
                ' three inputs 162, 164 and 165 all share it.
                labels(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560859), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(169) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560914), ResourceStrings.Lookup(560935))
                panel.Deactivate()
                ' labels(164) passes 308 as the third number, while labels(162) and labels(165)
                ' pass 307. The rest of the arguments, including the empty string, 200, 3 and 425,
                ' are the same for all three.
                labels(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560984), ResourceStrings.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(170) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561039), ResourceStrings.Lookup(561060))
                panel.Deactivate()
                ' This is the last of the eight items in the row group. AddRow below is the next
                ' call.
                labels(165) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(561109), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                ' The ids are the eight labels slots filled just above, listed in the order they
                ' were placed. The call comes only after all eight are assigned. A control added
                ' to this block or removed from it has to be added to or removed from this list
                ' too.
                panel.AddRow({161,
                              3,
                              168,
                              162,
                              169,
                              164,
                              170,
                              165})


                ' The group from this Add to labels(151) appears on screens 203 and 202 only.
                ' Screens 201 and 200 open the matching group with Add(175, 120) and place four
                ' buttons under it instead of two.
                panel.Add(200, 120)
                ' Heading 304 uses lookup 563228 here. On screens 201 and 200 that lookup goes to
                ' heading 314 instead, and 304 gets 616697.
                labels(304) = panel.BuildHeading(ResourceStrings.Lookup(563228))
                labels(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563257), ResourceStrings.Lookup(563294))
                labels(314) = panel.BuildHeading(ResourceStrings.Lookup(621200))
                ' labels(151) is the last item before the next Add. Screens 201 and 200 add
                ' labels(152) after it, and slot 152 stays Nothing here.
                labels(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(621229), ResourceStrings.Lookup(621252))

                ' Add(130, 60) is the two-argument form again. Screens 201 and 200 pass 90 and 60
                ' at this point.
                panel.Add(130, 60)
                labels(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' labels(11) passes a looked-up string, 621309, as its fourth argument. The three
                ' check boxes after it pass a number, panel.Indent + 20, in that position.
                labels(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(621309))
                ' panel.Indent is read at each call, and these three check boxes each get 20 more
                ' than it. If Indent is 30, each one receives 50.
                labels(178) = panel.AddCheckBox(ResourceStrings.Lookup(616831), 1, 1032, panel.Indent + 20)
                ' Apart from the lookup, this check box differs from its neighbours only in the
                ' number 2104. labels(47) passes 1450 and labels(178) passes 1032.
                labels(181) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                labels(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' labels(173) passes 0 where its neighbours pass 1, and it takes no fourth
                ' argument. Screen 201 uses prompt 616880 for it; the other three screens use
                ' 621334.
                labels(173) = panel.AddCheckBox(ResourceStrings.Lookup(621334), 0, 1032)
                ' Screens 201 and 200 place this same check box, lookup 563712, in labels(325)
                ' instead of labels(28).
                labels(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                ' This Deactivate comes right after the last check box of the options group. The
                ' Activate that closes it is called before LoadEntryValues.
                panel.Deactivate()

                ' This combo box has an empty second text. It is the single item placed between
                ' the Deactivate and Activate around it.
                labels(112) = panel.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                panel.Activate()
                ' LoadEntryValues receives the whole labels table and the panel. It runs after the
                ' Activate above, and labels(90) is assigned only after it returns. Screens 203
                ' and 202 pass Header here; screens 201 and 200 pass Footer.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, labels, panel)
                ' AddDefaultCheckBox takes no arguments. On every screen it is the call right
                ' after LoadEntryValues, so any slot that LoadEntryValues writes is already set
                ' before labels(90) is filled.
                labels(90) = panel.AddDefaultCheckBox()

                ' On screens 203 and 202 all five check boxes under heading 308 pass 1 and 2014.
                ' Screens 201 and 200 place only 46, 175 and 176 here, and 176 passes 0.
                labels(308) = panel.BuildHeading(ResourceStrings.Lookup(616929))
                labels(46) = panel.AddCheckBox(ResourceStrings.Lookup(616992), 1, 2014)
                ' Slot 177 is filled only on screens 203 and 202, so it stays Nothing on 201 and
                ' 200.
                labels(175) = panel.AddCheckBox(ResourceStrings.Lookup(621433), 1, 2014)
                labels(177) = panel.AddCheckBox(ResourceStrings.Lookup(621476), 1, 2014)
                ' On this screen labels(172) holds a check box. On screens 201 and 200 the same
                ' slot holds a combo box.
                labels(172) = panel.AddCheckBox(ResourceStrings.Lookup(621537), 1, 2014)
                labels(176) = panel.AddCheckBox(ResourceStrings.Lookup(621596), 1, 2014)

                ' Heading 300 groups the list boxes in slots 20, 408, 22 and 443 on this screen.
                ' Screens 201 and 200 place only 20 and 22 under it.
                labels(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                ' labels(20) and labels(408) share prompt 563923. Their second texts, 559391 and
                ' 559413, are the first texts of the Power and Alpha inputs in labels(9) and
                ' labels(8).
                labels(20) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559391))
                labels(408) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                ' labels(22) keeps prompt 563944 on all four screens. Its second text is 563965
                ' here and on 202, and 255522 on 201 and 200.
                labels(22) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(563965))

                ' This list box comes after labels(22) and before heading 301, so its position is
                ' in the middle of the sequence even though its slot is the highest.
                labels(443) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(564011))

                labels(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                ' labels(13) is the only TextBox2 in this method. It has the same lookups and
                ' numbers 510, 0 and 80 on every screen, and it is the last item placed before the
                ' row helper.
                labels(13) = panel.AddButton(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Only Slot54 and Slot55 are set before the ids are passed on, to 56 and 57. All
                ' four screens use these same two values.
                Dim ids203 As LabelLayout.ControlIds

                ids203.Slot54 = 56
                ids203.Slot55 = 57
                ' Screens 203 and 202 use AddRowWithOptions with 1859 and LabelStyle.Setup, and
                ' start with BuildRow at 1860. Screens 201 and 200 use AddStandardRow with 895,
                ' and start with BuildRow at 890.
                LabelLayout.AddRowWithOptions(1859, ids203, labels, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                ' Add(170, 150) comes right after the row helper on every screen, before heading
                ' 16.
                panel.Add(170, 150)
                labels(16) = panel.BuildHeading(ResourceStrings.Lookup(617222))
                labels(174) = panel.AddCheckBox(ResourceStrings.Lookup(617257), 0, 1032)
                ' ScatterPlotButton takes no arguments. Its result goes in labels(54), and that
                ' slot index matches the field name Slot54 set above.
                labels(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                ' labels(55) is the only item placed between this Deactivate and Activate. It
                ' follows the scatter plot button in labels(54).
                labels(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                ' After this Activate, screens 203 and 202 go on with Add(130, 60). Screens 201
                ' and 200 call Add(170, 150) again instead.
                panel.Activate()

                panel.Add(130, 60)
                labels(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' labels(21) and labels(410) repeat the pairing used for labels(20) and
                ' labels(408): Power's lookup 559391 first, then Alpha's 559413.
                labels(21) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                labels(410) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                ' labels(411), labels(412) and labels(439) share prompt 564447 and differ only in
                ' their second texts.
                labels(411) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564468))
                labels(412) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(255415))
                labels(439) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                ' labels(440) is the last list box in this group. Heading 19 follows directly with
                ' nothing between them.
                labels(440) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))


                labels(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' The four combo boxes from labels(150) to labels(358) sit inside this
                ' PushState/PopState pair. The last four use the SetRange that follows the pop.
                panel.PushState()
                ' SetBounds(80, 140) is set after the push, so the PopState below clears it before
                ' labels(437). Screen 201 passes 130 here and screen 200 passes 115.
                panel.SetBounds(80, 140)
                labels(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))

                ' labels(436) takes lookup 13452 as second text. It is placed only on screens 203
                ' and 202.
                labels(436) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                ' The second texts of labels(357) and labels(358), 559696 and 559703, are the
                ' prompts of the NGroup inputs in labels(417) and labels(117).
                labels(357) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                labels(358) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                panel.PopState()
                ' SetRange(315, 70, 140) is used only on screens 203 and 202, and only after this
                ' pop. It uses different numbers from the earlier SetRange(3, 356, 60).
                panel.SetRange(315, 70, 140)
                ' labels(437) takes 559710, the prompt of the Ratio_Alloc inputs, as its second
                ' text.
                labels(437) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                labels(438) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))

                ' labels(154) and labels(157) come last on every screen, with Alpha's lookup
                ' 559413 before Power's 559391. They are placed after the SetRange above with no
                ' further bounds call.
                labels(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                labels(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))

            ' Screen 202 follows screen 203 step for step. It differs in a few places: labels(7)
            ' instead of labels(171), widths of 120 instead of 140, Add(173) instead of Add(155),
            ' and some prompt lookups. A change to the shared steps has to be made in both cases
            ' to keep them alike.
            Case 202
                ' The title lookup and the ReDim size match screen 203, so slot numbers line up
                ' between these two screens.
                title = ResourceStrings.Lookup(616360)
                ' upperBound goes back to the caller as 443, the same as on screen 203.
                upperBound = 443
                ' Same size as screen 203: 444 slots, 0 to 443, with labels(443) filling the last
                ' one. Slots left unassigned stay Nothing.
                ReDim labels(upperBound)
                ' This is the first of the differences from screen 203: the opening Add passes 173
                ' instead of 155 and keeps 270 and True.
                panel.Add(173, 270, True)
                first = ResourceStrings.Lookup(620316)
                second = ResourceStrings.Lookup(620335)
                joined = first & ResourceStrings.Lookup(34324) & second
                ' The join and the BuildRow call are the same as on screen 203, including 1860 and
                ' the trailing 150.
                labels(1) = panel.BuildRow(1, 1860, 2003, panel.NormalizeSelection(joined, ""), 150)
                labels(303) = panel.BuildHeading(ResourceStrings.Lookup(559110))
                ' The ListBox in labels(7) takes the place that labels(171), a ComboBox2, has on
                ' screen 203. Screen 200 places this same list box, with the same lookups and
                ' width.
                labels(7) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(621653), ResourceStrings.Lookup(596462), 120)
                ' Width 120 is used for all three buttons in this group on this screen.
                labels(10) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(620426), ResourceStrings.Lookup(559172), 120)
                labels(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620447), ResourceStrings.Lookup(559324), 120)
                labels(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                labels(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' From this Power input through labels(428), every argument matches screen 203.
                labels(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                labels(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 908, 1029)
                labels(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                first = ResourceStrings.Lookup(620474)
                second = ResourceStrings.Lookup(620523)
                third = ResourceStrings.Lookup(620558)
                fourth = ResourceStrings.Lookup(620595)
                joined = first & ResourceStrings.Lookup(34324) & second & ResourceStrings.Lookup(34324) & third & ResourceStrings.Lookup(34324) & fourth
                labels(413) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & joined, 325)
                labels(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                labels(417) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                labels(117) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                labels(118) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                labels(429) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                labels(430) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                first = ResourceStrings.Lookup(620630)
                third = ResourceStrings.Lookup(620669)
                fourth = ResourceStrings.Lookup(620698)
                fifth = ResourceStrings.Lookup(620727)
                joined = first & ResourceStrings.Lookup(34324) & third & ResourceStrings.Lookup(34324) & fourth & ResourceStrings.Lookup(34324) & fifth
                labels(423) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & joined, 325)
                labels(420) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                labels(421) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                labels(422) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                labels(428) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                labels(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                labels(323) = panel.AddLabelTitle(ResourceStrings.Lookup(559971), 100)
                ' Same single-item Deactivate/Activate pair around labels(324) as on screen 203.
                panel.Deactivate()
                labels(324) = panel.AddLabelTitle(ResourceStrings.Lookup(560004), 360)
                panel.Activate()

                ' Same SetBounds(68, 245) as screen 203. Only the prompts of the four combo boxes
                ' below change.
                panel.SetBounds(68, 245)
                ' labels(2) and labels(179) share prompt 560037 on this screen, while screen 203
                ' gives them 620756 and 620978. The second texts match screen 203.
                labels(2) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(560037), ResourceStrings.Lookup(620799))
                panel.Deactivate()
                ' Prompts 560179 here and 560386 for labels(180) replace 620874 and 621096 from
                ' screen 203. The numbers 265, 0 and 328 stay the same.
                labels(4) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(560179), ResourceStrings.Lookup(620917), 265, 0, 328)
                panel.Activate()

                labels(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(560037), ResourceStrings.Lookup(621021))
                panel.Deactivate()
                labels(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(560386), ResourceStrings.Lookup(621139), 265, 0, 328)
                panel.Activate()

                labels(305) = panel.BuildSubHeading(ResourceStrings.Lookup(560498))
                ' From this push through the AddRow, every call and argument matches screen 203.
                ' There is no SaveStart/RestoreStart pair here.
                panel.PushState()
                panel.SetBounds(105, 200)
                labels(306) = panel.AddLabelTitle(ResourceStrings.Lookup(560545))
                panel.Deactivate()
                labels(321) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 138)
                panel.Activate()

                labels(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560585), ResourceStrings.Lookup(1976), 308, 2009)
                labels(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560686), ResourceStrings.Lookup(20279), 308, 2010)
                ' This PopState pairs with the PushState above, with the same SetRange after it as
                ' on every screen.
                panel.PopState()
                panel.SetRange(3, 356, 60)
                labels(311) = panel.AddLabelTitle(ResourceStrings.Lookup(560545), 353)
                panel.Deactivate()
                labels(322) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 425)
                panel.Activate()

                labels(168) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560787), ResourceStrings.Lookup(560810))
                panel.Deactivate()
                labels(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560859), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(169) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560914), ResourceStrings.Lookup(560935))
                panel.Deactivate()
                labels(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560984), ResourceStrings.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(170) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561039), ResourceStrings.Lookup(561060))
                panel.Deactivate()
                ' labels(165) is the last of the eight row items before AddRow, as on screen 203.
                labels(165) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(561109), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()


                ' Same eight slots, in placement order, as the block above. Keep the list in step
                ' with it.
                panel.AddRow({161,
                              3,
                              168,
                              162,
                              169,
                              164,
                              170,
                              165})

                ' From here to the end of the case, the calls match screen 203 one for one.
                panel.Add(200, 120)
                labels(304) = panel.BuildHeading(ResourceStrings.Lookup(563228))
                labels(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563257), ResourceStrings.Lookup(563294))
                labels(314) = panel.BuildHeading(ResourceStrings.Lookup(621200))
                labels(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(621229), ResourceStrings.Lookup(621252))

                panel.Add(130, 60)
                labels(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(621309))
                labels(178) = panel.AddCheckBox(ResourceStrings.Lookup(616831), 1, 1032, panel.Indent + 20)
                labels(181) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                labels(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                labels(173) = panel.AddCheckBox(ResourceStrings.Lookup(621334), 0, 1032)
                ' As on screen 203, this check box goes in labels(28). Screens 201 and 200 use
                ' labels(325) for it.
                labels(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                panel.Deactivate()

                labels(112) = panel.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                panel.Activate()
                ' Header is passed as on screen 203, and labels(90) is filled only after this call
                ' returns.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, labels, panel)
                labels(90) = panel.AddDefaultCheckBox()

                labels(308) = panel.BuildHeading(ResourceStrings.Lookup(616929))
                labels(46) = panel.AddCheckBox(ResourceStrings.Lookup(616992), 1, 2014)
                labels(175) = panel.AddCheckBox(ResourceStrings.Lookup(621433), 1, 2014)
                labels(177) = panel.AddCheckBox(ResourceStrings.Lookup(621476), 1, 2014)
                labels(172) = panel.AddCheckBox(ResourceStrings.Lookup(621537), 1, 2014)
                labels(176) = panel.AddCheckBox(ResourceStrings.Lookup(621596), 1, 2014)

                labels(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                labels(20) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559391))
                labels(408) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                labels(22) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(563965))

                labels(443) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(564011))

                labels(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                labels(13) = panel.AddButton(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Local to this case. Like the matching variable in each other case, it gets only
                ' Slot54 and Slot55 set before it is passed on.
                Dim ids202 As LabelLayout.ControlIds

                ids202.Slot54 = 56
                ids202.Slot55 = 57
                ' The same call with the same arguments as on screen 203: 1859, width 150 and
                ' LabelStyle.Setup.
                LabelLayout.AddRowWithOptions(1859, ids202, labels, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                panel.Add(170, 150)
                labels(16) = panel.BuildHeading(ResourceStrings.Lookup(617222))
                labels(174) = panel.AddCheckBox(ResourceStrings.Lookup(617257), 0, 1032)
                labels(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                labels(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                panel.Add(130, 60)
                labels(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                labels(21) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                labels(410) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                labels(411) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564468))
                labels(412) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(255415))
                labels(439) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                labels(440) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))


                labels(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' Same PushState, SetBounds(80, 140) and PopState grouping as screen 203.
                panel.PushState()
                panel.SetBounds(80, 140)
                labels(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))

                labels(436) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                labels(357) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                labels(358) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                panel.PopState()
                panel.SetRange(315, 70, 140)
                labels(437) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                labels(438) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))

                labels(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                ' labels(157) ends the case, as on screen 203. The Select then ends.
                labels(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))

            ' Screen 201 places a single AtLeastOne range input in labels(6) where screens 203 and
            ' 202 place grouped lists and inputs. It also adds a Corr_LT_P5 input, and it uses the
            ' SaveStart/RestoreStart pair around the AddRow.
            Case 201
                ' All four screens use the same title lookup, so the title does not vary by
                ' screen.
                title = ResourceStrings.Lookup(616360)
                upperBound = 326
                ' 326 gives 327 slots, 0 to 326. The highest index this case assigns is 325, so
                ' labels(326) and every other unassigned slot stay Nothing.
                ReDim labels(upperBound)

                ' Screen 201 opens with 115. Screen 200 uses 150 at the same point.
                panel.Add(115, 270, True)
                ' Unlike screens 203 and 202, no join is built: a single lookup, 616494, goes
                ' straight into NormalizeSelection. As a result, first through fifth and joined
                ' are never assigned in this case or in 200.
                labels(1) = panel.BuildRow(1, 890, 2003, panel.NormalizeSelection(ResourceStrings.Lookup(616494), ""), 150)
                labels(303) = panel.BuildHeading(ResourceStrings.Lookup(559110))
                ' labels(171) is a ComboBox2 with width 140, as on screen 203. Screen 200 uses
                ' labels(7) in its place.
                labels(171) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620352), ResourceStrings.Lookup(620389), 140)
                labels(10) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(621674), ResourceStrings.Lookup(559172), 140)
                labels(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620447), ResourceStrings.Lookup(559324), 140)
                labels(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                labels(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                labels(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                ' The Alpha input passes 311 here instead of the 908 used on screens 203 and 202.
                ' Its lookups and 1029 are unchanged.
                labels(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                labels(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' The single AtLeastOne input takes slot 6, which screens 203 and 202 use for the
                ' first NGroup input.
                labels(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(602147), 309, 2015)
                labels(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                labels(323) = panel.AddLabelTitle(ResourceStrings.Lookup(559971), 100)
                panel.Deactivate()
                labels(324) = panel.AddLabelTitle(ResourceStrings.Lookup(560004), 360)
                panel.Activate()

                panel.SetBounds(68, 245)
                ' Screen 201 has its own prompts and second texts for all four combo boxes in
                ' slots 2, 4, 179 and 180. Screen 200 reuses the second texts and changes only the
                ' prompts.
                labels(2) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(621695), ResourceStrings.Lookup(621738))
                panel.Deactivate()
                labels(4) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(621809), ResourceStrings.Lookup(621852), 265, 0, 328)
                panel.Activate()

                labels(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(621911), ResourceStrings.Lookup(621954))
                panel.Deactivate()
                labels(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622025), ResourceStrings.Lookup(622068), 265, 0, 328)
                panel.Activate()

                labels(305) = panel.BuildSubHeading(ResourceStrings.Lookup(560498))
                ' PushState and SetBounds(105, 200) match the other screens. What changes is the
                ' SaveStart call placed just before the pop.
                panel.PushState()
                panel.SetBounds(105, 200)
                labels(306) = panel.AddLabelTitle(ResourceStrings.Lookup(560545))
                panel.Deactivate()
                labels(321) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 138)
                panel.Activate()

                labels(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560585), ResourceStrings.Lookup(1976), 308, 2009)
                labels(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560686), ResourceStrings.Lookup(20279), 308, 2010)
                ' SaveStart is called before PopState, while the pushed state and the SetBounds
                ' inside it are still in place. RestoreStart after AddRow pairs with it. Only
                ' screens 201 and 200 use this pair.
                panel.SaveStart()
                ' PopState runs after SaveStart, so SaveStart is called while the inner bounds are
                ' still in place.
                panel.PopState()

                ' Same SetRange(3, 356, 60) as on every screen, and the same three list/input
                ' pairs follow.
                panel.SetRange(3, 356, 60)
                labels(311) = panel.AddLabelTitle(ResourceStrings.Lookup(560545), 353)
                panel.Deactivate()
                labels(322) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 425)
                panel.Activate()

                labels(168) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560787), ResourceStrings.Lookup(560810))
                panel.Deactivate()
                labels(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560859), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(169) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560914), ResourceStrings.Lookup(560935))
                panel.Deactivate()
                labels(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560984), ResourceStrings.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(170) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561039), ResourceStrings.Lookup(561060))
                panel.Deactivate()
                ' labels(165) is the last of the eight row items. AddRow comes next, then
                ' RestoreStart.
                labels(165) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(561109), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                ' Same eight slots as the block above, in placement order. RestoreStart runs right
                ' after this call.
                panel.AddRow({161,
                              3,
                              168,
                              162,
                              169,
                              164,
                              170,
                              165})


                ' Pairs with the SaveStart above. The sub-heading in labels(320) and the
                ' Corr_LT_P5 range input are placed after this call, so moving it changes where
                ' they land.
                panel.RestoreStart()
                labels(320) = panel.BuildSubHeading(ResourceStrings.Lookup(232574))

                ' SetBounds(200, 270) comes after the sub-heading, so only the Corr_LT_P5 input is
                ' placed under these bounds before the next Add.
                panel.SetBounds(200, 270)
                ' The Corr_LT_P5 input passes 37075 as second text with 898 and 2016. It is placed
                ' only on screens 201 and 200.
                labels(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.Corr_LT_P5, ResourceStrings.Lookup(622127), ResourceStrings.Lookup(37075), 898, 2016)

                ' Add(175, 120) starts the group that screens 203 and 202 start with Add(200,
                ' 120). This group has three headings and four buttons.
                panel.Add(175, 120)
                ' Heading 304 takes 616697 here. Lookup 563228, used for 304 on screens 203 and
                ' 202, goes to heading 314 two lines below.
                labels(304) = panel.BuildHeading(ResourceStrings.Lookup(616697))
                ' On screens 201 and 200, labels(172) is a combo box under this heading, not the
                ' check box it is on screens 203 and 202.
                labels(172) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(616738), ResourceStrings.Lookup(616763))
                labels(314) = panel.BuildHeading(ResourceStrings.Lookup(563228))
                ' labels(153) keeps second text 563294 from screens 203 and 202 but uses prompt
                ' 622192 instead of 563257.
                labels(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622192), ResourceStrings.Lookup(563294))
                ' Heading 315 takes lookup 232574, the same text as the sub-heading in labels(320)
                ' above.
                labels(315) = panel.BuildHeading(ResourceStrings.Lookup(232574))
                labels(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622231), ResourceStrings.Lookup(622264))
                ' labels(152) is placed only on screens 201 and 200.
                labels(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622299), ResourceStrings.Lookup(622328))

                ' Add(90, 60) takes the place of Add(130, 60) from screens 203 and 202. The check
                ' boxes after it are the same except for slot 325 and the prompt of labels(173).
                panel.Add(90, 60)
                labels(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(621309))
                labels(178) = panel.AddCheckBox(ResourceStrings.Lookup(616831), 1, 1032, panel.Indent + 20)
                labels(181) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                labels(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' Screen 201 is the only one that uses prompt 616880 for labels(173). The other
                ' three screens use 621334.
                labels(173) = panel.AddCheckBox(ResourceStrings.Lookup(616880), 0, 1032)
                labels(325) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                panel.Deactivate()

                labels(112) = panel.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                panel.Activate()
                ' Footer is passed here, where screens 203 and 202 pass Header. labels(90) is
                ' assigned after this call returns.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, labels, panel)
                ' As on every screen, labels(90) is placed right after LoadEntryValues returns.
                labels(90) = panel.AddDefaultCheckBox()

                labels(308) = panel.BuildHeading(ResourceStrings.Lookup(616929))
                labels(46) = panel.AddCheckBox(ResourceStrings.Lookup(616992), 1, 2014)
                ' labels(175) uses 617098 here instead of 621433. labels(176) on the next line
                ' passes 0 instead of 1 and uses 617037.
                labels(175) = panel.AddCheckBox(ResourceStrings.Lookup(617098), 1, 2014)
                labels(176) = panel.AddCheckBox(ResourceStrings.Lookup(617037), 0, 2014)

                labels(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                ' labels(20) takes 595582 and 595603 here. The later list box labels(21) reuses
                ' 595603 as its second text.
                labels(20) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(595603))
                ' Same prompt 563944 as on screens 203 and 202, with 255522 as second text.
                ' Nothing else is placed under heading 300 on this screen.
                labels(22) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(255522))

                labels(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                labels(13) = panel.AddButton(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                Dim ids201 As LabelLayout.ControlIds

                ids201.Slot54 = 56
                ids201.Slot55 = 57
                ' AddStandardRow takes no LabelStyle argument, unlike AddRowWithOptions. The ids
                ' and width 150 are passed the same way.
                LabelLayout.AddStandardRow(895, ids201, labels, panel, 150)

                ' Add(170, 150) appears twice on this screen: once here and once after labels(55).
                panel.Add(170, 150)
                labels(16) = panel.BuildHeading(ResourceStrings.Lookup(617222))
                labels(174) = panel.AddCheckBox(ResourceStrings.Lookup(617257), 0, 1032)
                labels(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                labels(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                ' Screens 203 and 202 use Add(130, 60) at this point. SetBounds(90, 60) after the
                ' heading brings back the 90 and 60 pair from the earlier Add(90, 60).
                panel.Add(170, 150)
                labels(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' SetBounds comes right after the heading, so only labels(21) and the items after
                ' it use these bounds.
                panel.SetBounds(90, 60)
                ' labels(21) is the only list box under heading 18 on this screen. Slots 410, 411,
                ' 412, 439 and 440 stay Nothing.
                labels(21) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))

                labels(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                ' The bounds are 130 and 140 here and 115 and 140 on screen 200. The five combo
                ' boxes below are all placed after this call.
                panel.SetBounds(130, 140)
                labels(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))

                ' labels(156) takes 255454, the prompt of the AtLeastOne input in labels(6), as
                ' its second text. It is placed only on screens 201 and 200.
                labels(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))

                labels(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                labels(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                ' labels(158) is the last call in this case. It is placed only on screens 201 and
                ' 200.
                labels(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622373), ResourceStrings.Lookup(622394))
            ' Screen 200 follows screen 201 step for step. It differs in labels(7), Add(150)
            ' instead of Add(115), SetBounds(115, 140) instead of SetBounds(130, 140), and some
            ' prompt lookups. Shared steps have to change in both cases.
            Case 200
                ' Same title lookup as the other three screens.
                title = ResourceStrings.Lookup(616360)
                upperBound = 325
                ' 325 gives 326 slots, 0 to 325, with no spare. labels(325), the last check box in
                ' the options group, lands in the final slot, so upperBound cannot go any lower.
                ReDim labels(upperBound)

                ' The opening Add passes 150 here, where screen 201 passes 115.
                panel.Add(150, 270, True)
                ' Same single-lookup NormalizeSelection and 890 as screen 201. No join is built on
                ' this screen.
                labels(1) = panel.BuildRow(1, 890, 2003, panel.NormalizeSelection(ResourceStrings.Lookup(616494), ""), 150)
                labels(303) = panel.BuildHeading(ResourceStrings.Lookup(559110))
                ' labels(7) has the same lookups and width as on screen 202. Slot 171 stays
                ' Nothing here.
                labels(7) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(621653), ResourceStrings.Lookup(596462), 120)
                ' Width 120 is used for this whole group, while screen 201 uses 140.
                labels(10) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(621674), ResourceStrings.Lookup(559172), 120)
                labels(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(620447), ResourceStrings.Lookup(559324), 120)
                labels(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                labels(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                labels(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                ' The Alpha input passes 311 here, as on screen 201.
                labels(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                labels(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                labels(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(602147), 309, 2015)
                labels(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                labels(323) = panel.AddLabelTitle(ResourceStrings.Lookup(559971), 100)
                panel.Deactivate()
                labels(324) = panel.AddLabelTitle(ResourceStrings.Lookup(560004), 360)
                panel.Activate()

                panel.SetBounds(68, 245)
                ' labels(2) and labels(179) share prompt 622427 on this screen. Their second
                ' texts, 621738 and 621954, are the same as on screen 201.
                labels(2) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622427), ResourceStrings.Lookup(621738))
                panel.Deactivate()
                ' Prompt 622470 here and 622513 for labels(180) are the only changes from screen
                ' 201 in this pair block.
                labels(4) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622470), ResourceStrings.Lookup(621852), 265, 0, 328)
                panel.Activate()

                labels(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622427), ResourceStrings.Lookup(621954))
                panel.Deactivate()
                labels(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622513), ResourceStrings.Lookup(622068), 265, 0, 328)
                panel.Activate()

                labels(305) = panel.BuildSubHeading(ResourceStrings.Lookup(560498))
                ' From this push through AddRow, RestoreStart, the sub-heading and the Corr_LT_P5
                ' input, the calls match screen 201.
                panel.PushState()
                panel.SetBounds(105, 200)
                labels(306) = panel.AddLabelTitle(ResourceStrings.Lookup(560545))
                panel.Deactivate()
                labels(321) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 138)
                panel.Activate()

                labels(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560585), ResourceStrings.Lookup(1976), 308, 2009)
                labels(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560686), ResourceStrings.Lookup(20279), 308, 2010)
                ' Same order as screen 201: SaveStart before PopState, with RestoreStart after
                ' AddRow.
                panel.SaveStart()
                ' As on screen 201, this pop comes after SaveStart.
                panel.PopState()

                panel.SetRange(3, 356, 60)
                labels(311) = panel.AddLabelTitle(ResourceStrings.Lookup(560545), 353)
                panel.Deactivate()
                labels(322) = panel.AddLabelTitle(ResourceStrings.Lookup(560566), 425)
                panel.Activate()

                labels(168) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560787), ResourceStrings.Lookup(560810))
                panel.Deactivate()
                labels(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560859), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(169) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(560914), ResourceStrings.Lookup(560935))
                panel.Deactivate()
                labels(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(560984), ResourceStrings.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()

                labels(170) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561039), ResourceStrings.Lookup(561060))
                panel.Deactivate()
                labels(165) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(561109), ResourceStrings.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()

                ' Same eight slots as the block above, in placement order. RestoreStart runs right
                ' after this call.
                panel.AddRow({161,
                              3,
                              168,
                              162,
                              169,
                              164,
                              170,
                              165})


                ' Pairs with the SaveStart above. labels(320) and labels(5) are placed after it.
                panel.RestoreStart()
                labels(320) = panel.BuildSubHeading(ResourceStrings.Lookup(232574))

                ' Same SetBounds(200, 270) as screen 201, placed just before the Corr_LT_P5 input.
                panel.SetBounds(200, 270)
                labels(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.Corr_LT_P5, ResourceStrings.Lookup(622127), ResourceStrings.Lookup(37075), 898, 2016)

                ' This group, Add(175, 120) through labels(152), matches screen 201 in every
                ' argument.
                panel.Add(175, 120)
                labels(304) = panel.BuildHeading(ResourceStrings.Lookup(616697))
                labels(172) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(616738), ResourceStrings.Lookup(616763))
                labels(314) = panel.BuildHeading(ResourceStrings.Lookup(563228))
                labels(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622192), ResourceStrings.Lookup(563294))
                labels(315) = panel.BuildHeading(ResourceStrings.Lookup(232574))
                labels(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622231), ResourceStrings.Lookup(622264))
                labels(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622299), ResourceStrings.Lookup(622328))

                ' Add(90, 60) as on screen 201. The check boxes match 201 except for labels(173),
                ' which uses 621334.
                panel.Add(90, 60)
                labels(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(621309))
                labels(178) = panel.AddCheckBox(ResourceStrings.Lookup(616831), 1, 1032, panel.Indent + 20)
                labels(181) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                labels(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                labels(173) = panel.AddCheckBox(ResourceStrings.Lookup(621334), 0, 1032)
                ' labels(325) is placed in the final slot, as on screen 201. Slot 28 stays Nothing
                ' on this screen.
                labels(325) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                panel.Deactivate()

                labels(112) = panel.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                panel.Activate()
                ' Footer is passed, matching screen 201.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, labels, panel)
                labels(90) = panel.AddDefaultCheckBox()

                ' The same three check boxes as on screen 201, with 176 passing 0.
                labels(308) = panel.BuildHeading(ResourceStrings.Lookup(616929))
                labels(46) = panel.AddCheckBox(ResourceStrings.Lookup(616992), 1, 2014)
                labels(175) = panel.AddCheckBox(ResourceStrings.Lookup(617098), 1, 2014)
                labels(176) = panel.AddCheckBox(ResourceStrings.Lookup(617037), 0, 2014)

                labels(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                labels(20) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(595603))
                labels(22) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(255522))

                labels(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                ' labels(13) is identical on all four screens and is placed right before the row
                ' helper.
                labels(13) = panel.AddButton(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                Dim ids200 As LabelLayout.ControlIds

                ids200.Slot54 = 56
                ids200.Slot55 = 57
                ' Same AddStandardRow call and arguments as on screen 201.
                LabelLayout.AddStandardRow(895, ids200, labels, panel, 150)

                panel.Add(170, 150)
                labels(16) = panel.BuildHeading(ResourceStrings.Lookup(617222))
                labels(174) = panel.AddCheckBox(ResourceStrings.Lookup(617257), 0, 1032)
                labels(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                labels(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                ' The second Add(170, 150) on this screen, again followed by heading 18 and
                ' SetBounds(90, 60).
                panel.Add(170, 150)
                labels(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(90, 60)
                labels(21) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))

                labels(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                ' 115 here is the only difference from screen 201 in this final group. The same
                ' five combo boxes follow.
                panel.SetBounds(115, 140)
                labels(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))

                labels(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))

                labels(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                labels(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                ' labels(158) is the last call of this case. The Select ends after it, and the Sub
                ' then returns.
                labels(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(622373), ResourceStrings.Lookup(622394))
        End Select

    End Sub

End Module
