' Builds the label strings and the panel layout for one of three procedure screens, chosen by
' procedureId (249, 251 or 253). For each control, BuildScreen looks up its captions through
' ResourceStrings.Lookup, has the caller's PanelState format the control into a string, and stores
' that string at a fixed slot in _Lbls. The slot index, not the order of the writes, is what
' identifies a control. The order of the calls on _Structure does matter: Add, SetBounds,
' SetRange, Deactivate/Activate and the PushState/StoreState/PopState/RestoreStored calls sit
' between control calls, so moving a control past one of them changes the _Structure state it is
' built under.
Imports PASS_15.Enums

Module ScreenBuilder

    ''' <summary>
    ''' Fills the label array and layout for the selected procedure. The procedure's title,
    ''' its highest label index and its labels are written to the caller's variables. _Structure is
    ''' extended in place and is never replaced.
    ''' </summary>
    Public Sub BuildScreen(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef _Lbls() As String, ByRef _Structure As LabelLayout.PanelState)
        ' _Help1 to _Help7 hold the pieces of one help text at a time. A case reassigns only the
        ' pieces it is about to join, so a variable can still hold a value from an earlier block
        ' that the next join does not read.
        Dim _Help1 As String
        Dim _Help2 As String
        Dim _Help3 As String
        Dim _Help4 As String
        Dim _Help5 As String
        Dim _Help6 As String
        Dim _Help7 As String
        ' _HelpText is rebuilt right before each BuildRow or Create_Button call that reads it, and
        ' only that next call reads it, so no help text carries over to a later control.
        Dim _HelpText As String
        ' Only case 249 sets _ComboScope and passes it on. Cases 251 and 253 call the
        ' LoadEntryValues overload that takes no scope, so in those cases this variable is never
        ' read.
        Dim _ComboScope As LabelLayout.EntryScope
        ' Only 249, 251 and 253 are handled. There is no Case Else, so any other value returns
        ' with title, lastIndex, _Lbls and _Structure exactly as the caller passed them.
        Select Case procedureId
            Case 249
                ' Cases 249 and 251 share the title key 596287, while case 253 has its own. title
                ' and lastIndex are assigned before ReDim and before any builder call. If a later
                ' Lookup or _Structure call throws, the caller already sees the new title, the new
                ' lastIndex and a partly filled new array.
                title = ResourceStrings.Lookup(596287)
                lastIndex = 345
                ' ReDim without Preserve drops any labels from an earlier call, and every slot
                ' this case does not assign stays Nothing. lastIndex must be at least the highest
                ' index written below. Here that is 345, from _Lbls(345), so the array has 346
                ' slots (0 to 345).
                ReDim _Lbls(0 To lastIndex)
                ' The opening Add of each case passes True as a third argument. The later Add
                ' calls pass two arguments, except for Add(170, 150, True) before the last
                ' headings in cases 249 and 251.
                _Structure.Add(200, 270, True)
                _Help1 = ResourceStrings.Lookup(630155)
                _Help2 = ResourceStrings.Lookup(686376)
                _Help3 = ResourceStrings.Lookup(630229)
                _Help4 = ResourceStrings.Lookup(630260)
                _Help5 = ResourceStrings.Lookup(630291)
                _Help6 = ResourceStrings.Lookup(630318)
                _Help7 = ResourceStrings.Lookup(630351)
                ' The seven parts are joined with the same Lookup(34324) string between each pair:
                ' six separators, none before the first part and none after the last. Parts A to G
                ' give A, sep, B, sep, C, and so on up to G.
                _HelpText = _Help1 & ResourceStrings.Lookup(34324) & _Help2 & ResourceStrings.Lookup(34324) & _Help3 & ResourceStrings.Lookup(34324) & _Help4 & ResourceStrings.Lookup(34324) & _Help5 & ResourceStrings.Lookup(34324) & _Help6 & ResourceStrings.Lookup(34324) & _Help7
                ' The help row's numbers differ per case: 4, 1977 and 150 here, 5, 1867 and 150 in
                ' case 251, and 4, 980, 160 plus a fifth argument of 56 in case 253.
                ' NormalizeSelection always gets an empty second argument.
                _Lbls(1) = _Structure.BuildRow(4, 1977, _Structure.NormalizeSelection(_HelpText, ""), 150)
                ' Slots 38, 39, 292 and 293 hold the same four headings with the same keys in all
                ' three cases. The ranges placed between them move from case to case: Power is at
                ' 10 here, 9 in case 251 and 5 in case 253, and Alpha is at 9, 8 and 6. A slot
                ' index therefore does not name the same control across cases.
                _Lbls(38) = _Structure.BuildHeading(ResourceStrings.Lookup(559349))
                _Lbls(39) = _Structure.BuildHeading(ResourceStrings.Lookup(301646))
                _Lbls(292) = _Structure.BuildHeading(ResourceStrings.Lookup(559360))
                _Lbls(10) = _Structure.Create_Range(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                ' Alpha gets 311 and 1130 here but 311 and 1029 in cases 251 and 253, so the last
                ' number of a range is set per case even when the keys match.
                _Lbls(9) = _Structure.Create_Range(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1130)
                _Lbls(293) = _Structure.BuildHeading(ResourceStrings.Lookup(315051))
                _Help1 = ResourceStrings.Lookup(630386)
                _Help2 = ResourceStrings.Lookup(630435)
                _Help3 = ResourceStrings.Lookup(630474)
                _Help4 = ResourceStrings.Lookup(630515)
                ' This text has four parts joined the same way, with three Lookup(34324)
                ' separators. _Help5 to _Help7 still hold their values from the first help text
                ' but are not read here.
                _HelpText = _Help1 & ResourceStrings.Lookup(34324) & _Help2 & ResourceStrings.Lookup(34324) & _Help3 & ResourceStrings.Lookup(34324) & _Help4
                ' The third argument is the Lookup(559614) prefix followed directly by the joined
                ' help, with nothing in between. Button 323 below uses the same prefix with its
                ' own help text.
                _Lbls(313) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & _HelpText, 325)
                ' Two range groups follow, each after its own list button: 106, 317, 117, 118, 329
                ' and 330 after 313, then 320, 321, 322 and 328 after 323. In the second group,
                ' 320 and 321 repeat the keys and numbers of 317 and 117. 322 and 328 repeat 118
                ' and 330 except for the last number (3285 instead of 3283, 3287 instead of 3289).
                ' N_GE3 at 329 has no counterpart in the second group.
                _Lbls(106) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                _Lbls(317) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                _Lbls(117) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                _Lbls(118) = _Structure.Create_Range(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                _Lbls(329) = _Structure.Create_Range(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                _Lbls(330) = _Structure.Create_Range(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                _Help1 = ResourceStrings.Lookup(630554)
                _Help3 = ResourceStrings.Lookup(630622)
                _Help4 = ResourceStrings.Lookup(630651)
                _Help5 = ResourceStrings.Lookup(630680)
                ' This text joins only _Help1, _Help3, _Help4 and _Help5. _Help2 still holds the
                ' value looked up for the previous block, and this join does not read it.
                _HelpText = _Help1 & ResourceStrings.Lookup(34324) & _Help3 & ResourceStrings.Lookup(34324) & _Help4 & ResourceStrings.Lookup(34324) & _Help5
                _Lbls(323) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & _HelpText, 325)
                _Lbls(320) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                _Lbls(321) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                _Lbls(322) = _Structure.Create_Range(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                _Lbls(328) = _Structure.Create_Range(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                _Lbls(294) = _Structure.BuildHeading(ResourceStrings.Lookup(559948))
                ' The sub-headings 306, 307 and 308 each come before the ranges they group.
                ' Writing a range after a later sub-heading would place it after that sub-heading
                ' in the _Structure order, even though its slot index stays the same.
                _Lbls(306) = _Structure.BuildSubHeading(ResourceStrings.Lookup(628934))
                _Lbls(6) = _Structure.Create_Range(_RangeType.Ratio_GT1_RU, ResourceStrings.Lookup(628971), ResourceStrings.Lookup(325957), 960, 2074)
                _Lbls(8) = _Structure.Create_Range(_RangeType.Ratio_LT1_RL, ResourceStrings.Lookup(629030), ResourceStrings.Lookup(629089), 961, 2075)
                _Lbls(307) = _Structure.BuildSubHeading(ResourceStrings.Lookup(629098))
                _Lbls(4) = _Structure.Create_Range(_RangeType.Ratio_GT0, ResourceStrings.Lookup(615810), ResourceStrings.Lookup(37089), 959, 2077)
                ' This Deactivate/Activate pair brackets only list button 326. In every case, each
                ' Deactivate is followed by an Activate before the next unbracketed call, so a
                ' call moved inside a pair is made between them instead.
                _Structure.Deactivate()
                _Lbls(326) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(686419), ResourceStrings.Lookup(615810), 105)
                _Structure.Activate()
                _Lbls(308) = _Structure.BuildSubHeading(ResourceStrings.Lookup(615977))
                _Lbls(112) = _Structure.Create_Range(_RangeType.COV, ResourceStrings.Lookup(616026), ResourceStrings.Lookup(598268), 962, 2079)
                _Structure.Add(185, 60)
                _Lbls(296) = _Structure.BuildHeading(ResourceStrings.Lookup(563484))
                ' Check boxes 11 and 28 pass a looked-up string as the fourth argument, 161 and 47
                ' pass Indent + 20, and case 253 also has three-argument calls. Keep the argument
                ' shape that matches each row.
                _Lbls(11) = _Structure.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                ' Indent is read when each of these calls is evaluated, after the previous
                ' AddCheckBox has run. If a call on _Structure changes Indent, that change shows
                ' up in the next value passed, so 161 and 47 get the same offset only if nothing
                ' in between changes it.
                _Lbls(161) = _Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, _Structure.Indent + 20)
                _Lbls(47) = _Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, _Structure.Indent + 20)
                _Lbls(28) = _Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                _Structure.Deactivate()
                ' This combo is built with an empty third argument and 0, 205, between Deactivate
                ' and Activate. The same call lands at 144 in case 251 and at 112 in case 253.
                _Lbls(46) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                _Structure.Activate()
                ' Slot106 is the only field of _ComboScope set before the scope is passed.
                ' LoadEntryValues runs after check box 28 and combo 46 and before the default
                ' check box, and it receives the whole _Lbls array and _Structure rather than
                ' returning one label.
                _ComboScope.Slot106 = 110
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, _ComboScope, _Lbls, _Structure)
                ' AddDefaultCheckBox takes no arguments and writes slot 90 in all three cases,
                ' each time right after LoadEntryValues.
                _Lbls(90) = _Structure.AddDefaultCheckBox()
                _Lbls(300) = _Structure.BuildHeading(ResourceStrings.Lookup(563854))
                ' The block runs in this order: PushState, SetBounds(127, 60) and three buttons;
                ' then StoreState; then PopState, SetRange(246, 110, 60) and three buttons; then
                ' PopState, SetRange(455, 115, 60) and two buttons; then RestoreStored before
                ' heading 301. One PushState is followed by two PopState calls. The block at 115
                ' and the matching blocks in case 251 use the same sequence, so a change to it
                ' should be made in all of them.
                _Structure.PushState()
                _Structure.SetBounds(127, 60)
                _Lbls(20) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391))
                _Lbls(343) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                _Lbls(22) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630804))
                _Structure.StoreState()
                _Structure.PopState()
                ' The first SetRange number grows from column to column (246 then 455 here, 190
                ' then 415 in the next block). The middle number is set per column, and the last
                ' one matches the second SetBounds argument of the block.
                _Structure.SetRange(246, 110, 60)
                _Lbls(344) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(686442))
                _Lbls(309) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(616351))
                _Lbls(145) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                _Structure.PopState()
                _Structure.SetRange(455, 115, 60)
                _Lbls(331) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                _Lbls(342) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                _Structure.RestoreStored()
                _Lbls(301) = _Structure.BuildHeading(ResourceStrings.Lookup(564143))
                ' The text box at slot 13 takes 510, 0 and 80, and it is the same in all three
                ' cases, as is heading 301 before it.
                _Lbls(13) = _Structure.Create_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddRowWithOptions receives _Lbls and _Structure instead of returning one label,
                ' so its position in this sequence is fixed between text box 13 and the next Add.
                ' Case 253 calls AddStandardRow in the same place, without the style argument.
                LabelLayout.AddRowWithOptions(1979, _Lbls, _Structure, 150, LabelLayout.ControlIds.LabelStyle.Compact)
                _Structure.Add(170, 150, True)
                _Lbls(18) = _Structure.BuildHeading(ResourceStrings.Lookup(564322))
                ' Same sequence as the block at 94, with SetBounds(60, 60), then SetRange(190,
                ' 127, 60) and SetRange(415, 115, 60). The three columns get three, two and two
                ' buttons.
                _Structure.PushState()
                _Structure.SetBounds(60, 60)
                _Lbls(21) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                _Lbls(310) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                _Lbls(311) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(630957))
                _Structure.StoreState()
                _Structure.PopState()
                _Structure.SetRange(190, 127, 60)
                _Lbls(345) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(686442))
                _Lbls(312) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(686465))
                _Structure.PopState()
                _Structure.SetRange(415, 115, 60)
                _Lbls(339) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                _Lbls(340) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                _Structure.RestoreStored()
                _Lbls(19) = _Structure.BuildHeading(ResourceStrings.Lookup(564588))
                ' This block opens with PushState and has a single PopState, with no StoreState or
                ' RestoreStored. The eleven ComboBox2 buttons after it end case 249, so no later
                ' call in this case depends on the state left here.
                _Structure.PushState()
                _Structure.SetBounds(80, 140)
                _Lbls(150) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(629178), ResourceStrings.Lookup(564702))
                _Lbls(336) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                _Lbls(157) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                _Lbls(158) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                _Lbls(337) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                _Lbls(338) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                _Structure.PopState()
                _Structure.SetRange(325, 110, 140)
                _Lbls(155) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(619228), ResourceStrings.Lookup(559413))
                _Lbls(159) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                _Lbls(153) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(629259), ResourceStrings.Lookup(629282))
                _Lbls(154) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(629313), ResourceStrings.Lookup(629336))
                _Lbls(151) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(616303), ResourceStrings.Lookup(615810))
                _Lbls(152) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(616326), ResourceStrings.Lookup(616351))
            ' Case 251 follows the outline of case 249 with its own keys and slots. It adds
            ' heading 302 and list button 7 before the common headings, puts the first NGroup at
            ' 6, and has two Ratio_GT0 ranges each followed by a bracketed list button. Item list
            ' 40 and label 305 come before the COV section.
            Case 251
                title = ResourceStrings.Lookup(596287)
                ' 342 is the highest slot this case writes (_Lbls(342) in the third column block),
                ' three below the 345 of case 249.
                lastIndex = 342
                ReDim _Lbls(0 To lastIndex)
                _Structure.Add(201, 270, True)
                _Help1 = ResourceStrings.Lookup(658285)
                _Help2 = ResourceStrings.Lookup(658316)
                _Help3 = ResourceStrings.Lookup(686506)
                _Help4 = ResourceStrings.Lookup(686553)
                _Help5 = ResourceStrings.Lookup(686594)
                _Help6 = ResourceStrings.Lookup(674895)
                ' The six parts are joined with five Lookup(34324) separators, in the same pattern
                ' as the seven-part text of case 249.
                _HelpText = _Help1 & ResourceStrings.Lookup(34324) & _Help2 & ResourceStrings.Lookup(34324) & _Help3 & ResourceStrings.Lookup(34324) & _Help4 & ResourceStrings.Lookup(34324) & _Help5 & ResourceStrings.Lookup(34324) & _Help6
                _Lbls(1) = _Structure.BuildRow(5, 1867, _Structure.NormalizeSelection(_HelpText, ""), 150)
                _Lbls(302) = _Structure.BuildHeading(ResourceStrings.Lookup(686635))
                _Lbls(7) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(663493), ResourceStrings.Lookup(596462), 200)
                _Lbls(38) = _Structure.BuildHeading(ResourceStrings.Lookup(559349))
                _Lbls(39) = _Structure.BuildHeading(ResourceStrings.Lookup(301646))
                _Lbls(292) = _Structure.BuildHeading(ResourceStrings.Lookup(559360))
                _Lbls(9) = _Structure.Create_Range(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                _Lbls(8) = _Structure.Create_Range(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                _Lbls(293) = _Structure.BuildHeading(ResourceStrings.Lookup(315051))
                _Help1 = ResourceStrings.Lookup(630386)
                _Help2 = ResourceStrings.Lookup(644130)
                _Help3 = ResourceStrings.Lookup(644165)
                _Help4 = ResourceStrings.Lookup(644202)
                _HelpText = _Help1 & ResourceStrings.Lookup(34324) & _Help2 & ResourceStrings.Lookup(34324) & _Help3 & ResourceStrings.Lookup(34324) & _Help4
                _Lbls(313) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & _HelpText, 325)
                ' The first NGroup range sits at 6 here but at 106 in case 249. Slots 317, 117,
                ' 118, 329 and 330 keep the same keys and numbers as in case 249.
                _Lbls(6) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                _Lbls(317) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                _Lbls(117) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                _Lbls(118) = _Structure.Create_Range(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                _Lbls(329) = _Structure.Create_Range(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                _Lbls(330) = _Structure.Create_Range(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                _Help1 = ResourceStrings.Lookup(630554)
                _Help3 = ResourceStrings.Lookup(630622)
                _Help4 = ResourceStrings.Lookup(630651)
                _Help5 = ResourceStrings.Lookup(630680)
                _HelpText = _Help1 & ResourceStrings.Lookup(34324) & _Help3 & ResourceStrings.Lookup(34324) & _Help4 & ResourceStrings.Lookup(34324) & _Help5
                _Lbls(323) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & _HelpText, 325)
                _Lbls(320) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                _Lbls(321) = _Structure.Create_Range(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                _Lbls(322) = _Structure.Create_Range(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                _Lbls(328) = _Structure.Create_Range(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                _Lbls(306) = _Structure.BuildHeading(ResourceStrings.Lookup(283216))
                ' Each Ratio_GT0 range here is followed by one list button bracketed by Deactivate
                ' and Activate: 2 with 326 and 3 with 327. Each button's third argument is the key
                ' used as the second argument of the range before it (663545, then 615810).
                _Lbls(2) = _Structure.Create_Range(_RangeType.Ratio_GT0, ResourceStrings.Lookup(663545), ResourceStrings.Lookup(663586), 973, 2081)
                _Structure.Deactivate()
                _Lbls(326) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(686664), ResourceStrings.Lookup(663545), 105)
                _Structure.Activate()
                _Lbls(3) = _Structure.Create_Range(_RangeType.Ratio_GT0, ResourceStrings.Lookup(615810), ResourceStrings.Lookup(608320), 974, 2080)
                _Structure.Deactivate()
                _Lbls(327) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(686687), ResourceStrings.Lookup(615810), 105)
                _Structure.Activate()
                ' BuildItemList gets 10 here, while case 253 calls it with 7 and -4. The item list
                ' and the label at 305 sit between the ratio ranges and the COV heading at 307.
                _Lbls(40) = _Structure.BuildItemList(10)
                _Lbls(305) = _Structure.AddLabel(ResourceStrings.Lookup(663595))
                _Lbls(307) = _Structure.BuildHeading(ResourceStrings.Lookup(615977))
                _Lbls(4) = _Structure.Create_Range(_RangeType.COV, ResourceStrings.Lookup(616026), ResourceStrings.Lookup(598268), 962, 2079)
                _Structure.Add(120, 60)
                _Lbls(296) = _Structure.BuildHeading(ResourceStrings.Lookup(563484))
                _Lbls(11) = _Structure.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                _Lbls(161) = _Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, _Structure.Indent + 20)
                _Lbls(47) = _Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, _Structure.Indent + 20)
                _Lbls(28) = _Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                _Structure.Deactivate()
                _Lbls(144) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                _Structure.Activate()
                ' Unlike case 249, no scope is passed here, so the Slot106 value that case 249
                ' sets plays no part in this case.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, _Lbls, _Structure)
                _Lbls(90) = _Structure.AddDefaultCheckBox()
                _Lbls(300) = _Structure.BuildHeading(ResourceStrings.Lookup(563854))
                _Structure.PushState()
                ' The first column here uses SetBounds(60, 60) with three buttons. The later
                ' columns start at SetRange(196, 112, 60) and SetRange(417, 120, 60), each holding
                ' a different set of buttons than the matching columns in case 249.
                _Structure.SetBounds(60, 60)
                _Lbls(20) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(559391))
                _Lbls(308) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                _Lbls(22) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(619179))
                _Structure.StoreState()
                _Structure.PopState()
                _Structure.SetRange(196, 112, 60)
                _Lbls(309) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(616351))
                _Lbls(46) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(646604))
                _Lbls(145) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                _Structure.PopState()
                _Structure.SetRange(417, 120, 60)
                _Lbls(331) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                _Lbls(342) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                _Structure.RestoreStored()
                _Lbls(301) = _Structure.BuildHeading(ResourceStrings.Lookup(564143))
                _Lbls(13) = _Structure.Create_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                LabelLayout.AddRowWithOptions(1866, _Lbls, _Structure, 150, LabelLayout.ControlIds.LabelStyle.Compact)
                _Structure.Add(170, 150, True)
                _Lbls(18) = _Structure.BuildHeading(ResourceStrings.Lookup(564322))
                ' As in the same block in case 249, these columns use StoreState and
                ' RestoreStored around them. Heading 19 comes after RestoreStored.
                _Structure.PushState()
                _Structure.SetBounds(60, 60)
                _Lbls(21) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                _Lbls(310) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                _Structure.StoreState()
                _Structure.PopState()
                ' The second column starts at 210 and the third at 390 (190 and 415 in case 249).
                ' Slot 311 moves from the first column to the second compared with case 249, so
                ' only two buttons come before StoreState.
                _Structure.SetRange(210, 60, 60)
                _Lbls(311) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(619179))
                _Lbls(312) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(616351))
                _Structure.PopState()
                _Structure.SetRange(390, 117, 60)
                _Lbls(339) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                _Lbls(340) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                _Structure.RestoreStored()
                _Lbls(19) = _Structure.BuildHeading(ResourceStrings.Lookup(564588))
                _Structure.PushState()
                ' The first combo column uses SetBounds(100, 140) with six buttons, and the second
                ' uses SetRange(325, 100, 140) with five. Case 249 uses 80 and 110 in those places
                ' and has six buttons in its second column.
                _Structure.SetBounds(100, 140)
                _Lbls(150) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(616198), ResourceStrings.Lookup(564702))
                _Lbls(336) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                _Lbls(157) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(663254))
                _Lbls(158) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(663283))
                _Lbls(337) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                _Lbls(338) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                _Structure.PopState()
                _Structure.SetRange(325, 100, 140)
                _Lbls(155) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                _Lbls(159) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                _Lbls(151) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(663729), ResourceStrings.Lookup(663752))
                _Lbls(152) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(616303), ResourceStrings.Lookup(663781))
                _Lbls(153) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(616326), ResourceStrings.Lookup(616351))
            ' Case 253 has its own title and body. Labels 117 and 128 and a list button with a
            ' check box come first, then the common Power/Alpha headings, an AtLeastOne range, an
            ' OddsRatio tool button with two Ratio_GT0 ranges, and two item lists. After that come
            ' two grids of ComboBox2 groups whose help text lists the slot indexes of label titles
            ' created just before each grid.
            Case 253
                title = ResourceStrings.Lookup(686710)
                ' The highest slot written is 312, by the label title at 312. The loops below
                ' write 231 to 275 and the grid combos 163 to 222, all under that bound.
                lastIndex = 312
                ReDim _Lbls(0 To lastIndex)
                _Structure.Add(178, 270, True)
                _Lbls(1) = _Structure.BuildRow(4, 980, _Structure.NormalizeSelection(ResourceStrings.Lookup(686811), ""), 160, 56)
                ' The two labels differ only in their key and third argument (-1 and 19). The
                ' other numbers (550, 0, 1) are the same for both.
                _Lbls(117) = _Structure.AddLabel(ResourceStrings.Lookup(585487), 550, -1, 0, 1)
                _Lbls(128) = _Structure.AddLabel(ResourceStrings.Lookup(585514), 550, 19, 0, 1)
                _Lbls(295) = _Structure.BuildHeading(ResourceStrings.Lookup(229646))
                _Lbls(2) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(686902), ResourceStrings.Lookup(685384), 200)
                _Lbls(8) = _Structure.AddCheckBox(ResourceStrings.Lookup(686923), 1, 1124)
                _Lbls(38) = _Structure.BuildHeading(ResourceStrings.Lookup(559349))
                _Lbls(39) = _Structure.BuildHeading(ResourceStrings.Lookup(301646))
                _Lbls(292) = _Structure.BuildHeading(ResourceStrings.Lookup(559360))
                _Lbls(5) = _Structure.Create_Range(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                _Lbls(6) = _Structure.Create_Range(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                _Lbls(293) = _Structure.BuildHeading(ResourceStrings.Lookup(315051))
                _Lbls(7) = _Structure.Create_Range(_RangeType.AtLeastOne, ResourceStrings.Lookup(686966), ResourceStrings.Lookup(687021), 309, 2087)
                _Lbls(294) = _Structure.BuildHeading(ResourceStrings.Lookup(559948))
                _Lbls(9) = _Structure.AddToolButton(_ToolButton.OddsRatio)
                _Lbls(4) = _Structure.Create_Range(_RangeType.Ratio_GT0, ResourceStrings.Lookup(687058), ResourceStrings.Lookup(20279), 444, 2086)
                _Lbls(3) = _Structure.Create_Range(_RangeType.Ratio_GT0, ResourceStrings.Lookup(687103), ResourceStrings.Lookup(586055), 444, 2085)
                _Lbls(40) = _Structure.BuildItemList(7)
                _Lbls(115) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687148))
                _Lbls(41) = _Structure.BuildItemList(-4)
                _Lbls(303) = _Structure.BuildHeading(ResourceStrings.Lookup(687259))
                ' These twelve locals are never reassigned, so every grid group below gets the
                ' same numbers. 125, 240 and 355 are the x values passed to the three label titles
                ' of each loop pass, and the same three numbers come back as the fifth argument of
                ' the second to fourth combo in each group.
                Dim _r1_X_Coordinate__ As Integer = 125
                Dim _r2_X_Coordinate__ As Integer = 240
                Dim _r3_X_Coordinate__ As Integer = 355
                Dim _r1_Y_Coordinate__ As Integer = 0
                Dim _r2_Y_Coordinate__ As Integer = 110
                Dim _r3_Y_Coordinate__ As Integer = 110
                Dim _r1_X_Offset__ As Integer = 120
                Dim _r1_Y_Offset__ As Integer = 85
                Dim _r2_X_Offset__ As Integer = 3
                Dim _r2_Y_Offset__ As Integer = 3
                Dim _r3_X_Offset__ As Integer = 3
                Dim _r3_Y_Offset__ As Integer = 3
                ' Title 230 is created before Deactivate, so it stays outside the bracketed loop.
                ' The second grid repeats this pattern with title 312, which uses the same key
                ' 687352.
                _Lbls(230) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687352))
                _Structure.Deactivate()
                ' _ref is the next free slot for label titles. Starting at 231, each loop pass
                ' writes three consecutive slots and adds 3, so three passes fill 231 to 239 and
                ' leave _ref at 240. The second loop continues from there without a reset.
                Dim _ref As Integer = 231

                ' _formulas(15) has slots 0 to 15. Pass n of a loop writes slot n, so slot 0 is
                ' never written, and a loop bound above 15 would throw IndexOutOfRangeException.
                ' The second loop overwrites slots 1 to 3, which is why the first grid's combos
                ' read them before that loop runs.
                Dim _formulas(15) As String
                For _sm1 As Integer = 1 To 3
                    _Lbls(_ref) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687367), _r1_X_Coordinate__)
                    _Lbls(_ref + 1) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687392), _r2_X_Coordinate__)
                    _Lbls(_ref + 2) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687417), _r3_X_Coordinate__)
                    ' Each entry lists the three slots just filled, each followed by the
                    ' Lookup(78786) string, including a trailing one: pass 1 gives 231, sep, 232,
                    ' sep, 233, sep. The & operator turns each integer into its decimal text.
                    _formulas(_sm1) = _ref & ResourceStrings.Lookup(78786) & (_ref + 1) & ResourceStrings.Lookup(78786) & (_ref + 2) & ResourceStrings.Lookup(78786)
                    _ref = _ref + 3
                Next
                _Structure.Activate()

                ' Each group is one combo whose help text puts _formulas(n) between Lookup(623154)
                ' and a group-specific key and passes the result through NormalizeSelection,
                ' followed by three combos made between Deactivate and Activate. Group n of this
                ' grid is 159+4n to 162+4n and reads _formulas(n), so group 1 is 163 to 166 and
                ' lists slots 231, 232 and 233.
                _Lbls(163) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687442), ResourceStrings.Lookup(687463) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(1) & ResourceStrings.Lookup(687504), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                ' The numeric arguments follow a fixed pattern in every group of both grids: the
                ' first combo gets 85, 0, 3, the second 110, 125, 3, the third 110, 240, 3, and
                ' the fourth 120, 355, 3. The constants are passed by position, whatever their
                ' names say.
                _Lbls(164) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(687552), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(165) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(687624), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                ' The fourth combo's first key is 687673 in group 1, 687915 in group 2 and 688157
                ' in group 3. In the second grid it is 687673 except in group 4 (687915) and group
                ' 5 (688157).
                _Lbls(166) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(687700), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(167) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687442), ResourceStrings.Lookup(687749) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(2) & ResourceStrings.Lookup(687790), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(168) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(687817), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(169) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(687866), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(170) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687915), ResourceStrings.Lookup(687942), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(171) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687442), ResourceStrings.Lookup(687991) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(3) & ResourceStrings.Lookup(688032), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(172) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(688059), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(173) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(688108), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(174) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688157), ResourceStrings.Lookup(688184), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                ' Add(178, 270) opens the second grid with the same two numbers as the case's
                ' opening Add, but without True.
                _Structure.Add(178, 270)
                _Lbls(304) = _Structure.BuildHeading(ResourceStrings.Lookup(688233))
                ' The case's highest slot, 312, is written here in the middle of the case, not at
                ' the end. The second grid's title uses the same key as title 230.
                _Lbls(312) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687352))
                _Structure.Deactivate()

                ' The second loop runs twelve passes from _ref 240, filling 240 to 275 and leaving
                ' _ref at 276. Pass n stores in _formulas(n) the slots 237+3n to 239+3n, so pass
                ' 12 gives 273, 274 and 275. Slots 276 to 291 are unused before heading 292.
                For _sm2 As Integer = 1 To 12
                    _Lbls(_ref) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687367), _r1_X_Coordinate__)
                    _Lbls(_ref + 1) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687392), _r2_X_Coordinate__)
                    _Lbls(_ref + 2) = _Structure.AddLabelTitle(ResourceStrings.Lookup(687417), _r3_X_Coordinate__)
                    _formulas(_sm2) = _ref & ResourceStrings.Lookup(78786) & (_ref + 1) & ResourceStrings.Lookup(78786) & (_ref + 2) & ResourceStrings.Lookup(78786)
                    _ref = _ref + 3
                Next
                _Structure.Activate()

                ' Group n of this grid is 171+4n to 174+4n and reads _formulas(n) from the second
                ' loop. Group 1 (175 to 178) lists 240, 241 and 242, and group 12 (219 to 222)
                ' lists 273, 274 and 275. The first combo of each group uses key 688330 where the
                ' first grid used 687442.
                _Lbls(175) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(688351) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(1) & ResourceStrings.Lookup(688392), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(176) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(688419), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(177) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(688468), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(178) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(688517), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(179) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(688566) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(2) & ResourceStrings.Lookup(688607), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(180) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(688634), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(181) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(688683), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(182) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(688732), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(183) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(688781) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(3) & ResourceStrings.Lookup(688822), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(184) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(688849), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(185) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(688898), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(186) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(688947), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(187) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(688996) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(4) & ResourceStrings.Lookup(689037), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(188) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(689064), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(189) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(689113), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(190) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687915), ResourceStrings.Lookup(689162), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(191) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(689211) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(5) & ResourceStrings.Lookup(689252), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(192) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(689279), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(193) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(689328), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(194) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688157), ResourceStrings.Lookup(689377), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(195) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(689426) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(6) & ResourceStrings.Lookup(689467), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(196) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(689494), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(197) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(689543), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(198) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(689592), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(199) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(689641) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(7) & ResourceStrings.Lookup(689684), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(200) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(689711), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(201) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(689762), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(202) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(689813), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(203) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(689864) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(8) & ResourceStrings.Lookup(689907), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(204) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(689934), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(205) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(689985), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(206) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(690036), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(207) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(690087) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(9) & ResourceStrings.Lookup(690130), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(208) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(690157), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(209) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(690208), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(210) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(690259), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(211) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(690310) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(10) & ResourceStrings.Lookup(690353), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(212) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(690380), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(213) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(690431), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(214) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(690482), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(215) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(690533) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(11) & ResourceStrings.Lookup(690576), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(216) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(690603), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(217) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(690654), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(218) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(690705), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                _Lbls(219) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(688330), ResourceStrings.Lookup(690756) & _Structure.NormalizeSelection(ResourceStrings.Lookup(623154) & _formulas(12) & ResourceStrings.Lookup(690799), ""), _r1_Y_Offset__, _r1_Y_Coordinate__, _r3_Y_Offset__)
                _Structure.Deactivate()
                _Lbls(220) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687531), ResourceStrings.Lookup(690826), _r2_Y_Coordinate__, _r1_X_Coordinate__, _r2_X_Offset__)
                _Lbls(221) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687601), ResourceStrings.Lookup(690877), _r3_Y_Coordinate__, _r2_X_Coordinate__, _r2_Y_Offset__)
                _Lbls(222) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(687673), ResourceStrings.Lookup(690928), _r1_X_Offset__, _r3_X_Coordinate__, _r3_X_Offset__)
                _Structure.Activate()

                ' Add(90, 60) starts the closing sections. Check box 223 sits right after the last
                ' grid combo at 222, and 143 is an extra check box called with three arguments.
                _Structure.Add(90, 60)
                _Lbls(296) = _Structure.BuildHeading(ResourceStrings.Lookup(563484))
                _Lbls(11) = _Structure.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(690979))
                _Lbls(223) = _Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, _Structure.Indent + 20)
                _Lbls(47) = _Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, _Structure.Indent + 20)
                _Lbls(143) = _Structure.AddCheckBox(ResourceStrings.Lookup(602234), 1, 1449)
                _Lbls(28) = _Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                _Structure.Deactivate()
                _Lbls(112) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                _Structure.Activate()
                ' As in case 251, no scope is passed. The bracketed combo at slot 112 comes
                ' directly before this call, as combo 46 and combo 144 do in the other two cases.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, _Lbls, _Structure)
                _Lbls(90) = _Structure.AddDefaultCheckBox()
                _Lbls(300) = _Structure.BuildHeading(ResourceStrings.Lookup(563854))
                ' These four list buttons are made in a single run, with no PushState, SetBounds
                ' or SetRange before them, so they are built under whatever state _Structure has
                ' at this point.
                _Lbls(20) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(595603))
                _Lbls(22) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(615465))
                _Lbls(46) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(619179))
                _Lbls(10) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(599572), ResourceStrings.Lookup(690996))
                _Lbls(301) = _Structure.BuildHeading(ResourceStrings.Lookup(564143))
                _Lbls(13) = _Structure.Create_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddStandardRow takes _Lbls and _Structure like AddRowWithOptions in the other
                ' cases, but with no style argument.
                LabelLayout.AddStandardRow(981, _Lbls, _Structure, 150)
                ' This Add has no True, unlike the matching call in cases 249 and 251. The
                ' sections below use only SetBounds, with no PushState, StoreState, PopState or
                ' RestoreStored.
                _Structure.Add(170, 150)
                _Lbls(18) = _Structure.BuildHeading(ResourceStrings.Lookup(564322))
                ' Each SetBounds comes directly before its group. The second one, SetBounds(110,
                ' 140), is the last layout call, so it applies to all five ComboBox2 buttons up to
                ' the end of the case.
                _Structure.SetBounds(110, 60)
                _Lbls(21) = _Structure.Create_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                _Lbls(19) = _Structure.BuildHeading(ResourceStrings.Lookup(564588))
                _Structure.SetBounds(110, 140)
                _Lbls(154) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(691017), ResourceStrings.Lookup(691038))
                _Lbls(152) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                _Lbls(155) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                _Lbls(150) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(588712), ResourceStrings.Lookup(588739))
                ' Slot 151 is the last write of case 253. After End Select the method returns
                ' without further changes to title, lastIndex or _Structure.
                _Lbls(151) = _Structure.Create_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(588748), ResourceStrings.Lookup(587024))
        End Select

    End Sub


End Module
