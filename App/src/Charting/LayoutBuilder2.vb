' Fills one dialog's table of control definitions, picked by a numeric code, by driving a
' layout-state object through a fixed sequence of builder calls. BuildControls checks the code,
' sets a lookup text and an upper bound, and reallocates the string array to that bound. It then
' stores each builder's result at a hand-picked slot. The layout state j runs through every call:
' Push, group, column and section calls bracket the controls, and many offsets are computed from
' j.Position when they are read, so the order of calls decides each value. All visible text comes
' from StringTable2 by numeric key.
Namespace Charting
Module LayoutBuilder2
	''' <summary>
	''' All five arguments are ByRef, so the caller sees the text placed in e, the bound in g, the
	''' reallocated array in i and whatever state the builder calls leave in j. When d is anything
	''' other than 158, no case matches and none of the arguments is touched, so the caller keeps
	''' its previous array and values.
	''' </summary>
	Public Sub BuildControls( _
		ByRef d As Integer, _
		ByRef e As String, _
		ByRef g As Integer, _
		ByRef i() As String, _
		ByRef j As ButtonFactory.LayoutState _
	)
		Select Case d
			' Case 158 is the only layout handled here. Its statements run strictly in order and
			' write into i at chosen indices rather than sequentially, so every index used must
			' stay within 0 to g.
			Case 158
				e = StringTable2.GetText(597619)
				' g is set before ReDim because it also serves as the array's upper bound. ReDim
				' i(360) gives 361 slots, indexed 0 to 360, and drops any earlier contents, so any
				' slot not assigned below stays Nothing. The highest slot assigned in this case is
				' 357, so an index past 360 would throw.
				g = 360
				ReDim i(g)
				j.Push(105, 460, True)
				' Every heading in this case passes its text key followed by three zeros, while
				' subheadings take one more numeric argument.
				i(6) = j.BuildHeading( _
					StringTable2.GetText(527551), _
					0, _
					0, _
					0)
				' The three multi-line variable boxes differ in their first two numbers, 221/0,
				' 220/3 and 219/3. Only the last one supplies a non-empty trailing text key.
				i(204) = j.BuildVarTextBox( _
								BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine, _
								StringTable2.GetText(36973), _
								StringTable2.GetText(539593), _
								221, _
								0, _
								460, _
								0, _
								0, _
								"", _
								0, _
								0 _
								)
				i(205) = j.BuildVarTextBox( _
								BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine, _
								StringTable2.GetText(594311), _
								StringTable2.GetText(585529), _
								220, _
								3, _
								0, _
								0, _
								0, _
								"", _
								0, _
								0 _
								)
				i(247) = j.BuildVarTextBox( _
								BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine, _
								StringTable2.GetText(594336), _
								StringTable2.GetText(594369), _
								219, _
								3, _
								0, _
								0, _
								0, _
								StringTable2.GetText(594496), _
								0, _
								0 _
								)

				' nRTab and nRW are shared by the two lists in slots 315 and 314, so both receive
				' the same pair, 140 and 168, after their own numbers.
				Const nRTab As Integer = 140
				Const nRW As Integer = 168
				Dim sR As String = StringTable2.GetText(594525)

				' sRTxt is built from a leading text, one copy of sR, a second text and then
				' twelve more copies of sR. Changing that count changes the string handed to the
				' list in slot 315; the list in slot 314 gets an empty string instead.
				Dim sRTxt As String = StringTable2.GetText(5584) + _
				sR + StringTable2.GetText(512244) + sR + sR + _
				sR + sR + sR + sR + _
				sR + sR + sR + sR + _
				sR + sR

				i(315) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(594536), _
								0, _
								1376, _
								214, _
								250, _
								nRTab, _
								nRW, _
								sRTxt, _
								0, _
								0, _
								0 _
								)
				i(314) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(594585), _
								0, _
								1377, _
								213, _
								160, _
								nRTab, _
								nRW, _
								"", _
								0, _
								0, _
								0 _
								)
				' The second text key here, 539869, is reused by the output box in slot 261 near
				' the end of the case.
				i(206) = j.BuildSingleVarBox( _
								BRAVATRO.Enums._ButtonType.TextBoxSingleVar, _
								StringTable2.GetText(594634), _
								StringTable2.GetText(539869), _
								224, _
								240, _
								0, _
								0, _
								"", _
								0, _
								0, _
								0 _
								)
				' FormatVertSpacer returns an entry that is stored in the array like any control,
				' here in slot 7, so spacing is part of the same indexed table.
				i(7) = j.FormatVertSpacer(3)
				i(322) = j.BuildHeading( _
							StringTable2.GetText(594651), _
							0, _
							0, _
							0)
				Dim sCCl As String
				sCCl = _
					StringTable2.GetText(594684)

				' sRxnCls is five copies of sCCl followed by one more text, and it is passed to
				' the list in slot 243 together with nRxnWd and nRxnTab.
				Dim sRxnCls As String = sCCl + sCCl + sCCl + sCCl + sCCl + _
				StringTable2.GetText(594707)

				' nRxnTab and nRxnWd are reused after the list. The combo in slot 244 is placed at
				' j.Position + 60 + 150 + 110, for example 335 when Position is 15, and both
				' scroll boxes take nRxnTab.
				Dim nRxnTab As Integer = 60
				Dim nRxnWd As Integer = 150

				i(243) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(594736), _
								0, _
								1371, _
								203, _
								nRxnWd, _
								0, _
								nRxnTab, _
								sRxnCls, _
								0, _
								0, _
								0 _
								)

				' BeginGroup and EndGroup bracket the combo in slot 244 and the action command in
				' slot 33. The combo's position argument is evaluated when the call is made, after
				' BeginGroup has run.
				j.BeginGroup()
				i(244) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(594749), _
						StringTable2.GetText(20294), _
						1373, _
						1523, _
						50, _
						(j.Position + nRxnTab + nRxnWd + 110), _
						220, _
						"", _
						0, _
						0, _
						0 _
						)

				' Only the text key depends on ReportSettings.OutputMode. A mode of 0 selects one
				' key and any other value selects the other; the slot, 33, and every remaining
				' argument are identical in both branches.
				If ReportSettings.OutputMode = 0 Then
					i(33) = j.FormatActionCommand( _
						StringTable2.GetText(132502), _
						409, _
						567, _
						0, _
						60, _
						0, _
						0 _
						)
				Else
					i(33) = j.FormatActionCommand( _
						StringTable2.GetText(28138), _
						409, _
						567, _
						0, _
						60, _
						0, _
						0 _
						)
				End If

				j.EndGroup()

				' Both scroll boxes read j.Position at call time, so each uses whatever Position
				' the previous call left. They differ only in their text key, one number, and
				' their twelfth argument: 0 for slot 245 and 1 for slot 30.
				i(245) = j.BuildScrollTextBox( _
					BRAVATRO.Enums._ButtonType.TextBoxScroll, _
					StringTable2.GetText(89021), _
					"", _
					1498, _
					9, _
					530, _
					j.Position, _
					nRxnTab, _
					"", _
					0, _
					0, _
					0, _
					1 _
					)
				i(30) = j.BuildScrollTextBox( _
					BRAVATRO.Enums._ButtonType.TextBoxScroll, _
					StringTable2.GetText(317775), _
					"", _
					408, _
					9, _
					530, _
					j.Position, _
					nRxnTab, _
					"", _
					0, _
					0, _
					1, _
					1 _
					)

				' The check box in slot 208 sits outside any group, between the scroll boxes and
				' the single-command group that follows.
				i(208) = j.BuildCheckBox(StringTable2.GetText(573120), 0, 218, 0, "", 0, 0)

				j.BeginGroup()

				i(246) = j.FormatActionCommand( _
					StringTable2.GetText(594810), 200, 362, 0, 0, 0, 0)

				j.EndGroup()

				j.Push(170, 100, True)
				i(332) = j.BuildHeading( _
					StringTable2.GetText(597740), _
					0, _
					0, _
					0)

				' nDA100T goes directly to the list in slot 43 and, reduced by 10 to 175, to the
				' combos in slots 48 and 50. nCTabW is the shared 100 given to all five combos in
				' this block.
				Dim nDA100Tab As Integer = 110
				Dim nDA100T As Integer = 185
				Dim nCTabW As Integer = 100

				i(334) = j.BuildSubHeading( _
					StringTable2.GetText(597791), _
					0, _
					0, _
					0, _
					0 _
					)

				i(43) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(597818), _
								0, _
								1382, _
								415, _
								130, _
								0, _
								nDA100T, _
								StringTable2.GetText(597871), _
								0, _
								0, _
								0 _
								)

				' nDA100TabByTab is captured once, right after the list in slot 43 is built, so
				' the combos in slots 48 and 50 get the same position argument. If a builder call
				' advances j.Position, reading it separately for each combo would give the second
				' combo a different value.
				Dim nDA100TabByTab As Integer = j.Position + 10

				i(48) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(597886), _
						StringTable2.GetText(597935), _
						655, _
						417, _
						nCTabW, _
						nDA100TabByTab, _
						(nDA100T - 10), _
						"", _
						0, _
						0, _
						0 _
						)

				i(50) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(597946), _
						StringTable2.GetText(597995), _
						655, _
						418, _
						nCTabW, _
						nDA100TabByTab, _
						(nDA100T - 10), _
						"", _
						0, _
						0, _
						0 _
						)

				i(66) = j.BuildSubHeading( _
					StringTable2.GetText(598006), _
					0, _
					0, _
					0, _
					0 _
					)

				i(52) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(598031), _
						StringTable2.GetText(598066), _
						658, _
						419, _
						nCTabW, _
						0, _
						123, _
						"", _
						0, _
						0, _
						0 _
						)

				i(333) = j.BuildSubHeading( _
					StringTable2.GetText(598079), _
					0, _
					0, _
					0, _
					0 _
					)

				i(45) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(598118), _
						StringTable2.GetText(598211), _
						55, _
						420, _
						nCTabW, _
						0, _
						298, _
						"", _
						0, _
						0, _
						0 _
						)

				i(46) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(598222), _
						StringTable2.GetText(90925), _
						1383, _
						421, _
						nCTabW, _
						0, _
						155, _
						"", _
						0, _
						0, _
						0 _
						)

				j.Push(224, 300, -2)

				i(347) = j.BuildHeading( _
					StringTable2.GetText(594889), _
					0, _
					0, _
					0)

				' nOptTab and nOptW are shared by the three option combos. They are reused for the
				' label in slot 29, which is placed 222 past the current position (90 + 130 + 2),
				' for example 242 when Position is 20.
				Dim nOptTab As Integer = 90
				Dim nOptW As Integer = 130

				i(207) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(594946), _
						StringTable2.GetText(542504), _
						9, _
						411, _
						nOptTab, _
						0, _
						nOptW, _
						"", _
						0, _
						0, _
						0 _
						)

				i(100) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(549768), _
						StringTable2.GetText(543783), _
						9, _
						1552, _
						nOptTab, _
						0, _
						nOptW, _
						"", _
						0, _
						0, _
						0 _
						)

				i(28) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(548435), _
						StringTable2.GetText(5746), _
						1602, _
						412, _
						nOptTab, _
						0, _
						nOptW, _
						"", _
						0, _
						0, _
						0 _
						)

				j.BeginGroup()

				i(29) = j.BuildLabel(StringTable2.GetText(29083), _
					(j.Position + nOptTab + nOptW + 2), _
					0, _
					0, _
					0)
				j.EndGroup()

				i(325) = j.BuildHeading( _
					StringTable2.GetText(540276), _
					0, _
					0, _
					0)

				' nClxn is given to the three subheadings of the column that follows. nCSp is
				' reused by the five action commands in slots 10, 13, 12, 16 and 18.
				Const nClxn As Integer = 160
				Const nCS As Integer = 143
				Const nCSp As Integer = 140

				' nT1 starts 156 past j.Position, and nT2 and nT3 follow at steps of nCS. When
				' Position is 20 this gives 176, 319 and 462.
				Dim nT1 As Integer = (j.Position + nCS + 13)
				Dim nT2 As Integer = (nT1 + nCS)
				Dim nT3 As Integer = (nT2 + nCS)

				j.StartColumn()

				i(348) = j.BuildSubHeading( _
					StringTable2.GetText(594971), _
					nClxn, _
					0, _
					0, _
					0)

				' nTitleMain records j.Position plus 10 right after the column's first subheading.
				' After EndSection the code assigns it back to j.Position, so the heading in slot
				' 336 starts from this saved value rather than from where the three columns ended.
				Dim nTitleMain As Integer = j.Position + 10

				i(257) = j.BuildCheckBox(StringTable2.GetText(529888), _
						1, _
						370, _
						0, _
						"", _
						0, _
						0)
				i(212) = j.BuildCheckBox(StringTable2.GetText(530324), _
						1, _
						371, _
						0, _
						"", _
						0, _
						0)
				i(213) = j.BuildCheckBox(StringTable2.GetText(580600), _
						0, _
						372, _
						0, _
						"", _
						0, _
						0)
				i(116) = j.BuildCheckBox(StringTable2.GetText(598271), _
						1, _
						399, _
						0, _
						"", _
						0, _
						0)
				i(119) = j.BuildCheckBox(StringTable2.GetText(598322), _
						1, _
						400, _
						0, _
						"", _
						0, _
						0)
				i(350) = j.BuildSubHeading( _
					StringTable2.GetText(566644), _
					nClxn, _
					0, _
					0, _
					0)

				i(214) = j.BuildCheckBox(StringTable2.GetText(598367), _
						1, _
						373, _
						0, _
						"", _
						0, _
						0)
				' Slots 214 and 67 pass the same third argument, 373, and slots 215 and 68 both
				' pass 375, so each pair shares that value while keeping separate slots.
				i(67) = j.BuildCheckBox(StringTable2.GetText(598412), _
						1, _
						373, _
						0, _
						"", _
						0, _
						0)
				i(215) = j.BuildCheckBox(StringTable2.GetText(598459), _
						1, _
						375, _
						0, _
						"", _
						0, _
						0)
				i(68) = j.BuildCheckBox(StringTable2.GetText(598498), _
						1, _
						375, _
						0, _
						"", _
						0, _
						0)

				i(242) = j.BuildCheckBox(StringTable2.GetText(595064), _
						1, _
						422, _
						0, _
						"", _
						0, _
						0)

				' This check box, like the one in slot 113 later, passes a non-empty trailing text
				' key. The two spacers around the next subheading are both given -4.
				i(201) = j.BuildCheckBox(StringTable2.GetText(598539), _
						0, _
						1592, _
						0, _
						StringTable2.GetText(595134), _
						0, _
						0)
				i(70) = j.FormatVertSpacer(-4)

				i(351) = j.BuildSubHeading( _
						StringTable2.GetText(336224), _
						nClxn, _
						0, _
						0, _
						0)
				i(71) = j.FormatVertSpacer(-4)

				i(216) = j.BuildCheckBox(StringTable2.GetText(595207), _
						0, _
						376, _
						0, _
						"", _
						0, _
						0)
				i(288) = j.BuildCheckBox(StringTable2.GetText(595234), _
						0, _
						377, _
						0, _
						"", _
						0, _
						0)

				j.EndColumn()

				' SetNextPosition gets j.Position plus 180 before NextColumn, and the same step of
				' 180 is repeated before the third column. Each column's offset therefore follows
				' from the Position current at that call.
				j.SetNextPosition(j.Position + 180)

				j.NextColumn()

				' nT2A (180), and later nT3A (208), are passed as the second argument to every
				' subheading of the second and third columns respectively.
				Const nT2A As Integer = 180

				i(352) = j.BuildSubHeading( _
						StringTable2.GetText(549691), _
						nT2A, _
						0, _
						0, _
						0)

				i(258) = j.BuildCheckBox(StringTable2.GetText(595259), _
						0, _
						378, _
						0, _
						"", _
						0, _
						0)
				i(255) = j.BuildCheckBox(StringTable2.GetText(555885), _
						0, _
						379, _
						0, _
						"", _
						0, _
						0)
				i(256) = j.BuildCheckBox(StringTable2.GetText(595292), _
						0, _
						380, _
						0, _
						"", _
						0, _
						0)

				i(353) = j.BuildSubHeading( _
						StringTable2.GetText(595319), _
						nT2A, _
						0, _
						0, _
						0)

				i(217) = j.BuildCheckBox(StringTable2.GetText(530627), _
						0, _
						383, _
						0, _
						"", _
						0, _
						0)
				i(218) = j.BuildCheckBox(StringTable2.GetText(595346), _
						0, _
						385, _
						0, _
						"", _
						0, _
						0)
				i(219) = j.BuildCheckBox(StringTable2.GetText(595381), _
						0, _
						386, _
						0, _
						"", _
						0, _
						0)
				i(220) = j.BuildCheckBox(StringTable2.GetText(595410), _
						0, _
						387, _
						0, _
						"", _
						0, _
						0)

				i(225) = j.BuildCheckBox(StringTable2.GetText(580625), _
						0, _
						388, _
						0, _
						"", _
						0, _
						0)
				i(354) = j.BuildSubHeading( _
						StringTable2.GetText(580660), _
						nT2A, _
						0, _
						0, _
						0)

				i(226) = j.BuildCheckBox(StringTable2.GetText(595445), _
						0, _
						389, _
						0, _
						"", _
						0, _
						0)
				i(227) = j.BuildCheckBox(StringTable2.GetText(595490), _
						0, _
						391, _
						0, _
						"", _
						0, _
						0)
				i(228) = j.BuildCheckBox(StringTable2.GetText(595537), _
						0, _
						390, _
						0, _
						"", _
						0, _
						0)
				i(229) = j.BuildCheckBox(StringTable2.GetText(595586), _
						0, _
						392, _
						0, _
						"", _
						0, _
						0)
				j.SetNextPosition(j.Position + 180)

				Const nT3A As Integer = 208

				j.NextColumn()

				i(53) = j.BuildSubHeading( _
					StringTable2.GetText(595637), _
					nT3A, _
					0, _
					0, _
					0)

				' The five action commands use 204, 205 and 206 counted up from nBxHTab, then 209
				' and 211, each with nCSp. The commands in slots 11, 14, 21, 23 and 27 further
				' down repeat the same text keys and numbers.
				Const nBxHTab As Integer = 204

				i(10) = j.FormatActionCommand( _
					StringTable2.GetText(595676), _
					nBxHTab, _
					0, _
					0, _
					nCSp, _
					0, _
					0)
				i(13) = j.FormatActionCommand( _
					StringTable2.GetText(595699), _
					(nBxHTab + 1), _
					0, _
					0, _
					nCSp, _
					0, _
					0)
				i(12) = j.FormatActionCommand( _
					StringTable2.GetText(595718), _
					(nBxHTab + 2), _
					0, _
					0, _
					nCSp, _
					0, _
					0)
				i(16) = j.FormatActionCommand( _
					StringTable2.GetText(595739), _
					209, _
					0, _
					0, _
					nCSp, _
					0, _
					0)
				i(18) = j.FormatActionCommand( _
					StringTable2.GetText(580625), _
					211, _
					0, _
					0, _
					nCSp, _
					0, _
					0)

				i(61) = j.FormatVertSpacer(7)

				i(355) = j.BuildSubHeading( _
					StringTable2.GetText(595774), _
					nT3A, _
					0, _
					0, _
					0)

				i(106) = j.BuildList( _
						BRAVATRO.Enums._ButtonType.List, _
						StringTable2.GetText(512249), _
						1, _
						1381, _
						414, _
						150, _
						0, _
						50, _
						"", _
						0, _
						0, _
						0 _
						)

				i(221) = j.BuildCheckBox(StringTable2.GetText(598568), _
						0, _
						393, _
						0, _
						"", _
						0, _
						0)
				i(222) = j.BuildCheckBox(StringTable2.GetText(598607), _
						0, _
						394, _
						0, _
						"", _
						0, _
						0)
				' Text key 13672 is used again for slot 183 in the last block, and 595970 in slot
				' 230 reappears for slot 241.
				i(223) = j.BuildCheckBox(StringTable2.GetText(13672), _
						0, _
						395, _
						0, _
						"", _
						0, _
						0)
				i(224) = j.BuildCheckBox(StringTable2.GetText(595925), _
						0, _
						396, _
						0, _
						"", _
						0, _
						0)
				i(230) = j.BuildCheckBox(StringTable2.GetText(595970), _
						0, _
						397, _
						0, _
						"", _
						0, _
						0)

				i(113) = j.BuildCheckBox(StringTable2.GetText(598658), _
						1, _
						398, _
						0, _
						StringTable2.GetText(598691), _
						0, _
						0)

				i(69) = j.FormatVertSpacer(-10)

				' The position argument is j.Position plus 23, read after the spacer of -10 in
				' slot 69 has been built. If that spacer changes, so does the value passed here.
				i(51) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(598710), _
						StringTable2.GetText(28068), _
						1384, _
						1584, _
						80, _
						(j.Position + 23), _
						95, _
						"", _
						0, _
						0, _
						0 _
						)

				j.EndSection()

				' EndSection runs first and the assignment then replaces whatever Position it left
				' with the value saved in nTitleMain.
				j.Position = nTitleMain

				i(336) = j.BuildHeading( _
					StringTable2.GetText(595985), _
					0, _
					0, _
					0)

				i(160) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(548806), _
						StringTable2.GetText(548843), _
						646, _
						423, _
						319, _
						0, _
						125, _
						"", _
						0, _
						0, _
						0 _
						)
				j.BeginGroup()

				i(31) = j.BuildLabel(StringTable2.GetText(29083), _
					480, _
					0, _
					0, _
					0)
				j.EndGroup()

				j.StartColumn()

				' nCC and nTTWd are the shared 75 and 90 for the combos in slots 158 and 159. A
				' StartColumn and a NextColumn separate those combos from the lists that follow.
				Dim nCC As Integer = 75
				Dim nTTWd As Integer = 90

				i(158) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(596020), _
						StringTable2.GetText(548885), _
						645, _
						1560, _
						nTTWd, _
						0, _
						nCC, _
						"", _
						0, _
						0, _
						0 _
						)

				i(159) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(548919), _
						StringTable2.GetText(5600), _
						69, _
						1561, _
						nTTWd, _
						0, _
						nCC, _
						"", _
						0, _
						0, _
						0 _
						)

				j.NextColumn()

				' nTitleTab, nOW and nMinHTab are shared by the lists in slots 137 and 138. Apart
				' from the text key, those lists differ in their third argument (0 and 1) and
				' their two numbers.
				Const nTitleTab As Integer = 240
				Const nOW As Integer = 130

				Dim nMinHTab As Integer = 110

				i(137) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(548936), _
								0, _
								89, _
								141, _
								nOW, _
								nTitleTab, _
								nMinHTab, _
								"", _
								0, _
								0, _
								0 _
								)

				i(138) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(548894), _
								1, _
								647, _
								1563, _
								nOW, _
								nTitleTab, _
								nMinHTab, _
								"", _
								0, _
								0, _
								0 _
								)

				' This Push passes only two arguments, as does the one before slot 262; the other
				' Push calls in this case pass a third.
				j.Push(115, 100)
				i(330) = j.BuildHeading( _
					StringTable2.GetText(596037), _
					0, _
					0, _
					0)

				i(210) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(544291), _
								0, _
								5, _
								278, _
								90, _
								0, _
								120, _
								"", _
								0, _
								0, _
								0 _
								)

				i(248) = j.BuildCombo( _
						BRAVATRO.Enums._ButtonType.Combo, _
						StringTable2.GetText(596068), _
						StringTable2.GetText(91440), _
						627, _
						413, _
						50, _
						0, _
						260, _
						"", _
						0, _
						0, _
						0 _
						)

				i(331) = j.BuildHeading( _
					StringTable2.GetText(544322), _
					0, _
					0, _
					0)

				' nOW2 (125) is the last numeric argument of the list in slot 211 and of all seven
				' lists in the column that follows.
				Dim nOW2 As Integer = 125

				i(211) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(541395), _
								0, _
								3, _
								207, _
								90, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)

				j.StartColumn()

				j.AddSpacer()

				' Each list in this column and the next passes 132, 38 and nIColBckC (70). Only
				' the text key and the third argument (0, 4 or 5) vary, and the last number is
				' nOW2 here and nMVt in the next column.
				Const nIColBckC As Integer = 70

				i(251) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596159), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)
				i(60) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596194), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)
				i(252) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(544476), _
								4, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)
				i(253) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(557020), _
								5, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)
				i(57) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596229), _
								4, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)
				i(249) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(557007), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)

				i(56) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596254), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nOW2, _
								"", _
								0, _
								0, _
								0 _
								)

				j.EndColumn()

				j.NextColumn()

				' Here SetNextPosition, with a step of 260, is called after NextColumn, the
				' reverse of the order used between the earlier columns.
				j.SetNextPosition(j.Position + 260)

				Const nMVt As Integer = 240

				i(250) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596285), _
								5, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				i(254) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596362), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				i(259) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596421), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				i(58) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596464), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				i(54) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596495), _
								5, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				i(55) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596520), _
								5, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				i(59) = j.BuildList( _
								BRAVATRO.Enums._ButtonType.List, _
								StringTable2.GetText(596547), _
								0, _
								132, _
								38, _
								nIColBckC, _
								0, _
								nMVt, _
								"", _
								0, _
								0, _
								0 _
								)

				j.Push(137, 110, -4)

				i(20) = j.BuildHeading( _
					StringTable2.GetText(541470), _
					0, _
					0, _
					0)

				' n0 to n4 are the offsets for the plot grid: 35, 45, 195, 345 and 495, with n2 to
				' n4 each 150 past the previous one. The subheadings in slots 41 and 38 use n3 -
				' 10 = 335 and n4 - 10 = 485.
				Dim n0 As Integer = 35
				Dim n1 As Integer = (n0 + 10)
				Dim n2 As Integer = (n1 + 150)
				Dim n3 As Integer = (n2 + 150)
				Dim n4 As Integer = (n3 + 150)

				j.StartColumn()

				i(37) = j.BuildSubHeading(StringTable2.GetText(596596), _
					(270), _
					n0, _
					0, _
					0)

				j.NextColumn()

				i(41) = j.BuildSubHeading(StringTable2.GetText(588731), _
					120, _
					(n3 _
						- 10), _
					0, _
					0)

				j.NextColumn()

				i(38) = j.BuildSubHeading(StringTable2.GetText(595637), _
					150, _
					(n4 _
						- 10), _
					0, _
					0)

				' Within each row, a check box and the plot after it share the same offset, n1, n2
				' or n3, so changing one offset moves both entries of that pair together.
				j.StartColumn()

				i(232) = j.BuildCheckBox(StringTable2.GetText(39110), _
						1, _
						39, _
						n1, _
						"", _
						0, _
						0)
				' Plot builders receive the whole array i plus a number one above the slot that
				' stores their result, here 85 for slot 84. This pattern holds for every plot call
				' in the method, none of those higher slots is assigned here, and the array must
				' already exist from the ReDim above when any plot is built.
				i(84) = j.BuildHistogram( _
					BRAVATRO.Enums._HistoPlotSubType.Regular, _
					85, _
					i, _
					(n1))

				j.NextColumn()

				i(231) = j.BuildCheckBox(StringTable2.GetText(426899), _
						1, _
						40, _
						n2, _
						"", _
						0, _
						0)
				i(88) = j.BuildProbabilityPlot( _
					BRAVATRO.Enums._ProbPlotSubType.ManyGroups, _
					89, _
					i, _
					n2, _
					0)

				j.EndColumn()

				j.NextColumn()

				i(157) = j.BuildCheckBox(StringTable2.GetText(588731), _
						0, _
						41, _
						n3, _
						"", _
						0, _
						0)
				i(273) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.OneGroup, _
					274, _
					i, _
					n3, _
					0, _
					1, _
					1)

				j.NextColumn()

				Const nRtTab As Integer = 140

				' These five commands repeat slots 10, 13, 12, 16 and 18 with the same keys and
				' numbers but are placed at n4 (495). They use nRtTab, which has the same value
				' 140 as nCSp.
				i(11) = j.FormatActionCommand( _
					StringTable2.GetText(595676), _
					204, _
					(n4), _
					0, _
					nRtTab, _
					0, _
					0)
				i(14) = j.FormatActionCommand( _
					StringTable2.GetText(595699), _
					205, _
					(n4), _
					0, _
					nRtTab, _
					0, _
					0)
				i(21) = j.FormatActionCommand( _
					StringTable2.GetText(595718), _
					206, _
					(n4), _
					0, _
					nRtTab, _
					0, _
					0)
				i(23) = j.FormatActionCommand( _
					StringTable2.GetText(595739), _
					209, _
					(n4), _
					0, _
					nRtTab, _
					0, _
					0)
				i(27) = j.FormatActionCommand( _
					StringTable2.GetText(580625), _
					211, _
					(n4), _
					0, _
					nRtTab, _
					0, _
					0)

				i(36) = j.FormatVertSpacer(11)

				i(39) = j.BuildSubHeading(StringTable2.GetText(596647), _
					(600), _
					n0, _
					0, _
					0)

				j.StartColumn()

				i(239) = j.BuildCheckBox(StringTable2.GetText(596694), _
						0, _
						42, _
						n1, _
						"", _
						0, _
						0)

				' Every residual scatter plot in this grid passes 0, 1, 1 as its last three
				' arguments, as do the one-group plots in slots 273 and 24. Only the subtype, the
				' slot, its neighbour and the offset change.
				i(284) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.ResidvsX, _
					285, _
					i, _
					n1, _
					0, _
					1, _
					1)

				j.NextColumn()

				i(235) = j.BuildCheckBox(StringTable2.GetText(596731), _
						0, _
						43, _
						n2, _
						"", _
						0, _
						0)

				i(341) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.ResidvsX, _
					342, _
					i, _
					n2, _
					0, _
					1, _
					1)

				j.NextColumn()

				i(236) = j.BuildCheckBox(StringTable2.GetText(596758), _
						0, _
						44, _
						n3, _
						"", _
						0, _
						0)
				i(295) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.ResidvsX, _
					296, _
					i, _
					n3, _
					0, _
					1, _
					1)

				j.NextColumn()

				i(233) = j.BuildCheckBox(StringTable2.GetText(596789), _
						0, _
						45, _
						n4, _
						"", _
						0, _
						0)
				i(303) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.ResidvsX, _
					304, _
					i, _
					n4, _
					0, _
					1, _
					1)

				' Each of the two later plot rows is preceded by a spacer of -6 and a fresh
				' StartColumn, and the last row begins with its own subheading.
				i(32) = j.FormatVertSpacer(-6)

				j.StartColumn()

				i(234) = j.BuildCheckBox(StringTable2.GetText(596818), _
						1, _
						46, _
						n1, _
						"", _
						0, _
						0)
				i(108) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.ResidvsX, _
					109, _
					i, _
					n1, _
					0, _
					1, _
					1)

				j.NextColumn()

				i(237) = j.BuildCheckBox(StringTable2.GetText(596841), _
						0, _
						47, _
						n2, _
						"", _
						0, _
						0)
				i(357) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.ResidvsX, _
					358, _
					i, _
					n2, _
					0, _
					1, _
					1)

				j.NextColumn()

				i(238) = j.BuildCheckBox(StringTable2.GetText(596868), _
						0, _
						48, _
						n3, _
						"", _
						0, _
						0)
				i(24) = j.BuildScatterPlot( _
					BRAVATRO.Enums._PlotSubType.OneGroup, _
					25, _
					i, _
					n3, _
					0, _
					1, _
					1)

				i(35) = j.FormatVertSpacer(-6)

				j.StartColumn()

				i(40) = j.BuildSubHeading(StringTable2.GetText(596907), _
					(600), _
					n0, _
					0, _
					0)

				' Slot numbers do not follow layout order; this check box goes into slot 3 even
				' though it is built near the end of the plot grid.
				i(3) = j.BuildCheckBox(StringTable2.GetText(596948), _
						1, _
						49, _
						n1, _
						"", _
						0, _
						0)
				i(270) = j.BuildHistogram( _
					BRAVATRO.Enums._HistoPlotSubType.Regular, _
					271, _
					i, _
					n1)

				j.Push(130, 220)

				i(262) = j.BuildHeading( _
					StringTable2.GetText(544617), _
					0, _
					0, _
					0)

				' sPgW goes through j.FormatRange with an empty second text, and the result
				' becomes the list's ninth argument. The list's other three size numbers are all
				' 0.
				Dim sPgW As String = StringTable2.GetText(598739)

				i(260) = j.BuildList( _
						BRAVATRO.Enums._ButtonType.List, _
						StringTable2.GetText(544697), _
						0, _
						631, _
						1511, _
						0, _
						0, _
						0, _
						j.FormatRange(sPgW, ""), _
						0, _
						0, _
						0 _
						)
				i(261) = j.BuildSingleVarBox( _
						BRAVATRO.Enums._ButtonType.TextBoxSingleVarOutput, _
						StringTable2.GetText(544728), _
						StringTable2.GetText(539869), _
						1509, _
						0, _
						0, _
						0, _
						"", _
						0, _
						0, _
						0 _
						)

				i(263) = j.BuildSubHeading( _
							StringTable2.GetText(544769), _
							0, _
							0, _
							0, _
							0)

				j.StartColumn()

				' All nineteen check boxes from here to the end pass the same third argument,
				' 1510, and differ only by text key and slot.
				i(182) = j.BuildCheckBox(StringTable2.GetText(597151), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(183) = j.BuildCheckBox(StringTable2.GetText(13672), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(184) = j.BuildCheckBox(StringTable2.GetText(597174), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(185) = j.BuildCheckBox(StringTable2.GetText(597219), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(186) = j.BuildCheckBox(StringTable2.GetText(597250), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(187) = j.BuildCheckBox(StringTable2.GetText(597281), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(188) = j.BuildCheckBox(StringTable2.GetText(597338), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(189) = j.BuildCheckBox(StringTable2.GetText(597381), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(197) = j.BuildCheckBox(StringTable2.GetText(597424), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				' Position is set to the fixed value 288 before NextColumn, unlike the earlier
				' columns, which add a step to the current Position. The second column's start
				' therefore does not depend on how far the nine check boxes above advanced it.
				j.Position = 288

				j.NextColumn()

				i(120) = j.BuildCheckBox(StringTable2.GetText(597447), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(190) = j.BuildCheckBox(StringTable2.GetText(597482), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(191) = j.BuildCheckBox(StringTable2.GetText(597499), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(192) = j.BuildCheckBox(StringTable2.GetText(597526), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(193) = j.BuildCheckBox(StringTable2.GetText(597543), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(194) = j.BuildCheckBox(StringTable2.GetText(597556), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(195) = j.BuildCheckBox(StringTable2.GetText(597569), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)
				i(241) = j.BuildCheckBox(StringTable2.GetText(595970), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)

				i(196) = j.BuildCheckBox(StringTable2.GetText(598913), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)

				' Slot 49 is the last entry written. When the method returns, every slot of i not
				' assigned in this case is still Nothing.
				i(49) = j.BuildCheckBox(StringTable2.GetText(597586), _
						0, _
						1510, _
						0, _
						"", _
						0, _
						0)

		End Select

	End Sub

End Module
End Namespace
