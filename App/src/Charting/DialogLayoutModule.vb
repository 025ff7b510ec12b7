' Fills a string table and a help file name for one dialog layout, and does so only when count is
' 159, by driving a ButtonFactory.LayoutState through a long fixed sequence of builder calls. Each
' builder call returns a string that is stored in a numbered VarHelps slot, and the caller gets
' back the array, its upper bound mhelp and HelpFileName. The layout object carries a running
' Position and block state set by Push, HoldTop/ReleaseTop, the corner and side-box calls and
' finalizeOptionWindow. Later controls read Position or rely on that state, so reordering
' statements moves later controls. Captions come from StringTable2 by numeric key, and local
' integers hold column offsets that several controls share so they stay aligned.
Imports BRAVATRO.Enums

Namespace Charting

    ''' <summary>
    ''' Holds only the one layout routine; everything it produces goes back through its ByRef
    ''' parameters, and no module-level fields exist.
    ''' </summary>
    Friend Module DialogLayoutModule

        ''' <summary>
        ''' Every parameter is ByRef, but count is only read. HelpFileName, mhelp, VarHelps and z
        ''' change only when count equals 159, so for any other value the caller's variables come
        ''' back untouched. Because z is ByRef, the Position and section state it ends with are what
        ''' the caller sees after the call.
        ''' </summary>
        Public Sub BuildDialogControls(ByRef count As Integer, ByRef HelpFileName As String, ByRef mhelp As Integer, ByRef VarHelps() As String, ByRef z As ButtonFactory.LayoutState)
            'Dichotomous Bayesian Adaptive Randomization

            If count = 159 Then

                '-----------------------------------------------------'

                'Help File Stuff
                HelpFileName = StringTable2.GetText(594204)
                ' Upper bound of the help array; the highest slot written below is 358, which fits
                ' under 360, so a new slot above 360 needs this raised first.
                mhelp = 360
                ' ReDim without Preserve throws away whatever the caller passed in. It leaves 361
                ' elements, 0 through 360, and every slot not assigned below stays Nothing.
                ReDim VarHelps(mhelp)

                'Data Window Stuff

                z.Push(105, 460, True)

                'VarHelps 6
                VarHelps(6) = z.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)

                'Type variable - optional
                VarHelps(204) = z.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(36973), StringTable2.GetText(539593), 221, 0, 460, 0, 0, "", 0, 0)

                'N_variable - optional
                VarHelps(205) = z.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(594311), StringTable2.GetText(585529), 220, 3, 0, 0, 0, "", 0, 0)

                'Response val - optional
                VarHelps(247) = z.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(594336), StringTable2.GetText(594369), 219, 3, 0, 0, 0, StringTable2.GetText(594496), 0, 0)

                'Treatment type
                Dim twcol As Integer = 140
                ' twcol and successcols are passed in the same argument positions to both
                ' treatment lists (315 and 314), so changing them moves both lists together.
                Dim successcols As Integer = 168
                ' txt is fetched once and reused; the list string below repeats it twelve times
                ' after the first two table entries.
                Dim txt As String = StringTable2.GetText(594525)
                ' The choice list for list 315 is built by plain concatenation of table text. Its
                ' order is exactly the order of the + operands, and list 314 gets an empty string
                ' instead.
                Dim successfaClst As String = StringTable2.GetText(5584) + txt + StringTable2.GetText(512244) + txt + txt + txt + txt + txt + txt + _
                                              txt + txt + txt + txt + txt

                ' The list text built above goes in as the ninth argument; list 314 on the next
                ' call passes "" in the same place.
                VarHelps(315) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(594536), 0, 1376, 214, 250, twcol, successcols, successfaClst, 0, 0, 0)

                'Treatment 1
                VarHelps(314) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(594585), 0, 1377, 213, 160, twcol, successcols, "", 0, 0, 0)

                'Response val
                VarHelps(206) = z.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(594634), StringTable2.GetText(539869), 224, 240, 0, 0, "", 0, 0, 0)

                '---------------------------------

                'VarHelps 7

                VarHelps(7) = z.FormatVertSpacer(3)

                'Summary|MinAssign|Minimization

                VarHelps(322) = z.BuildHeading(StringTable2.GetText(598942), 0, 0, 0)

                'Fixed alloc prob
                Dim Pstr As String = StringTable2.GetText(594684)
                ' The fixed-allocation choice list is Pstr five times followed by one different
                ' table entry, concatenated in that order.
                Dim fixed_alloc_prob_faClist As String = Pstr + Pstr + Pstr + Pstr + Pstr + StringTable2.GetText(594707)

                ' format5 and probcol set list 243 and also the horizontal offset of combo 244,
                ' which is z.Position + 60 + 150 + 110 = Position + 320. Changing either value
                ' shifts the combo as well; format5 also feeds scroll boxes 245 and 30.
                Dim format5 As Integer = 60
                ' probcol goes in the same argument position that list 315 used for its 250 value.
                Dim probcol As Integer = 150
                'VarHelps 243
                VarHelps(243) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(594736), 0, 1371, 199, probcol, 0, format5, fixed_alloc_prob_faClist, 0, 0, 0)

                'Physicians
                z.HoldTop()
                '----------------------------------------
                'VarHelps 244
                VarHelps(244) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(594749), StringTable2.GetText(20294), 1373, 1523, 50, z.Position + format5 + probcol + 110, 220, "", 0, 0, 0)

                'VarHelps 33
                If ReportSettings.ErrorCheck = 0 Then
                    ' The caption of action command 33 depends on ReportSettings.ErrorCheck: zero
                    ' picks one table entry and any other value picks another. All other arguments
                    ' are identical in both branches.
                    VarHelps(33) = z.FormatActionCommand(StringTable2.GetText(132502), 409, 567, 0, 60, 0, 0)
                Else
                    ' Only the table key differs from the branch above; keep the remaining
                    ' arguments in step if either call changes.
                    VarHelps(33) = z.FormatActionCommand(StringTable2.GetText(28138), 409, 567, 0, 60, 0, 0)
                End If

                ' Closes the HoldTop section opened before combo 244. In this routine each
                ' HoldTop call is followed by ReleaseTop before the next heading, so
                ' keep the two calls in pairs when moving controls.
                z.ReleaseTop()

                'TextBoxScroll 1
                VarHelps(245) = z.BuildScrollBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(89021), "", 1498, 10, 530, z.Position, format5, "", 0, 0, 0, 1)

                'RAR Assign var
                VarHelps(30) = z.BuildScrollBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(317775), "", 408, 10, 530, z.Position, format5, "", 0, 0, 1, 1)

                'Prop Assign button
                VarHelps(208) = z.BuildCheckBox(StringTable2.GetText(573120), 0, 218, 0, "", 0, 0)

                'Balancing stuff

                z.HoldTop()

                'Balancing Index Var
                VarHelps(246) = z.FormatActionCommand(StringTable2.GetText(599015), 198, 392, 0, 0, 0, 0)

                ' Closes the HoldTop opened just before action command 246; the heading 321 that
                ' follows is built after this release.
                z.ReleaseTop()

                ' balstr is read from the table here but not passed to any builder call in this
                ' routine.
                Dim balstr As String = StringTable2.GetText(599090)
                'Balance Index output
                VarHelps(321) = z.BuildHeading(StringTable2.GetText(599115), 0, 0, 0)

                'Mod Coin Option
                VarHelps(111) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(562978), 0, 1375, 788, 320, 0, 110, "", 0, 0, 0)

                'Add-on
                VarHelps(112) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(599158), StringTable2.GetText(28071), 1374, 1512, 60, 0, 284, "", 0, 0, 0)

                'Covariate Variables

                z.Push(224, 300, -2)

                'Treatment Type
                VarHelps(347) = z.BuildHeading(StringTable2.GetText(594889), 0, 0, 0)

                ' tcol and sccol are shared by combos 207, 100 and 28. Label 29 is placed at
                ' z.Position + 90 + 130 + 2 = Position + 222, so that label follows any change to
                ' these widths.
                Dim tcol As Integer = 90
                ' Second width shared by the three combos above and folded into the label 29
                ' offset.
                Dim sccol As Integer = 130

                'VarHelps 207
                VarHelps(207) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(594946), StringTable2.GetText(542504), 9, 411, tcol, 0, sccol, "", 0, 0, 0)

                'VarHelps 100
                VarHelps(100) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(549768), StringTable2.GetText(543783), 9, 1552, tcol, 0, sccol, "", 0, 0, 0)

                'VarHelps 28
                VarHelps(28) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 412, tcol, 0, sccol, "", 0, 0, 0)


                'Make Dup Spaces
                z.HoldTop()

                'VarHelps 29
                VarHelps(29) = z.BuildLabel(StringTable2.GetText(29083), z.Position + tcol + sccol + 2, 0, 0, 0)

                ' Pairs with the HoldTop before label 29; heading 325 is built after it.
                z.ReleaseTop()

                'Num Covariate

                VarHelps(325) = z.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)

                ' startcol is the first argument of every BuildSubHeading in the covariate
                ' columns. It is reassigned to 180 and then 212 for the later side boxes, so each
                ' group of subheadings reads the value current at that point.
                Dim startcol As Integer = 160
                ' cornwid 140 is the width argument for the five action commands in the Within
                ' Strata side box (10, 13, 12, 16, 18).
                Dim cornwid As Integer = 140

                ' covfaWid is the step between the derived column positions below. With z.Position
                ' at 100, covstartcol2 = 100 + 143 + 13 = 256, covstartcol3 = 399 and covstartcol4
                ' = 542.
                Dim covfaWid As Integer = 143
                ' Read from z.Position at this point, so any control built earlier that moves
                ' Position also moves these derived columns.
                Dim covstartcol2 As Integer = z.Position + covfaWid + 13

                ' Third column is one covfaWid step past the second.
                Dim covstartcol3 As Integer = covstartcol2 + covfaWid
                ' Fourth column is one more covfaWid step.
                Dim covstartcol4 As Integer = covstartcol3 + covfaWid

                'Covariate Column 1
                z.initializeCorner()

                'VarHelps 348
                VarHelps(348) = z.BuildSubHeading(StringTable2.GetText(594971), startcol, 0, 0, 0)

                ' Captures z.Position just after subheading 348 plus 10. Position is set back to
                ' this value after finalizeOptionWindow, so the Missing Value heading starts level
                ' with this row rather than below the side boxes.
                Dim diffrowy As Integer = z.Position + 10

                'VarHelps 257
                VarHelps(257) = z.BuildCheckBox(StringTable2.GetText(529888), 1, 370, 0, "", 0, 0)
                'VarHelps 212
                VarHelps(212) = z.BuildCheckBox(StringTable2.GetText(530324), 1, 371, 0, "", 0, 0)
                'VarHelps 213
                VarHelps(213) = z.BuildCheckBox(StringTable2.GetText(580600), 0, 372, 0, "", 0, 0)

                'Covariate Column 2
                'VarHelps 349
                VarHelps(349) = z.BuildSubHeading(StringTable2.GetText(599241), startcol, 0, 0, 0)

                'VarHelps 198
                VarHelps(198) = z.BuildCheckBox(StringTable2.GetText(599274), 0, 381, 0, "", 0, 0)
                'VarHelps 199
                VarHelps(199) = z.BuildCheckBox(StringTable2.GetText(599303), 0, 382, 0, "", 0, 0)

                'VarHelps 350
                VarHelps(350) = z.BuildSubHeading(StringTable2.GetText(566644), startcol, 0, 0, 0)

                'VarHelps 214
                VarHelps(214) = z.BuildCheckBox(StringTable2.GetText(594990), 1, 373, 0, "", 0, 0)
                'VarHelps 215
                VarHelps(215) = z.BuildCheckBox(StringTable2.GetText(595029), 1, 375, 0, "", 0, 0)
                'VarHelps 242
                VarHelps(242) = z.BuildCheckBox(StringTable2.GetText(595064), 1, 422, 0, "", 0, 0)
                ' The only checkbox in this column that passes a table string in the fifth
                ' argument; its neighbours pass "".
                VarHelps(201) = z.BuildCheckBox(StringTable2.GetText(595101), 0, 1592, 0, StringTable2.GetText(595134), 0, 0)

                'Covariate Column 3
                'VarHelps 351
                VarHelps(351) = z.BuildSubHeading(StringTable2.GetText(336224), startcol, 0, 0, 0)

                'VarHelps 216
                VarHelps(216) = z.BuildCheckBox(StringTable2.GetText(595207), 1, 376, 0, "", 0, 0)
                ' Slot 288 sits outside the 2xx run used by nearby checkboxes; it must stay below
                ' mhelp (360).
                VarHelps(288) = z.BuildCheckBox(StringTable2.GetText(595234), 1, 377, 0, "", 0, 0)

                ' Closes the corner section started at Covariate Column 1; the side boxes that
                ' follow start from the Position left here.
                z.finalizeCorner()

                'Within Restriction
                z.setSideBoxColumn(z.Position + 170)
                ' The side-box column is set from z.Position + 170 before this box starts, and
                ' startcol changes to 180 right after for its subheadings.
                z.initializeSideBox()
                ' New subheading width for the Within Restriction box; subheadings 352 to 354 use
                ' it.
                startcol = 180

                'VarHelps 352
                VarHelps(352) = z.BuildSubHeading(StringTable2.GetText(549691), startcol, 0, 0, 0)

                ' The second argument of BuildCheckBox is 0 or 1 per checkbox; in this box only
                ' checkbox 255 passes 1.
                VarHelps(258) = z.BuildCheckBox(StringTable2.GetText(595259), 0, 378, 0, "", 0, 0)
                ' Passes 1 where its neighbours pass 0.
                VarHelps(255) = z.BuildCheckBox(StringTable2.GetText(555885), 1, 379, 0, "", 0, 0)
                ' The third argument rises by one per checkbox (378, 379, 380); later checkboxes
                ' continue the run from 383.
                VarHelps(256) = z.BuildCheckBox(StringTable2.GetText(595292), 0, 380, 0, "", 0, 0)

                'VarHelps 353
                VarHelps(353) = z.BuildSubHeading(StringTable2.GetText(595319), startcol, 0, 0, 0)

                'VarHelps 217
                VarHelps(217) = z.BuildCheckBox(StringTable2.GetText(530627), 0, 383, 0, "", 0, 0)
                ' VarHelps 218
                VarHelps(218) = z.BuildCheckBox(StringTable2.GetText(595346), 0, 385, 0, "", 0, 0)
                ' VarHelps 219
                VarHelps(219) = z.BuildCheckBox(StringTable2.GetText(595381), 0, 386, 0, "", 0, 0)
                ' VarHelps 220
                VarHelps(220) = z.BuildCheckBox(StringTable2.GetText(595410), 0, 387, 0, "", 0, 0)

                'VarHelps 225
                VarHelps(225) = z.BuildCheckBox(StringTable2.GetText(580625), 0, 388, 0, "", 0, 0)

                'VarHelps 354
                VarHelps(354) = z.BuildSubHeading(StringTable2.GetText(580660), startcol, 0, 0, 0)

                'VarHelps 226
                VarHelps(226) = z.BuildCheckBox(StringTable2.GetText(595445), 0, 389, 0, "", 0, 0)
                'VarHelps 227
                VarHelps(227) = z.BuildCheckBox(StringTable2.GetText(595490), 0, 391, 0, "", 0, 0)

                'VarHelps 228
                VarHelps(228) = z.BuildCheckBox(StringTable2.GetText(595537), 0, 390, 0, "", 0, 0)

                'VarHelps 229
                VarHelps(229) = z.BuildCheckBox(StringTable2.GetText(595586), 0, 392, 0, "", 0, 0)

                ' The next side-box column is z.Position + 180, taken after all the Within
                ' Restriction checkboxes have been built.
                z.setSideBoxColumn(z.Position + 180)
                ' Subheading width for the Within Strata box.
                startcol = 212

                'Within Strata
                z.initializeSideBox()
                'VarHelps 53
                VarHelps(53) = z.BuildSubHeading(StringTable2.GetText(595637), startcol, 0, 0, 0)

                'VarHelps 10
                VarHelps(10) = z.FormatActionCommand(StringTable2.GetText(595676), 204, 0, 0, cornwid, 0, 0)
                'VarHelps 13
                VarHelps(13) = z.FormatActionCommand(StringTable2.GetText(595699), 205, 0, 0, cornwid, 0, 0)
                'VarHelps 12
                VarHelps(12) = z.FormatActionCommand(StringTable2.GetText(595718), 206, 0, 0, cornwid, 0, 0)
                'Logs of counts
                'VarHelps 16
                VarHelps(16) = z.FormatActionCommand(StringTable2.GetText(595739), 209, 0, 0, cornwid, 0, 0)

                'VarHelps 18
                VarHelps(18) = z.FormatActionCommand(StringTable2.GetText(580625), 211, 0, 0, cornwid, 0, 0)

                'Within Strata var
                VarHelps(61) = z.FormatVertSpacer(7)

                'VarHelps 355
                VarHelps(355) = z.BuildSubHeading(StringTable2.GetText(595774), startcol, 0, 0, 0)

                'VarHelps 106
                VarHelps(106) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(512249), 1, 1381, 414, 150, 0, 50, "", 0, 0, 0)

                'VarHelps 221
                VarHelps(221) = z.BuildCheckBox(StringTable2.GetText(598568), 0, 393, 0, "", 0, 0)
                'VarHelps 222
                VarHelps(222) = z.BuildCheckBox(StringTable2.GetText(598607), 1, 394, 0, "", 0, 0)

                'VarHelps 223
                VarHelps(223) = z.BuildCheckBox(StringTable2.GetText(13672), 0, 395, 0, "", 0, 0)

                'VarHelps 224
                VarHelps(224) = z.BuildCheckBox(StringTable2.GetText(595925), 0, 396, 0, "", 0, 0)

                'VarHelps 230
                VarHelps(230) = z.BuildCheckBox(StringTable2.GetText(595970), 0, 397, 0, "", 0, 0)

                ' Ends the option window made of the corner and side boxes above. The Position
                ' reset that follows is needed because the controls below are meant to restart at
                ' the row saved in diffrowy.
                z.finalizeOptionWindow()

                'Reset the default column position
                z.Position = diffrowy

                'Missing Value
                VarHelps(336) = z.BuildHeading(StringTable2.GetText(595985), 0, 0, 0)

                ' Combo 160 is the first control after the Position reset, so it lines up with the
                ' row saved in diffrowy.
                VarHelps(160) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548806), StringTable2.GetText(548843), 646, 423, 319, 0, 125, "", 0, 0, 0)


                'Make Dup Spaces
                z.HoldTop()

                'VarHelps 31
                VarHelps(31) = z.BuildLabel(StringTable2.GetText(29083), 480, 0, 0, 0)

                ' Pairs with the HoldTop before label 31. That label uses a fixed 480 where label
                ' 29 used a computed offset.
                z.ReleaseTop()

                ' Opens a corner section for the two Average combos; the side box below starts
                ' beside it.
                z.initializeCorner()

                'Average
                Dim avgwid As Integer = 75
                ' avgcol and avgwid are shared by combos 158 and 159 so the two line up.
                Dim avgcol As Integer = 90
                'VarHelps 158
                VarHelps(158) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(596020), StringTable2.GetText(548885), 645, 1560, avgcol, 0, avgwid, "", 0, 0, 0)
                'VarHelps 159
                VarHelps(159) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548919), StringTable2.GetText(5600), 69, 1561, avgcol, 0, avgwid, "", 0, 0, 0)

                ' The spacing lists 137 and 138 go in this side box next to the Average combos.
                z.initializeSideBox()

                'Spacing between subsamples: 
                'VarHelps 137
                Dim ss1col As Integer = 240
                ' cC3, ss1col and colFS are passed in the same positions to lists 137 and 138,
                ' which differ in their other arguments (0 against 1, and the two id numbers).
                Dim cC3 As Integer = 130
                ' Last of the three shared widths for the spacing lists.
                Dim colFS As Integer = 110
                ' Same table key order as the next call except for the second to fourth arguments.
                VarHelps(137) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(548936), 0, 89, 141, cC3, ss1col, colFS, "", 0, 0, 0)
                ' Twin of list 137; keep the shared column variables in sync if either changes.
                VarHelps(138) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(548894), 1, 647, 1563, cC3, ss1col, colFS, "", 0, 0, 0)

                ' Starts a new block with two arguments, where the earlier Push calls passed
                ' three.
                z.Push(115, 100)

                ' cornrows 120 is the last argument for lists 210, 211 and the seven Each | Group
                ' lists. cornrow2 later doubles it to 240 for the SP lists.
                Dim cornrows As Integer = 120
                ' Heading 330 has no BuildSubHeading under it; lists 210 and combo 248 follow
                ' directly.
                VarHelps(330) = z.BuildHeading(StringTable2.GetText(596037), 0, 0, 0)
                'VarHelps 210
                VarHelps(210) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 90, 0, cornrows, "", 0, 0, 0)

                'VarHelps 248
                VarHelps(248) = z.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(596068), StringTable2.GetText(91440), 627, 413, 50, 0, 260, "", 0, 0, 0)


                ' Second heading in this block; list 211 shares the 90 and cornrows arguments with
                ' list 210.
                VarHelps(331) = z.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                'VarHelps 211
                VarHelps(211) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 90, 0, cornrows, "", 0, 0, 0)
                '------------------------------------------------------
                z.initializeCorner()

                'Each | Group
                z.resetSideBox()
                'All Techs
                Dim tCO1 As Integer = 70

                'VarHelps 251
                VarHelps(251) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596159), 0, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)

                ' The Each | Group lists all pass 132 and 38 with width tCO1 (70) and cornrows.
                ' They differ in caption and in the second argument, which is 0, 4 or 5.
                VarHelps(60) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596194), 0, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)

                ' Passes 4 as the second argument.
                VarHelps(252) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(544476), 4, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)
                ' Passes 5 as the second argument.
                VarHelps(253) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(557020), 5, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)

                ' Passes 4, like list 252.
                VarHelps(57) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596229), 4, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)
                ' Passes 0, like lists 251 and 60.
                VarHelps(249) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(557007), 0, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)

                ' Last list of the corner column before it is finalized.
                VarHelps(56) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596254), 0, 132, 38, tCO1, 0, cornrows, "", 0, 0, 0)

                ' Closes the corner opened before resetSideBox; the SP side box starts next.
                z.finalizeCorner()

                'SP
                '===============================================
                z.initializeSideBox()
                ' Here the side box is started before its column is set, which is the reverse of
                ' the order used before the Within Restriction box. The column is z.Position +
                ' 260.
                z.setSideBoxColumn(z.Position + 260)


                ' SP lists use 240, twice cornrows, in the last argument position, while keeping
                ' the same 132, 38 and tCO1 values.
                Dim cornrow2 As Integer = 240

                'VarHelps 250
                VarHelps(250) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596285), 5, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)

                ' Second argument 0; lists 250, 54 and 55 pass 5.
                VarHelps(254) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596362), 0, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)

                ' Same arguments as list 254 apart from the caption.
                VarHelps(259) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596421), 0, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)

                ' Same arguments as list 254 apart from the caption.
                VarHelps(58) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596464), 0, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)


                ' Passes 5, like lists 250 and 55.
                VarHelps(54) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596495), 5, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)

                ' Passes 5, like lists 250 and 54.
                VarHelps(55) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596520), 5, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)

                ' Last SP list; the next Push starts the plot block.
                VarHelps(59) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(596547), 0, 132, 38, tCO1, 0, cornrow2, "", 0, 0, 0)

                ' Third Push with a negative last argument (-4), as the covariate Push passed -2.
                z.Push(137, 110, -4)

                'Plot Window

                VarHelps(20) = z.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                ' The four plot column x positions chain from histofz. histx = 35 + 10 = 45, probx
                ' = 45 + 150 = 195, coneyz = 195 + 150 = 345 and queryx = 345 + 150 = 495.
                ' Changing histofz shifts every column.
                Dim histofz As Integer = 35
                ' Checkbox and plot x for the first column sit 10 to the right of the subheading
                ' at histofz.
                Dim histx As Integer = histofz + 10
                ' Each later column is 150 to the right of the previous one.
                Dim probx As Integer = histx + 150

                ' Third column x, 345 with the current values.
                Dim coneyz As Integer = probx + 150
                ' Fourth column x, 495 with the current values; the Data Page action commands use
                ' it.
                Dim queryx As Integer = coneyz + 150

                ' Subheading 37 is placed at histofz inside a fresh corner section.
                z.initializeCorner()
                ' 270 goes in the width position used by startcol elsewhere; the third argument
                ' sets x at histofz.
                VarHelps(37) = z.BuildSubHeading(StringTable2.GetText(596596), 270, histofz, 0, 0)

                ' Each column subheading gets its own side box so that it can take an explicit x.
                z.initializeSideBox()
                ' Placed at coneyz - 10 = 335, matching the 10 offset between histofz and histx in
                ' the first column.
                VarHelps(41) = z.BuildSubHeading(StringTable2.GetText(588731), 120, coneyz - 10, 0, 0)

                ' Second side box for the fourth column heading.
                z.initializeSideBox()
                ' Placed at queryx - 10 = 485 and reuses the table key of subheading 53.
                VarHelps(38) = z.BuildSubHeading(StringTable2.GetText(595637), 150, queryx - 10, 0, 0)

                ' A second corner is started for the first row of plot controls under the column
                ' headings.
                z.initializeCorner()

                'VarHelps 232
                VarHelps(232) = z.BuildCheckBox(StringTable2.GetText(39110), 1, 39, histx, "", 0, 0)

                'Histogram
                VarHelps(84) = z.BuildHistogram(_HistoPlotSubType.Regular, 85, VarHelps, histx)


                ' Moves to the probability-plot column; checkbox 231 and plot 88 both take probx.
                z.initializeSideBox()


                'Prob Plot
                'VarHelps 231
                VarHelps(231) = z.BuildCheckBox(StringTable2.GetText(426899), 1, 40, probx, "", 0, 0)

                ' Plot builders get the whole VarHelps array and a second slot one above the
                ' returned slot (here 89). None of these paired slots (85, 89, 274, 285, 342, 296,
                ' 304, 109, 358, 25, 271) is assigned anywhere else in this routine.
                VarHelps(88) = z.BuildProbabilityPlot(_ProbPlotSubType.ManyGroups, 89, VarHelps, probx, 0)

                ' Closes the corner for the histogram and probability columns; the remaining
                ' columns in the row follow as side boxes.
                z.finalizeCorner()


                ' Third column of the first plot row, at coneyz.
                z.initializeSideBox()


                ' Reuses the same table key as subheading 41 above this column.
                VarHelps(157) = z.BuildCheckBox(StringTable2.GetText(588731), 0, 41, coneyz, "", 0, 0)

                'VarHelps 273
                VarHelps(273) = z.BuildScatterPlot(_PlotSubType.OneGroup, 274, VarHelps, coneyz, 0, 1, 1)

                ' Fourth column holds action commands instead of a plot.
                z.initializeSideBox()

                'Data Page
                Dim datcol As Integer = 140

                ' These five commands repeat the ids 204, 205, 206, 209 and 211 and the captions
                ' of commands 10, 13, 12, 16 and 18. Here they are placed at queryx with width
                ' datcol (140), equal to cornwid.
                VarHelps(11) = z.FormatActionCommand(StringTable2.GetText(595676), 204, queryx, 0, datcol, 0, 0)
                ' Second repeated command, id 205.
                VarHelps(14) = z.FormatActionCommand(StringTable2.GetText(595699), 205, queryx, 0, datcol, 0, 0)
                ' Third repeated command, id 206.
                VarHelps(21) = z.FormatActionCommand(StringTable2.GetText(595718), 206, queryx, 0, datcol, 0, 0)

                ' Fourth repeated command, id 209.
                VarHelps(23) = z.FormatActionCommand(StringTable2.GetText(595739), 209, queryx, 0, datcol, 0, 0)

                ' Fifth repeated command, id 211, reusing the caption also used by checkbox 225.
                VarHelps(27) = z.FormatActionCommand(StringTable2.GetText(580625), 211, queryx, 0, datcol, 0, 0)

                'VarHelps 36
                VarHelps(36) = z.FormatVertSpacer(11)

                ' Subheading 39 passes 600 where subheading 37 passed 270, still at x histofz.
                VarHelps(39) = z.BuildSubHeading(StringTable2.GetText(596647), 600, histofz, 0, 0)

                ' Each plot row below opens a corner for its first column, then one side box per
                ' further column.
                z.initializeCorner()

                'VarHelps 239
                VarHelps(239) = z.BuildCheckBox(StringTable2.GetText(596694), 0, 42, histx, "", 0, 0)

                'ResidvsX
                VarHelps(284) = z.BuildScatterPlot(_PlotSubType.ResidvsX, 285, VarHelps, histx, 0, 1, 1)


                ' Second column of this row, at probx.
                z.initializeSideBox()
                'VarHelps 235
                VarHelps(235) = z.BuildCheckBox(StringTable2.GetText(596731), 0, 43, probx, "", 0, 0)
                'ResidvsX
                VarHelps(341) = z.BuildScatterPlot(_PlotSubType.ResidvsX, 342, VarHelps, probx, 0, 1, 1)

                ' Third column, at coneyz.
                z.initializeSideBox()
                'VarHelps 236
                VarHelps(236) = z.BuildCheckBox(StringTable2.GetText(596758), 0, 44, coneyz, "", 0, 0)
                'ResidvsX
                VarHelps(295) = z.BuildScatterPlot(_PlotSubType.ResidvsX, 296, VarHelps, coneyz, 0, 1, 1)

                ' Fourth column, at queryx, which in this row holds a plot rather than action
                ' commands.
                z.initializeSideBox()
                'VarHelps 233
                VarHelps(233) = z.BuildCheckBox(StringTable2.GetText(596789), 0, 45, queryx, "", 0, 0)

                'ResidvsX
                VarHelps(303) = z.BuildScatterPlot(_PlotSubType.ResidvsX, 304, VarHelps, queryx, 0, 1, 1)

                ' Negative spacer argument; the other spacers in this routine pass 3, 7 and 11.
                VarHelps(32) = z.FormatVertSpacer(-6)

                'Trend
                z.initializeCorner()
                'VarHelps 234
                VarHelps(234) = z.BuildCheckBox(StringTable2.GetText(596818), 1, 46, histx, "", 0, 0)
                'ResidvsX
                VarHelps(108) = z.BuildScatterPlot(_PlotSubType.ResidvsX, 109, VarHelps, histx, 0, 1, 1)

                ' Trend row, second column.
                z.initializeSideBox()
                'VarHelps 237
                VarHelps(237) = z.BuildCheckBox(StringTable2.GetText(596841), 0, 47, probx, "", 0, 0)
                'ResidvsX
                VarHelps(357) = z.BuildScatterPlot(_PlotSubType.ResidvsX, 358, VarHelps, probx, 0, 1, 1)

                ' Trend row, third column.
                z.initializeSideBox()
                'VarHelps 238
                VarHelps(238) = z.BuildCheckBox(StringTable2.GetText(596868), 0, 48, coneyz, "", 0, 0)
                ' Uses the OneGroup subtype where the rest of this row passes ResidvsX.
                VarHelps(24) = z.BuildScatterPlot(_PlotSubType.OneGroup, 25, VarHelps, coneyz, 0, 1, 1)

                ' Same -6 spacer as before the Trend row.
                VarHelps(35) = z.FormatVertSpacer(-6)
                ' Opens the corner for the Time Series row.
                z.initializeCorner()

                'VarHelps 40
                VarHelps(40) = z.BuildSubHeading(StringTable2.GetText(596907), 600, histofz, 0, 0)

                'Time Series
                'VarHelps 3
                VarHelps(3) = z.BuildCheckBox(StringTable2.GetText(596948), 1, 49, histx, "", 0, 0)
                'Time-Series Plot
                VarHelps(270) = z.BuildHistogram(_HistoPlotSubType.Regular, 271, VarHelps, histx)

                ' Last block: the storage heading, list and output box follow.
                z.Push(130, 220)
                'VarHelps 262
                VarHelps(262) = z.BuildHeading(StringTable2.GetText(544617), 0, 0, 0)

                ' Passed through z.FormatRange with an empty second argument before it reaches
                ' BuildList, unlike the other list strings, which are passed as built.
                Dim storeitems As String = StringTable2.GetText(596985)
                ' All three width and position arguments are 0 here, where the other lists pass
                ' explicit values.
                VarHelps(260) = z.BuildList(_ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1511, 0, 0, 0, z.FormatRange(storeitems, ""), 0, 0, 0)

                ' Uses the output single-var type, while box 206 above uses TextBoxSingleVar_5
                ' with the same label key.
                VarHelps(261) = z.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)

                'Storage selection
                'VarHelps 263
                VarHelps(263) = z.BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)

                ' The storage checkboxes fill a corner column first, then a side box.
                z.initializeCorner()

                ' Every storage checkbox, in both columns, passes the same 1510 as the third
                ' argument and differs only in caption.
                VarHelps(182) = z.BuildCheckBox(StringTable2.GetText(597151), 0, 1510, 0, "", 0, 0)
                ' Reuses the caption key of checkbox 223.
                VarHelps(183) = z.BuildCheckBox(StringTable2.GetText(13672), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(184) = z.BuildCheckBox(StringTable2.GetText(597174), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(185) = z.BuildCheckBox(StringTable2.GetText(597219), 0, 1510, 0, "", 0, 0)

                ' Same 1510 argument.
                VarHelps(186) = z.BuildCheckBox(StringTable2.GetText(597250), 0, 1510, 0, "", 0, 0)

                ' Same 1510 argument.
                VarHelps(187) = z.BuildCheckBox(StringTable2.GetText(597281), 0, 1510, 0, "", 0, 0)

                ' Same 1510 argument.
                VarHelps(188) = z.BuildCheckBox(StringTable2.GetText(597338), 0, 1510, 0, "", 0, 0)

                ' Same 1510 argument.
                VarHelps(189) = z.BuildCheckBox(StringTable2.GetText(597381), 0, 1510, 0, "", 0, 0)

                ' Last checkbox of the first storage column.
                VarHelps(197) = z.BuildCheckBox(StringTable2.GetText(597424), 0, 1510, 0, "", 0, 0)
                ' Position is set to the fixed value 288 before the second column starts, not
                ' computed from earlier controls. Adding rows above may therefore need this number
                ' changed.
                z.Position = 288

                ' Second storage column starts from the Position set above.
                z.initializeSideBox()

                ' Slot 120 breaks the 19x run but shares the 1510 argument.
                VarHelps(120) = z.BuildCheckBox(StringTable2.GetText(597447), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(190) = z.BuildCheckBox(StringTable2.GetText(597482), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(191) = z.BuildCheckBox(StringTable2.GetText(597499), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(192) = z.BuildCheckBox(StringTable2.GetText(597526), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(193) = z.BuildCheckBox(StringTable2.GetText(597543), 0, 1510, 0, "", 0, 0)

                ' Same 1510 argument.
                VarHelps(194) = z.BuildCheckBox(StringTable2.GetText(597556), 0, 1510, 0, "", 0, 0)
                ' Same 1510 argument.
                VarHelps(195) = z.BuildCheckBox(StringTable2.GetText(597569), 0, 1510, 0, "", 0, 0)

                ' Reuses the caption key of checkbox 230.
                VarHelps(241) = z.BuildCheckBox(StringTable2.GetText(595970), 0, 1510, 0, "", 0, 0)

                ' Last control built for this layout; nothing closes the side box after it within
                ' this routine.
                VarHelps(49) = z.BuildCheckBox(StringTable2.GetText(597586), 0, 1510, 0, "", 0, 0)

            End If

        End Sub

    End Module

End Namespace
