' Fills in the controls of one dialog from its numeric id and hands back the title, the highest
' item index and an array of built items, all through ByRef parameters. Only id 203 is handled;
' for any other id the caller's values come back unchanged. Every visible text comes from
' StringTable2.GetText by numeric id. Every control comes from a builder method on the one shared
' layout object, and its result is stored at a fixed slot of items. The calls run top to bottom
' against that object, with Push, group, section and column calls between them, so the order of
' lines is part of the result. A few geometry values are computed once near the top and reused by
' many controls, and several option lists are built by joining string-table pieces before
' FormatRange receives them.
Namespace Charting
Module DialogLayoutBuilder

    ''' <summary>
    ''' All four outputs are ByRef. The caller gets a new items array sized by lastItem, and layout
    ''' comes back in whatever state the builder calls left it. dialogId is only read.
    ''' </summary>
    Public Sub BuildLayoutStep(ByRef dialogId%, ByRef title$, ByRef lastItem%, ByRef items$(), ByRef layout As ButtonFactory.LayoutState)

' Type characters set the types: % is Integer and $ is String. The geometry integers start at zero
' and are all assigned in the 203 branch before they are read.
Dim orderList$, comboCount%, comboTop%, comboWidth%, boxCount%, editHeight%, scriptEnd$, designList$, partA$, partB$, partC$, partD$, partE$, partF$, itemList$, levelBoxCount%, listRows%, textLength%, scriptStart$, scriptMiddle$, descLine$, descText$, rowTop%, listTop%, textTop%, textWidth%, listBottom%, listHeight%, boxWidth%, boxHeight%

