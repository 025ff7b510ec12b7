' Builds the control layout for one of three dialog pages, picked by a numeric page id, by filling
' a caller-supplied string array and driving a shared panel object. For a known id, BuildPage sets
' the page title and the array's last index and recreates the array at that size. It then stores
' each row the panel builds in a fixed slot, so a row is found later by its slot number and not by
' the order of calls. The order of calls on the panel still matters: Deactivate/Activate pairs,
' SetBounds, SetStart, PushState and the two-number Add calls change the panel state that every
' later row is built with. All visible text comes from ResourceStrings.Lookup by numeric key.
Imports PASS_15.Enums

Module PageLayouts

    ''' <summary>
    ''' All five parameters are ByRef: title, lastIndex, entries and panel are results the caller
    ''' reads back, while pageId is only read, never assigned.
    ''' </summary>
    Public Sub BuildPage( _
        ByRef pageId As Int32, _
        ByRef title As String, _
        ByRef lastIndex As Int32, _
        ByRef entries As String(), _
        ByRef panel As LabelLayout.PanelState)
        ' Used only by page 41, whose five key fields are set just before AddStandardRow. It is
        ' kept apart from surveyLimits so each page passes its own key set.
        Dim limits As LabelLayout.ControlIds
        ' Holds the NormalizeSelection result for the next row only. Page 42 reassigns it before
        ' each of its three uses, so no value carries from one row to the next. Pages 40 and 41
        ' call NormalizeSelection inline instead.
        Dim selection As String
        ' Page 40's counterpart to limits, filled with that page's own key values before its
        ' AddStandardRow call.
        Dim surveyLimits As LabelLayout.ControlIds
            ' There is no Case Else, so a page id other than 40, 41 or 42 returns every ByRef
            ' argument unchanged, including whatever array the caller passed in.
            Select Case pageId
                Case 41
                    ' Page 40 uses the same title key, so pages 41 and 40 share a title and differ
                    ' only in their rows.
                    title = ResourceStrings.Lookup(596287)
                    lastIndex = 311 'last index
                    ' ReDim without Preserve throws away the caller's array and creates 312
                    ' elements, slots 0 to 311, all Nothing. The highest slot this case writes
                    ' directly is 310, and any slot it skips stays Nothing unless the LabelLayout
                    ' calls below fill it.
                    ReDim entries(lastIndex)
                    ' This opening three-argument Add runs before any row is built. Page 40 opens
                    ' with a four-argument form that adds -1 and uses different numbers.
                    panel.Add(152, 273, True)
                    'input type default inputspreadsheet
                    entries(1) = panel.BuildRow(1, 1308, panel.NormalizeSelection(ResourceStrings.Lookup(610947), ""), 150)
                    ' Most heading rows on this page go to high slots such as 292 to 310, while
                    ' input rows use low slots. The array size must cover the highest slot used.
                    entries(309) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                    'method type
                    entries(10) = panel.AddChoiceList(_ButtonType.ListBox, ResourceStrings.Lookup(596462), 2, 1309, 3014, "", 180)
                    entries(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                    entries(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                    ' Slots 8 and 7 hold the Power and Alpha range inputs. Page 40 builds these
                    ' same two rows, with the same keys and ids, into the same slots, so code that
                    ' reads slot 7 or 8 finds matching rows on both pages.
                    entries(8) = panel.AddRangeInput(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                    entries(7) = panel.AddRangeInput(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                    entries(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                    ' For slot 5, page 41 uses _RangeType.AtLeastOne with id 1027, where page 40
                    ' uses NGroup with id 1447. Both pass the same 351.
                    entries(5) = panel.AddRangeInput(_RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(610996), 351, 1027)
                    entries(294) = panel.BuildHeading(ResourceStrings.Lookup(611023))
                    entries(308) = panel.BuildSubHeading(ResourceStrings.Lookup(218465))
                    ' This Kappa tool button gets two numeric ids, while the InputSpreadsheet
                    ' button at slot 128 is added with no extra arguments.
                    entries(41) = panel.AddToolButton(_ToolButton.Kappa, 604, 3445)
                    ' Slots 9 and 144 are the two correlation range inputs. They differ only in
                    ' range type (Corr_Kappa_NE0 versus Corr_Kappa), labels and ids.
                    entries(9) = panel.AddRangeInput(_RangeType.Corr_Kappa_NE0, ResourceStrings.Lookup(611066), ResourceStrings.Lookup(611095), 1310, 3011)
                    entries(144) = panel.AddRangeInput(_RangeType.Corr_Kappa, ResourceStrings.Lookup(611102), ResourceStrings.Lookup(597967), 1311, 3012)
                    entries(310) = panel.BuildSubHeading(ResourceStrings.Lookup(611131))
                    entries(128) = panel.AddToolButton(_ToolButton.InputSpreadsheet)
                    ' Apart from its labels, width and ids, this list differs from the slot 10
                    ' list in its third argument: 0 here and 2 there.
                    entries(4) = panel.AddChoiceList(_ButtonType.ListBox, ResourceStrings.Lookup(611184), 0, 2048, 3013, ResourceStrings.Lookup(611213), 210)
                    ' Slots 6 and 3 share label key 611234 and take consecutive id pairs
                    ' (2050/3436 and 2051/3437). They differ in button type and second label.
                    entries(6) = panel.AddSelector(_ButtonType.Combo_VarSel_N_81, ResourceStrings.Lookup(611234), ResourceStrings.Lookup(611267), 2050, 3436)
                    entries(3) = panel.AddSelector(_ButtonType.ComboBox2, ResourceStrings.Lookup(611234), ResourceStrings.Lookup(611286), 2051, 3437)
                    ' The two-number Add comes before the Options heading. Page 40 makes the same
                    ' call with 110, 60.
                    panel.Add(90, 60)
                    entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                    entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                    ' Slots 161 and 47 pass a number instead of the resource string slot 11
                    ' passes. That number is the panel's current Indent plus 20, read at the
                    ' moment of each call; with an Indent of 40, for example, both get 60.
                    entries(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                    entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                    entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                    ' Deactivate and the Activate two lines down bracket only the slot 46
                    ' selector. The Activate must come before the next row, or the deactivated
                    ' state would carry over to it.
                    panel.Deactivate()
                    ' This selector has an empty first label and the trailing arguments "", 0, 0,
                    ' 205.
                    entries(46) = panel.AddSelector(_ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
                    panel.Activate()
                    ' Hands the same array and panel to LabelLayout with the Footer kind, after
                    ' the Options check boxes and before slot 90. Slot 90 is assigned after it
                    ' returns, so any value left there by that call is overwritten.
                    LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, entries, panel)
                    entries(90) = panel.AddDefaultCheckBox()
                    entries(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                    ' The three list boxes at slots 20, 22 and 118 share 234 and 1040 and differ
                    ' in their third argument (5, 2, 2) and label.
                    entries(20) = panel.AddChoiceList( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(595603), 5, 234, 1040)
                    entries(22) = panel.AddChoiceList( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(611326), 2, 234, 1040)
                    entries(118) = panel.AddChoiceList( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(611351), 2, 234, 1040)
                    entries(301) = panel.BuildHeading( _
                        ResourceStrings.Lookup(564143))
                    ' Page 40 builds its slot 13 text box with the same 510, 0, 80 trailing
                    ' arguments.
                    entries(13) = panel.AddTextInput(_ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
                    ' Keys 1, 3 and 4 get 1618 and keys 2 and 5 get 1303. Page 40 uses the same
                    ' arrangement with 1619 and 1302.
                    limits.PrimaryKey1 = 1618
                    limits.PrimaryKey2 = 1303
                    limits.PrimaryKey3 = 1618
                    limits.PrimaryKey4 = 1618
                    limits.PrimaryKey5 = 1303
                    ' AddStandardRow receives the array and panel themselves, so it can write
                    ' slots and change panel state. Page 41 passes 150 here and page 40 passes
                    ' 160.
                    LabelLayout.AddStandardRow(0, limits, entries, panel, 150)
                    ' The second number, 150, matches the value just given to AddStandardRow. Page
                    ' 40 likewise pairs Add(170, 160) with its own 160.
                    panel.Add(170, 150)
                    entries(18) = panel.BuildHeading( _
                        ResourceStrings.Lookup(564322))
                    ' Sets the same 90, 60 pair used by the Add before the Options heading, ahead
                    ' of the slot 21 list.
                    panel.SetBounds(90, 60)
                    ' Uses id 1041, unlike the 1040 shared by the three earlier list boxes.
                    entries(21) = panel.AddChoiceList( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(595603), 2, 234, 1041)
                    'labels
                    entries(19) = panel.BuildHeading(ResourceStrings.Lookup( _
                        564588))
                    ' Saves the panel state before SetBounds switches to 145, 140 for the label
                    ' selectors. Nothing later in this case changes the panel, so it goes back to
                    ' the caller with those bounds in effect.
                    panel.PushState()
                    panel.SetBounds(145, 140)
                    ' The seven label selectors all pass 1132 and each has its own id (44, 1306,
                    ' 395, 397, 1304, 1305, 1307). Slot 154 is not assigned on this page.
                    entries(150) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(564702), ResourceStrings.Lookup(611364), 44, 1132)
                    ' Each selector from here on reuses the first label key of an input above it:
                    ' 255454 from slot 5, 559413 from slot 7, 559391 from slot 8, 611102 from slot
                    ' 144 and 611066 from slot 9.
                    entries(152) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(319997), 1306, 1132)
                    entries(153) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559349), 395, 1132)
                    entries(157) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)
                    entries(155) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(611102), ResourceStrings.Lookup(611377), 1304, 1132)
                    entries(156) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(611066), ResourceStrings.Lookup(611382), 1305, 1132)
                    ' This is the last row of page 41. The panel is handed back with the pushed
                    ' state and the 145, 140 bounds still current.
                    entries(151) = panel.AddSelector( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(611387), ResourceStrings.Lookup(33429), 1307, 1132)
                Case 42
                    title = ResourceStrings.Lookup(611430) 'one sample kappa
                    ' ReDim to 81 gives slots 0 to 81. The highest slot this case writes is 80 and
                    ' slot 0 is never written, so slots 0 and 81 come back as Nothing.
                    lastIndex = 81 'last index
                    ReDim entries(lastIndex)
                    'input type
                    panel.Add(166, 130, True)
                    ' On this page, headings and subheadings use slots 54 to 63 (except 40 to 42
                    ' and 44), above most input rows.
                    entries(56) = panel.BuildHeading(ResourceStrings.Lookup(611489))
                    selection = panel.NormalizeSelection( _
                        ResourceStrings.Lookup(611536), "")
                    ' The + joins the looked-up text and the normalized selection into one string,
                    ' with no separator between them.
                    entries(21) = panel.AddControl( _
                        _ButtonType.List_42, ResourceStrings.Lookup(611698), ResourceStrings.Lookup(611721) + selection, 380)
                    entries(57) = panel.BuildSubHeading( _
                        ResourceStrings.Lookup(611772))
                    ' The four ComboBox2 rows at slots 27, 23, 26 and 24 pass 0 and then widths
                    ' 75, 205, 120 and 60.
                    entries(27) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(611813), ResourceStrings.Lookup(611842), 0, 75)
                    entries(23) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(611863), ResourceStrings.Lookup(611890), 0, 205)
                    entries(26) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        611951), ResourceStrings.Lookup(611974), 0, 120)
                    entries(24) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        612009), ResourceStrings.Lookup(612032), 0, 60)
                    panel.Activate()
                    entries(25) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        612049), ResourceStrings.Lookup(612072), 0, 60)
                    'ordinal var definition 
                    entries(44) = panel.BuildSubHeading( _
                        ResourceStrings.Lookup(228301))
                    'nominal variable
                    entries(22) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(612089), 1, 3024)
                    'category name 
                    entries(28) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        612369), ResourceStrings.Lookup(612398), 0, 195)
                    entries(54) = panel.BuildHeading( _
                        ResourceStrings.Lookup(612457))
                    selection = panel.NormalizeSelection( _
                        ResourceStrings.Lookup(612494), "")
                    ' This second List_42 row passes 60, 0, 125, where the one at slot 21 passes
                    ' only 380.
                    entries(1) = panel.AddControl( _
                        _ButtonType.List_42, ResourceStrings.Lookup(612742), ResourceStrings.Lookup(612765) + selection, 60, 0, 125)
                    entries(55) = panel.BuildSubHeading( _
                        ResourceStrings.Lookup(612802))
                    selection = panel.NormalizeSelection( _
                        ResourceStrings.Lookup(612873), "")
                    ' As at slot 21, the check box text is the resource text with the selection
                    ' appended directly.
                    entries(19) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(612926) + selection, 1, 3019)
                    ' Brackets only slot 20, whose trailing arguments are 100, 265, 115. The
                    ' following Activate restores the panel before the titles are added.
                    panel.Deactivate()
                    entries(20) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(612981), ResourceStrings.Lookup(613006), 100, 265, 115)
                    panel.Activate()
                    'other criteria
                    entries(40) = panel.AddLabelTitle( _
                        ResourceStrings.Lookup(613041))
                    ' Title slots 41 and 42 are added while the panel is deactivated, with 100 and
                    ' 320. The title at slot 40 has neither.
                    panel.Deactivate()
                    entries(41) = panel.AddLabelTitle( _
                        ResourceStrings.Lookup(57380), 100)
                    entries(42) = panel.AddLabelTitle( _
                        ResourceStrings.Lookup(7868), 320)
                    panel.Activate()
                    ' These bounds apply to every criterion row that follows, until the two-number
                    ' Add before the output heading.
                    panel.SetBounds(58, 200)
                    ' Each criterion is a pair of rows. An odd slot (3, 5, 7, up to 17) is built
                    ' active, then an even slot (4, 6, up to 18) is built deactivated with shared
                    ' label key 613112 and 100, 322, 1. Each following Activate makes sure the
                    ' next odd row is built active.
                    entries(3) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(613050), ResourceStrings.Lookup(613073))
                    panel.Deactivate()
                    'null K = 
                    entries(4) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(613112), ResourceStrings.Lookup( _
                        613137), 100, 322, 1)
                    panel.Activate()
                    'confidence level 
                    entries(5) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613172), ResourceStrings.Lookup(613195))
                    panel.Deactivate()
                    entries(6) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613234), 100, 322, 1)
                    panel.Activate()
                    'ho K = 
                    entries(7) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613269), ResourceStrings.Lookup(613292))
                    panel.Deactivate()
                    entries(8) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613331), 100, 322, 1)
                    panel.Activate()
                    'null theta =
                    entries(9) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613366), ResourceStrings.Lookup(613389))
                    panel.Deactivate()
                    entries(10) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613428), 100, 322, 1)
                    panel.Activate()
                    'ha theta =
                    entries(11) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613463), ResourceStrings.Lookup(613486))
                    panel.Deactivate()
                    entries(12) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613525), 100, 322, 1)
                    panel.Activate()
                    'power method
                    entries(13) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613560), ResourceStrings.Lookup(613583))
                    panel.Deactivate()
                    entries(14) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613622), 100, 322, 1)
                    panel.Activate()
                    'number of category
                    entries(15) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613657), ResourceStrings.Lookup(613680))
                    panel.Deactivate()
                    entries(16) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613719), 100, 322, 1)
                    panel.Activate()
                    'starting sample size range 
                    entries(17) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613754), ResourceStrings.Lookup(613777))
                    panel.Deactivate()
                    entries(18) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        613112), ResourceStrings.Lookup(613816), 100, 322, 1)
                    ' Closes the last criterion pair (slots 17 and 18), so the output group starts
                    ' with the panel active.
                    panel.Activate()
                    'output 
                    panel.Add(186, 200)
                    ' Output rows start at slot 62 and fill slots 29 to 37, 58 to 61, 63 and 80.
                    entries(62) = panel.BuildHeading( _
                        ResourceStrings.Lookup(613851))
                    'outputSpreadsheetButton
                    entries(37) = panel.AddToolButton( _
                        _ToolButton.OutputSpreadsheet)
                    'cell specification textbox
                    entries(34) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(613890), 0, 3034, ResourceStrings.Lookup(613941))
                    ' Slots 35 and 36 both use TextBoxSingleVar_49, with two labels each.
                    entries(35) = panel.AddControl( _
                        _ButtonType.TextBoxSingleVar_49, ResourceStrings.Lookup( _
                        613960), ResourceStrings.Lookup(613973))
                    entries(36) = panel.AddControl( _
                        _ButtonType.TextBoxSingleVar_49, ResourceStrings.Lookup( _
                        614018), ResourceStrings.Lookup(614031))
                    ' A second two-number Add, with 120, 120, separates the output rows from the
                    ' Options check boxes.
                    panel.Add(120, 120)
                    entries(58) = panel.BuildHeading( _
                        ResourceStrings.Lookup(563484))
                    'cell
                    entries(29) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(614086), 1, 3031)
                    'size
                    entries(63) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(563607), 1, 2104)
                    'criterion
                    entries(30) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(614111), 1, 3032)
                    ' Slot 80 is the highest slot written on this page, one below lastIndex.
                    entries(80) = panel.AddDefaultCheckBox()
                    entries(59) = panel.BuildHeading( _
                        ResourceStrings.Lookup(614158))
                    entries(32) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(614197), ResourceStrings.Lookup( _
                        614218), 160)
                    entries(60) = panel.BuildHeading( _
                        ResourceStrings.Lookup(563854))
                    ' SetStart runs only before the slot 31 list box. Later rows keep that start
                    ' unless the panel resets it.
                    panel.SetStart(90)
                    entries(31) = panel.AddControl( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup( _
                        614255), 60)
                    entries(61) = panel.BuildHeading( _
                        ResourceStrings.Lookup(564143))
                    ' Same type, label keys and 510, 0, 80 arguments as page 40's slot 13 text
                    ' box.
                    entries(33) = panel.AddControl( _
                       _ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                Case 40
                    ' Same title key as page 41. Both pages also size the array to 311 and share
                    ' many slot numbers for matching rows.
                    title = ResourceStrings.Lookup(596287)
                    lastIndex = 311 'last index
                    ReDim entries(lastIndex)
                    ' Unlike page 41's opening call, this Add passes -1 before True.
                    panel.Add(187, 270, -1, True)
                    'input type default inputspreadsheet
                    entries(1) = panel.BuildRow(1, 33, panel.NormalizeSelection(ResourceStrings.Lookup(614280), ""), 150)
                    entries(309) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                    'method type
                    entries(4) = panel.AddControl( _
                        _ButtonType.List_42, ResourceStrings.Lookup(614309), ResourceStrings.Lookup(559172), 215)
                    ' Slot 4 is a List_42 row and slot 10 a ListBox, both with width 215. On page
                    ' 41, slot 4 and slot 10 are both AddChoiceList rows.
                    entries(10) = panel.AddControl( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(614328), ResourceStrings.Lookup(614347), 215)
                    entries(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                    entries(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                    entries(8) = panel.AddRangeInput( _
                        _RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                    entries(7) = panel.AddRangeInput( _
                        _RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                    entries(293) = panel.BuildHeading(ResourceStrings.Lookup(614404))
                    entries(306) = panel.BuildSubHeading(ResourceStrings.Lookup(614445))
                    ' NGroup takes the place of page 41's AtLeastOne for slot 5, with id 1447
                    ' instead of 1027.
                    entries(5) = panel.AddRangeInput(_RangeType.NGroup, ResourceStrings.Lookup(614490), ResourceStrings.Lookup(610996), 351, 1447)
                    entries(307) = panel.BuildSubHeading(ResourceStrings.Lookup(54308))
                    ' Slots 2 and 6 are ComboBox2 rows with widths 100 and 215. Page 41 leaves
                    ' slot 2 unassigned.
                    entries(2) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(614545), ResourceStrings.Lookup(614566), 100)
                    entries(6) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(614609), ResourceStrings.Lookup(614638), 215)
                    entries(294) = panel.BuildHeading( _
                        ResourceStrings.Lookup(559948))
                    entries(308) = panel.BuildSubHeading(ResourceStrings.Lookup(549288))
                    ' Uses slot 128, as page 41 does. Here the spreadsheet-backed row that follows
                    ' is a Combo_VarSel_N_81 at slot 3.
                    entries(128) = panel.AddToolButton(_ToolButton.InputSpreadsheet)
                    entries(3) = panel.AddControl( _
                        _ButtonType.Combo_VarSel_N_81, ResourceStrings.Lookup(614691), ResourceStrings.Lookup(614730))
                    entries(310) = panel.BuildSubHeading(ResourceStrings.Lookup(614763))
                    ' On this page slot 144 is a check box, while page 41 stores a range input
                    ' there, so what a slot holds depends on the page.
                    entries(144) = panel.AddCheckBox( _
                        ResourceStrings.Lookup(614824), 1, 3005, ResourceStrings.Lookup(614871))
                    ' Brackets only slot 9, built with 240, 73, and then restores the active
                    ' state.
                    panel.Deactivate()
                    entries(9) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        614878), ResourceStrings.Lookup(614905), 240, 73)
                    panel.Activate()
                    entries(145) = panel.BuildHeading( _
                        ResourceStrings.Lookup(614924))
                    ' Each label at slots 123 and 117 is followed by a deactivated group: a
                    ' ComboBox2 ending in 1 and a trailing label with a position number (534 and
                    ' 493). Activate closes each group.
                    entries(123) = panel.AddLabel( _
                        ResourceStrings.Lookup(614971))
                    panel.Deactivate()
                    entries(170) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        615109), ResourceStrings.Lookup(615130), 80, 445, 1)
                    entries(142) = panel.AddLabel(ResourceStrings.Lookup( _
                       615219), 534)
                    panel.Activate()
                    entries(117) = panel.AddLabel( _
                        ResourceStrings.Lookup(615234))
                    panel.Deactivate()
                    entries(171) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        615341), ResourceStrings.Lookup(615372), 130, 360, 1)
                    ' Slot 311 equals lastIndex, so it is the last valid slot after the ReDim.
                    ' With a smaller lastIndex, this assignment would throw
                    ' IndexOutOfRangeException.
                    entries(311) = panel.AddLabel(ResourceStrings.Lookup( _
                        34051), 493)
                    panel.Activate()
                    ' Page 40's Options group opens with 110, 60, where page 41 uses 90, 60.
                    panel.Add(110, 60)
                    entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                    entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                    entries(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                    entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                    'strate labels
                    entries(112) = panel.AddCheckBox(ResourceStrings.Lookup(602234), 1, 1449)
                    ' Page 40 has one more Options check box than page 41, slot 112, just before
                    ' slot 28.
                    entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                    panel.Deactivate()
                    ' Brackets only the slot 46 combo, which has an empty second label and 0, 205.
                    entries(46) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        599402), "", 0, 205)
                    ' The panel is active again before the Warning-kind LoadEntryValues call
                    ' below, which page 41 makes with Footer. Slot 90 is again assigned after that
                    ' call returns.
                    panel.Activate()
                    'sampling fraction
                    LabelLayout.LoadEntryValues(Layouts.PageKinds.Warning, entries, panel)
                    entries(90) = panel.AddDefaultCheckBox()
                    entries(300) = panel.BuildHeading( _
                        ResourceStrings.Lookup(563854))
                        ' Here the three list boxes at slots 20, 22 and 118 take two label keys
                        ' through AddControl, not the counts and ids page 41 passes to
                        ' AddChoiceList.
                        entries(20) = panel.AddControl( _
                            _ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                        entries(22) = panel.AddControl( _
                            _ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup( _
                            615465))
                        entries(118) = panel.AddControl( _
                            _ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup( _
                            615490))
                    entries(301) = panel.BuildHeading( _
                        ResourceStrings.Lookup(564143))
                    entries(13) = panel.AddControl( _
                        _ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                    ' Keys 1, 3 and 4 get 1619 and keys 2 and 5 get 1302, the same arrangement
                    ' page 41 uses with 1618 and 1303.
                    surveyLimits.PrimaryKey1 = 1619
                    surveyLimits.PrimaryKey2 = 1302
                    surveyLimits.PrimaryKey3 = 1619
                    surveyLimits.PrimaryKey4 = 1619
                    surveyLimits.PrimaryKey5 = 1302
                    ' The 160 here matches the second number in the Add just below.
                    LabelLayout.AddStandardRow(0, surveyLimits, entries, panel, 160)
                    panel.Add(170, 160)
                    entries(18) = panel.BuildHeading( _
                        ResourceStrings.Lookup(564322))
                    panel.SetBounds(90, 60)
                    entries(21) = panel.AddControl( _
                        _ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                    'labels
                    entries(19) = panel.BuildHeading(ResourceStrings.Lookup( _
                        564588))
                    ' Saves the panel state before the label controls, as page 41 does. Here the
                    ' bounds are set to 170, 140, where page 41 uses 145, 140.
                    panel.PushState()
                    panel.SetBounds(170, 140)
                    ' Page 40 fills only slots 150, 152, 153, 155 and 151 here, so slots 156 and
                    ' 157 stay unassigned on this page.
                    entries(150) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(615525), ResourceStrings.Lookup( _
                        564702))
                    entries(152) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(602336), ResourceStrings.Lookup( _
                        614490))
                    entries(153) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup( _
                        559413))
                    entries(155) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup( _
                        559391))
                    ' This is the last row of page 40. The panel goes back with the pushed state
                    ' and the 170, 140 bounds current.
                    entries(151) = panel.AddControl( _
                        _ButtonType.ComboBox2, ResourceStrings.Lookup( _
                        615554), ResourceStrings.Lookup(615573))
            End Select
    End Sub
End Module
