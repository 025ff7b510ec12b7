' Builds the description of one input form for a numeric page kind. It sets the title, replaces
' the caller's string array, and fills chosen slots of that array with the strings returned by
' builder calls on a single panel object. All visible text comes from ResourceStrings.Lookup with
' numeric ids, so no caption is written here as a literal. Each Case follows the same order: open
' the panel, add the first row and input ranges, add check boxes and list groups, call one
' LabelLayout row helper, then lay out combo boxes in runs. Every call goes through the same
' panel, which is pushed, popped, stored, deactivated and reactivated along the way. Reordering
' calls inside a Case therefore changes the result.
Imports RENLEVO1

''' <summary>
''' Declares no fields, so BuildLayout keeps nothing between calls; its output comes only from its
''' arguments, the panel calls and the resource lookups.
''' </summary>
Module LayoutBuilder
	''' <summary>
	''' All five parameters are ByRef, so the caller sees the new title, lastIndex and items array
	''' afterwards, and every builder call works on the caller's own panel variable. Slot numbers
	''' only have meaning within one kind: slot 90 holds the default check box for 348 but a list
	''' control for 347. A slot that no statement in the chosen Case assigns stays Nothing after the
	''' ReDim, unless a LabelLayout helper that receives items writes it.
	''' </summary>
	Public Sub BuildLayout(ByRef kind As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
		' Handles exactly nine kinds: 340 through 349, except 346. There is no Case Else, so any
		' other value, such as 0 or 346, leaves title, lastIndex, items and panel as the caller
		' passed them; the caller cannot assume the array was resized. The Cases test distinct
		' constants, so the order they are written in (348 first, then 349, 347 and down to 340)
		' has no effect on which one runs.
		Select Case kind
			' Kind 348 reaches slot 186, higher than any other 201-slot kind. It builds three
			' column-arranged groups after its row helper: one of list controls and two of combo
			' boxes.
			Case 348
				' Every handled kind sets the title from the same resource id 596287, so the
				' caption does not depend on kind; a per-kind title would mean editing each Case.
				title = ResourceStrings.Lookup(596287)
				' ReDim items(200) allocates indexes 0 through 200 (201 slots) and discards the
				' array the caller passed in. The highest slot written in this Case is 186, so
				' every assignment fits. A new control at a slot above 200 would raise
				' IndexOutOfRangeException unless lastIndex is raised first. lastIndex always
				' equals the bound used in ReDim.
				lastIndex = 200 : ReDim items(lastIndex)
				' panelHeight is used twice: as the second argument of the opening panel.Add and
				' as the seventh argument of the items(6) list control. Both are 290 today and
				' change together if this value changes.
				Dim panelHeight As Integer = 290
				' The first panel call in every handled Case is Add, made before any control is
				' built. This kind passes four arguments (235, 290, 0, True), while kinds 349, 347
				' and 340 pass three, so Add accepts more than one argument shape.
				panel.Add(235, panelHeight, 0, True)
				' These three labels exist only to build headingText; none of them is read again
				' afterwards.
				Dim groupLabel, responseLabel, comparisonLabel As String
				groupLabel = ResourceStrings.Lookup(752909)
				responseLabel = ResourceStrings.Lookup(752946)
				comparisonLabel = ResourceStrings.Lookup(752981)
				' The labels are joined in the order response, group, comparison, with the string
				' for resource 34324 between each pair. That is not the order they were fetched
				' in. headingText is reassigned further down to hold the items(6) selection, so
				' its value here is used only by the first row.
				Dim headingText As String = responseLabel & ResourceStrings.Lookup(34324) & groupLabel & ResourceStrings.Lookup(34324) & comparisonLabel

				' NormalizeSelection with an empty second argument wraps the first-row text in
				' every handled kind. Slot 1 always holds the BuildRow result, which makes it the
				' one slot filled by the same builder in all nine kinds.
				items(1) = panel.BuildRow(1, 2208, panel.NormalizeSelection(headingText, ""), 230)

				' The two labels share the first numeric argument 500 here (550 in the other
				' kinds) and differ by exactly 20 in the next one. They use -1 and 19 here and in
				' kinds 344 to 341, and -3 and 17 in 349, 347 and 345. Keeping that 20 gap when
				' moving one label keeps the pair matched.
				items(40) = panel.AddLabel(ResourceStrings.Lookup(753004), 500, -1, 0, 1)
				items(41) = panel.AddLabel(ResourceStrings.Lookup(753045), 500, 19, 0, 1)

				' BuildHeading and BuildSubHeading take only a looked-up caption, but their
				' results are stored in items like any input. A heading can therefore be reached
				' through its slot just as a control can.
				items(120) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				' AddListControl takes the button type, a caption, a small integer, two ids, and
				' optionally a selection string and more numbers. Here the selection is empty and
				' the last number is 150. Calls further down omit the trailing arguments entirely,
				' so the method accepts several argument counts.
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 0, 1224, 3529, "", 150)
				items(122) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(121) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				' The Power and Alpha range boxes, with ids 1286/2747 and 311/1029, appear in
				' every kind except 340. Kinds 343 and 342 pass resource 601709 instead of 559426
				' as the Alpha box's second string. A change meant for all kinds has to be
				' repeated in each Case.
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
				items(123) = panel.BuildHeading(ResourceStrings.Lookup(315051))
				' AddRangeBox always receives a _RangeType member, two looked-up strings and two
				' integer ids, in that order. Only the enum member and the ids separate one box
				' from another.
				items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE2, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(2002), 1794, 3533)
				items(124) = panel.BuildSubHeading(ResourceStrings.Lookup(596887))
				' items(4) and items(112) share the first id 339 and differ only in the second
				' (3530 and 3531). Across this kind the second ids of the inputs lie between 3529
				' and 3547, and none of them is used twice.
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.GE0_Accrual, ResourceStrings.Lookup(753086), ResourceStrings.Lookup(20279), 339, 3530)
				items(112) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times_FollowUp, ResourceStrings.Lookup(753123), ResourceStrings.Lookup(9032), 339, 3531)
				items(125) = panel.BuildHeading(ResourceStrings.Lookup(559948))

				items(110) = panel.BuildSubHeading(ResourceStrings.Lookup(284833))
				' AddToolButton takes a _ToolButton member and, here, the number 605. Kind 345
				' passes 583 with the same Survival member, while the StdDev buttons in kinds 344
				' to 341 pass no number at all.
				items(102) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival, 605)

				' Each of the six parts is read once and used only to build the items(6) selection
				' string.
				Dim part1 As String = ResourceStrings.Lookup(753164)
				Dim part2 As String = ResourceStrings.Lookup(753219)
				Dim part3 As String = ResourceStrings.Lookup(753274)
				Dim part4 As String = ResourceStrings.Lookup(753329)
				Dim part5 As String = ResourceStrings.Lookup(753384)
				Dim part6 As String = ResourceStrings.Lookup(753433)
				' The six parts are joined with no separator, unlike the first-row text, which
				' inserts resource 34324 between parts. The result passes through
				' NormalizeSelection before items(6) receives it.
				headingText = panel.NormalizeSelection(part1 & part2 & part3 & part4 & part5 & part6, "")
				' This is the only call in the kind that passes all nine list-control arguments:
				' the integer 2, ids 2207 and 3534, the normalized selection, panelHeight (290)
				' and two zeros.
				items(6) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 2, 2207, 3534, headingText, panelHeight, 0, 0)

				' From here the range boxes come in runs, each followed by a list control that
				' reuses the caption id of the run's last box. The pairs are 753535 for items(31)
				' and items(35), 753645 for items(33) and items(39), 753773 for items(3) and
				' items(37), and 753847 for items(34) and items(36). Changing one caption without
				' its partner breaks that pairing.
				items(30) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(753480), ResourceStrings.Lookup(20279), 938, 3535)
				items(31) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(753535), ResourceStrings.Lookup(622847), 938, 3536)
				' Each of these follow-up list controls passes 0, an id from 2209 to 2212, a
				' second id from the 3537–3545 run, an empty selection, and 120 as the last
				' argument.
				items(35) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(753535), 0, 2209, 3537, "", 120)
				items(32) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(753582), ResourceStrings.Lookup(20279), 938, 3540)
				items(33) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(753645), ResourceStrings.Lookup(589520), 938, 3541)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(753645), 0, 2211, 3542, "", 120)

				' The two Prop01 boxes share first id 346 and the second ids 3543 and 3544; 346 is
				' also the first id of the Prop01 boxes in kind 345.
				items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(753700), ResourceStrings.Lookup(598268), 346, 3543)
				items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(753773), ResourceStrings.Lookup(753838), 346, 3544)
				items(37) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(753773), 0, 2212, 3545, "", 120)

				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.RateRatio, ResourceStrings.Lookup(753847), ResourceStrings.Lookup(598268), 1225, 3538)
				items(36) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(753847), 0, 2210, 3539, "", 120)

				' items(45) is the only combo box in this input section. It repeats the first id
				' 339 passed by the items(4) and items(112) range boxes and ends with 120.
				items(45) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(753900), ResourceStrings.Lookup(20279), 339, 3546, 120)

				items(111) = panel.BuildSubHeading(ResourceStrings.Lookup(753947))
				' The WeibullK box is the only input under its subheading, and its second id 3547
				' is the highest in this kind's 35xx run.
				items(42) = panel.AddRangeBox(PASS_15.Enums._RangeType.WeibullK, ResourceStrings.Lookup(754044), ResourceStrings.Lookup(20279), 2213, 3547)

				' Every handled kind starts its second section with a panel.Add whose second
				' argument is 60. Only the first argument varies: 90 here, and between 80 and 185
				' in the other kinds.
				panel.Add(90, 60)
				items(126) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				' The four check boxes pass ids 1032, 2104, 1450 and 1483 in every handled kind.
				' Only the slot of the 2104 box moves: 161 here, 10 in 349, 162 in 340 and 179
				' elsewhere. The first and last boxes receive a looked-up string as their final
				' argument; the middle two receive a number computed from panel.Indent.
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(608995))

				' panel.Indent is read at the moment of each call, so if Indent is 40 this box
				' receives 60. The box below reads Indent again rather than reusing this value.
				items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)

				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)

				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

				' In every handled kind, the unlabeled combo box is the only control created
				' between Deactivate and Activate. Moving another builder call between these two
				' would put it inside the same bracket.
				panel.Deactivate()

				' Its arguments are an empty caption, resource 20279, ids 371 and 1121, an empty
				' string, two zeros and 205. Its slot is 46 here and in 349, and 112 in the other
				' seven kinds; in those kinds slot 46, when used, holds a list control.
				items(46) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)

				panel.Activate()

				' AddDefaultCheckBox takes no arguments and follows Activate; in 349 and 340 a
				' LoadEntryValues call sits between them. Kinds 348, 349 and 340 store it at slot
				' 90, kind 345 at 91, and the rest at 94.
				items(90) = panel.AddDefaultCheckBox()
				items(127) = panel.BuildHeading(ResourceStrings.Lookup(563854))

				' The group below runs PushState, then SetBounds for the first run of list
				' controls, then StoreState, PopState, SetRange for the second run, and finally
				' RestoreStored. StoreState always comes after the first run and before PopState,
				' so keep these calls in this order when adding controls to either run.
				panel.PushState()

				' SetBounds(86, 60) reuses 60 from the panel.Add that opened this section. The 86
				' reappears as the middle argument of the SetRange for the second run.
				panel.SetBounds(86, 60)

				' Every list control in this group passes 234 and 1040; only the caption and the
				' small integer (4, 3, 0, 3, 3) change. The later column group under the next
				' heading passes 1041 instead.
				items(131) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1040)
				items(132) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)
				items(133) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(599593), 0, 234, 1040)

				items(134) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754101), 3, 234, 1040)
				items(135) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596131), 3, 234, 1040)

				' StoreState is called once, between the first run and PopState, so it sees the
				' panel after the items(131)–items(135) controls have been added.
				panel.StoreState()

				panel.PopState()
				' SetRange(235, 86, 60) keeps 86 and 60 from SetBounds and adds 235, which is also
				' the opening panel.Add's first argument and the value later held in midLeft.
				panel.SetRange(235, 86, 60)
				items(136) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754116), 2, 234, 1040)
				items(137) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754131), 4, 234, 1040)

				' items(140) is created between items(137) and items(138), so the order of
				' creation is not the order of the slot numbers. Any logic that walks the slots in
				' order sees a different sequence from the order in which the panel received the
				' controls.
				items(140) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(94125), 4, 234, 1040)
				items(138) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754146), 2, 234, 1040)
				items(139) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754151), 1, 234, 1040)

				panel.RestoreStored()
				items(129) = panel.BuildHeading(ResourceStrings.Lookup(564143))

				' Kinds 348 and 349 call AddTextBox with two looked-up strings followed by 510, 0
				' and 80. The other kinds call AddTextField with one looked-up string, an empty
				' string and id 1034 before the same 510, 0 and 80.
				items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

				' Only Slot100 = 86 and Slot101 = 14 are set before rowIds goes to AddCompactRow;
				' no other field of rowIds is assigned here.
				Dim rowIds As LabelLayout.ControlIds
				rowIds.Slot100 = 86
				rowIds.Slot101 = 14

				' AddCompactRow receives row id 2226, the ids, the whole items array, the panel
				' and 200. Because it holds both the array and the panel, it can add controls and
				' fill slots that this method never names.
				LabelLayout.AddCompactRow(2226, rowIds, items, panel, 200)
				' This section start passes a third argument of 0 and a second of 160. Kind 340
				' also uses 160 after its row helper; every other kind uses Add(170, 150).
				panel.Add(110, 160, 0)

				' These layout values are named because each is reused several times below.
				' firstTop (60) and secondTop (130) are the second argument of SetBounds and the
				' third of SetRange. boxLeft (62) starts every first run. midLeft (235), rightLeft
				' (430), leftWidth (44) and rightWidth (70) feed the SetRange calls of the second
				' and third runs.
				Dim firstTop As Integer = 60
				Dim secondTop As Integer = 130
				Dim boxLeft As Integer = 62, rightWidth As Integer = 70, leftWidth As Integer = 44
				Dim midLeft As Integer = 235, rightLeft As Integer = 430
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

				' This group has three runs. The first follows SetBounds(boxLeft, firstTop); the
				' second and third each follow a PopState and a SetRange. StoreState comes only
				' after the first run.
				panel.PushState()

				panel.SetBounds(boxLeft, firstTop)

				items(91) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(92) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1041)
				items(93) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(599593), 0, 234, 1041)

				panel.StoreState()

				panel.PopState()
				' midLeft - 20 and leftWidth + 20 give SetRange(215, 64, 60). This run therefore
				' starts 20 lower and spans 20 more than the combo runs below, which pass midLeft
				' and leftWidth unchanged: SetRange(235, 44, 130).
				panel.SetRange(midLeft - 20, leftWidth + 20, firstTop)

				items(94) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754101), 2, 234, 1041)
				items(95) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754116), 1, 234, 1041)
				items(96) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754131), 2, 234, 1041)

				panel.PopState()

				' SetRange(430, 70, 60) uses the same rightLeft and rightWidth as the later combo
				' runs and differs only in its third argument (60 here, 130 there).
				panel.SetRange(rightLeft, rightWidth, firstTop)

				' All three runs of this group pass 234 and 1041, and together they fill slots 91
				' to 99 in order, three per run.
				items(97) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754146), 1, 234, 1041)
				items(98) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595685), 1, 234, 1041)
				items(99) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596131), 2, 234, 1041)

				panel.RestoreStored()

				' In this combo group, SetBounds and both SetRange calls take secondTop (130), and
				' every AddComboBox passes 2774 as its last id.
				items(130) = panel.BuildHeading(ResourceStrings.Lookup(609346))

				panel.PushState()

				panel.SetBounds(boxLeft, secondTop)

				' Each AddComboBox here takes ComboBox2, a caption, a second looked-up string, a
				' per-control id and 2774. The per-control ids 1401, 397, 395, 1848, 1414, 1415
				' and 2214–2225 are all distinct within the group.
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631314), ResourceStrings.Lookup(521218), 1401, 2774)
				items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 2774)
				items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(754165), 395, 2774)
				items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2225, 2774)

				items(166) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599593), ResourceStrings.Lookup(304859), 1848, 2774)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754168), ResourceStrings.Lookup(754175), 2216, 2774)

				panel.StoreState()

				panel.PopState()
				' SetRange(235, 44, 130) uses midLeft and leftWidth as they are, without the 20
				' shift applied to the list group above.
				panel.SetRange(midLeft, leftWidth, secondTop)

				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754180), ResourceStrings.Lookup(754187), 2217, 2774)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596131), ResourceStrings.Lookup(754192), 2218, 2774)
				items(165) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754146), ResourceStrings.Lookup(754197), 2224, 2774)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(652534), ResourceStrings.Lookup(754200), 2219, 2774)
				items(160) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(652231), ResourceStrings.Lookup(652238), 2220, 2774)
				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754205), ResourceStrings.Lookup(754212), 2221, 2774)

				panel.PopState()

				panel.SetRange(rightLeft, rightWidth, secondTop)

				' The third run of this group holds six combos (slots 163, 151, 152, 164, 167,
				' 168). The second run holds six as well, and the first holds six before
				' StoreState.
				items(163) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2222, 2774)

				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754217), ResourceStrings.Lookup(754224), 2215, 2774)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595939), ResourceStrings.Lookup(323875), 2214, 2774)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754151), ResourceStrings.Lookup(754229), 2223, 2774)
				items(167) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754234), ResourceStrings.Lookup(754251), 1414, 2774)
				items(168) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754256), ResourceStrings.Lookup(754273), 1415, 2774)

				panel.RestoreStored()

				' This last group repeats the previous combo group with every slot raised by 20
				' (158 becomes 178, 153 becomes 173, 164 becomes 184) and the same per-control
				' ids. It has no copies of the 1401, 1414 and 1415 combos, and it uses second
				' string 754278 for slot 186 and caption 754283 for slot 176. Keeping the +20
				' offset makes a slot in one group easy to find in the other.
				items(169) = panel.BuildHeading(ResourceStrings.Lookup(610047))
				panel.PushState()
				panel.SetBounds(boxLeft, secondTop)

				items(178) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 2774)
				items(177) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(754165), 395, 2774)
				items(175) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2225, 2774)

				' items(186) has the same caption and id 1848 as items(166) in the previous group,
				' but a different second string, so the two are not interchangeable.
				items(186) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599593), ResourceStrings.Lookup(754278), 1848, 2774)

				items(173) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754168), ResourceStrings.Lookup(754175), 2216, 2774)

				panel.StoreState()

				panel.PopState()
				panel.SetRange(midLeft, leftWidth, secondTop)

				items(174) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754180), ResourceStrings.Lookup(754187), 2217, 2774)
				items(176) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754283), ResourceStrings.Lookup(754192), 2218, 2774)

				items(185) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754146), ResourceStrings.Lookup(754197), 2224, 2774)

				items(179) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(652534), ResourceStrings.Lookup(754200), 2219, 2774)
				items(180) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(652231), ResourceStrings.Lookup(652238), 2220, 2774)

				panel.PopState()
				panel.SetRange(rightLeft, rightWidth, secondTop)

				items(182) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754205), ResourceStrings.Lookup(754212), 2221, 2774)

				items(183) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2222, 2774)

				items(171) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754217), ResourceStrings.Lookup(754224), 2215, 2774)
				items(172) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595939), ResourceStrings.Lookup(323875), 2214, 2774)
				items(184) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754151), ResourceStrings.Lookup(754229), 2223, 2774)

			' Kind 349 needs the largest array: ReDim items(344) gives 345 slots because controls
			' are placed at slots from 305 up to 340. Any new slot above 344 needs lastIndex
			' raised first.
			Case 349
				title = ResourceStrings.Lookup(596287)
				lastIndex = 344 : ReDim items(lastIndex)
				' Add receives (235, 270, True) with no zero before True, unlike the four-argument
				' form kind 348 uses.
				panel.Add(235, 270, True)
				Dim part1, part2, part3, part4, part5 As String
				Dim joinedText As String
				part1 = ResourceStrings.Lookup(754290)
				part2 = ResourceStrings.Lookup(754315)
				part3 = ResourceStrings.Lookup(754352)
				' joinedText is built three times in this kind: here from three parts, then from
				' four, then from five, each time with resource 34324 between parts. Each value is
				' consumed by the next row or list control before it is overwritten. Only this
				' first value passes through NormalizeSelection; the other two go to
				' AddListControl directly.
				joinedText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3
				items(1) = panel.BuildRow(1, 2203, panel.NormalizeSelection(joinedText, ""), 200)
				' The two labels use 550 with -3 and 17, keeping the 20 gap kind 348 has with -1
				' and 19.
				items(88) = panel.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)

				items(34) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 0, 478, 3527, "", 110)
				' Two list controls open this input section: items(7) with ids 478/3527 and last
				' argument 110, and items(48) with ids 2204/3528 and last argument 190.
				items(48) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(651474), 0, 2204, 3528, "", 190)

				items(31) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(32) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
				items(33) = panel.BuildHeading(ResourceStrings.Lookup(315051))

				part1 = ResourceStrings.Lookup(630386)
				part2 = ResourceStrings.Lookup(630435)
				part3 = ResourceStrings.Lookup(630474)
				part4 = ResourceStrings.Lookup(630515)
				joinedText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4
				' Two list controls share caption 652750 and last argument 325, and each heads a
				' run of range boxes. The first (1781/3261) is followed by boxes with second ids
				' 3282, 1064, 3284, 3283, 3288 and 3289; the second (1785/3262) by 1064, 3284,
				' 3285 and 3287. The second ids 1064 and 3284 appear in both runs.
				items(313) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1781, 3261, joinedText, 325)
				' Every NGroup box passes 1794 as its first id and resource 2002 as its second
				' string. The Ratio_Alloc boxes pass 1795 and the Percent boxes 1877, in whichever
				' run they sit.
				items(106) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
				items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
				items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
				items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
				items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

				part1 = ResourceStrings.Lookup(630554)
				part2 = ResourceStrings.Lookup(630593)
				part3 = ResourceStrings.Lookup(630622)
				part4 = ResourceStrings.Lookup(630651)
				part5 = ResourceStrings.Lookup(630680)
				joinedText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5
				items(323) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1785, 3262, joinedText, 325)
				items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
				items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
				items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
				items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

				items(50) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				' hazardSelection is used only by items(124), as its selection string alongside
				' last argument 250. Kind 347 builds the same structure with rateSelection for
				' items(2).
				Dim hazardSelection As String = panel.NormalizeSelection(ResourceStrings.Lookup(754373), "")
				' The HR, RateDiff and RateRatio boxes share first id 938 and, together with the
				' two list controls, use second ids 3519 to 3524. Kind 347 uses the same six ids
				' for its matching controls.
				items(119) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(651627), ResourceStrings.Lookup(20279), 938, 3519)
				items(123) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652832), 0, 2199, 3521, "", 120)
				items(124) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754420), 0, 2191, 3522, hazardSelection, 250)
				items(122) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(652832), ResourceStrings.Lookup(754495), 938, 3520)
				items(120) = panel.AddRangeBox(PASS_15.Enums._RangeType.RateDiff, ResourceStrings.Lookup(754526), ResourceStrings.Lookup(754603), 938, 3523)
				items(121) = panel.AddRangeBox(PASS_15.Enums._RangeType.RateRatio, ResourceStrings.Lookup(652887), ResourceStrings.Lookup(754495), 938, 3524)

				' BuildItemList is called with 10 and then -10, each followed by an AddLabel with
				' a single looked-up string. Kind 347 builds the same four-control pattern at
				' slots 74 to 77.
				items(40) = panel.BuildItemList(10)
				items(305) = panel.AddLabel(ResourceStrings.Lookup(754634))
				items(306) = panel.BuildItemList(-10)
				items(307) = panel.AddLabel(ResourceStrings.Lookup(651975))

				panel.Add(90, 60)
				items(35) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(650895))
				items(10) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
				panel.Deactivate()
				items(46) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()

				' Only Slot106 is set (to 110) before LoadEntryValues receives entryScope with
				' PageKinds.Header, items and panel. Kind 340 calls LoadEntryValues with
				' PageKinds.Summary and no scope argument, so both call shapes are accepted.
				Dim entryScope As LabelLayout.EntryScope
				entryScope.Slot106 = 110
				LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, entryScope, items, panel)

				items(90) = panel.AddDefaultCheckBox()
				items(38) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				panel.PushState()
				' SetBounds(125, 60) places six list controls that pass 234 and 1040. After the
				' options row, the same six captions are built again with 3276 in place of 1040.
				panel.SetBounds(125, 60)
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 5, 234, 1040)
				items(308) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)
				items(145) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564499), 2, 234, 1040)
				items(331) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559760), 1, 234, 1040)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754761), 2, 234, 1040)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653097), 4, 234, 1040)
				items(39) = panel.BuildHeading(ResourceStrings.Lookup(564143))

				items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

				' optionIds sets Slot50 to 59 and Slot51 through Slot55 to 65 through 69. The
				' values jump from 59 to 65 between Slot50 and Slot51, so they cannot all be
				' derived from one start value plus an offset.
				Dim optionIds As LabelLayout.ControlIds
				optionIds.Slot50 = 59
				optionIds.Slot51 = 65
				optionIds.Slot52 = 66
				optionIds.Slot53 = 67
				optionIds.Slot54 = 68
				optionIds.Slot55 = 69
				' AddRowWithOptions, unlike AddStandardRow and AddCompactRow, also takes a
				' LabelStyle member (Setup) nested in ControlIds. Row id 2206 and the number 150
				' sit in the same positions as in the other helpers.
				LabelLayout.AddRowWithOptions(2206, optionIds, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

				' This Add passes True as its third argument, while the matching Add(170, 150) in
				' kinds 347 to 341 passes only two numbers.
				panel.Add(170, 150, True)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.PushState()
				panel.SetBounds(125, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 3276)
				items(310) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 3276)
				items(339) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564499), 1, 234, 3276)
				items(340) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559760), 0, 234, 3276)
				items(311) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754761), 1, 234, 3276)
				items(312) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653097), 1, 234, 3276)

				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				' SetBounds(70, 140) and SetRange(300, 40, 140) share 140 as their last argument.
				' All seven combos before PopState and all four after it pass 1132 as their last
				' id.
				panel.SetBounds(70, 140)
				items(56) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)
				items(58) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559349), 395, 1132)
				items(336) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 1853, 1132)
				items(41) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 1457, 1132)
				items(42) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 1458, 1132)
				items(337) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(296439), 1856, 1132)
				items(338) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564844), ResourceStrings.Lookup(652200), 1857, 1132)

				panel.PopState()
				panel.SetRange(300, 40, 140)
				items(51) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(652231), ResourceStrings.Lookup(652238), 2029, 1132)
				items(52) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(653175), ResourceStrings.Lookup(653182), 2030, 1132)
				items(55) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754798), ResourceStrings.Lookup(754809), 2309, 1132)
				items(53) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(653187), ResourceStrings.Lookup(653194), 2031, 1132)

			' Kind 347 follows the 349 pattern with 201 slots and slots up to 179. It has a single
			' list control, two Int_2to500 boxes and the same rate block, then adds two CR_CV
			' boxes under a subheading.
			Case 347
				title = ResourceStrings.Lookup(596287)
				lastIndex = 200 : ReDim items(lastIndex)
				panel.Add(245, 270, True)

				items(1) = panel.BuildRow(1, 2190, panel.NormalizeSelection(ResourceStrings.Lookup(754818), ""), 240)
				items(88) = panel.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)

				items(134) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 0, 1510, 3516, "", 110)

				items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(132) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)

				items(133) = panel.BuildHeading(ResourceStrings.Lookup(754899))
				' The Int_2to500 boxes pass first ids 513 and 514. Kinds 345 to 341 use the same
				' pair, but with second ids 177 and 178 instead of 3517 and 3518.
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755022), ResourceStrings.Lookup(697757), 513, 3517)
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755091), ResourceStrings.Lookup(755150), 514, 3518)

				items(137) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				items(100) = panel.BuildSubHeading(ResourceStrings.Lookup(652785))

				' rateSelection is computed before the boxes that precede its use and is passed
				' only to items(2), the list control with last argument 250.
				Dim rateSelection As String = panel.NormalizeSelection(ResourceStrings.Lookup(755173), "")
				items(119) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(651627), ResourceStrings.Lookup(37082), 938, 3519)

				items(3) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652832), 0, 2199, 3521, "", 120)
				items(2) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754420), 0, 2191, 3522, rateSelection, 250)

				items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(652832), ResourceStrings.Lookup(611095), 938, 3520)

				items(120) = panel.AddRangeBox(PASS_15.Enums._RangeType.RateDiff, ResourceStrings.Lookup(754526), ResourceStrings.Lookup(37068), 938, 3523)
				items(121) = panel.AddRangeBox(PASS_15.Enums._RangeType.RateRatio, ResourceStrings.Lookup(652887), ResourceStrings.Lookup(589520), 938, 3524)

				items(74) = panel.BuildItemList(10)
				items(75) = panel.AddLabel(ResourceStrings.Lookup(754634))
				items(76) = panel.BuildItemList(-10)
				items(77) = panel.AddLabel(ResourceStrings.Lookup(651975))

				items(101) = panel.BuildSubHeading(ResourceStrings.Lookup(755220))

				' The CR_CV1 and CR_CV2 boxes share first id 510. Their second ids, 3525 and 3526,
				' close this kind's 3516–3526 run, in which every value is used once.
				items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_CV1, ResourceStrings.Lookup(755345), ResourceStrings.Lookup(666976), 510, 3525)
				items(86) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_CV2, ResourceStrings.Lookup(755406), ResourceStrings.Lookup(327322), 510, 3526)

				' The second section opens with Add(125, 60), the only kind using 125 here.
				panel.Add(125, 60)
				items(144) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
				items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				items(94) = panel.AddDefaultCheckBox()
				items(143) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				' This list group has no PushState or SetBounds in front of it, unlike in kinds
				' 348 and 349. All six of its controls pass 234 and 1042.
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1042)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1042)

				items(90) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(684440), 0, 234, 1042)

				items(40) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(755467), 4, 234, 1042)
				items(41) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653097), 2, 234, 1042)
				items(46) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(755502), 3, 234, 1042)
				items(142) = panel.BuildHeading(ResourceStrings.Lookup(564143))

				' AddTextField receives resource 564143, the same one the heading just above uses,
				' as its caption, followed by an empty string and id 1034.
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				' rowKind is 2192 here. Kinds 345, 344, 343, 342 and 341 pass 2184, 2181, 2180,
				' 2182 and 2170 to the same helper. Kind 340 passes the literal 2156 with 200
				' instead of 150.
				Dim rowKind As Integer = 2192

				LabelLayout.AddStandardRow(rowKind, items, panel, 150)
				panel.Add(170, 150)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

				panel.PushState()

				' SetBounds(115, 60) comes before the second list run. A separate PushState and
				' SetBounds(70, 140) come before the first combo run.
				panel.SetBounds(115, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
				items(91) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(684440), 0, 234, 1042)

				items(44) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754761), 3, 234, 1041)
				items(45) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653097), 2, 234, 1041)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(755502), 2, 234, 1041)

				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()

				panel.SetBounds(70, 140)

				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 1132)
				items(161) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(2806), 395, 1132)

				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(755515), ResourceStrings.Lookup(755522), 2201, 1132)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(684440), ResourceStrings.Lookup(230664), 2202, 1132)

				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2171, 1132)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 2177, 1132)

				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 2178, 1132)

				panel.PopState()
				' SetRange(300, 50, 140) keeps the 140 from SetBounds(70, 140). Kind 349 uses the
				' same 300 and 140 with 40 in the middle.
				panel.SetRange(300, 50, 140)

				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(652231), ResourceStrings.Lookup(652238), 2193, 1132)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(653175), ResourceStrings.Lookup(653182), 2194, 1132)

				items(165) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(754798), ResourceStrings.Lookup(2729), 2197, 1132)
				items(166) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(653187), ResourceStrings.Lookup(653194), 2198, 1132)

				items(160) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(755527), ResourceStrings.Lookup(327322), 2195, 1132)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(755538), ResourceStrings.Lookup(755549), 2196, 1132)

			' Kind 345 mirrors 347 in its frame and its check-box and text blocks, but replaces
			' the rate block with a tool button, two Prop01 boxes, an HR box and three list
			' controls. Its input ids lie in 3511–3515.
			Case 345
				title = ResourceStrings.Lookup(596287)
				lastIndex = 200 : ReDim items(lastIndex)
				panel.Add(240, 270, 0, True)
				' BuildRow receives 2 as its first argument instead of 1 and no fourth argument.
				' Kinds 348, 349, 347 and 341 give a fourth argument; 344, 343, 342 and 340 omit
				' it as this kind does.
				items(1) = panel.BuildRow(2, 2183, panel.NormalizeSelection(ResourceStrings.Lookup(755556), ""))
				items(88) = panel.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)
				items(131) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 0, 1510, 2760, "", 110)
				items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(132) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
				items(133) = panel.BuildHeading(ResourceStrings.Lookup(755738))
				items(135) = panel.BuildSubHeading(ResourceStrings.Lookup(755837))
				' The Int_2to500 pair under the first subheading and the K1/M1 pair under the
				' second pass first ids 513/514 and 880/881 and second ids 177/178 and 216/217.
				' Kinds 344 to 341 build the same four controls with these ids.
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755872), ResourceStrings.Lookup(755921), 513, 177)
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755948), ResourceStrings.Lookup(756001), 514, 178)
				items(136) = panel.BuildSubHeading(ResourceStrings.Lookup(756008))
				items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_K1, ResourceStrings.Lookup(756047), ResourceStrings.Lookup(323631), 880, 216)
				items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_M1, ResourceStrings.Lookup(756096), ResourceStrings.Lookup(327203), 881, 217)
				items(137) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				' The tool button passes 583, compared with 605 in kind 348. After it, list
				' controls items(96), items(97) and items(93) share second id 3512; only items(93)
				' gets a selection string (resource 756273), and none of the three passes a final
				' number.
				items(90) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival, 583)
				items(92) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(720139), ResourceStrings.Lookup(598268), 346, 3511)
				items(96) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(720335), 0, 2189, 3512, "")
				items(97) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756149), 0, 2188, 3512, "")
				items(93) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756206), 0, 2186, 3512, ResourceStrings.Lookup(756273))
				items(94) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(720335), ResourceStrings.Lookup(611095), 346, 3513)
				items(95) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(756149), ResourceStrings.Lookup(598268), 1225, 3514)
				items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GE0_LT1_Small, ResourceStrings.Lookup(756288), ResourceStrings.Lookup(37075), 510, 3515)

				panel.Add(90, 60)
				items(144) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
				items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				items(91) = panel.AddDefaultCheckBox()
				items(143) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1042)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1042)
				items(46) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756357), 3, 234, 1042)
				items(40) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596131), 4, 234, 1042)
				items(41) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756372), 1, 234, 1042)
				items(42) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756391), 3, 234, 1042)
				items(142) = panel.BuildHeading(ResourceStrings.Lookup(564143))
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				Dim rowKind As Integer = 2184
				LabelLayout.AddStandardRow(rowKind, items, panel, 150)
				panel.Add(170, 150)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.PushState()
				' columnLeft (80) feeds both SetBounds calls and, as columnLeft - 30 = 50, the
				' middle argument of the SetRange for the second combo run. Changing it moves all
				' three together.
				Dim columnLeft As Integer = 80
				panel.SetBounds(columnLeft, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756357), 2, 234, 1041)
				items(44) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596131), 3, 234, 1041)
				items(45) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756372), 1, 234, 1041)
				items(48) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756408), 3, 234, 1041)
				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				panel.SetBounds(columnLeft, 100)
				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 1132)
				items(161) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(2806), 395, 1132)
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595939), ResourceStrings.Lookup(323875), 430, 1132)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596067), ResourceStrings.Lookup(327533), 431, 1132)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596131), ResourceStrings.Lookup(754192), 2185, 1132)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756391), ResourceStrings.Lookup(632165), 882, 1132)
				panel.PopState()
				' SetRange(270, 50, 100) repeats the 100 from SetBounds(columnLeft, 100). The 270
				' is the same first value kinds 344 to 341 use.
				panel.SetRange(270, columnLeft - 30, 100)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 2177, 1132)
				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 2178, 1132)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756423), ResourceStrings.Lookup(323631), 2175, 1132)
				items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756430), ResourceStrings.Lookup(756437), 2176, 1132)
				items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2172, 1132)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596099), ResourceStrings.Lookup(327538), 2173, 1132)

			' Kind 344 is the base of a family: 343, 342 and 341 repeat its calls and slots nearly
			' line for line. They differ in which control fills slot 7, the items(3) range box, a
			' few captions, and the combo at slot 165, which 341 does not have. A change to the
			' shared parts has to be made in all four Cases.
			Case 344
				title = ResourceStrings.Lookup(596287)
				lastIndex = 200 : ReDim items(lastIndex)
				panel.Add(200, 270, 0, True)
				items(1) = panel.BuildRow(1, 2165, panel.NormalizeSelection(ResourceStrings.Lookup(756442), ""))
				items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -1, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(585514), 550, 19, 0, 1)
				items(134) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				' items(10), with ids 2179/3503 and last argument 250, is the same list control
				' kinds 343, 342 and 341 build. Here it is the only list control in the section,
				' and slot 7 is taken later by a range box.
				items(10) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(651474), 0, 2179, 3503, "", 250)
				items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(132) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
				items(133) = panel.BuildHeading(ResourceStrings.Lookup(755738))
				items(135) = panel.BuildSubHeading(ResourceStrings.Lookup(587469))
				' The StdDev tool button takes no number argument. The same call appears again at
				' slot 180 in the second section of this kind and of 343, 342 and 341.
				items(33) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755872), ResourceStrings.Lookup(756497), 513, 177)
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755948), ResourceStrings.Lookup(622881), 514, 178)
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756518), ResourceStrings.Lookup(618527), 514, 2847)
				items(136) = panel.BuildSubHeading(ResourceStrings.Lookup(678569))
				items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_K1, ResourceStrings.Lookup(756047), ResourceStrings.Lookup(323631), 880, 216)
				items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_M1, ResourceStrings.Lookup(756096), ResourceStrings.Lookup(327203), 881, 217)
				items(35) = panel.BuildSubHeading(ResourceStrings.Lookup(756615))
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756698), ResourceStrings.Lookup(618527), 514, 2847)
				items(137) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				items(180) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				' The range boxes in this section use second ids 3509, 3510, 3507, 3501 and 3502.
				' Of these, 3501 and 3502 recur in kinds 343, 342 and 341, so a second id is not
				' unique to one kind.
				items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(629541), ResourceStrings.Lookup(20279), 361, 3509)
				items(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded_LL, ResourceStrings.Lookup(629604), ResourceStrings.Lookup(323048), 611, 3510)
				items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(756741), ResourceStrings.Lookup(1976), 938, 3507)
				items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(631544), ResourceStrings.Lookup(9032), 336, 3501)
				items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GE0_LT1_Small, ResourceStrings.Lookup(756288), ResourceStrings.Lookup(756802), 510, 3502)

				' Add(80, 60) opens the second section, as it does in 343 and 342.
				panel.Add(80, 60)
				items(144) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
				items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				items(94) = panel.AddDefaultCheckBox()
				items(143) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				' All seven list controls pass 234 and 1042. items(90) is the one with small
				' integer 0, and its caption (756832) reappears at items(91) in the next group.
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1042)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1042)
				items(46) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 3, 234, 1042)
				items(40) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756811), 1, 234, 1042)
				items(41) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 1, 234, 1042)
				items(90) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(42) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756391), 3, 234, 1042)
				items(142) = panel.BuildHeading(ResourceStrings.Lookup(564143))
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				Dim rowKind As Integer = 2181
				LabelLayout.AddStandardRow(rowKind, items, panel, 150)
				panel.Add(170, 150)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.PushState()
				' SetBounds(70, 60) places the second list run. The combo runs then use
				' SetBounds(70, 130) and SetRange(270, 70, 100), so the two combo runs differ in
				' their last argument.
				panel.SetBounds(70, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 2, 234, 1041)
				items(44) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756811), 1, 234, 1041)
				items(45) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 1, 234, 1041)
				items(91) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(48) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756408), 3, 234, 1041)
				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				panel.SetBounds(70, 130)
				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 1132)
				items(161) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(2806), 395, 1132)
				' The combos at slots 165 and 166, with ids 391 and 392, appear only in this kind.
				' Kind 343 has one combo at slot 165 (1399) and kind 342 has one with id 1482.
				items(165) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631348), ResourceStrings.Lookup(631355), 391, 1132)
				items(166) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631360), ResourceStrings.Lookup(631367), 392, 1132)
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631304), ResourceStrings.Lookup(631372), 2167, 1132)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(631375), 2168, 1132)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2171, 1132)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 2177, 1132)
				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 2178, 1132)
				panel.PopState()
				panel.SetRange(270, 70, 100)
				items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(605377), ResourceStrings.Lookup(330300), 2174, 1132)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756423), ResourceStrings.Lookup(323631), 2175, 1132)
				items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756430), ResourceStrings.Lookup(756437), 2176, 1132)
				items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2172, 1132)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596099), ResourceStrings.Lookup(327538), 2173, 1132)
				items(160) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(616351), ResourceStrings.Lookup(756841), 2169, 1132)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756391), ResourceStrings.Lookup(632165), 882, 1132)

			' Kind 343 differs from 344 in several places. Slot 7 holds a list control (1219/3505)
			' next to items(10). The Alpha box takes second string 601709. items(3) passes
			' 162/3506 and there is no items(7) range box. Slots 40 and 44 use caption 756846. A
			' single combo sits at slot 165 (1399).
			Case 343
				title = ResourceStrings.Lookup(596287)
				lastIndex = 200 : ReDim items(lastIndex)
				panel.Add(220, 270, 0, True)
				items(1) = panel.BuildRow(1, 2165, panel.NormalizeSelection(ResourceStrings.Lookup(756442), ""))
				items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -1, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(585514), 550, 19, 0, 1)
				items(134) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564938), 0, 1219, 3505, "", 110)
				items(10) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(651474), 0, 2179, 3503, "", 250)
				items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(132) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(601709), 311, 1029)
				items(133) = panel.BuildHeading(ResourceStrings.Lookup(755738))
				items(135) = panel.BuildSubHeading(ResourceStrings.Lookup(587469))
				items(33) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755872), ResourceStrings.Lookup(756497), 513, 177)
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755948), ResourceStrings.Lookup(622881), 514, 178)
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756518), ResourceStrings.Lookup(618527), 514, 2847)
				items(136) = panel.BuildSubHeading(ResourceStrings.Lookup(678569))
				items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_K1, ResourceStrings.Lookup(756047), ResourceStrings.Lookup(323631), 880, 216)
				items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_M1, ResourceStrings.Lookup(756096), ResourceStrings.Lookup(327203), 881, 217)
				items(35) = panel.BuildSubHeading(ResourceStrings.Lookup(756615))
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756698), ResourceStrings.Lookup(618527), 514, 2847)
				items(137) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				items(180) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				' items(3) uses first id 162 here and in 342, where kind 344 uses 361. The second
				' id, 3506 here and 270 in 342, is what separates the two kinds.
				items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(632403), ResourceStrings.Lookup(20279), 162, 3506)
				items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(756741), ResourceStrings.Lookup(9032), 938, 3507)
				items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(631544), ResourceStrings.Lookup(9032), 336, 3501)
				items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GE0_LT1_Small, ResourceStrings.Lookup(756288), ResourceStrings.Lookup(683409), 510, 3502)

				panel.Add(80, 60)
				items(144) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
				items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				items(94) = panel.AddDefaultCheckBox()
				items(143) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1042)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1042)
				items(46) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 3, 234, 1042)
				items(40) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756846), 2, 234, 1042)
				items(41) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1042)
				items(90) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(42) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756391), 3, 234, 1042)
				items(142) = panel.BuildHeading(ResourceStrings.Lookup(564143))
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				Dim rowKind As Integer = 2180
				LabelLayout.AddStandardRow(rowKind, items, panel, 150)
				panel.Add(170, 150)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.PushState()
				panel.SetBounds(70, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 2, 234, 1041)
				items(44) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756846), 1, 234, 1041)
				items(45) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 1, 234, 1041)
				items(91) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(48) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756408), 3, 234, 1041)
				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				panel.SetBounds(70, 130)
				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 1132)
				items(161) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(2806), 395, 1132)
				items(165) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(632114), ResourceStrings.Lookup(632136), 1399, 1132)
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631304), ResourceStrings.Lookup(631372), 2167, 1132)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(631375), 2168, 1132)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2171, 1132)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 2177, 1132)
				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 2178, 1132)
				panel.PopState()
				panel.SetRange(270, 70, 100)
				items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(605377), ResourceStrings.Lookup(330300), 2174, 1132)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756423), ResourceStrings.Lookup(323631), 2175, 1132)
				items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756430), ResourceStrings.Lookup(756437), 2176, 1132)
				items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2172, 1132)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596099), ResourceStrings.Lookup(327538), 2173, 1132)
				items(160) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(616351), ResourceStrings.Lookup(756841), 2169, 1132)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756391), ResourceStrings.Lookup(632165), 882, 1132)

			' Kind 342 matches 343 except for these points. items(7) uses second id 3504 instead
			' of 3505. items(3) uses resource 565105 with second id 270. items(118) uses resource
			' 20279 and id 3508. Slots 40 and 44 use caption 756859. rowKind is 2182. The slot-165
			' combo uses 633172 and id 1482.
			Case 342
				title = ResourceStrings.Lookup(596287)
				lastIndex = 200 : ReDim items(lastIndex)
				panel.Add(220, 270, 0, True)
				items(1) = panel.BuildRow(1, 2165, panel.NormalizeSelection(ResourceStrings.Lookup(756442), ""))
				items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -1, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(585514), 550, 19, 0, 1)
				items(134) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564938), 0, 1219, 3504, "", 110)
				items(10) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(651474), 0, 2179, 3503, "", 250)
				items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(132) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(601709), 311, 1029)
				items(133) = panel.BuildHeading(ResourceStrings.Lookup(755738))
				items(135) = panel.BuildSubHeading(ResourceStrings.Lookup(587469))
				items(33) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755872), ResourceStrings.Lookup(756497), 513, 177)
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755948), ResourceStrings.Lookup(622881), 514, 178)
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756518), ResourceStrings.Lookup(618527), 514, 2847)
				items(136) = panel.BuildSubHeading(ResourceStrings.Lookup(678569))
				items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_K1, ResourceStrings.Lookup(756047), ResourceStrings.Lookup(323631), 880, 216)
				items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_M1, ResourceStrings.Lookup(756096), ResourceStrings.Lookup(327203), 881, 217)
				items(35) = panel.BuildSubHeading(ResourceStrings.Lookup(756615))
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756698), ResourceStrings.Lookup(618527), 514, 2847)
				items(137) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				items(180) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(565105), ResourceStrings.Lookup(20279), 162, 270)
				items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(756741), ResourceStrings.Lookup(20279), 938, 3508)
				items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(631544), ResourceStrings.Lookup(9032), 336, 3501)
				items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GE0_LT1_Small, ResourceStrings.Lookup(756288), ResourceStrings.Lookup(683409), 510, 3502)

				panel.Add(80, 60)
				items(144) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
				items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				items(94) = panel.AddDefaultCheckBox()
				items(143) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1042)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1042)
				items(46) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 3, 234, 1042)
				items(40) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756859), 2, 234, 1042)
				items(41) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1042)
				items(90) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(42) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756391), 3, 234, 1042)
				items(142) = panel.BuildHeading(ResourceStrings.Lookup(564143))
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				Dim rowKind As Integer = 2182
				LabelLayout.AddStandardRow(rowKind, items, panel, 150)
				panel.Add(170, 150)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.PushState()
				panel.SetBounds(70, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 2, 234, 1041)
				items(44) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756859), 1, 234, 1041)
				items(45) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 1, 234, 1041)
				items(91) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(48) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756408), 3, 234, 1041)
				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				panel.SetBounds(70, 130)
				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 1132)
				items(161) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(2806), 395, 1132)
				items(165) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(633172), ResourceStrings.Lookup(633181), 1482, 1132)
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631304), ResourceStrings.Lookup(631372), 2167, 1132)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(631375), 2168, 1132)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2171, 1132)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 2177, 1132)
				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 2178, 1132)
				panel.PopState()
				panel.SetRange(270, 70, 100)
				items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(605377), ResourceStrings.Lookup(330300), 2174, 1132)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756423), ResourceStrings.Lookup(323631), 2175, 1132)
				items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756430), ResourceStrings.Lookup(756437), 2176, 1132)
				items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2172, 1132)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596099), ResourceStrings.Lookup(327538), 2173, 1132)
				items(160) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(616351), ResourceStrings.Lookup(756841), 2169, 1132)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756391), ResourceStrings.Lookup(632165), 882, 1132)

			' Kind 341 departs further from 344. items(7) is a list control with its own selection
			' string (757018) and last argument 175, and BuildRow gets 180. There is only one
			' CR_COV box, under the second subheading. items(119) adds a list control after
			' items(118). The combo runs use SetBounds(70, 100), and there is no slot-165 combo.
			Case 341
				title = ResourceStrings.Lookup(596287)
				lastIndex = 200 : ReDim items(lastIndex)
				panel.Add(205, 270, 0, True)
				items(1) = panel.BuildRow(1, 2165, panel.NormalizeSelection(ResourceStrings.Lookup(756874), ""), 180)
				items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -1, 0, 1)
				items(89) = panel.AddLabel(ResourceStrings.Lookup(585514), 550, 19, 0, 1)
				items(134) = panel.BuildHeading(ResourceStrings.Lookup(229646))
				items(7) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756961), 0, 2166, 2846, ResourceStrings.Lookup(757018), 175)
				items(10) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(651474), 0, 2179, 3503, "", 250)
				items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
				items(132) = panel.BuildHeading(ResourceStrings.Lookup(559360))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
				items(133) = panel.BuildHeading(ResourceStrings.Lookup(755738))
				items(135) = panel.BuildSubHeading(ResourceStrings.Lookup(587469))
				items(33) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755872), ResourceStrings.Lookup(756497), 513, 177)
				items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500, ResourceStrings.Lookup(755948), ResourceStrings.Lookup(622881), 514, 178)
				items(136) = panel.BuildSubHeading(ResourceStrings.Lookup(678569))
				items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_K1, ResourceStrings.Lookup(756047), ResourceStrings.Lookup(323631), 880, 216)
				items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Int_2to500_M1, ResourceStrings.Lookup(756096), ResourceStrings.Lookup(327203), 881, 217)
				items(35) = panel.BuildSubHeading(ResourceStrings.Lookup(756615))
				items(34) = panel.AddRangeBox(PASS_15.Enums._RangeType.CR_COV, ResourceStrings.Lookup(756698), ResourceStrings.Lookup(618527), 514, 2847)
				items(137) = panel.BuildHeading(ResourceStrings.Lookup(559948))
				items(180) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
				items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(756741), ResourceStrings.Lookup(20279), 938, 3500)
				' items(119) reuses the caption of items(118) (resource 756741), pairing a list
				' control with the range box just before it. Kind 348 pairs its range boxes and
				' list controls the same way.
				items(119) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756741), 1, 1789, 3266, "", 105)
				items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(631544), ResourceStrings.Lookup(9032), 336, 3501)
				items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GE0_LT1_Small, ResourceStrings.Lookup(756288), ResourceStrings.Lookup(683409), 510, 3502)

				panel.Add(90, 60)
				items(144) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
				items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				items(94) = panel.AddDefaultCheckBox()
				items(143) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1042)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1042)
				items(46) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 3, 234, 1042)
				items(40) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757041), 2, 234, 1042)
				items(41) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757062), 2, 234, 1042)
				items(90) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(42) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756391), 3, 234, 1042)
				items(142) = panel.BuildHeading(ResourceStrings.Lookup(564143))
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				Dim rowKind As Integer = 2170
				LabelLayout.AddStandardRow(rowKind, items, panel, 150)
				panel.Add(170, 150)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.PushState()
				panel.SetBounds(70, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
				items(39) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
				items(43) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(616351), 2, 234, 1041)
				items(44) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757041), 1, 234, 1041)
				items(45) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757062), 1, 234, 1041)
				items(91) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756832), 0, 234, 1042)
				items(48) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(756408), 3, 234, 1041)
				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				panel.SetBounds(70, 100)
				items(162) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(754158), 397, 1132)
				items(161) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(2806), 395, 1132)
				' items(150) and items(151) take the slot-40 and slot-41 captions (757041,
				' 757062), where kinds 344 to 342 use 631304 and 631309 for the same ids 2167 and
				' 2168.
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(757041), ResourceStrings.Lookup(631372), 2167, 1132)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(757062), ResourceStrings.Lookup(631375), 2168, 1132)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 2171, 1132)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 2177, 1132)
				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 2178, 1132)
				panel.PopState()
				panel.SetRange(270, 70, 100)
				items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(605377), ResourceStrings.Lookup(330300), 2174, 1132)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756423), ResourceStrings.Lookup(323631), 2175, 1132)
				items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756430), ResourceStrings.Lookup(756437), 2176, 1132)
				items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(595971), ResourceStrings.Lookup(327203), 2172, 1132)
				items(159) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(596099), ResourceStrings.Lookup(327538), 2173, 1132)
				items(160) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(616351), ResourceStrings.Lookup(756841), 2169, 1132)
				items(164) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(756391), ResourceStrings.Lookup(632165), 882, 1132)

			' Kind 340 has its own shape. It has 310 slots (ReDim items(309)) and headings at
			' slots 289 to 304. It has five range boxes of types Pcnt_GT0_LT100_Large,
			' CL_GT0_LT100_Large, Pcnt_GT0_LT100_Small and N_GE4_100s, and no Power/Alpha pair.
			' Its two list groups are placed by SetBounds alone.
			Case 340
				title = ResourceStrings.Lookup(596287)
				lastIndex = 309 : ReDim items(lastIndex)
				panel.Add(190, 270, True)
				items(1) = panel.BuildRow(1, 2155, panel.NormalizeSelection(ResourceStrings.Lookup(757077), ""))
				items(304) = panel.BuildHeading(ResourceStrings.Lookup(757114))
				items(306) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631745), 0, 2154, 2854, "", 230)
				items(291) = panel.BuildHeading(ResourceStrings.Lookup(757149))
				' Each range box here follows its own BuildHeading, so headings and inputs
				' alternate one to one. The three _Large boxes share ids 2162 and 24081 and differ
				' only in caption and second id (2850, 2851, 2853). Together with 2849, 2852 and
				' the 2854 list control, every id from 2849 to 2854 is used.
				items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Pcnt_GT0_LT100_Large, ResourceStrings.Lookup(757224), ResourceStrings.Lookup(24081), 2162, 2850)
				items(290) = panel.BuildHeading(ResourceStrings.Lookup(757279))
				items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Pcnt_GT0_LT100_Large, ResourceStrings.Lookup(757409), ResourceStrings.Lookup(24081), 2162, 2851)
				items(292) = panel.BuildHeading(ResourceStrings.Lookup(757464))
				items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL_GT0_LT100_Large, ResourceStrings.Lookup(757620), ResourceStrings.Lookup(24081), 2162, 2853)
				items(289) = panel.BuildHeading(ResourceStrings.Lookup(757677))
				items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Pcnt_GT0_LT100_Small, ResourceStrings.Lookup(757847), ResourceStrings.Lookup(325129), 2163, 2849)
				items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
				items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE4_100s, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(323707), 309, 2852)

				' Add(185, 60) opens the second section with the largest first argument of any
				' kind, keeping the shared second argument 60.
				panel.Add(185, 60)
				items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
				items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
				items(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
				items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
				items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
				panel.Deactivate()
				items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)
				panel.Activate()
				' LoadEntryValues runs between Activate and AddDefaultCheckBox, the same position
				' it takes in kind 349, but here with PageKinds.Summary and no scope structure.
				LabelLayout.LoadEntryValues(Layouts.PageKinds.Summary, items, panel)
				items(90) = panel.AddDefaultCheckBox()
				items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
				' SetBounds(145, 60) is called with no PushState before it, and the same values
				' are set again before the next list group. Both three-control groups therefore
				' receive identical bounds calls.
				panel.SetBounds(145, 60)
				items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 1, 234, 1040)
				items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757902), 1, 234, 1040)
				items(26) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757933), 1, 234, 1040)
				items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
				items(13) = panel.AddTextField(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
				' The row helper receives the literal 2156 and 200. The panel.Add(170, 160) that
				' follows matches the 160 kind 348 uses after its compact row; the other kinds use
				' 150.
				LabelLayout.AddStandardRow(2156, items, panel, 200)
				panel.Add(170, 160)
				items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
				panel.SetBounds(145, 60)
				items(21) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 1, 234, 1041)
				items(29) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757966), 1, 234, 1040)
				items(30) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(757933), 1, 234, 1040)
				items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
				panel.PushState()
				' SetBounds(120, 140) and SetRange(305, 165, 140) share 140 as their last
				' argument. Three combos go in each run, all passing 1132 as their last id.
				panel.SetBounds(120, 140)
				items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717603), ResourceStrings.Lookup(758001), 2158, 1132)
				items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(319997), 1506, 1132)
				items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717391), ResourceStrings.Lookup(758038), 2157, 1132)
				panel.PopState()
				panel.SetRange(305, 165, 140)
				items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(757933), ResourceStrings.Lookup(758043), 2159, 1132)
				items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(758050), ResourceStrings.Lookup(758083), 2160, 1132)
				items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(758088), ResourceStrings.Lookup(633099), 2161, 1132)
		End Select
	End Sub

End Module