' There is no Case Else, so an unknown id returns without touching title, lastItem, items or
' layout.
Select Case dialogId
Case 203
   title = StringTable2.GetText(632035)
   ' lastItem must be at least the highest slot written below, which is 259 (used at the very
   ' end). A smaller value makes those assignments throw IndexOutOfRangeException.
   lastItem = 259
   ' ReDim without Preserve replaces whatever array the caller passed, so earlier contents are
   ' dropped and the caller's variable points at the new 260-element array.
   ReDim items(lastItem)
   ' This is the first call on layout in this branch, so every builder below works from the state
   ' set up here.
   layout.Push(125, 200, True)
   ' rowTop is only used as rowTop + 50 = 200 for the two variable boxes at the top of the dialog.
   rowTop = 150
   editHeight = 176
   listHeight = 125
   comboWidth = 350
   ' comboWidth and comboCount are shared by the six combos in the second repeated section.
   ' Changing them changes all six together.
   comboCount = 3

   boxCount = 3

   boxWidth = 140
   boxHeight = 95

   ' With boxHeight 95 and boxWidth 140 this gives 95 + 140 + 40 = 275. The label at items(257)
   ' and the six section combos are placed from it, so resizing the boxes moves them too.
   comboTop = (boxHeight + boxWidth + 40)

   ' This traces to 276. The label at items(160) uses listTop - 6 = 270, and the six checkboxes in
   ' the first repeated section use listTop itself.
   listTop = comboTop + 1
   ' This traces to 276 + 25 = 301. The label at items(231) sits at 301 - 3 = 298, and the six
   ' lists in the first section use 301.
   listBottom = listTop + 25
   ' This traces to 301 + 125 + 5 = 431. Every text box and combo in the first repeated section is
   ' placed at this value, so listHeight or the box sizes also move that row.
   textTop = listBottom + listHeight + 5
   textWidth = 130

   ' No slot has been written since the first ReDim, so this second one loses nothing. Any
   ' assignment moved above it would be wiped.
   ReDim items(lastItem)

   ' The builders return values that go straight into fixed slots. The slot numbers are not in
   ' visual order, so finding a control means searching by index, not by position in the code.
   items(229) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
   items(1) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(558814), StringTable2.GetText(539774), _
                        2687, rowTop + 50, 0, 80, "", 0, 0, 0)
   items(11) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(634574), StringTable2.GetText(539774), _
                        416, rowTop + 50, 0, 80, "", 0, 0, 0)
   ' BeginGroup and EndGroup bracket the calls that belong together. Whatever state they set
   ' applies only to the builders between them.
   layout.BeginGroup()
   items(2) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(635310), 1, 1388, 451, 90, 355, 85, "", 0, 0, 0)
   items(176) = layout.BuildCheckBox(StringTable2.GetText(635335), 1, 2614, 540, "", 0, 0)
   layout.EndGroup()

   layout.EndGroup()

   items(243) = layout.BuildSubHeading(StringTable2.GetText(634593), 0, 0, 0, 0)

   ' Six pieces are fetched once here and reused in the joins below, so each piece is looked up a
   ' single time.
   partA = StringTable2.GetText(632108)
   partB = StringTable2.GetText(632149)
   partC = StringTable2.GetText(632186)
   partD = StringTable2.GetText(632227)
   partE = StringTable2.GetText(632268)
   partF = StringTable2.GetText(632309)

   ' This first entry holds all six pieces in reverse order (F to A) plus a closing text. Each
   ' following entry is prefixed by the separator text from id 37146.
   designList = partF & partE & partD & partC & partB & partA & StringTable2.GetText(634658)
   ' This second entry drops partA and ends with its own closing text.
   designList = designList & StringTable2.GetText(37146) & partF & partE & partD & partC & partB & StringTable2.GetText(634689)
   ' Entries three to five each drop one more piece from the end and have no closing text. The
   ' final entry is partF alone plus the closing text from 512244, which gives six entries in
   ' total.
   designList = designList & StringTable2.GetText(37146) & partF & partE & partD & partC
   designList = designList & StringTable2.GetText(37146) & partF & partE & partD
   designList = designList & StringTable2.GetText(37146) & partF & partE
   designList = designList & StringTable2.GetText(37146) & partF & StringTable2.GetText(512244)
   ' levelBoxCount 3, listRows 1 and textLength 65 are shared by all six repeated blocks of the
   ' first section.
   levelBoxCount = 3
   listRows = 1
   textLength = 65
   items(68) = layout.FormatVertSpacer(-6)
   items(61) = layout.BuildLabelTitle(StringTable2.GetText(132565), 0, 0, 0, 0)

   layout.BeginGroup()
   ' The vertical arguments of these three labels come from the derived geometry, traced as 95,
   ' 270 and 298. They follow the boxes, checkboxes and lists below if those values change.
   items(230) = layout.BuildLabelTitle(StringTable2.GetText(403011), boxHeight, 0, 0, 0)
   items(160) = layout.BuildLabelTitle(StringTable2.GetText(632553), listTop - 6, 0, 0, 0)
   items(231) = layout.BuildLabelTitle(StringTable2.GetText(632560), listBottom - 3, 0, 0, 0)
   layout.EndGroup()

   ' FormatRange converts the joined designList into the form the list builder takes. The literal
   ' 4 and the other numbers are passed through unchanged.
   items(27) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 1, 1385, 424, 42, 0, 4, layout.FormatRange(designList, ""), 0, 0, 0)

   ' itemList is rebuilt before each repeated block. Each list receives the value current at its
   ' FormatRange call, so reassigning it later does not change a list that was already built.
   itemList = TextComposer.ComposeText(StringTable2.GetText(632581), StringTable2.GetText(632592))
   layout.BeginGroup()
   ' This is the first of six blocks that share one pattern: a variable box sized boxWidth ×
   ' boxHeight with levelBoxCount, a checkbox at listTop, a list at listBottom with listRows rows,
   ' a text box and a combo at textTop, and a second combo after EndGroup. Only the string ids and
   ' slot numbers differ between blocks.
   items(130) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        449, boxWidth, boxHeight, levelBoxCount, StringTable2.GetText(632599), 0, 0, 0)
   items(161) = layout.BuildCheckBox("", 0, 426, listTop, "", 0, 0)

   items(4) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, listHeight, listBottom, listRows, layout.FormatRange(itemList, ""), 0, 0, 0)
   items(144) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, textWidth, textTop, textLength, "", 0, 0, 0, 0)
   items(34) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   layout.EndGroup()
   ' This second combo of each block is built after EndGroup, so it does not get the grouping that
   ' the first combo gets.
   items(35) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   ' This list text is composed here but first used by items(7) at the next block's list.
   itemList = TextComposer.ComposeText(StringTable2.GetText(632627), StringTable2.GetText(92551))
   ' From this block on, the variable box is built before BeginGroup, while in the first block it
   ' is built inside the group.
   items(60) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        449, boxWidth, boxHeight, levelBoxCount, StringTable2.GetText(632638), 0, 0, 0)
   layout.BeginGroup()
   items(162) = layout.BuildCheckBox("", 0, 426, listTop, "", 0, 0)

   items(7) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, listHeight, listBottom, listRows, layout.FormatRange(itemList, ""), 0, 0, 0)
   items(36) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, textWidth, textTop, textLength, "", 0, 0, 0, 0)
   items(38) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   layout.EndGroup()
   items(39) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   itemList = TextComposer.ComposeText(StringTable2.GetText(632657), StringTable2.GetText(91450))

   items(149) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        449, boxWidth, boxHeight, levelBoxCount, StringTable2.GetText(632668), 0, 0, 0)

   layout.BeginGroup()
   items(163) = layout.BuildCheckBox("", 0, 426, listTop, "", 0, 0)
   items(10) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, listHeight, listBottom, listRows, layout.FormatRange(itemList, ""), 0, 0, 0)
   items(40) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, textWidth, textTop, textLength, "", 0, 0, 0, 0)
   items(42) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   layout.EndGroup()
   items(43) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   itemList = TextComposer.ComposeText(StringTable2.GetText(632689), StringTable2.GetText(93534))
   items(150) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        449, boxWidth, boxHeight, levelBoxCount, StringTable2.GetText(632700), 0, 0, 0)
   layout.BeginGroup()
   items(164) = layout.BuildCheckBox("", 0, 426, listTop, "", 0, 0)
   items(16) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, listHeight, listBottom, listRows, layout.FormatRange(itemList, ""), 0, 0, 0)
   items(44) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, textWidth, textTop, textLength, "", 0, 0, 0, 0)
   items(50) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   layout.EndGroup()
   items(51) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   itemList = TextComposer.ComposeText(StringTable2.GetText(632721), StringTable2.GetText(97878))
   items(151) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        449, boxWidth, boxHeight, levelBoxCount, StringTable2.GetText(632732), 0, 0, 0)
   layout.BeginGroup()
   items(165) = layout.BuildCheckBox("", 0, 426, listTop, "", 0, 0)
   items(19) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, listHeight, listBottom, listRows, layout.FormatRange(itemList, ""), 0, 0, 0)
   items(52) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, textWidth, textTop, textLength, "", 0, 0, 0, 0)
   items(54) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   layout.EndGroup()
   items(55) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   itemList = TextComposer.ComposeText(StringTable2.GetText(632753), StringTable2.GetText(106412))
   items(152) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        449, boxWidth, boxHeight, levelBoxCount, StringTable2.GetText(632764), 0, 0, 0)

   layout.BeginGroup()
   items(166) = layout.BuildCheckBox("", 0, 426, listTop, "", 0, 0)
   items(22) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, listHeight, listBottom, listRows, layout.FormatRange(itemList, ""), 0, 0, 0)
   items(56) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, textWidth, textTop, textLength, "", 0, 0, 0, 0)
   items(58) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   layout.EndGroup()
   items(59) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, editHeight, textTop, 20, "", 0, 0, 0)
   ' A negative spacer value is passed the same way as the -6 before the first section. This
   ' module does no clamping.
   items(66) = layout.FormatVertSpacer(-9)
   items(244) = layout.BuildSubHeading(StringTable2.GetText(635358), 0, 0, 0, 0)

   ' The six pieces are reloaded with different ids. The partA to partF variables from the first
   ' section are overwritten here and not used again.
   partA = StringTable2.GetText(632375)
   partB = StringTable2.GetText(632392)
   partC = StringTable2.GetText(632409)
   partD = StringTable2.GetText(632426)
   partE = StringTable2.GetText(632443)
   partF = StringTable2.GetText(632460)

   ' The same shrinking pattern as designList is used, but it starts from five pieces (partA is
   ' never used) and has only the first and last entries closed with their own texts. The result
   ' is five entries.
   orderList = partF & partE & partD & partC & partB & StringTable2.GetText(634719)
   orderList = orderList & StringTable2.GetText(37146) & partF & partE & partD & partC
   orderList = orderList & StringTable2.GetText(37146) & partF & partE & partD
   orderList = orderList & StringTable2.GetText(37146) & partF & partE
   orderList = orderList & StringTable2.GetText(37146) & partF & StringTable2.GetText(512244)
   items(69) = layout.FormatVertSpacer(-6)
   items(62) = layout.BuildLabelTitle(StringTable2.GetText(132565), 0, 0, 0, 0)

   layout.BeginGroup()
   items(256) = layout.BuildLabelTitle(StringTable2.GetText(403011), boxHeight, 0, 0, 0)
   ' This label is placed at comboTop, traced as 275, which matches the combos below.
   items(257) = layout.BuildLabelTitle(StringTable2.GetText(634726), comboTop, 0, 0, 0)
   layout.EndGroup()

   ' orderList is formatted the same way as designList at items(27), with the same literal row
   ' count of 4.
   items(28) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1390, 453, 42, 0, 4, layout.FormatRange(orderList, ""), 0, 0, 0)

   layout.BeginGroup()

   ' This is the first of six pairs: a variable box with boxWidth, boxHeight and boxCount, then a
   ' combo with comboWidth 350 at comboTop 275 with comboCount 3. The first pair shares one group,
   ' while the other five open their group between the box and the combo.
   items(148) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        452, boxWidth, boxHeight, boxCount, StringTable2.GetText(632846), 0, 0, 0)
   items(180) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, comboWidth, comboTop, comboCount, "", 0, 0, 0)

   layout.EndGroup()

   items(203) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        448, boxWidth, boxHeight, boxCount, StringTable2.GetText(632861), 0, 0, 0)
   layout.BeginGroup()
   items(204) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, comboWidth, comboTop, comboCount, "", 0, 0, 0)

   layout.EndGroup()

   items(205) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        448, boxWidth, boxHeight, boxCount, StringTable2.GetText(632874), 0, 0, 0)
   layout.BeginGroup()
   items(206) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, comboWidth, comboTop, comboCount, "", 0, 0, 0)

   layout.EndGroup()

   items(211) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        448, boxWidth, boxHeight, boxCount, StringTable2.GetText(632887), 0, 0, 0)
   layout.BeginGroup()
   items(212) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, comboWidth, comboTop, comboCount, "", 0, 0, 0)

   layout.EndGroup()

   items(216) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        448, boxWidth, boxHeight, boxCount, StringTable2.GetText(632900), 0, 0, 0)
   layout.BeginGroup()
   items(217) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, comboWidth, comboTop, comboCount, "", 0, 0, 0)

   layout.EndGroup()

   items(220) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), _
                        448, boxWidth, boxHeight, boxCount, StringTable2.GetText(632913), 0, 0, 0)
   layout.BeginGroup()
   items(221) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, comboWidth, comboTop, comboCount, "", 0, 0, 0)

   layout.EndGroup()

   items(67) = layout.FormatVertSpacer(-9)

   items(131) = layout.BuildHeading(StringTable2.GetText(634785), 0, 0, 0)

   ' Lists with an empty last text argument get no option range here, unlike the lists given
   ' FormatRange output.
   items(207) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(358954), _
                        0, 1389, 454, 230, 0, 62, "", 0, 0, 0)

   layout.BeginGroup()

   items(225) = layout.BuildCheckBox(StringTable2.GetText(634868), 0, 447, 345, "", 0, 0)

   layout.EndGroup()

   items(235) = layout.BuildHeading(StringTable2.GetText(634923), 0, 0, 0)

   ' descLine is fetched once and repeated four times between an opening text and a closing text
   ' to form the list content.
   descLine = StringTable2.GetText(632926)
   descText = StringTable2.GetText(632945) & descLine & descLine & descLine & descLine & StringTable2.GetText(632956)
   items(167) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(594736), _
                        0, 1371, 431, 150, 0, 60, descText, 0, 0, 0)

   layout.BeginGroup()

   ' layout.Position is read at call time, so these offsets of +320 and +240 depend on everything
   ' built before. Moving either call shifts where it is placed.
   items(169) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(594749), StringTable2.GetText(20294), 1373, 1523, 50, layout.Position + 320, 220, "", 0, 0, 0)

   items(100) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(633023), 0, 1387, 1519, 42, layout.Position + 240, 212, "", 0, 0, 0)

  ' Any nonzero IsAsia value takes the Else branch. The two branches differ only in the caption
  ' id, and both build the same action command into items(170).
  If ReportSettings.IsAsia = 0 Then
   items(170) = layout.FormatActionCommand(StringTable2.GetText(132502), 409, 567, 0, 60, 0, 0)
 Else
   items(170) = layout.FormatActionCommand(StringTable2.GetText(28138), 409, 567, 0, 60, 0, 0)
  End If

   layout.EndGroup()
   ' Both scroll text boxes take layout.Position at their own call. The second call sees whatever
   ' change the first call made to Position, if any. The two calls differ only in ids and the
   ' second-to-last flag.
   items(8) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxScroll_33, StringTable2.GetText(89021), "", 432, 10, 530, layout.Position, 60, "", 0, 0, 0, 1)
   items(168) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxScroll_33, StringTable2.GetText(317775), "", 408, 10, 530, layout.Position, 60, "", 0, 0, 1, 1)

   items(17) = layout.BuildCheckBox(StringTable2.GetText(447695), 1, 2552, 95, "", 0, 0)
   layout.BeginGroup()

   items(171) = layout.FormatActionCommand(StringTable2.GetText(594810), 450, 362, 0, 0, 0, 0)
   layout.EndGroup()

   ' This second Push starts the next part of the dialog. The builders after it run on layout as
   ' this call leaves it.
   layout.Push(130, 200, True)
   items(234) = layout.BuildHeading(StringTable2.GetText(634962), 0, 0, 0)
   ' Column widths are set again before each following group of combos. Each group then gets its
   ' widths even if a builder in between changed them.
   layout.SetColumnWidths(110, 200)

   items(12) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(633169), 1, _
                        1184, 2595, 0, 0, 0, "", 0, 0, 0)

   items(258) = layout.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)

   itemList = ""

   scriptStart = StringTable2.GetText(633086)
   scriptEnd = StringTable2.GetText(633125)
   scriptMiddle = StringTable2.GetText(633164)
   ' This builds five entries joined by the separator from id 37146. Three are scriptEnd &
   ' scriptMiddle, one is scriptStart & scriptMiddle, and the last is scriptStart & scriptEnd. The
   ' itemList = "" just above is replaced here before it is read.
   itemList = scriptEnd & scriptMiddle & StringTable2.GetText(37146) & scriptEnd & scriptMiddle & StringTable2.GetText(37146) & scriptEnd & scriptMiddle & StringTable2.GetText(37146) & scriptStart & scriptMiddle & StringTable2.GetText(37146) & scriptStart & scriptEnd

   items(13) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(633202), _
                        0, 1217, 2685, 0, 0, 0, layout.FormatRange(itemList, ""), 0, 0, 0)

   items(6) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(633235), StringTable2.GetText(539774), _
                        2692, 0, 0, 0, "", 0, 0, 0)

   ' This differs from items(6) only in the output button type and the unit text id, and both pass
   ' zeros for all geometry.
   items(5) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(633274), StringTable2.GetText(539869), _
                        2691, 0, 0, 0, "", 0, 0, 0)

   items(132) = layout.BuildSubHeading(StringTable2.GetText(633311), 0, 0, 0, 0)

   layout.SetColumnWidths(205, 110)
   items(49) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633390), StringTable2.GetText(20303), _
            69, 2722, 0, 0, 0, "", 0, 0, 0)

   items(200) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633451), _
            StringTable2.GetText(91450), 69, 2723, 0, 0, 0, "", 0, 0, 0)

   items(198) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(28068), 1218, 2684, 0, 0, _
                                                0, "", 0, 0, 0)

   items(228) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633512), StringTable2.GetText(605780), 1182, 2681, 0, 0, _
         0, "", 0, 0, 0)

   items(133) = layout.BuildSubHeading(StringTable2.GetText(619479), 0, 0, 0, 0)

   layout.SetColumnWidths(205, 110)
   items(47) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633557), StringTable2.GetText(564113), _
            266, 2724, 0, 0, 0, "", 0, 0, 0)
   items(48) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(583051), StringTable2.GetText(564113), _
            267, 2679, 0, 0, 0, "", 0, 0, 0)
   items(53) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(581945), StringTable2.GetText(633588), _
                                              1182, 2593, 0, 0, 0, "", 0, 0, 0)
   items(46) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633597), StringTable2.GetText(91445), _
            69, 2680, 0, 0, 0, "", 0, 0, 0)
   items(45) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5837), _
            69, 950, 0, 0, 0, "", 0, 0, 0)

   items(242) = layout.BuildHeading(StringTable2.GetText(546585), 0, 0, 0)

   layout.SetColumnWidths(205, 110)
   ' items(253) and items(254) below repeat this call's numeric arguments and differ only in their
   ' text ids.
   items(201) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633638), StringTable2.GetText(633691), _
            140, 542, 0, 0, 0, "", 0, 0, 0)
   items(253) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633702), StringTable2.GetText(576620), _
            140, 542, 0, 0, 0, "", 0, 0, 0)
   items(254) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633731), StringTable2.GetText(576620), _
            140, 542, 0, 0, 0, "", 0, 0, 0)
   items(199) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633766), StringTable2.GetText(20309), _
            69, 2721, 0, 0, 0, "", 0, 0, 0)

   ' Push is called here without the third argument, unlike the two earlier calls that passed
   ' True.
   layout.Push(110, 110)
   items(155) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)

   ' NewSection and the matching EndSection below bracket two runs of seven checkboxes each, with
   ' a column change between the runs.
   layout.NewSection()

   items(77) = layout.BuildCheckBox(StringTable2.GetText(529888), 1, 2705, 0, "", 0, 0)
   items(78) = layout.BuildCheckBox(StringTable2.GetText(633791), 1, 2706, 0, "", 0, 0)
   items(23) = layout.BuildCheckBox(StringTable2.GetText(591413), 1, 2707, 0, "", 0, 0)
   ' This checkbox and those at items(135) and items(136) pass 0 where their neighbours pass 1,
   ' and they take layout.Position + 22 at call time instead of 0.
   items(25) = layout.BuildCheckBox(StringTable2.GetText(633828), 0, 2715, layout.Position + 22, "", 0, 0)
   items(57) = layout.BuildCheckBox(StringTable2.GetText(634993), 1, 2708, 0, "", 0, 0)
   items(86) = layout.BuildCheckBox(StringTable2.GetText(635050), 1, 2709, 0, "", 0, 0)
   items(135) = layout.BuildCheckBox(StringTable2.GetText(634009), 0, 2716, layout.Position + 22, "", 0, 0)

   ' NextColumn, ResetColumns and SetColumnOffset(300) run in this order before the second run of
   ' seven checkboxes. Changing the order changes the column state those checkboxes see.
   layout.NextColumn()
   layout.ResetColumns()
   layout.SetColumnOffset(300)

   items(88) = layout.BuildCheckBox(StringTable2.GetText(635113), 1, 2711, 0, "", 0, 0)
   items(26) = layout.BuildCheckBox(StringTable2.GetText(635158), 1, 2712, 0, "", 0, 0)
   items(136) = layout.BuildCheckBox(StringTable2.GetText(634225), 0, 2717, layout.Position + 22, "", 0, 0)
   items(24) = layout.BuildCheckBox(StringTable2.GetText(634268), 0, 2710, 0, "", 0, 0)
   items(18) = layout.BuildCheckBox(StringTable2.GetText(634313), 0, 2713, 0, "", 0, 0)
   items(251) = layout.BuildCheckBox(StringTable2.GetText(635209), 0, 2741, 0, "", 0, 0)
   items(21) = layout.BuildCheckBox(StringTable2.GetText(634354), 0, 2714, 0, "", 0, 0)

   layout.EndSection()
   ' This positive spacer follows EndSection, so it applies after the two-column checkbox block
   ' closes.
   items(63) = layout.FormatVertSpacer(10)
   items(252) = layout.BuildCheckBox(StringTable2.GetText(634058), 1, 1553, 0, "", 0, 0)

   items(156) = layout.BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)

   items(73) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), _
      9, 2720, 0, 0, 0, "", 0, 0, 0)

   items(157) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)

   ' Here the literals 50 and 260 are passed in geometry positions that other combos fill with
   ' zeros.
   items(259) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(596068), StringTable2.GetText(91440), _
      627, 413, 50, 0, 260, "", 0, 0, 0)

   items(241) = layout.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)

   items(74) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(541395), _
                        0, 3, 207, 0, 0, 0, "", 0, 0, 0)

   ' A second section opens here without an EndSection before the next Push. The indent of 70
   ' applies to the lists built after it.
   layout.NewSection()
   layout.SetIndent(70)
   items(80) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634383), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)
   items(81) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(557020), _
                        7, 244, 901, 0, 0, 0, "", 0, 0, 0)
   items(82) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(557007), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)
   items(83) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634412), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)
   items(84) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(577559), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)
   items(91) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(635266), _
                        9, 132, 38, 0, 0, 0, "", 0, 0, 0)
   ' ResetColumns is followed by a three-value column layout. The lists that follow use it, while
   ' the six lists above were built under the indent alone.
   layout.ResetColumns()
   layout.SetColumnLayout(280, 115, 70)
   items(85) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634443), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)
   items(87) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634468), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)


   items(72) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634493), _
                        5, 244, 901, 0, 0, 0, "", 0, 0, 0)

   items(89) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634516), _
                        1, 132, 38, 0, 0, 0, "", 0, 0, 0)

   items(90) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634543), _
                        2, 132, 38, 0, 0, 0, "", 0, 0, 0)

   ' This last Push comes before the final group of controls, which ends at the scatter plot.
   layout.Push(100, 120)
   items(96) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
   items(75) = layout.BuildCheckBox(StringTable2.GetText(541495), 1, 226, 0, "", 0, 0)
   items(102) = layout.BuildLabelTitle(StringTable2.GetText(541522), 0, 0, 0, 0)

   layout.BeginGroup()

   items(103) = layout.BuildLabelTitle(StringTable2.GetText(541563), 207, 0, 0, 0)

   layout.EndGroup()

   ' The whole items array is passed, together with the slot number one above the slot receiving
   ' the result (32 for 31). The call therefore has access to the array as filled so far.
   items(31) = layout.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart1_71, 32, items, _
                                              2, 0, 0, 1, 1, 0, 0, 0)

   layout.BeginGroup()
   ' The same pattern repeats here with slot 65 passed for a result stored in 64, inside its own
   ' group with 210 in place of 0.
   items(64) = layout.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart2_72, 65, items, _
                                              2, 210, 0, 1, 1, 0, 0, 0)
   layout.EndGroup()

   items(128) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(541604), _
                       1, 141, 259, 0, 0, 0, "", 0, 0, 0)
   items(113) = layout.FormatVertSpacer(15)
   items(76) = layout.BuildCheckBox(StringTable2.GetText(635283), 1, 226, 0, "", 0, 0)

   ' This is the last builder, and it also receives items with slot 95 next to the target slot 94.
   ' Every slot written above is already set when this call runs.
   items(94) = layout.BuildScatterPlot(BRAVATRO.Enums._PlotSubType.ManyGroupsConnected, 95, items, 0, 0, 1, 1)


 End Select

End Sub

End Module
End Namespace
