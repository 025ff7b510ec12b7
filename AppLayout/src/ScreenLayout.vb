' Fills a string array with panel-builder results for one of three screens, chosen by page id 242,
' 243 or 244, and sets the screen's title text and the array's upper bound. Each value written
' into items is a String returned by a LabelLayout.PanelState method. The slot it lands in is a
' fixed id per item, so the array is addressed by id rather than filled in order, and many slots
' stay empty. Calls such as Activate, Deactivate, PushState, PopState, SetBounds, SetRange and
' SetStart are interleaved with the builders. Because they return nothing, they can only act
' through panel state, so the statement order matters as much as the arguments. The three cases
' are near copies that differ in slot numbers, widths, lookup ids, and one section present only
' for page 244.
Imports PASS_15

''' <summary>
''' Holds a single routine; the module has no fields, so everything the routine produces goes out
''' through its ByRef parameters.
''' </summary>
Friend Module ScreenLayout

    ''' <summary>
    ''' title, count and items are outputs and are overwritten by a matching case, while pageId is
    ''' only read. When pageId matches none of the cases, nothing is assigned and no panel method is
    ''' called, so the caller's title, count, items and panel come back exactly as passed in. Every
    ''' case starts by calling panel.Add without clearing the panel first, so any content the caller
    ''' already put in panel is kept and built upon. Callers must therefore hand in a fresh panel if
    ''' they want only this screen's items.
    ''' </summary>
    Public Sub BuildScreen(ByRef pageId As Integer, ByRef title As String, ByRef count As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        ' Only the three literal ids are handled. Each Case section is its own block scope in
        ' Visual Basic, which is why margin, labelWidth, rowIndex, entryScope and the other locals
        ' can be declared again with the same names in every case.
        Select Case pageId
            ' Page 244 is the largest layout. Beyond what pages 243 and 242 contain, it has an
            ' extra section after the second label grid that fills slots 336, 231, 40, 175, 41,
            ' 232, 350 and 203 through 230. It also has an extra checkbox in slot 172.
            Case 244
                ' The title comes from the string table and is set before the array is built, so
                ' it is in place even though no panel call uses it.
                title = StringTable.Lookup(622556)
                ' count is an upper bound, not an item count. ReDim items(359) creates indices 0
                ' through 359, which is 360 elements. The highest slot this case writes is 359
                ' (the last checkbox), so the bound fits exactly, and raising any slot above 359
                ' would throw an index-out-of-range error.
                count = 359
                ' ReDim without Preserve replaces the caller's array, because items is ByRef, and
                ' drops its old contents. Slots this case never assigns, such as 0, 12 or 357,
                ' stay Nothing, so whatever reads items must tolerate Nothing in the gaps.
                ReDim items(count)
                ' The first panel call in every case uses these four arguments. Later section
                ' breaks call Add with only two numbers, for example (177, 270), (3, 285), (180,
                ' 120), (90, 60) or (170, 150).
                panel.Add(177, 270, -2, True)
                ' The text from lookup 622768 goes through NormalizeSelection with an empty second
                ' argument before BuildRow gets it. The same NormalizeSelection(..., "") wrapping
                ' is used for every row-button caption below.
                items(1) = panel.BuildRow(1, 953, 2066, panel.NormalizeSelection(StringTable.Lookup(622768), ""))
                ' Headings, like every other builder here, return a String that is stored under a
                ' fixed id. Slot 302 is not derived from position, so reordering lines changes the
                ' layout order but not which slot an item occupies.
                items(302) = panel.BuildHeading(StringTable.Lookup(559110))
                ' The trailing 200 here and 120 on the next line are width-like numbers that pages
                ' 243 and 242 replace with 140 for both. The ListBox and ComboBox2 button types
                ' select different AddButton behaviour inside the panel.
                items(10) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(622799), StringTable.Lookup(622820), 200)
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(620447), StringTable.Lookup(559324), 120)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                ' Each AddRange takes a range kind, two looked-up strings and two numbers. Power,
                ' Alpha and NGroup appear only in this opening block; every later range uses
                ' Unbounded.
                items(9) = panel.AddRange(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(622847), 1286, 3015)
                items(8) = panel.AddRange(Enums._RangeType.Alpha, StringTable.Lookup(622854), StringTable.Lookup(559426), 908, 2061)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRange(Enums._RangeType.NGroup, StringTable.Lookup(614490), StringTable.Lookup(622881), 351, 1447)
                items(6) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(622890), StringTable.Lookup(614638))
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                ' The geometry for the label grid is computed once per case from a shared margin
                ' of 32. Each offset is its column width minus the margin: labelOffset = 65 - 32 =
                ' 33, levelOffset = 125 - 32 = 93, valueOffset = 380 - 32 = 348. Changing margin
                ' shifts all three button offsets by the same amount and leaves the column widths
                ' alone.
                Dim margin As Integer = 32
                Dim labelWidth As Integer = 65
                Dim levelWidth As Integer = 125
                Dim valueWidth As Integer = 380
                Dim labelOffset As Integer = labelWidth - margin
                Dim levelOffset As Integer = levelWidth - margin
                Dim valueOffset As Integer = valueWidth - margin
                ' In each grid row, the 50-wide button goes in the label column, and the level and
                ' value buttons both use 245, whatever the column width. The title labels above
                ' the grid use the 125 and 380 column widths instead.
                Dim buttonWidth As Integer = 50
                Dim levelButtonWidth As Integer = 245
                Dim valueButtonWidth As Integer = 245
                ' Slot 346 holds the grid's first title on page 244; pages 243 and 242 store the
                ' same title in slot 333.
                items(346) = panel.AddLabelTitle(StringTable.Lookup(622919), labelWidth)
                ' In every grid row below, the pattern is the same. The label-column button is
                ' built while the panel is active, and the level and value buttons plus these
                ' header titles are built between Deactivate and Activate. Keep any new call that
                ' belongs with them inside the matching pair, because moving it across a boundary
                ' changes the panel state it is built under.
                panel.Deactivate()
                ' rowIndex is shared by both header loops and is never reset between them. The
                ' first loop uses slots 240 to 245, and the second continues at 246 and uses 246
                ' to 257.
                Dim rowIndex As Integer = 240
                ' rowLabels(10) has indices 0 through 10. Only 1 to 3 are filled by the first loop
                ' and 1 to 6 by the second, and the second loop overwrites the first three
                ' entries.
                Dim rowLabels(10) As String
                Dim index As Integer
                ' Worked trace of this loop. Pass 1 fills slots 240 and 241, pass 2 fills 242 and
                ' 243, and pass 3 fills 244 and 245, leaving rowIndex at 246. Each pass adds a
                ' level title and a value title at the level and value widths.
                For index = 1 To 3
                    items(rowIndex) = panel.AddLabelTitle(StringTable.Lookup(622930), levelWidth)
                    items(rowIndex + 1) = panel.AddLabelTitle(StringTable.Lookup(623013), valueWidth)
                    ' The row key is the two slot numbers just used, each followed by the string
                    ' from lookup 78786. For pass 1, that is 240, separator, 241, separator. The
                    ' row buttons below embed this key, so the button text points at the slot ids
                    ' of its own row's titles.
                    rowLabels(index) = rowIndex & StringTable.Lookup(78786) & (rowIndex + 1) & StringTable.Lookup(78786)
                    rowIndex += 2
                Next index
                ' Activation is restored before the first row button is built, matching the
                ' active/deactivated pattern noted at the start of the grid.
                panel.Activate()
                ' Row 1 button: the caption is one looked-up prefix followed by NormalizeSelection
                ' of (lookup 623154, rowLabels(1) = key of slots 240 and 241, then a row-specific
                ' suffix). It is 50 wide with a 0 argument and an offset of 33, which is
                ' labelWidth minus margin.
                items(194) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623096), StringTable.Lookup(623115) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(1) & StringTable.Lookup(623161), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                ' Level and value buttons for row 1 are built deactivated, both 245 wide, at
                ' offsets 93 and 348 respectively.
                items(2) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623215), levelButtonWidth, 0, levelOffset)
                items(4) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623290), StringTable.Lookup(623333), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 2 follows the same three-button recipe with rowLabels(2), the key for slots
                ' 242 and 243, and its own suffix lookup.
                items(195) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623408), StringTable.Lookup(623427) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(2) & StringTable.Lookup(623466), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(166) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623485), levelButtonWidth, 0, levelOffset)
                items(167) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(623603), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 3 uses rowLabels(3), the key for slots 244 and 245. This ends the three-row
                ' grid, and its button slots 194, 195 and 196 run in order.
                items(196) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(623697) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(3) & StringTable.Lookup(623736), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(179) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623755), levelButtonWidth, 0, levelOffset)
                items(180) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(623830), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' The item list goes in slot 306 here and on page 243, but in slot 312 on page
                ' 242. Anything reading that list by slot must follow the page.
                items(306) = panel.BuildItemList(10)
                ' Unlike the grid buttons, this button passes fixed numbers 110, 0 and 130 rather
                ' than the computed widths and offsets.
                items(7) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623905), StringTable.Lookup(623930), 110, 0, 130)
                panel.Deactivate()
                ' A plain label with width-like value 300, built while deactivated, like the
                ' secondary items of each grid row.
                items(309) = panel.AddLabel(StringTable.Lookup(623969), 300)
                panel.Activate()
                items(305) = panel.BuildSubHeading(StringTable.Lookup(560498))
                ' PushState and PopState bracket a block built under SetBounds(105, 200).
                ' SetRange(3, 356, 60) is issued only after PopState, so it governs the block that
                ' follows rather than these four items.
                panel.PushState()
                panel.SetBounds(105, 200)
                items(310) = panel.AddLabelTitle(StringTable.Lookup(560545))
                panel.Deactivate()
                ' The title in slot 347 uses 138 here, while its counterpart after SetRange (slot
                ' 348) uses 425. The value 425 matches the last argument of every deactivated
                ' AddRange that follows.
                items(347) = panel.AddLabelTitle(StringTable.Lookup(560566), 138)
                panel.Activate()
                ' Both ranges in this bracketed block are Unbounded with first number 308. They
                ' differ only in their second number (2009 versus 2010) and their unit-like lookup
                ' (1976 versus 20279).
                items(161) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560585), StringTable.Lookup(1976), 308, 2009)
                items(3) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560686), StringTable.Lookup(20279), 308, 2010)
                panel.PopState()
                panel.SetRange(3, 356, 60)
                ' The second title pair mirrors the first, with widths 353 and 425 instead of the
                ' default and 138.
                items(311) = panel.AddLabelTitle(StringTable.Lookup(560545), 353)
                panel.Deactivate()
                items(348) = panel.AddLabelTitle(StringTable.Lookup(560566), 425)
                panel.Activate()
                ' The next eight calls alternate in pairs. A ListBox button built while active is
                ' followed by an Unbounded range built while deactivated, with extra arguments "",
                ' 200, 3 and 425. The range's first number switches between 307 and 308 from pair
                ' to pair.
                items(168) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(560787), StringTable.Lookup(560810))
                panel.Deactivate()
                items(162) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(169) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(560914), StringTable.Lookup(560935))
                panel.Deactivate()
                items(164) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()
                items(170) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(561039), StringTable.Lookup(561060))
                panel.Deactivate()
                items(165) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(171) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(616676), StringTable.Lookup(604758))
                panel.Deactivate()
                items(152) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                ' AddRow is given the slot ids of the ten items just built, in build order: 161,
                ' 3, 168, 162, 169, 164, 170, 165, 171 and 152. If any of those slots is
                ' renumbered above, this list must change with it, because nothing ties the two
                ' together.
                panel.AddRow(New Integer() {161, 3, 168, 162, 169, 164, 170, 165, 171, 152})
                ' A new section starts with the same first two numbers as the opening Add, but
                ' without the -2 and True arguments.
                panel.Add(177, 270)
                items(323) = panel.BuildHeading(StringTable.Lookup(624090))
                ' Slot 349 holds this grid's first title on page 244; pages 243 and 242 use slot
                ' 334.
                items(349) = panel.AddLabelTitle(StringTable.Lookup(622919), labelWidth)
                panel.Deactivate()
                ' Worked trace of the second loop, continuing from 246. Passes 1 to 6 fill slot
                ' pairs 246/247, 248/249, 250/251, 252/253, 254/255 and 256/257, leaving rowIndex
                ' at 258. rowLabels(1) to rowLabels(3) are overwritten here, so the buttons below
                ' refer to the new slots, not to 240 to 245.
                For index = 1 To 6
                    items(rowIndex) = panel.AddLabelTitle(StringTable.Lookup(622930), levelWidth)
                    items(rowIndex + 1) = panel.AddLabelTitle(StringTable.Lookup(623013), valueWidth)
                    rowLabels(index) = rowIndex & StringTable.Lookup(78786) & (rowIndex + 1) & StringTable.Lookup(78786)
                    rowIndex += 2
                Next index
                panel.Activate()
                ' Six-row grid, row 1. The caption embeds rowLabels(1), now the key for slots 246
                ' and 247. The button slots for this grid are 197 to 202, and the level and value
                ' slots run in pairs from 181 to 192.
                items(197) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624187) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(1) & StringTable.Lookup(624226), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                ' The level buttons in this grid all take their first text from lookup 623172. The
                ' value buttons switch between 624320 and 623560, and pages 243 and 242 copy that
                ' choice row for row.
                items(181) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624245), levelButtonWidth, 0, levelOffset)
                items(182) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624363), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 2 uses rowLabels(2), the key for slots 248 and 249.
                items(198) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624438) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(2) & StringTable.Lookup(624477), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(183) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624496), levelButtonWidth, 0, levelOffset)
                items(184) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(624571), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 3 uses rowLabels(3), the key for slots 250 and 251.
                items(199) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624646) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(3) & StringTable.Lookup(624685), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(185) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624704), levelButtonWidth, 0, levelOffset)
                items(186) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624779), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 4 uses rowLabels(4), the key for slots 252 and 253. Rows 4 to 6 are only
                ' filled by the second loop, so they exist only in this grid.
                items(200) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624854) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(4) & StringTable.Lookup(624893), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(187) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624912), levelButtonWidth, 0, levelOffset)
                items(188) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624987), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 5 uses rowLabels(5), the key for slots 254 and 255.
                items(201) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(625062) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(5) & StringTable.Lookup(625101), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(189) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(625120), levelButtonWidth, 0, levelOffset)
                items(190) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(625195), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 6 uses rowLabels(6), the key for slots 256 and 257, which is the last pair
                ' the loop wrote.
                items(202) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(625270) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(6) & StringTable.Lookup(625309), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(191) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(625328), levelButtonWidth, 0, levelOffset)
                items(192) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(625403), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Pages 243 and 242 have no section between the six-row grid and Add(180, 120).
                ' This whole block is the reason page 244 has to use a different slot for the
                ' checkbox that the other pages store in 203.
                panel.Add(3, 285)
                items(336) = panel.BuildHeading(StringTable.Lookup(625478))
                items(231) = panel.AddLabel(StringTable.Lookup(625497))
                ' The same -13 argument is given to both item lists in this section, whereas the
                ' earlier item list is built with 10.
                items(40) = panel.BuildItemList(-13)
                items(175) = panel.AddLabel(StringTable.Lookup(625705))
                items(41) = panel.BuildItemList(-13)
                items(232) = panel.AddLabel(StringTable.Lookup(625905))
                ' The title in slot 350 introduces 28 ComboBox2 buttons stored in slots 203 to
                ' 230. The first button has its own caption lookup (625977), and the remaining 27
                ' share the caption from lookup 626039, each with a distinct second text.
                items(350) = panel.AddLabelTitle(StringTable.Lookup(625956))
                ' The first 14 buttons, slots 203 to 216, are built between PushState and
                ' PopState. After PopState, SetStart(300) is issued before the next 14 (slots 217
                ' to 230), so the two halves are built under different panel settings.
                panel.PushState()
                items(203) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(625977), StringTable.Lookup(626004))
                items(204) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626058))
                items(205) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626093))
                items(206) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626128))
                items(207) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626163))
                items(208) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626198))
                items(209) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626233))
                items(210) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626268))
                items(211) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626303))
                items(212) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626338))
                items(213) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626375))
                items(214) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626412))
                items(215) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626449))
                items(216) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626486))
                panel.PopState()
                ' SetStart comes after PopState on purpose in the statement order. Placed before
                ' it, its effect would be bracketed by the state pair instead of applying to the
                ' second half.
                panel.SetStart(300)
                items(217) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626523))
                items(218) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626560))
                items(219) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626597))
                items(220) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626634))
                items(221) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626671))
                items(222) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626708))
                items(223) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626745))
                items(224) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626782))
                items(225) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626819))
                items(226) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626856))
                items(227) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626893))
                items(228) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626930))
                items(229) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(626967))
                items(230) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(626039), StringTable.Lookup(627004))
                ' The 28 ids are exactly the contiguous run 203 through 230 built above, listed in
                ' build order. Adding or removing a button in either half requires the same change
                ' here.
                panel.AddRow(New Integer() {203, 204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 214, 215, 216, 217, 218, 219, 220, 221, 222, 223, 224, 225, 226, 227, 228, 229, 230})
                ' This Add starts the section that all three pages share again, from here to the
                ' end of the case.
                panel.Add(180, 120)
                items(304) = panel.BuildHeading(StringTable.Lookup(563228))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))
                ' The checkbox section starts with Add(90, 60); the same two numbers are later
                ' passed to SetBounds before slot 21.
                panel.Add(90, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                ' AddCheckBox takes a label, a 0 or 1 value and a number (1032 for most). Its
                ' optional fourth argument is a looked-up string here and an integer on the next
                ' line, so at least two overloads are in use.
                items(11) = panel.AddCheckBox(StringTable.Lookup(627041), 1, 1032, StringTable.Lookup(563794))
                ' panel.Indent is read at call time, so the 20 is added to whatever indent the
                ' preceding calls left.
                items(178) = panel.AddCheckBox(StringTable.Lookup(616831), 1, 1032, panel.Indent + 20)
                items(176) = panel.AddCheckBox(StringTable.Lookup(627102), 1, 1032)
                items(46) = panel.AddCheckBox(StringTable.Lookup(627147), 1, 1032)
                items(177) = panel.AddCheckBox(StringTable.Lookup(627200), 1, 1032)
                ' This is the only checkbox in the 1032 group with a 0 second argument on this
                ' page; the others pass 1.
                items(173) = panel.AddCheckBox(StringTable.Lookup(627259), 0, 1032)
                ' Slot 172 exists only on page 244. Pages 243 and 242 go straight from slot 173 to
                ' the checkbox stored in 203.
                items(172) = panel.AddCheckBox(StringTable.Lookup(627350), 1, 1032)
                ' The same checkbox (lookup 563607, 1, 2104) goes into slot 234 here, but into
                ' slot 203 on pages 243 and 242. On this page, 203 already holds the first of the
                ' 28 buttons.
                items(234) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                items(47) = panel.AddCheckBox(StringTable.Lookup(627415), 1, 1450)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                ' AddButton2 gets an empty second text and the numbers 0 and 205, and is built
                ' deactivated, like the secondary items elsewhere.
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' The fields are set right after Dim without New, which only works because
                ' EntryScope is a value type; a class here would fail with a null reference. The
                ' three slot fields are given 105, 106 and 107.
                Dim entryScope As LabelLayout.EntryScope
                With entryScope
                    .Slot102 = 105
                    .Slot104 = 106
                    .Slot107 = 107
                End With
                ' LoadEntryValues receives the section kind, the filled scope, the items array and
                ' the panel. Because it runs between slot 112 and AddDefaultCheckBox, any items it
                ' builds fall between them in the panel's order.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, entryScope, items, panel)
                ' The default checkbox is built only after LoadEntryValues has returned, and is
                ' stored in slot 94.
                items(94) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(565440))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                ' A TextBox2 button with explicit 510, 0 and 80, which differs from every
                ' ComboBox2 and ListBox call here.
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' RenderLabelText gets two looked-up texts, 943, the items array, the panel, 150
                ' and 0. Pages 243 and 242 pass the same numbers but both use lookups 628351 and
                ' 628382 instead of these two.
                LabelLayout.RenderLabelText(StringTable.Lookup(627462), StringTable.Lookup(627501), 943, items, panel, 150, 0)
                ' Add(170, 150) also appears again shortly below, so each of the following two
                ' sections starts with this Add call.
                panel.Add(170, 150)
                items(26) = panel.BuildHeading(StringTable.Lookup(617222))
                ' Two matching groups follow, one for slots 158, 355 and 356, and one for slots
                ' 174, 358 and 359. In each, a checkbox is followed by a scatter-plot button and
                ' then a deactivated checkbox from lookup 321303 with 1045 and 166. Slot 357 is
                ' left unassigned.
                items(158) = panel.AddCheckBox(StringTable.Lookup(627538), 0, 1032)
                items(355) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(356) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                items(174) = panel.AddCheckBox(StringTable.Lookup(627661), 0, 1032)
                items(358) = panel.ScatterPlotButton()
                panel.Deactivate()
                ' Slot 359 is the highest index written in this case, which is exactly count.
                items(359) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                panel.Add(170, 150)
                ' Lookup 315051 serves as the heading text both here (slot 100) and in the opening
                ' block (slot 293).
                items(100) = panel.BuildHeading(StringTable.Lookup(315051))
                items(101) = panel.AddCheckBox(StringTable.Lookup(320833), 0, 3063)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' SetBounds(90, 60) repeats the numbers of the earlier Add(90, 60). It is issued
                ' outside any PushState, so it stays in effect until the next state change.
                panel.SetBounds(90, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The last five ComboBox2 buttons are built after PushState and SetBounds(130,
                ' 140). Only the caption of slot 150 differs between pages: lookup 627774 here,
                ' 628639 on page 243 and 628704 on page 242.
                panel.PushState()
                panel.SetBounds(130, 140)
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(627774), StringTable.Lookup(564702))
                items(102) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(627799))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(627836), StringTable.Lookup(627857))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            ' Page 243 follows page 244's order but leaves out the 28-button section and the
            ' slot-172 checkbox. It stores the grid titles in 333, 331, 332 and 334 instead of 346
            ' to 349. count is 361, giving indices 0 to 361, but the highest slot written is still
            ' 359, so slots 360 and 361 stay Nothing.
            Case 243
                ' Pages 243 and 242 use the same title lookup, 627894; only page 244 has its own.
                title = StringTable.Lookup(627894)
                count = 361
                ReDim items(count)
                panel.Add(177, 270, -2, True)
                ' BuildRow gets 948 and 2062 here and on page 242, compared with 953 and 2066 on
                ' page 244.
                items(1) = panel.BuildRow(1, 948, 2062, panel.NormalizeSelection(StringTable.Lookup(622768), ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(559110))
                ' Both buttons are 140 wide on this page, instead of the 200 and 120 of page 244,
                ' and the ListBox caption uses its own lookup, 628084.
                items(10) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(628084), StringTable.Lookup(622820), 140)
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(620447), StringTable.Lookup(559324), 140)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRange(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(622847), 1286, 3015)
                items(8) = panel.AddRange(Enums._RangeType.Alpha, StringTable.Lookup(622854), StringTable.Lookup(559426), 908, 2061)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRange(Enums._RangeType.NGroup, StringTable.Lookup(614490), StringTable.Lookup(622881), 351, 1447)
                items(6) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(622890), StringTable.Lookup(614638))
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                ' Same geometry as page 244: offsets 33, 93 and 348 for the label, level and value
                ' columns.
                Dim margin As Integer = 32
                Dim labelWidth As Integer = 65
                Dim levelWidth As Integer = 125
                Dim valueWidth As Integer = 380
                Dim labelOffset As Integer = labelWidth - margin
                Dim levelOffset As Integer = levelWidth - margin
                Dim valueOffset As Integer = valueWidth - margin
                Dim buttonWidth As Integer = 50
                Dim levelButtonWidth As Integer = 245
                Dim valueButtonWidth As Integer = 245
                ' Grid titles are stored in slots 333, 331, 332 and 334 on this page, instead of
                ' page 244's 346, 347, 348 and 349.
                items(333) = panel.AddLabelTitle(StringTable.Lookup(622919), labelWidth)
                panel.Deactivate()
                Dim rowIndex As Integer = 240
                Dim rowLabels(10) As String
                Dim index As Integer
                ' Same trace as on page 244: slots 240 to 245, rowIndex 246 at the end.
                For index = 1 To 3
                    items(rowIndex) = panel.AddLabelTitle(StringTable.Lookup(622930), levelWidth)
                    items(rowIndex + 1) = panel.AddLabelTitle(StringTable.Lookup(623013), valueWidth)
                    rowLabels(index) = rowIndex & StringTable.Lookup(78786) & (rowIndex + 1) & StringTable.Lookup(78786)
                    rowIndex += 2
                Next index
                panel.Activate()
                ' Row texts here are shifted one row from page 244. Prefix 623115, which page 244
                ' gives to row 1, appears on row 2 here, and row 1 takes 628105. The level and
                ' value texts move the same way: this row uses 628148 and 628221, and row 2 uses
                ' page 244's row-1 pair.
                items(194) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623096), StringTable.Lookup(628105) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(1) & StringTable.Lookup(623161), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(2) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(628148), levelButtonWidth, 0, levelOffset)
                items(4) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623290), StringTable.Lookup(628221), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 2 takes page 244's row-1 texts, while still embedding its own key,
                ' rowLabels(2), for slots 242 and 243.
                items(195) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623408), StringTable.Lookup(623115) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(2) & StringTable.Lookup(623466), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(166) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623215), levelButtonWidth, 0, levelOffset)
                items(167) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(623333), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 3 takes page 244's row-2 texts, with rowLabels(3) for slots 244 and 245.
                items(196) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(623427) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(3) & StringTable.Lookup(623736), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(179) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623485), levelButtonWidth, 0, levelOffset)
                items(180) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(623603), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' The item list is stored in slot 306, as on page 244.
                items(306) = panel.BuildItemList(10)
                items(7) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623905), StringTable.Lookup(623930), 110, 0, 130)
                panel.Deactivate()
                items(309) = panel.AddLabel(StringTable.Lookup(623969), 300)
                panel.Activate()
                items(305) = panel.BuildSubHeading(StringTable.Lookup(560498))
                ' Same bracketed block as on page 244: SetBounds(105, 200) inside the
                ' PushState/PopState pair, then SetRange(3, 356, 60) after it.
                panel.PushState()
                panel.SetBounds(105, 200)
                items(310) = panel.AddLabelTitle(StringTable.Lookup(560545))
                panel.Deactivate()
                ' Slot 331 takes the place of page 244's slot 347, with the same text and width
                ' 138.
                items(331) = panel.AddLabelTitle(StringTable.Lookup(560566), 138)
                panel.Activate()
                items(161) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560585), StringTable.Lookup(1976), 308, 2009)
                items(3) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560686), StringTable.Lookup(20279), 308, 2010)
                panel.PopState()
                panel.SetRange(3, 356, 60)
                items(311) = panel.AddLabelTitle(StringTable.Lookup(560545), 353)
                panel.Deactivate()
                ' Slot 332 takes the place of page 244's slot 348, again with width 425 to match
                ' the ranges below.
                items(332) = panel.AddLabelTitle(StringTable.Lookup(560566), 425)
                panel.Activate()
                items(168) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(560787), StringTable.Lookup(560810))
                panel.Deactivate()
                items(162) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(169) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(560914), StringTable.Lookup(560935))
                panel.Deactivate()
                items(164) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()
                items(170) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(561039), StringTable.Lookup(561060))
                panel.Deactivate()
                items(165) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(171) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(616676), StringTable.Lookup(604758))
                panel.Deactivate()
                items(152) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                ' The same ten slot ids as on page 244, because this range block keeps page 244's
                ' slot numbers.
                panel.AddRow(New Integer() {161, 3, 168, 162, 169, 164, 170, 165, 171, 152})
                panel.Add(177, 270)
                items(323) = panel.BuildHeading(StringTable.Lookup(624090))
                items(334) = panel.AddLabelTitle(StringTable.Lookup(622919), labelWidth)
                panel.Deactivate()
                ' Continues from 246 as on page 244, filling slots 246 to 257 and overwriting
                ' rowLabels(1) to rowLabels(3).
                For index = 1 To 6
                    items(rowIndex) = panel.AddLabelTitle(StringTable.Lookup(622930), levelWidth)
                    items(rowIndex + 1) = panel.AddLabelTitle(StringTable.Lookup(623013), valueWidth)
                    rowLabels(index) = rowIndex & StringTable.Lookup(78786) & (rowIndex + 1) & StringTable.Lookup(78786)
                    rowIndex += 2
                Next index
                panel.Activate()
                ' The one-row shift carries into the six-row grid. Row 1 here uses prefix 623697
                ' and level/value texts 623755 and 623830, which page 244 uses on row 3 of the
                ' first grid. Rows 2 to 6 take page 244's row 1 to 5 texts, while each still
                ' embeds its own rowLabels key.
                items(197) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(623697) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(1) & StringTable.Lookup(624226), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(181) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623755), levelButtonWidth, 0, levelOffset)
                items(182) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(623830), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(198) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624187) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(2) & StringTable.Lookup(624477), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(183) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624245), levelButtonWidth, 0, levelOffset)
                items(184) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(624363), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(199) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624438) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(3) & StringTable.Lookup(624685), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(185) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624496), levelButtonWidth, 0, levelOffset)
                items(186) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624571), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(200) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624646) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(4) & StringTable.Lookup(624893), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(187) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624704), levelButtonWidth, 0, levelOffset)
                items(188) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624779), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(201) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624854) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(5) & StringTable.Lookup(625101), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(189) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624912), levelButtonWidth, 0, levelOffset)
                items(190) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(624987), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 6 uses page 244's row-5 prefix 625062 and value text 625195. The 625270
                ' prefix and 625328/625403 pair that page 244 gives row 6 are not used on this
                ' page.
                items(202) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(625062) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(6) & StringTable.Lookup(625309), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(191) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(625120), levelButtonWidth, 0, levelOffset)
                items(192) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(625195), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' With no 28-button section here, slots 203 to 230 are free at this point, which
                ' is why slot 203 can hold a checkbox below.
                panel.Add(180, 120)
                items(304) = panel.BuildHeading(StringTable.Lookup(563228))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))
                panel.Add(90, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(627041), 1, 1032, StringTable.Lookup(563794))
                items(178) = panel.AddCheckBox(StringTable.Lookup(616831), 1, 1032, panel.Indent + 20)
                items(176) = panel.AddCheckBox(StringTable.Lookup(627102), 1, 1032)
                items(46) = panel.AddCheckBox(StringTable.Lookup(627147), 1, 1032)
                ' Two checkbox labels differ from page 244: 628294 instead of 627200, and 621334
                ' instead of 627259. The slot-172 checkbox is absent.
                items(177) = panel.AddCheckBox(StringTable.Lookup(628294), 1, 1032)
                items(173) = panel.AddCheckBox(StringTable.Lookup(621334), 0, 1032)
                ' Slot 203 holds the checkbox that page 244 stores in slot 234.
                items(203) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                items(47) = panel.AddCheckBox(StringTable.Lookup(627415), 1, 1450)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' Same value-type scope as on page 244, with slot fields 105, 106 and 107.
                Dim entryScope As LabelLayout.EntryScope
                With entryScope
                    .Slot102 = 105
                    .Slot104 = 106
                    .Slot107 = 107
                End With
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, entryScope, items, panel)
                items(94) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(565440))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' Lookups 628351 and 628382 are shared with page 242, while page 244 uses its own
                ' pair.
                LabelLayout.RenderLabelText(StringTable.Lookup(628351), StringTable.Lookup(628382), 943, items, panel, 150, 0)
                panel.Add(170, 150)
                items(26) = panel.BuildHeading(StringTable.Lookup(617222))
                ' Checkbox labels 628411 (here) and 628526 (slot 174) replace page 244's 627538
                ' and 627661; slots 355 to 359 are arranged as on page 244.
                items(158) = panel.AddCheckBox(StringTable.Lookup(628411), 0, 1032)
                items(355) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(356) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                items(174) = panel.AddCheckBox(StringTable.Lookup(628526), 0, 1032)
                items(358) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(359) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                ' From here to the end of the case, only the slot-150 caption differs from page
                ' 244.
                panel.Add(170, 150)
                items(100) = panel.BuildHeading(StringTable.Lookup(315051))
                items(101) = panel.AddCheckBox(StringTable.Lookup(320833), 0, 3063)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(130, 140)
                ' Slot 150's caption comes from lookup 628639 on this page.
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(628639), StringTable.Lookup(564702))
                items(102) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(627799))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(627836), StringTable.Lookup(627857))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            ' Page 242 matches page 243 in structure and slot numbers, except for the item list in
            ' slot 312. Its row texts follow page 244's row order rather than being shifted. count
            ' is 359, so index 359 is again the exact upper bound.
            Case 242
                title = StringTable.Lookup(627894)
                count = 359
                ReDim items(count)
                panel.Add(177, 270, -2, True)
                ' Same BuildRow numbers as page 243: 948 and 2062.
                items(1) = panel.BuildRow(1, 948, 2062, panel.NormalizeSelection(StringTable.Lookup(622768), ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(559110))
                ' The ListBox caption comes from lookup 628664 on this page; both buttons keep
                ' page 243's width of 140.
                items(10) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(628664), StringTable.Lookup(622820), 140)
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(620447), StringTable.Lookup(559324), 140)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRange(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(622847), 1286, 3015)
                items(8) = panel.AddRange(Enums._RangeType.Alpha, StringTable.Lookup(622854), StringTable.Lookup(559426), 908, 2061)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRange(Enums._RangeType.NGroup, StringTable.Lookup(614490), StringTable.Lookup(622881), 351, 1447)
                items(6) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(622890), StringTable.Lookup(614638))
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                Dim margin As Integer = 32
                Dim labelWidth As Integer = 65
                Dim levelWidth As Integer = 125
                Dim valueWidth As Integer = 380
                ' Same offsets as the other pages: 33, 93 and 348.
                Dim labelOffset As Integer = labelWidth - margin
                Dim levelOffset As Integer = levelWidth - margin
                Dim valueOffset As Integer = valueWidth - margin
                Dim buttonWidth As Integer = 50
                Dim levelButtonWidth As Integer = 245
                Dim valueButtonWidth As Integer = 245
                items(333) = panel.AddLabelTitle(StringTable.Lookup(622919), labelWidth)
                panel.Deactivate()
                Dim rowIndex As Integer = 240
                Dim rowLabels(10) As String
                Dim index As Integer
                ' Same trace again: slots 240 to 245, rowIndex ends at 246.
                For index = 1 To 3
                    items(rowIndex) = panel.AddLabelTitle(StringTable.Lookup(622930), levelWidth)
                    items(rowIndex + 1) = panel.AddLabelTitle(StringTable.Lookup(623013), valueWidth)
                    rowLabels(index) = rowIndex & StringTable.Lookup(78786) & (rowIndex + 1) & StringTable.Lookup(78786)
                    rowIndex += 2
                Next index
                panel.Activate()
                ' Row 1 keeps page 244's caption texts (623115, 623215 and 623333), but its
                ' label-column button takes lookup 628685 as its first text. Row 2's button then
                ' uses 623096, which page 244 gives row 1.
                items(194) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(628685), StringTable.Lookup(623115) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(1) & StringTable.Lookup(623161), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(2) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623215), levelButtonWidth, 0, levelOffset)
                items(4) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623290), StringTable.Lookup(623333), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(195) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623096), StringTable.Lookup(623427) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(2) & StringTable.Lookup(623466), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(166) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623485), levelButtonWidth, 0, levelOffset)
                items(167) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(623603), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 3 matches page 244's row 3 in all its texts, apart from the first-text shift
                ' noted for rows 1 and 2.
                items(196) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(623697) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(3) & StringTable.Lookup(623736), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(179) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(623755), levelButtonWidth, 0, levelOffset)
                items(180) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(623830), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' The only slot-number difference from page 243: the item list goes into slot 312,
                ' and slot 306 stays Nothing on this page.
                items(312) = panel.BuildItemList(10)
                items(7) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623905), StringTable.Lookup(623930), 110, 0, 130)
                panel.Deactivate()
                items(309) = panel.AddLabel(StringTable.Lookup(623969), 300)
                panel.Activate()
                items(305) = panel.BuildSubHeading(StringTable.Lookup(560498))
                ' Same bracketed block and SetRange as on pages 244 and 243.
                panel.PushState()
                panel.SetBounds(105, 200)
                items(310) = panel.AddLabelTitle(StringTable.Lookup(560545))
                panel.Deactivate()
                items(331) = panel.AddLabelTitle(StringTable.Lookup(560566), 138)
                panel.Activate()
                items(161) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560585), StringTable.Lookup(1976), 308, 2009)
                items(3) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560686), StringTable.Lookup(20279), 308, 2010)
                panel.PopState()
                panel.SetRange(3, 356, 60)
                items(311) = panel.AddLabelTitle(StringTable.Lookup(560545), 353)
                panel.Deactivate()
                items(332) = panel.AddLabelTitle(StringTable.Lookup(560566), 425)
                panel.Activate()
                items(168) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(560787), StringTable.Lookup(560810))
                panel.Deactivate()
                items(162) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(169) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(560914), StringTable.Lookup(560935))
                panel.Deactivate()
                items(164) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 308, 2012, "", 200, 3, 425)
                panel.Activate()
                items(170) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(561039), StringTable.Lookup(561060))
                panel.Deactivate()
                items(165) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(171) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(616676), StringTable.Lookup(604758))
                panel.Deactivate()
                items(152) = panel.AddRange(Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                panel.Activate()
                ' Same ten slot ids, in build order, as on the other two pages.
                panel.AddRow(New Integer() {161, 3, 168, 162, 169, 164, 170, 165, 171, 152})
                panel.Add(177, 270)
                items(323) = panel.BuildHeading(StringTable.Lookup(624090))
                items(334) = panel.AddLabelTitle(StringTable.Lookup(622919), labelWidth)
                panel.Deactivate()
                ' Fills slots 246 to 257 and leaves rowIndex at 258, as on the other pages.
                For index = 1 To 6
                    items(rowIndex) = panel.AddLabelTitle(StringTable.Lookup(622930), levelWidth)
                    items(rowIndex + 1) = panel.AddLabelTitle(StringTable.Lookup(623013), valueWidth)
                    rowLabels(index) = rowIndex & StringTable.Lookup(78786) & (rowIndex + 1) & StringTable.Lookup(78786)
                    rowIndex += 2
                Next index
                panel.Activate()
                ' The six-row grid here uses exactly page 244's texts, row for row: prefixes
                ' 624187 through 625270 and the matching level/value pairs.
                items(197) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624187) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(1) & StringTable.Lookup(624226), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(181) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624245), levelButtonWidth, 0, levelOffset)
                items(182) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624363), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(198) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624438) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(2) & StringTable.Lookup(624477), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(183) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624496), levelButtonWidth, 0, levelOffset)
                items(184) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(624571), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(199) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624646) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(3) & StringTable.Lookup(624685), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(185) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624704), levelButtonWidth, 0, levelOffset)
                items(186) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624779), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(200) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(624854) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(4) & StringTable.Lookup(624893), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(187) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(624912), levelButtonWidth, 0, levelOffset)
                items(188) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(624987), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                items(201) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(625062) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(5) & StringTable.Lookup(625101), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(189) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(625120), levelButtonWidth, 0, levelOffset)
                items(190) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623560), StringTable.Lookup(625195), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Row 6 uses page 244's 625270, 625328 and 625403, which page 243 leaves unused.
                items(202) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623678), StringTable.Lookup(625270) & panel.NormalizeSelection(StringTable.Lookup(623154) & rowLabels(6) & StringTable.Lookup(625309), ""), buttonWidth, 0, labelOffset)
                panel.Deactivate()
                items(191) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(623172), StringTable.Lookup(625328), levelButtonWidth, 0, levelOffset)
                items(192) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(624320), StringTable.Lookup(625403), valueButtonWidth, 0, valueOffset)
                panel.Activate()
                ' Like page 243, there is no 28-button section here, so the checkbox section
                ' follows the grid directly.
                panel.Add(180, 120)
                items(304) = panel.BuildHeading(StringTable.Lookup(563228))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))
                panel.Add(90, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(627041), 1, 1032, StringTable.Lookup(563794))
                items(178) = panel.AddCheckBox(StringTable.Lookup(616831), 1, 1032, panel.Indent + 20)
                items(176) = panel.AddCheckBox(StringTable.Lookup(627102), 1, 1032)
                items(46) = panel.AddCheckBox(StringTable.Lookup(627147), 1, 1032)
                items(177) = panel.AddCheckBox(StringTable.Lookup(628294), 1, 1032)
                items(173) = panel.AddCheckBox(StringTable.Lookup(621334), 0, 1032)
                ' Slot 203 holds this checkbox here, as on page 243.
                items(203) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                items(47) = panel.AddCheckBox(StringTable.Lookup(627415), 1, 1450)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' Same value-type scope with slot fields 105, 106 and 107, passed to
                ' LoadEntryValues before the default checkbox is added.
                Dim entryScope As LabelLayout.EntryScope
                With entryScope
                    .Slot102 = 105
                    .Slot104 = 106
                    .Slot107 = 107
                End With
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, entryScope, items, panel)
                items(94) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(565440))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' Same RenderLabelText lookups and numbers as on page 243.
                LabelLayout.RenderLabelText(StringTable.Lookup(628351), StringTable.Lookup(628382), 943, items, panel, 150, 0)
                panel.Add(170, 150)
                items(26) = panel.BuildHeading(StringTable.Lookup(617222))
                items(158) = panel.AddCheckBox(StringTable.Lookup(628411), 0, 1032)
                items(355) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(356) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                items(174) = panel.AddCheckBox(StringTable.Lookup(628526), 0, 1032)
                items(358) = panel.ScatterPlotButton()
                panel.Deactivate()
                ' Slot 359 is the last write in the array here, and it exactly matches count 359.
                items(359) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                panel.Add(170, 150)
                items(100) = panel.BuildHeading(StringTable.Lookup(315051))
                items(101) = panel.AddCheckBox(StringTable.Lookup(320833), 0, 3063)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The closing block matches the other pages except for slot 150's caption.
                panel.PushState()
                panel.SetBounds(130, 140)
                ' Slot 150's caption comes from lookup 628704 on this page, which is the third
                ' distinct caption for this slot across the three pages.
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(628704), StringTable.Lookup(564702))
                items(102) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(627799))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(627836), StringTable.Lookup(627857))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
        End Select
    End Sub

End Module
