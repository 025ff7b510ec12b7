''' <summary>
''' Builds the input page for one numeric page id by setting the title, sizing the items array and
''' storing each control's returned text in a fixed slot of that array, with every control created
''' through calls on one shared panel state. Six ids are handled. Each follows the same sequence:
''' size the array, add a header row and headings, add range inputs and check boxes, hand the array
''' to the footer loader, then add two blocks of list controls and two blocks of combo controls. All
''' arguments are passed ByRef, so the caller reads the filled title, count and items, and any
''' change made to state persists. Because state is threaded through every call, each case keeps its
''' calls in a fixed order, including the Deactivate/Activate and PushState/PopState pairs.
''' </summary>
Module PageLayouts4
    ''' <summary>
    ''' pageId picks one case of the Select Case. There is no Case Else, so any id other than 153,
    ''' 154, 256, 257, 258 or 259 returns with title, count, items and state unchanged. A matched id
    ''' replaces items with a fresh array, and nothing in the caller's old array survives. count is
    ''' assigned before the ReDim and is also the array's upper bound. For example, a count of 307
    ''' gives 308 slots, indexed 0 through 307, which is what the caller sees afterwards.
    ''' </summary>
    Public Sub FillPageLayout(ByRef pageId As Integer, ByRef title As String, ByRef count As Integer, ByRef items() As String, ByRef state As LabelLayout.PanelState)
        Select Case pageId
            ' Cases 153 and 258 use the same slots and call sequence. They differ only in some
            ' labels and in the numbers passed to the opening Add and BuildRow, the slot 3 list
            ' control, the range inputs in slots 2 and 4, AddStandardRow and combo 154. When a
            ' control is added to one of them, check whether the other needs the same slot.
            Case 153
                title = "Beta Regression"
                count = 307
                ' ReDim without Preserve discards the caller's array and allocates indices 0 to
                ' count. Slots not assigned in this case stay Nothing unless LoadEntryValues or
                ' AddStandardRow, which both receive the array, fill them; slot 0 is one such
                ' slot. The highest slot written here is 307, equal to count. Writing to slot 308
                ' would therefore throw IndexOutOfRangeException unless count is raised first.
                ReDim items(count)
                ' Each case opens with an Add call of this form: the last two arguments are always
                ' 270 and True, and only the first number changes (195 here, 203, 215, 205
                ' elsewhere). It is the only three-argument Add in the method and runs before any
                ' control is created.
                state.Add(195, 270, True)
                ' The label goes through NormalizeSelection with an empty second argument before
                ' BuildRow receives it, and the result lands in slot 1. The first BuildRow
                ' argument is 4 in cases 153, 154, 258 and 259 and 6 in cases 256 and 257, the two
                ' cases whose row label mentions rates.
                items(1) = state.BuildRow(4, 2274, state.NormalizeSelection("Dependent Variable:", ""), 240)

                ' Heading text joins several parts with vbTab, so one slot holds a tab-separated
                ' list; this one has eight parts. Headings in this method mostly use slots 292 and
                ' above, or 18, 19, 38 and 39, which keeps them apart from the control slots.
                ' Slots 302, 38, 39, 292, 293 and 294 receive the same text in all six cases.
                items(302) = state.BuildHeading("interval data 1" & vbTab & "interval data 2" & vbTab & "interval data 3" & vbTab & "interval data 4" & vbTab & "interval data 5" & vbTab & "interval data 6" & vbTab & "interval data 7" & vbTab & "interval data 8")

                ' Slot 6 gets the same list control in every case. Its arguments mix a label, two
                ' numbers, an empty string and a trailing width-like number. The slot 3 list
                ' control that follows differs between cases only in its fifth argument (3593
                ' here, 279, 3591, 274 elsewhere). Cases 256 and 257 do not create this list
                ' control at all and use slot 3 for a range input instead.
                items(6) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Enter numeric values or ranges of values", 1, 1008, 2101, "", 380)
                items(3) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Numeric Variable" & vbTab & "Beta Regression 1 Fixed", 0, 1219, 3593, "", 100)
                ' Slots 38 and 39 hold the same tab-separated text that combos 158 and 160 (or 154
                ' and 157 in cases 154 and 259) later receive as their second argument. Changing
                ' one string without the other leaves the heading and the combo out of step.
                items(38) = state.BuildHeading("Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable")
                items(39) = state.BuildHeading("Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable")
                items(292) = state.BuildHeading("missing" & vbTab & "If the sample sizes are given, specify the relationship between their values.")

                ' The first argument picks the value range for each input from the range-type
                ' enumeration: Power, Alpha and N_GE2 for slots 9, 8 and 7. All six cases pass
                ' identical arguments to these three calls, so an edit to one case usually belongs
                ' in all of them.
                items(9) = state.AddRangeInput(PASS_15.Enums._RangeType.Power, "Power", "Solve For Power", 1286, 2747)
                items(8) = state.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "Alpha", "Alpha", 311, 1130)

                items(293) = state.BuildHeading("Enter a range of values, e.g. 10 to 50 by 10 or 50 to 10 by -10, or enter a list of values separated by spaces, e.g. 10 20 30 40" & vbTab & "Alpha")
                ' The label carries two parts, N1 and N2, separated by vbTab. The heading in slot
                ' 294 also lists N1 and N2 as tab-separated parts after its instruction text.
                items(7) = state.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, "N1" & vbTab & "N2", "Group Sample Sizes By Ratio", 309, 2102)

                items(294) = state.BuildHeading("Enter multiple values separated by spaces." & vbTab & "N1" & vbTab & "N2")

                ' Subheadings fill slots 306 and 307 here, and also slot 308 in the cases sized to
                ' 308. Each is placed just before the range inputs it introduces, so the order of
                ' these calls pairs a subheading with the inputs that follow it.
                items(306) = state.BuildSubHeading("Group Sample Sizes By Ratio")
                ' Slots 2 and 4 are the case-specific inputs. Here both are Unbounded. Case 154
                ' uses Ratio_GE0 and Ratio_NE1, case 257 uses Ratio_GT1_RU and Ratio_LT1_RL, and
                ' case 259 uses Ratio_GT0 for both. The last two numbers change with the case even
                ' where the label is the same.
                items(2) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, "Control Mean", "S", 162, 3592)
                items(4) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, "Control SD (S1)", "S", 163, 276)

                items(307) = state.BuildSubHeading("Control Group Standard Deviation (S1)" & vbTab & "S1" & vbTab & "S1, Control Group Standard Deviation" & vbTab & "S1, Control")

                ' Only cases 153, 256 and 258 add the StdDev tool button in slot 10 and the slot
                ' 66, 67 and 68 controls. Cases 154, 257 and 259 skip them and add a single COV
                ' range input in slot 5.
                items(10) = state.AddToolButton(PASS_15.Enums._ToolButton.StdDev)

                ' The list control passes 0 as its count-like third argument, like the slot 3
                ' control, and takes its selection from NormalizeSelection with an empty second
                ' argument. Its label is a three-part tab-separated string. This call is identical
                ' in cases 153, 256 and 258.
                items(66) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Std Deviation of Outcome Incidence" & vbTab & "Std Deviation of Outcome Occurence" & vbTab & "of Outcomes", 0, 2261, 3587, state.NormalizeSelection("Common Standard Deviation (S)", ""), 320)

                ' Slots 5 and 67 both use the SD range type. Slot 68 uses Corr_GE0_LT1, whose
                ' bounds agree with the heading in slot 296 stating that values must be
                ' non-negative and less than 1.
                items(5) = state.AddRangeInput(PASS_15.Enums._RangeType.SD, "Treatment SD (S2)", "S2", 958, 3588)
                items(67) = state.AddRangeInput(PASS_15.Enums._RangeType.SD, "Ratio s2/s1", "S", 349, 3589)
                items(68) = state.AddRangeInput(PASS_15.Enums._RangeType.Corr_GE0_LT1, "Patient Correlation (Corr)", "Corr", 461, 3590)
                ' The two-argument Add always passes 60 as its second argument. The first number
                ' changes with the case: 250 here and in case 258, 195 in case 154, 240 in case
                ' 256, and 80 in cases 257 and 259, the two cases with the fewest range inputs.
                state.Add(250, 60)

                items(296) = state.BuildHeading("Values must be non-negative and less than 1.")

                ' The fourth AddCheckBox argument is either a label string or state.Indent + 20.
                ' The indent is read when the call runs, so it reflects whatever the earlier calls
                ' left in state; an indent of 40 at that moment would pass 60. Slot 11 gets a
                ' label about transforming outcome means here, and a label about all rates in
                ' cases 256 and 257.
                items(11) = state.AddCheckBox("Rounded Evenly", 1, 1032, "Arcsine Square Root Transform the Outcome Means")

                ' The indented checkbox goes into slot 162 here and in case 258, slot 163 in cases
                ' 154 and 259, and slot 161 in cases 256 and 257. Code that reads this checkbox
                ' back needs the slot that matches the page id.
                items(162) = state.AddCheckBox("Rounded Evenly", 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox("Rounded Evenly", 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox("Rounded Evenly", 1, 1483, "Arcsine Root Transformation")

                ' Deactivate and Activate surround only the slot 46 text control, which passes an
                ' empty third argument and 0 before 205. Every case keeps this exact pair around
                ' the same call. Moving another control inside the pair would run it between the
                ' two calls as well.
                state.Deactivate()
                items(46) = state.AddTextControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation", "", 0, 205)

                state.Activate()
                ' The footer loader receives the whole items array and state after the range
                ' inputs and checkboxes are filled and before slot 94 and the later blocks exist.
                ' It may therefore read or change only what is present at this point. Activate
                ' always runs just before it.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, state)

                ' AddDefaultCheckBox takes no arguments, so whatever it returns depends only on
                ' the current state. It fills slot 94 in every case, right after the footer
                ' loader.
                items(94) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading("Select the relationship between the sample sizes for the different groups.")

                ' SetStart(80) runs before the first list block here and in cases 154, 256 and
                ' 258. Cases 257 and 259 go straight from the slot 300 heading to the list
                ' controls without it.
                state.SetStart(80)

                ' Every list control in this block passes 234 and 1040 as its last two arguments.
                ' Only the label and the third argument change, here 4, 3, 3, 3, 4, 4. Slots 20,
                ' 22, 90, 93, 91 and 92 are not in call order, so which slot receives a result
                ' depends on the index written, not on the position of the call.
                items(20) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 4, 234, 1040)
                items(22) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1040)
                items(90) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Mean (M1)", 3, 234, 1040)
                items(93) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 3, 234, 1040)
                items(91) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 4, 234, 1040)
                items(92) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 4, 234, 1040)

                items(301) = state.BuildHeading("existing Fixed Variable")

                ' Slot 13 gets a TextBox2 control with the literal text shown, "4", 510, 0 and 80.
                ' This call is identical in all six cases and always sits between the slot 301
                ' heading and AddStandardRow.
                items(13) = state.AddTextControl(PASS_15.Enums._ButtonType.TextBox2, "0.0039025125628141", "4", 510, 0, 80)

                ' AddStandardRow receives the array and state, so it can write slots not assigned
                ' in this method. Its first argument depends on the case (2275 here, 2007, 2277,
                ' 1011, 2276, 2013 elsewhere) while the last is always 150. Every case follows it
                ' with Add(170, 150).
                LabelLayout.AddStandardRow(2275, items, state, 150)
                state.Add(170, 150)

                items(18) = state.BuildHeading("Enter a single value or a list of values separated by spaces and use either the TranCov or Vk option for entering the transformation objective.")

                ' The second list block repeats the labels of the first block with 1041 in place
                ' of 1040, into slots 21, 95, 96, 99, 97 and 98. The third arguments here are 2,
                ' 3, 1, 1, 1, 2. The first SetBounds number is 90 here and in cases 256 and 258,
                ' 80 in case 154, and 115 in cases 257 and 259.
                state.SetBounds(90, 60)
                items(21) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 2, 234, 1041)
                items(95) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1041)
                items(96) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Mean (M1)", 1, 234, 1041)
                items(99) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 1, 234, 1041)
                items(97) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 1, 234, 1041)
                items(98) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 2, 234, 1041)

                ' The slot 19 heading text, including its trailing space, is identical in all six
                ' cases. Only the list and combo labels change between cases.
                items(19) = state.BuildHeading("Use the Solve For list box to specify the value you want to solve for; this selection determines whether Power, Alpha, Control Mean (M1), Treatment Mean (M2), Std Deviation of Outcome [var], or N1|N2 appears in the list box. ")

                ' PushState and PopState bracket the SetBounds(88, 140) call and the combo block,
                ' and every case keeps this pairing. The first SetBounds number inside the bracket
                ' equals the earlier one in cases 154, 257 and 259 (80 or 115). In cases 153, 256
                ' and 258 it is 88, compared with 90 before.
                state.PushState()
                state.SetBounds(88, 140)

                ' Every AddComboControl in the method passes ComboBox2 and ends with 1132. The
                ' first text is a tab-separated list or a single label, and the second is a short
                ' string. Slots 156, 158, 160, 154, 152, 153, 157 and 155 are used here. Cases 154
                ' and 259 use 156, 154, 157, 151, 152 and 153 instead, so the same slot can hold a
                ' different combo depending on the page.
                items(156) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sample t-test (OLS), one-way ANOVA (OLS) and GLM (Maximum Likelihood)" & vbTab & "Lehmann (1999), Jacqmin-Gadda (2007)" & vbTab & "Beta Regression", "Power", 401, 1132)
                items(158) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Alpha", "Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable", 395, 1132)
                items(160) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Power", "Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable", 397, 1132)
                items(154) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Standard Deviation (S2)", "StdDev", 1399, 1132)
                items(152) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Mean (M1)", "Rounded Evenly", 954, 1132)
                items(153) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation" & vbTab & "TranCov", "TranCov", 2265, 1132)
                items(157) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two (Equal)" & vbTab & "Four (Equal)", "Equal", 2266, 1132)
                items(155) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Standard Deviation (S2)", "N", 2267, 1132)

                ' PopState closes the bracket opened by PushState before SetRange runs. The last
                ' block is therefore built after whatever PopState does to state.
                state.PopState()

                ' SetRange passes 47 and 140 in every case. The first argument is 325 here and in
                ' four other cases, and 300 only in case 154.
                state.SetRange(325, 47, 140)
                ' Slots 140 to 145 get the same six combos in all six cases, numbered 2268 through
                ' 2273 in order. Slots 142 to 144 pass identical texts and differ only in that
                ' number.
                items(140) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Equal Group Sizes", 2268, 1132)
                items(141) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Outcome Variances", "Equal Outcome Variances", 2269, 1132)
                items(142) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2270, 1132)
                items(143) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2271, 1132)
                items(144) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2272, 1132)
                items(145) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sided", "Two-Sided", 2273, 1132)

            ' Case 154 has no tool button and no slot 66, 67, 68, 92, 98 or 155 to 160 controls.
            ' It uses 80 for both SetBounds calls and 300 for SetRange. Case 259 follows the same
            ' slot pattern but with different numbers and no SetStart call.
            Case 154
                title = "Beta Regression"
                count = 307
                ' count is 307 here, and the highest slot written is 307. As in case 153, slot 0
                ' and every slot not named below stay Nothing unless the footer loader or
                ' AddStandardRow fills them.
                ReDim items(count)
                state.Add(203, 270, True)
                ' The BuildRow number 199 and the label ending in "(y):" are what set this row
                ' apart from case 153. The first argument stays 4.
                items(1) = state.BuildRow(4, 199, state.NormalizeSelection("Dependent Variable (y):", ""), 240)

                items(302) = state.BuildHeading("interval data 1" & vbTab & "interval data 2" & vbTab & "interval data 3" & vbTab & "interval data 4" & vbTab & "interval data 5" & vbTab & "interval data 6" & vbTab & "interval data 7" & vbTab & "interval data 8")

                items(6) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Enter numeric values or ranges of values", 1, 1008, 2101, "", 380)
                ' Same call as in case 153 apart from the fifth argument, 279 instead of 3593.
                items(3) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Numeric Variable" & vbTab & "Beta Regression 1 Fixed", 0, 1219, 279, "", 100)
                items(38) = state.BuildHeading("Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable")
                items(39) = state.BuildHeading("Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable")
                items(292) = state.BuildHeading("missing" & vbTab & "If the sample sizes are given, specify the relationship between their values.")

                items(9) = state.AddRangeInput(PASS_15.Enums._RangeType.Power, "Power", "Solve For Power", 1286, 2747)
                items(8) = state.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "Alpha", "Alpha", 311, 1130)

                items(293) = state.BuildHeading("Enter a range of values, e.g. 10 to 50 by 10 or 50 to 10 by -10, or enter a list of values separated by spaces, e.g. 10 20 30 40" & vbTab & "Alpha")
                items(7) = state.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, "N1" & vbTab & "N2", "Group Sample Sizes By Ratio", 309, 2102)

                items(294) = state.BuildHeading("Enter multiple values separated by spaces." & vbTab & "N1" & vbTab & "N2")

                ' The slot 306 subheading here lists standard-deviation wording in three
                ' tab-separated parts. The subheading in slot 307 introduces the COV input in slot
                ' 5.
                items(306) = state.BuildSubHeading("Control Standard Deviation (S1" & vbTab & "S1, Control Group Standard Deviation" & vbTab & "S1, Control")

                ' Slot 2 uses Ratio_GE0 and slot 4 uses Ratio_NE1. Both pass "S" as their short
                ' name, and the last two numbers differ from every other case.
                items(2) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GE0, "Ratio s2/s1", "S", 1016, 277)

                items(4) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_NE1, "Risk Difference (RD)", "S", 191, 174)

                items(307) = state.BuildSubHeading("Standard Deviation of Outcome Incidence" & vbTab & "Standard Deviation of Outcome Occurence" & vbTab & "StdDev of Outcomes")

                ' This single COV range input takes the place of the slot 5, 67 and 68 inputs of
                ' case 153. The same call, with 962 and 3594, appears in cases 257 and 259.
                items(5) = state.AddRangeInput(PASS_15.Enums._RangeType.COV, "COV", "COV", 962, 3594)
                ' 195 is passed here, compared with 250 in case 153. The second argument stays 60.
                state.Add(195, 60)

                items(296) = state.BuildHeading("Values must be non-negative and less than 1.")

                items(11) = state.AddCheckBox("Rounded Evenly", 1, 1032, "Arcsine Square Root Transform the Outcome Means")

                ' Slot 163 is used for the indented checkbox in this case and in case 259.
                items(163) = state.AddCheckBox("Rounded Evenly", 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox("Rounded Evenly", 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox("Rounded Evenly", 1, 1483, "Arcsine Root Transformation")

                state.Deactivate()
                items(46) = state.AddTextControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation", "", 0, 205)

                state.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, state)

                items(94) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading("Select the relationship between the sample sizes for the different groups.")

                state.SetStart(80)

                ' Only five list controls are added, and slot 92 stays unassigned. Labels for
                ' slots 90 and 91 are the same control-standard-deviation text, with third
                ' arguments 3 and 4.
                items(20) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 4, 234, 1040)
                items(22) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1040)
                items(90) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 3, 234, 1040)
                items(93) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 3, 234, 1040)
                items(91) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 4, 234, 1040)

                items(301) = state.BuildHeading("existing Fixed Variable")

                items(13) = state.AddTextControl(PASS_15.Enums._ButtonType.TextBox2, "0.0039025125628141", "4", 510, 0, 80)

                ' 2007 is passed to AddStandardRow here. Add(170, 150) follows, as in every case.
                LabelLayout.AddStandardRow(2007, items, state, 150)
                state.Add(170, 150)

                items(18) = state.BuildHeading("Enter a single value or a list of values separated by spaces and use either the TranCov or Vk option for entering the transformation objective.")

                ' Both SetBounds calls in this case start with 80. The list block fills slots 21,
                ' 95, 96, 99 and 97 with third arguments 2, 3, 2, 2, 2, and slot 98 is left empty.
                state.SetBounds(80, 60)
                items(21) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 2, 234, 1041)
                items(95) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1041)
                items(96) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 2, 234, 1041)
                items(99) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 2, 234, 1041)
                items(97) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 2, 234, 1041)

                items(19) = state.BuildHeading("Use the Solve For list box to specify the value you want to solve for; this selection determines whether Power, Alpha, Control Mean (M1), Treatment Mean (M2), Std Deviation of Outcome [var], or N1|N2 appears in the list box. ")

                state.PushState()
                state.SetBounds(80, 140)

                ' Six combos are placed, in slots 156, 154, 157, 151, 152 and 153. The texts used
                ' by slots 158 and 160 in case 153 go to 154 and 157 here.
                items(156) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sample t-test (OLS), one-way ANOVA (OLS) and GLM (Maximum Likelihood)" & vbTab & "Lehmann (1999), Jacqmin-Gadda (2007)" & vbTab & "Beta Regression", "Power", 401, 1132)
                items(154) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Alpha", "Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable", 395, 1132)
                items(157) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Power", "Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable", 397, 1132)
                items(151) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Standard Deviation (S2)", "StdDev", 1399, 1132)
                items(152) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Standard Deviation (S1)", "Rounded Evenly", 964, 1132)
                items(153) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Standard Deviation (S1)", "TranCov", 965, 1132)
                state.PopState()

                ' The only SetRange call that starts with 300 instead of 325.
                state.SetRange(300, 47, 140)
                items(140) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Equal Group Sizes", 2268, 1132)
                items(141) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Outcome Variances", "Equal Outcome Variances", 2269, 1132)
                items(142) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2270, 1132)
                items(143) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2271, 1132)
                items(144) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2272, 1132)
                items(145) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sided", "Two-Sided", 2273, 1132)
            ' Case 256 sizes the array to 308 because it writes slot 308, a third subheading.
            ' Lowering count to 307 would make that assignment throw. Case 257 is sized the same
            ' way for the same slot.
            Case 256
                title = "Beta Regression"
                count = 308
                ' Indices 0 through 308 exist here, one more than in the 307 cases.
                ReDim items(count)
                state.Add(215, 270, True)
                ' BuildRow takes 6 and 1009, and its label speaks of rates from a pair of means.
                ' Case 257 passes 6 and 1010 with a difference-of-means label.
                items(1) = state.BuildRow(6, 1009, state.NormalizeSelection("Rates for each group from pair of means", ""), 240)

                items(302) = state.BuildHeading("interval data 1" & vbTab & "interval data 2" & vbTab & "interval data 3" & vbTab & "interval data 4" & vbTab & "interval data 5" & vbTab & "interval data 6" & vbTab & "interval data 7" & vbTab & "interval data 8")

                ' No slot 3 list control is created in this case. Slot 3 is filled below by a
                ' range input.
                items(6) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Enter numeric values or ranges of values", 1, 1008, 2101, "", 380)
                items(38) = state.BuildHeading("Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable")
                items(39) = state.BuildHeading("Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable")
                items(292) = state.BuildHeading("missing" & vbTab & "If the sample sizes are given, specify the relationship between their values.")

                items(9) = state.AddRangeInput(PASS_15.Enums._RangeType.Power, "Power", "Solve For Power", 1286, 2747)
                items(8) = state.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "Alpha", "Alpha", 311, 1130)

                items(293) = state.BuildHeading("Enter a range of values, e.g. 10 to 50 by 10 or 50 to 10 by -10, or enter a list of values separated by spaces, e.g. 10 20 30 40" & vbTab & "Alpha")
                items(7) = state.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, "N1" & vbTab & "N2", "Group Sample Sizes By Ratio", 309, 2102)

                items(294) = state.BuildHeading("Enter multiple values separated by spaces." & vbTab & "N1" & vbTab & "N2")

                items(306) = state.BuildSubHeading("P1, Control or Reference Group Rate" & vbTab & "P1" & vbTab & "P1, Control Group Rate" & vbTab & "P1, Control")

                ' Slots 2 and 3 are both range inputs here, Unbounded and Unbounded_LL, sharing
                ' 2070 as their last number. Their subheading in slot 306 names the control rate
                ' P1.
                items(2) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, "P1, Control or Reference Group Rate", "S", 361, 2070)
                items(3) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded_LL, "Relative Risk", "RR", 611, 2070)

                items(307) = state.BuildSubHeading("Group Sample Sizes By Ratio")

                ' Slot 4 follows the slot 307 subheading and passes "P2" as its short name. The
                ' slot 308 subheading then introduces the standard-deviation controls.
                items(4) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, "Control SD (S1)", "P2", 360, 2069)

                items(308) = state.BuildSubHeading("Control Group Standard Deviation (S1)" & vbTab & "S1" & vbTab & "S1, Control Group Standard Deviation" & vbTab & "S1, Control")

                items(10) = state.AddToolButton(PASS_15.Enums._ToolButton.StdDev)

                items(66) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Std Deviation of Outcome Incidence" & vbTab & "Std Deviation of Outcome Occurence" & vbTab & "of Outcomes", 0, 2261, 3587, state.NormalizeSelection("Common Standard Deviation (S)", ""), 320)

                items(5) = state.AddRangeInput(PASS_15.Enums._RangeType.SD, "Treatment SD (S2)", "S2", 958, 3588)
                items(67) = state.AddRangeInput(PASS_15.Enums._RangeType.SD, "Ratio s2/s1", "S", 349, 3589)
                items(68) = state.AddRangeInput(PASS_15.Enums._RangeType.Corr_GE0_LT1, "Patient Correlation (Corr)", "Corr", 461, 3590)
                state.Add(240, 60)

                items(296) = state.BuildHeading("Values must be non-negative and less than 1.")

                ' This checkbox label refers to all rates and is shared only with case 257. The
                ' other four cases use the outcome-means label.
                items(11) = state.AddCheckBox("Rounded Evenly", 1, 1032, "Arcsine Root Transform All Rates")

                ' Slot 161 is used for the indented checkbox here and in case 257.
                items(161) = state.AddCheckBox("Rounded Evenly", 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox("Rounded Evenly", 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox("Rounded Evenly", 1, 1483, "Arcsine Root Transformation")

                state.Deactivate()
                items(46) = state.AddTextControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation", "", 0, 205)

                state.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, state)

                items(94) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading("Select the relationship between the sample sizes for the different groups.")

                state.SetStart(80)

                items(20) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 4, 234, 1040)
                items(22) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1040)
                items(90) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Mean (M1)", 3, 234, 1040)
                ' Slots 93 and 99 carry the treatment event-rate label in this case, while the
                ' other slots keep the labels used in case 153.
                items(93) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Event Rate (P2)", 3, 234, 1040)
                items(91) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 4, 234, 1040)
                items(92) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 4, 234, 1040)

                items(301) = state.BuildHeading("existing Fixed Variable")

                items(13) = state.AddTextControl(PASS_15.Enums._ButtonType.TextBox2, "0.0039025125628141", "4", 510, 0, 80)

                ' 2277 is passed to AddStandardRow here.
                LabelLayout.AddStandardRow(2277, items, state, 150)
                state.Add(170, 150)

                items(18) = state.BuildHeading("Enter a single value or a list of values separated by spaces and use either the TranCov or Vk option for entering the transformation objective.")

                state.SetBounds(90, 60)
                items(21) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 2, 234, 1041)
                items(95) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1041)
                items(96) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Mean (M1)", 1, 234, 1041)
                items(99) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Event Rate (P2)", 1, 234, 1041)
                items(97) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 1, 234, 1041)
                items(98) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 2, 234, 1041)

                items(19) = state.BuildHeading("Use the Solve For list box to specify the value you want to solve for; this selection determines whether Power, Alpha, Control Mean (M1), Treatment Mean (M2), Std Deviation of Outcome [var], or N1|N2 appears in the list box. ")

                state.PushState()
                state.SetBounds(88, 140)

                ' This case adds a combo in slot 150 before slot 156, with the same group-size
                ' list used by slot 140 but "Control Mean Rate" as its second text. Ten combos
                ' fill slots 150 and 152 to 160, except slot 151.
                items(150) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Control Mean Rate", 388, 1132)
                items(156) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sample t-test (OLS), one-way ANOVA (OLS) and GLM (Maximum Likelihood)" & vbTab & "Lehmann (1999), Jacqmin-Gadda (2007)" & vbTab & "Beta Regression", "Power", 401, 1132)
                items(158) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Alpha", "Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable", 395, 1132)
                items(160) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Power", "Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable", 397, 1132)
                ' Slots 154, 155 and 153 use 391, 392 and 390 here instead of the 1399, 2267 and
                ' 2265 seen in case 153. The slot 155 and 153 calls pass identical texts.
                items(154) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Std Deviation of Outcome Incidence" & vbTab & "Std Deviation of Outcome Occurence" & vbTab & "StdDev", "StdDev", 391, 1132)
                items(155) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation" & vbTab & "TranCov", "TranCov", 392, 1132)
                items(152) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Mean (M1)", "Rounded Evenly", 954, 1132)
                items(153) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation" & vbTab & "TranCov", "TranCov", 390, 1132)
                items(157) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two (Equal)" & vbTab & "Four (Equal)", "Equal", 2266, 1132)
                items(159) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Standard Deviation (S2)", "N", 2267, 1132)
                state.PopState()

                state.SetRange(325, 47, 140)
                items(140) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Equal Group Sizes", 2268, 1132)
                items(141) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Outcome Variances", "Equal Outcome Variances", 2269, 1132)
                items(142) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2270, 1132)
                items(143) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2271, 1132)
                items(144) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2272, 1132)
                items(145) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sided", "Two-Sided", 2273, 1132)
            ' Case 257 has no SetStart call, uses 115 for both SetBounds calls, and is sized to
            ' 308 for its slot 308 subheading. Its structure otherwise matches case 259 more
            ' closely than case 256.
            Case 257
                title = "Beta Regression"
                count = 308
                ReDim items(count)
                state.Add(203, 270, True)
                items(1) = state.BuildRow(6, 1010, state.NormalizeSelection("Rates for each group from difference of means", ""), 240)

                items(302) = state.BuildHeading("interval data 1" & vbTab & "interval data 2" & vbTab & "interval data 3" & vbTab & "interval data 4" & vbTab & "interval data 5" & vbTab & "interval data 6" & vbTab & "interval data 7" & vbTab & "interval data 8")

                items(6) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Enter numeric values or ranges of values", 1, 1008, 2101, "", 380)
                items(38) = state.BuildHeading("Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable")
                items(39) = state.BuildHeading("Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable")
                items(292) = state.BuildHeading("missing" & vbTab & "If the sample sizes are given, specify the relationship between their values.")

                items(9) = state.AddRangeInput(PASS_15.Enums._RangeType.Power, "Power", "Solve For Power", 1286, 2747)
                items(8) = state.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "Alpha", "Alpha", 311, 1130)

                items(293) = state.BuildHeading("Enter a range of values, e.g. 10 to 50 by 10 or 50 to 10 by -10, or enter a list of values separated by spaces, e.g. 10 20 30 40" & vbTab & "Alpha")
                items(7) = state.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, "N1" & vbTab & "N2", "Group Sample Sizes By Ratio", 309, 2102)

                items(294) = state.BuildHeading("Enter multiple values separated by spaces." & vbTab & "N1" & vbTab & "N2")

                items(306) = state.BuildSubHeading("P1, Control or Reference Group Rate" & vbTab & "P1" & vbTab & "P1, Control Group Rate" & vbTab & "P1, Control")

                ' Slots 2 and 3 take the two relative-risk ranges Ratio_GT1_RU and Ratio_LT1_RL,
                ' and slot 4 takes a Ratio_GT0 risk difference. Case 259 reuses the slot 4 call
                ' unchanged.
                items(2) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT1_RU, "Relative Risk (RR) > 1 (RU)", "RRG1", 960, 2074)
                items(3) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_LT1_RL, "Relative Risk (RR) < 1 (RL)", "RRL1", 961, 2075)

                items(307) = state.BuildSubHeading("Risk Difference (RD)" & vbTab & "RD")

                items(4) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, "Risk Difference (RD)", "RD", 959, 3596)

                items(308) = state.BuildSubHeading("Standard Deviation of Outcome Incidence" & vbTab & "Standard Deviation of Outcome Occurence" & vbTab & "StdDev of Outcomes")

                items(5) = state.AddRangeInput(PASS_15.Enums._RangeType.COV, "COV", "COV", 962, 3594)
                ' 80 is passed here, as in case 259, compared with 250 and 240 in the cases that
                ' add the standard-deviation block.
                state.Add(80, 60)

                items(296) = state.BuildHeading("Values must be non-negative and less than 1.")

                items(11) = state.AddCheckBox("Rounded Evenly", 1, 1032, "Arcsine Root Transform All Rates")

                items(161) = state.AddCheckBox("Rounded Evenly", 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox("Rounded Evenly", 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox("Rounded Evenly", 1, 1483, "Arcsine Root Transformation")

                state.Deactivate()
                items(46) = state.AddTextControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation", "", 0, 205)

                state.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, state)

                items(94) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading("Select the relationship between the sample sizes for the different groups.")

                ' The first list block starts here without SetStart(80), so it is built from
                ' whatever state the slot 300 heading and earlier calls left.
                items(20) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 4, 234, 1040)
                items(22) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1040)
                items(90) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 3, 234, 1040)
                items(93) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Event Rate (P2)", 3, 234, 1040)
                items(91) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 4, 234, 1040)

                items(301) = state.BuildHeading("existing Fixed Variable")

                items(13) = state.AddTextControl(PASS_15.Enums._ButtonType.TextBox2, "0.0039025125628141", "4", 510, 0, 80)

                ' 1011 is passed to AddStandardRow here.
                LabelLayout.AddStandardRow(1011, items, state, 150)
                state.Add(170, 150)

                items(18) = state.BuildHeading("Enter a single value or a list of values separated by spaces and use either the TranCov or Vk option for entering the transformation objective.")

                ' 115 is used both here and in the SetBounds inside the Push/Pop bracket. The list
                ' block leaves slot 98 empty.
                state.SetBounds(115, 60)
                items(21) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 2, 234, 1041)
                items(95) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1041)
                items(96) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 2, 234, 1041)
                items(99) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Event Rate (P2)", 2, 234, 1041)
                items(97) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 2, 234, 1041)

                items(19) = state.BuildHeading("Use the Solve For list box to specify the value you want to solve for; this selection determines whether Power, Alpha, Control Mean (M1), Treatment Mean (M2), Std Deviation of Outcome [var], or N1|N2 appears in the list box. ")

                state.PushState()
                state.SetBounds(115, 140)

                ' The combo block mirrors case 256 from slot 150 through 160, except slots 157 and
                ' 159. Slots 154 and 155 use 2278 and 2279, and slots 152 and 153 carry the
                ' control-standard-deviation labels with 964 and 965.
                items(150) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Control Mean Rate", 388, 1132)
                items(156) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sample t-test (OLS), one-way ANOVA (OLS) and GLM (Maximum Likelihood)" & vbTab & "Lehmann (1999), Jacqmin-Gadda (2007)" & vbTab & "Beta Regression", "Power", 401, 1132)
                items(158) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Alpha", "Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable", 395, 1132)
                items(160) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Power", "Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable", 397, 1132)
                items(154) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Std Deviation of Outcome Incidence" & vbTab & "Std Deviation of Outcome Occurence" & vbTab & "StdDev", "StdDev", 2278, 1132)
                items(155) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation" & vbTab & "TranCov", "TranCov", 2279, 1132)
                items(152) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Standard Deviation (S1)", "Rounded Evenly", 964, 1132)
                items(153) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Standard Deviation (S1)", "TranCov", 965, 1132)
                state.PopState()

                state.SetRange(325, 47, 140)
                items(140) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Equal Group Sizes", 2268, 1132)
                items(141) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Outcome Variances", "Equal Outcome Variances", 2269, 1132)
                items(142) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2270, 1132)
                items(143) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2271, 1132)
                items(144) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2272, 1132)
                items(145) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sided", "Two-Sided", 2273, 1132)
            ' Case 258 follows the slot layout of case 153. Its differences are the Add value 205,
            ' BuildRow number 195, slot 3 number 3591, the odds-ratio input in slot 2, the P2
            ' input in slot 4, treatment-mean labels on slots 93, 99 and 154, and AddStandardRow
            ' 2276.
            Case 258
                title = "Beta Regression"
                count = 307
                ReDim items(count)
                state.Add(205, 270, True)
                items(1) = state.BuildRow(4, 195, state.NormalizeSelection("Dependent Variable:", ""), 240)

                items(302) = state.BuildHeading("interval data 1" & vbTab & "interval data 2" & vbTab & "interval data 3" & vbTab & "interval data 4" & vbTab & "interval data 5" & vbTab & "interval data 6" & vbTab & "interval data 7" & vbTab & "interval data 8")

                items(6) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Enter numeric values or ranges of values", 1, 1008, 2101, "", 380)
                items(3) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Numeric Variable" & vbTab & "Beta Regression 1 Fixed", 0, 1219, 3591, "", 100)
                items(38) = state.BuildHeading("Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable")
                items(39) = state.BuildHeading("Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable")
                items(292) = state.BuildHeading("missing" & vbTab & "If the sample sizes are given, specify the relationship between their values.")

                items(9) = state.AddRangeInput(PASS_15.Enums._RangeType.Power, "Power", "Solve For Power", 1286, 2747)
                items(8) = state.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "Alpha", "Alpha", 311, 1130)

                items(293) = state.BuildHeading("Enter a range of values, e.g. 10 to 50 by 10 or 50 to 10 by -10, or enter a list of values separated by spaces, e.g. 10 20 30 40" & vbTab & "Alpha")
                items(7) = state.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, "N1" & vbTab & "N2", "Group Sample Sizes By Ratio", 309, 2102)

                items(294) = state.BuildHeading("Enter multiple values separated by spaces." & vbTab & "N1" & vbTab & "N2")

                items(306) = state.BuildSubHeading("Group Sample Sizes By Ratio")
                ' Slots 2 and 4 are Unbounded as in case 153, with 162/175 and 160/176 as their
                ' last two numbers.
                items(2) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, "Odds Ratio", "S", 162, 175)

                items(4) = state.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, "Control SD (S1)", "P2", 160, 176)

                items(307) = state.BuildSubHeading("Control Group Standard Deviation (S1)" & vbTab & "S1" & vbTab & "S1, Control Group Standard Deviation" & vbTab & "S1, Control")

                items(10) = state.AddToolButton(PASS_15.Enums._ToolButton.StdDev)

                items(66) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Std Deviation of Outcome Incidence" & vbTab & "Std Deviation of Outcome Occurence" & vbTab & "of Outcomes", 0, 2261, 3587, state.NormalizeSelection("Common Standard Deviation (S)", ""), 320)

                items(5) = state.AddRangeInput(PASS_15.Enums._RangeType.SD, "Treatment SD (S2)", "S2", 958, 3588)
                items(67) = state.AddRangeInput(PASS_15.Enums._RangeType.SD, "Ratio s2/s1", "S", 349, 3589)
                items(68) = state.AddRangeInput(PASS_15.Enums._RangeType.Corr_GE0_LT1, "Patient Correlation (Corr)", "Corr", 461, 3590)
                state.Add(250, 60)

                items(296) = state.BuildHeading("Values must be non-negative and less than 1.")

                items(11) = state.AddCheckBox("Rounded Evenly", 1, 1032, "Arcsine Square Root Transform the Outcome Means")

                ' Slot 162 is used for the indented checkbox, as in case 153.
                items(162) = state.AddCheckBox("Rounded Evenly", 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox("Rounded Evenly", 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox("Rounded Evenly", 1, 1483, "Arcsine Root Transformation")

                state.Deactivate()
                items(46) = state.AddTextControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation", "", 0, 205)

                state.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, state)

                items(94) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading("Select the relationship between the sample sizes for the different groups.")

                state.SetStart(80)

                items(20) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 4, 234, 1040)
                items(22) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1040)
                items(90) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Mean (M1)", 3, 234, 1040)
                items(93) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Mean (M2)", 3, 234, 1040)
                items(91) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 4, 234, 1040)
                items(92) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 4, 234, 1040)

                items(301) = state.BuildHeading("existing Fixed Variable")

                items(13) = state.AddTextControl(PASS_15.Enums._ButtonType.TextBox2, "0.0039025125628141", "4", 510, 0, 80)

                ' 2276 is passed to AddStandardRow here.
                LabelLayout.AddStandardRow(2276, items, state, 150)
                state.Add(170, 150)

                items(18) = state.BuildHeading("Enter a single value or a list of values separated by spaces and use either the TranCov or Vk option for entering the transformation objective.")

                state.SetBounds(90, 60)
                items(21) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 2, 234, 1041)
                items(95) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1041)
                items(96) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Mean (M1)", 1, 234, 1041)
                items(99) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Mean (M2)", 1, 234, 1041)
                items(97) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 1, 234, 1041)
                items(98) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Standard Deviation (S2)", 2, 234, 1041)

                items(19) = state.BuildHeading("Use the Solve For list box to specify the value you want to solve for; this selection determines whether Power, Alpha, Control Mean (M1), Treatment Mean (M2), Std Deviation of Outcome [var], or N1|N2 appears in the list box. ")

                state.PushState()
                state.SetBounds(88, 140)

                items(156) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sample t-test (OLS), one-way ANOVA (OLS) and GLM (Maximum Likelihood)" & vbTab & "Lehmann (1999), Jacqmin-Gadda (2007)" & vbTab & "Beta Regression", "Power", 401, 1132)
                items(158) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Alpha", "Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable", 395, 1132)
                items(160) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Power", "Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable", 397, 1132)
                ' Combo 154 carries the treatment-mean label with 1482 here and in case 259,
                ' compared with 1399 in cases 153 and 154.
                items(154) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Mean (M2)", "StdDev", 1482, 1132)
                items(152) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Mean (M1)", "Rounded Evenly", 954, 1132)
                items(153) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation" & vbTab & "TranCov", "TranCov", 2265, 1132)
                items(157) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two (Equal)" & vbTab & "Four (Equal)", "Equal", 2266, 1132)
                items(155) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Standard Deviation (S2)", "N", 2267, 1132)

                state.PopState()

                state.SetRange(325, 47, 140)
                items(140) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Equal Group Sizes", 2268, 1132)
                items(141) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Outcome Variances", "Equal Outcome Variances", 2269, 1132)
                items(142) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2270, 1132)
                items(143) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2271, 1132)
                items(144) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2272, 1132)
                items(145) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sided", "Two-Sided", 2273, 1132)
            ' Case 259 follows the slot layout of case 154, but skips SetStart and uses 115 for
            ' both SetBounds calls and 325 for SetRange. Slots 2 and 4 are both Ratio_GT0 inputs.
            Case 259
                title = "Beta Regression"
                count = 307
                ReDim items(count)
                state.Add(203, 270, True)
                ' BuildRow takes 4 and 196 here, with the same "(y):" label as case 154.
                items(1) = state.BuildRow(4, 196, state.NormalizeSelection("Dependent Variable (y):", ""), 240)

                items(302) = state.BuildHeading("interval data 1" & vbTab & "interval data 2" & vbTab & "interval data 3" & vbTab & "interval data 4" & vbTab & "interval data 5" & vbTab & "interval data 6" & vbTab & "interval data 7" & vbTab & "interval data 8")

                items(6) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Enter numeric values or ranges of values", 1, 1008, 2101, "", 380)
                ' Same call as in case 154 apart from the fifth argument, 274 instead of 279.
                items(3) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Numeric Variable" & vbTab & "Beta Regression 1 Fixed", 0, 1219, 274, "", 100)
                items(38) = state.BuildHeading("Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable")
                items(39) = state.BuildHeading("Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable")
                items(292) = state.BuildHeading("missing" & vbTab & "If the sample sizes are given, specify the relationship between their values.")

                items(9) = state.AddRangeInput(PASS_15.Enums._RangeType.Power, "Power", "Solve For Power", 1286, 2747)
                items(8) = state.AddRangeInput(PASS_15.Enums._RangeType.Alpha, "Alpha", "Alpha", 311, 1130)

                items(293) = state.BuildHeading("Enter a range of values, e.g. 10 to 50 by 10 or 50 to 10 by -10, or enter a list of values separated by spaces, e.g. 10 20 30 40" & vbTab & "Alpha")
                items(7) = state.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, "N1" & vbTab & "N2", "Group Sample Sizes By Ratio", 309, 2102)

                items(294) = state.BuildHeading("Enter multiple values separated by spaces." & vbTab & "N1" & vbTab & "N2")

                items(306) = state.BuildSubHeading("Control Standard Deviation (S1" & vbTab & "S1, Control Group Standard Deviation" & vbTab & "S1, Control")
                ' Both range inputs use Ratio_GT0 and the same label. Slot 2 passes "S", 1016 and
                ' 272, and slot 4 repeats the case 257 call with "RD".
                items(2) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, "Risk Difference (RD)", "S", 1016, 272)

                items(4) = state.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, "Risk Difference (RD)", "RD", 959, 3596)

                items(307) = state.BuildSubHeading("Standard Deviation of Outcome Incidence" & vbTab & "Standard Deviation of Outcome Occurence" & vbTab & "StdDev of Outcomes")

                items(5) = state.AddRangeInput(PASS_15.Enums._RangeType.COV, "COV", "COV", 962, 3594)
                state.Add(80, 60)

                items(296) = state.BuildHeading("Values must be non-negative and less than 1.")

                items(11) = state.AddCheckBox("Rounded Evenly", 1, 1032, "Arcsine Square Root Transform the Outcome Means")

                ' Slot 163 is used for the indented checkbox, as in case 154.
                items(163) = state.AddCheckBox("Rounded Evenly", 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox("Rounded Evenly", 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox("Rounded Evenly", 1, 1483, "Arcsine Root Transformation")

                state.Deactivate()
                items(46) = state.AddTextControl(PASS_15.Enums._ButtonType.ComboBox2, "Arcsine Root Transformation", "", 0, 205)

                state.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, state)

                items(94) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading("Select the relationship between the sample sizes for the different groups.")

                ' No SetStart(80) runs before this block, as in case 257. The five list controls
                ' leave slot 92 unassigned.
                items(20) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 4, 234, 1040)
                items(22) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1040)
                items(90) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 3, 234, 1040)
                items(93) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Mean (M2)", 3, 234, 1040)
                items(91) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 4, 234, 1040)

                items(301) = state.BuildHeading("existing Fixed Variable")

                items(13) = state.AddTextControl(PASS_15.Enums._ButtonType.TextBox2, "0.0039025125628141", "4", 510, 0, 80)

                ' 2013 is passed to AddStandardRow here.
                LabelLayout.AddStandardRow(2013, items, state, 150)
                state.Add(170, 150)

                items(18) = state.BuildHeading("Enter a single value or a list of values separated by spaces and use either the TranCov or Vk option for entering the transformation objective.")

                state.SetBounds(115, 60)
                items(21) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Power", 2, 234, 1041)
                items(95) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Alpha", 3, 234, 1041)
                items(96) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 2, 234, 1041)
                items(99) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Treatment Mean (M2)", 2, 234, 1041)
                items(97) = state.AddListControl(PASS_15.Enums._ButtonType.ListBox, "Control Standard Deviation (S1)", 2, 234, 1041)

                items(19) = state.BuildHeading("Use the Solve For list box to specify the value you want to solve for; this selection determines whether Power, Alpha, Control Mean (M1), Treatment Mean (M2), Std Deviation of Outcome [var], or N1|N2 appears in the list box. ")
                state.PushState()
                state.SetBounds(115, 140)

                ' The combo block uses the case 154 slots 156, 154, 157, 151, 152 and 153. Slot
                ' 151 carries the treatment-mean label with 1482.
                items(156) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sample t-test (OLS), one-way ANOVA (OLS) and GLM (Maximum Likelihood)" & vbTab & "Lehmann (1999), Jacqmin-Gadda (2007)" & vbTab & "Beta Regression", "Power", 401, 1132)
                items(154) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Alpha", "Fixed Predictors" & vbTab & "Beta Regression" & vbTab & "Power" & vbTab & "Alpha" & vbTab & "N" & vbTab & "Dependent Variable", 395, 1132)
                items(157) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Power", "Enter numeric values or ranges of values for pairs of means." & vbTab & "Beta Regression 1" & vbTab & "Numeric Variable", 397, 1132)
                items(151) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Treatment Mean (M2)", "StdDev", 1482, 1132)
                items(152) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Standard Deviation (S1)", "Rounded Evenly", 964, 1132)
                items(153) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Control Standard Deviation (S1)", "TranCov", 965, 1132)

                state.PopState()

                ' 325 here, unlike case 154, even though the slots match that case. The six
                ' closing combos match every other case.
                state.SetRange(325, 47, 140)
                items(140) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Group Sizes" & vbTab & "by Group" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sample Size Proportional to Group StdDev" & vbTab & "Sampling", "Equal Group Sizes", 2268, 1132)
                items(141) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Equal Outcome Variances", "Equal Outcome Variances", 2269, 1132)
                items(142) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2270, 1132)
                items(143) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2271, 1132)
                items(144) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "One-Sided", "One-Sided", 2272, 1132)
                items(145) = state.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, "Two-Sided", "Two-Sided", 2273, 1132)
        End Select

    End Sub
End Module
