' Fills in the control layout for one of three dialog forms (IDs 117, 114 and 115). A single
' procedure picks a branch by form ID. Each branch sets the form title, sizes the ControlName
' array, and then calls the formlayout builder over and over, storing each returned string in a
' fixed slot of ControlName. Calls run strictly top to bottom on the same ByRef formlayout, so the
' order of the Add, SetBounds, Deactivate/Activate and PushState/PopState calls decides which
' entries they surround. Slot numbers are chosen per form, so the same index can name different
' controls in different forms.
Imports PASS_15.Enums
''' <summary>
''' Holds only BuildControlLayout, which callers reach without qualifying it by the module name.
''' </summary>
Module LayoutBuilder7
    ''' <summary>
    ''' Fills FormText, MaxControl and ControlName for the procedure named by formId, and the
    ''' caller receives the new array through ByRef. There is no Case Else, so a form ID with no
    ''' matching Case leaves all three outputs exactly as the caller passed them. formId itself is
    ''' never changed.
    ''' </summary>
    Public Sub BuildControlLayout(ByRef formId As Integer, ByRef FormText As String, ByRef MaxControl As Integer, ByRef ControlName() As String, ByRef formlayout As LabelLayout.PanelState)
        ' Each Case matches one exact integer, and no two values overlap, so the order 117, 114,
        ' 115 has no effect on which branch runs.
        Select Case formId

            ' Form 117 has the largest layout. It is the only branch that uses sub-headings,
            ' AddListEntry blocks, AddSelector for its initialization fields and an EntryScope for
            ' LoadEntryValues.
            Case 117
                ' All three branches look up the same resource ID, so the title does not tell the
                ' three forms apart.
                FormText = ResourceStrings.Lookup(596287)
                MaxControl = 310
                ' ReDim without Preserve drops whatever array the caller passed. ReDim
                ' ControlName(310) gives 311 slots, indexed 0 to 310. The highest index this
                ' branch writes is 309, so slots 0 and 310, and every index never assigned below,
                ' stay Nothing.
                ReDim ControlName(MaxControl)
                ' Each branch starts with an Add call whose third argument is True. The later Add
                ' calls in the same branch omit that argument.
                formlayout.Add(170, 270, True)
                ' NormalizeSelection is evaluated first, and its result is passed into BuildRow.
                ' Branches 117 and 115 pass a fourth width-like argument (180, 230), while 114
                ' leaves it out.
                ControlName(1) = formlayout.BuildRow(2, 2289, formlayout.NormalizeSelection("Node 1; ", ""), 180)

                ' Heading slots are shared across all three forms: 38, 39, 292, 293, 294, 296,
                ' 300, 301, 18 and 19 hold the same heading text in every branch. Input-control
                ' slots are not shared in the same way.
                ControlName(38) = formlayout.BuildHeading("Output Column")
                ControlName(39) = formlayout.BuildHeading("Axes")
                ControlName(292) = formlayout.BuildHeading("Control Parameters")

                ' In this form the Alpha entry sits in slot 8 and the Power entry in slot 7. In
                ' forms 114 and 115 they sit one slot higher, at 9 and 8.
                ControlName(8) = formlayout.AddRangeEntry(_RangeType.Power, _
                                                          "Alpha", "The alpha level required for the conducted test, expressed as a decimal.", 1286, 2747)

                ControlName(7) = formlayout.AddRangeEntry(_RangeType.Alpha, _
                                                          "Power", "The required power of the conducted test, expressed as a decimal.", 311, 1029)

                ControlName(293) = formlayout.BuildHeading("Distribution")

                ' Only this selector passes the optional sixth argument (100). The other
                ' AddSelector calls leave it at its default.
                ControlName(2) = formlayout.AddSelector(_ButtonType.ComboBox2, "Number of Trials Degrees of Freedom", "Distribution Type", 350, 3606, 100)
                ControlName(6) = formlayout.AddSelector(_ButtonType.ComboBox2, "Degrees of Freedom List", "Standard Deviation", 600, 3607)
                ControlName(5) = formlayout.AddRangeEntry(_RangeType.NGroup, "Output Column", "Total Number of Trials Across Groups", 351, 3605)


                ControlName(294) = formlayout.BuildHeading("Control Parameters for Groups")

                ' Slots 308 and 309 are used only by form 117, and both take their sub-heading
                ' text from resource lookups.
                ControlName(308) = formlayout.BuildSubHeading(ResourceStrings.Lookup(697191))

                ControlName(30) = formlayout.AddListEntry(_ButtonType.ListBox, "Group: Number of Trials", 1, 2295, 3608, "Let N vary as a function of a random variable or other series of numbers", 310, 0, 0)
                ControlName(31) = formlayout.AddRangeEntry(_RangeType.SD, "Group: Standard Deviation", "Group Standard Deviation", 735, 3609)

                ControlName(3) = formlayout.AddSelector(_ButtonType.ComboBox2, "Input Columns", "Number of Trials Control Parameters", 470, 3604)
                ControlName(14) = formlayout.AddRangeEntry(_RangeType.GEP5_LE2, "X Value", "Group Standard Deviation", 736, 3553)


                ControlName(309) = formlayout.BuildSubHeading(ResourceStrings.Lookup(697446))
                ' The tool-button slot and kind differ by form: StdDev in slot 10 here, ChiSquare
                ' in slot 10 for 114, and OddsRatio in slot 123 for 115.
                ControlName(10) = formlayout.AddToolButton(_ToolButton.StdDev)
                ControlName(9) = formlayout.AddRangeEntry(_RangeType.SD, "Output Column for Base Standard Deviation:", "Data column or single value for the output Standard Deviation value", 349, 3603)


                ' This second Add call opens the mean-value section with a first argument of 170,
                ' where forms 114 and 115 use 90.
                formlayout.Add(170, 60)
                ControlName(296) = formlayout.BuildHeading("Mean Value")
                ControlName(11) = formlayout.AddCheckBox("Numeric Value or Column Containing Means ", 1, 1032, ResourceStrings.Lookup(611309))
                ' formlayout.Indent is read fresh when each argument is evaluated, so these two
                ' checkboxes get Indent + 20 from whatever Indent holds at that moment.
                ControlName(161) = formlayout.AddCheckBox("Group: Mean", 1, 2104, formlayout.Indent + 20)
                ControlName(47) = formlayout.AddCheckBox("All-Group Mean", 1, 1450, formlayout.Indent + 20)
                ControlName(112) = formlayout.AddCheckBox(ResourceStrings.Lookup(602234), 0, 1449)
                ControlName(28) = formlayout.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                ' The Deactivate and Activate pair wraps only the Group combo box. That combo
                ' lands in slot 46 here and in form 115, but in slot 22 in form 114.
                formlayout.Deactivate()
                ControlName(46) = formlayout.AddField(_ButtonType.ComboBox2, "Group", "", 0, 205)

                formlayout.Activate()
                ' The three Slot fields are assigned before ColNames is passed on. Only form 117
                ' builds an EntryScope and uses PageKinds.Warning; the other forms call the
                ' shorter overload with PageKinds.Footer.
                Dim ColNames As LabelLayout.EntryScope
                ColNames.Slot102 = 85
                ColNames.Slot104 = 86
                ColNames.Slot107 = 87

                ' ControlName is passed in after the ReDim, so anything stored into it through
                ' this call must fall within indices 0 to 310.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Warning, ColNames, ControlName, formlayout)

                ' The default checkbox goes in slot 110 here because slot 90 holds a list entry in
                ' this form. Forms 114 and 115 put the default checkbox in slot 90.
                ControlName(110) = formlayout.AddDefaultCheckBox()

                ControlName(300) = formlayout.BuildHeading("Mean")


                ' SetBounds is called right before the mean list block, so these eight list
                ' entries follow it. All of them pass 234, and all but slot 103 pass 1040; slot
                ' 103 passes 1041, like the block under the range heading.
                formlayout.SetBounds(85, 60)
                ControlName(20) = formlayout.AddListEntry(_ButtonType.ListBox, "Alpha", 4, 234, 1040)
                ControlName(22) = formlayout.AddListEntry(_ButtonType.ListBox, "Power", 4, 234, 1040)
                ControlName(90) = formlayout.AddListEntry(_ButtonType.ListBox, ResourceStrings.Lookup(646604), 4, 234, 1040)
                ControlName(91) = formlayout.AddListEntry(_ButtonType.ListBox, ResourceStrings.Lookup(565440), 2, 234, 1040)
                ControlName(92) = formlayout.AddListEntry(_ButtonType.ListBox, "Power", 2, 234, 1040)
                ControlName(93) = formlayout.AddListEntry(_ButtonType.ListBox, "Number of Groups", 2, 234, 1040)
                ControlName(94) = formlayout.AddListEntry(_ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1040)
                ControlName(103) = formlayout.AddListEntry(_ButtonType.ListBox, ResourceStrings.Lookup(601611), 2, 234, 1041)


                ControlName(301) = formlayout.BuildHeading("DF Array")

                ControlName(13) = formlayout.AddField(_ButtonType.TextBox2, "DF Array Label", "DF Array label", 510, 0, 80)
                ' Form 117 finishes its DF Array row with AddRowWithOptions and the Finish label
                ' style. The other two forms use AddStandardRow instead.
                LabelLayout.AddRowWithOptions(2292, ControlName, formlayout, 170, LabelLayout.ControlIds.LabelStyle.Finish)


                formlayout.Add(170, 170)
                ControlName(18) = formlayout.BuildHeading("Restrict to Data Column Range")

                ' The list entries under the range heading use new bounds of 75 and 60, and all of
                ' them pass 1041 as their last argument.
                formlayout.SetBounds(75, 60)
                ControlName(21) = formlayout.AddListEntry(_ButtonType.ListBox, "Alpha", 2, 234, 1041)
                ControlName(95) = formlayout.AddListEntry(_ButtonType.ListBox, "Power", 3, 234, 1041)
                ControlName(96) = formlayout.AddListEntry(_ButtonType.ListBox, "Power", 2, 234, 1041)
                ControlName(97) = formlayout.AddListEntry(_ButtonType.ListBox, "Number of Groups", 2, 234, 1041)
                ControlName(98) = formlayout.AddListEntry(_ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1041)
                ControlName(99) = formlayout.AddListEntry(_ButtonType.ListBox, ResourceStrings.Lookup(601611), 2, 234, 1041)
                ControlName(19) = formlayout.BuildHeading("Initialization Constraints")

                ' These nine initialization selectors share one SetBounds(75, 140) call and all
                ' pass 1132 as their last argument. Their slot numbers run from 150 to 157 plus
                ' 102, in no sequential order.
                formlayout.SetBounds(75, 140)
                ControlName(150) = formlayout.AddSelector(_ButtonType.ComboBox2, "Lower MC", "Lower MultiComp", 427, 1132)
                ControlName(102) = formlayout.AddSelector(_ButtonType.ComboBox2, "Upper MultiComp", "Upper MultiComp", 1370, 1132)
                ControlName(154) = formlayout.AddSelector(_ButtonType.ComboBox2, ResourceStrings.Lookup(601611), ResourceStrings.Lookup(315302), 429, 1132)
                ControlName(153) = formlayout.AddSelector(_ButtonType.ComboBox2, ResourceStrings.Lookup(697585), "Delta", 2294, 1132)
                ControlName(156) = formlayout.AddSelector(_ButtonType.ComboBox2, "Power", "Power Display ", 737, 1132)
                ControlName(155) = formlayout.AddSelector(_ButtonType.ComboBox2, "Power", "Output Column", 395, 1132)
                ControlName(157) = formlayout.AddSelector(_ButtonType.ComboBox2, "Alpha", "Axes", 397, 1132)
                ControlName(151) = formlayout.AddSelector(_ButtonType.ComboBox2, "Number of Groups", "Number of Variables", 2290, 1132)
                ControlName(152) = formlayout.AddSelector(_ButtonType.ComboBox2, ResourceStrings.Lookup(631309), "Range_DF", 2291, 1132)

            ' Form 114 sizes ControlName to 302. Its highest written index is 301, so slot 302 is
            ' spare. Unlike the other forms, it adds a second Control Parameters heading in slot
            ' 295.
            Case 114
                FormText = ResourceStrings.Lookup(596287)
                MaxControl = 302
                ReDim ControlName(MaxControl)
                formlayout.Add(170, 270, True)
                ControlName(1) = formlayout.BuildRow(2, 379, formlayout.NormalizeSelection("Node 1; ", ""))
                ControlName(295) = formlayout.BuildHeading("Control Parameters")
                ' Here slot 3 holds the number-of-trials entry limited to Int_1to100, while in
                ' form 117 slot 3 is an input-column selector.
                ControlName(3) = formlayout.AddRangeEntry(_RangeType.Int_1to100, "Number of Trials Constraints", "Data column or a single value greater than 1", 339, 1073)
                ControlName(38) = formlayout.BuildHeading("Output Column")
                ControlName(39) = formlayout.BuildHeading("Axes")
                ControlName(292) = formlayout.BuildHeading("Control Parameters")

                ControlName(9) = formlayout.AddRangeEntry(_RangeType.Power, _
                                                          "Alpha", "The alpha level required for the conducted test, expressed as a decimal.", 1286, 2747)

                ControlName(8) = formlayout.AddRangeEntry(_RangeType.Alpha, _
                                                          "Power", "The required power of the conducted test, expressed as a decimal.", 311, 1029)
                ControlName(293) = formlayout.BuildHeading("Distribution")
                ControlName(6) = formlayout.AddRangeEntry(_RangeType.AtLeastOne, "Distribution Type", "Specified Distribution", 309, 1027)

                ControlName(294) = formlayout.BuildHeading("Control Parameters for Groups")

                ControlName(10) = formlayout.AddToolButton(_ToolButton.ChiSquare)
                ControlName(2) = formlayout.AddRangeEntry(_RangeType.GT0, "Degrees of Freedom Constraints", "Data column or single value greater than 0. Please refer to the documentation for details on the specific Distribution chosen.", 338, 1072)


                ' The mean-value section here opens with Add(90, 60), and form 115 matches it.
                ' Form 117 uses 170 instead.
                formlayout.Add(90, 60)
                ControlName(296) = formlayout.BuildHeading("Mean Value")
                ControlName(11) = formlayout.AddCheckBox("Numeric Value or Column Containing Means ", 1, 1032, ResourceStrings.Lookup(611309))
                ControlName(161) = formlayout.AddCheckBox("Group: Mean", 1, 2104, formlayout.Indent + 20)
                ControlName(47) = formlayout.AddCheckBox("All-Group Mean", 1, 1450, formlayout.Indent + 20)
                ControlName(28) = formlayout.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(697821))


                formlayout.Deactivate()
                ControlName(22) = formlayout.AddField(_ButtonType.ComboBox2, "Group", "", 0, 205)


                formlayout.Activate()

                ' This overload takes no EntryScope, and it runs after Activate, just as it does
                ' in form 117.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, ControlName, formlayout)

                ControlName(90) = formlayout.AddDefaultCheckBox()

                ControlName(300) = formlayout.BuildHeading("Mean")


                ' AddField is called with only three arguments, so the later parameters take their
                ' defaults. The DF Array label field further down supplies all six.
                ControlName(20) = formlayout.AddField(_ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                ControlName(46) = formlayout.AddField(_ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(697832))

                ControlName(301) = formlayout.BuildHeading("DF Array")

                ControlName(13) = formlayout.AddField(_ButtonType.TextBox2, "DF Array Label", "DF Array label", 510, 0, 80)
                ' Forms 114 and 115 share this AddStandardRow call, differing only in the first
                ' argument: 333 here and 380 in form 115.
                LabelLayout.AddStandardRow(333, ControlName, formlayout, 150)

                formlayout.Add(170, 150)
                ControlName(18) = formlayout.BuildHeading("Restrict to Data Column Range")


                formlayout.SetBounds(90, 60)
                ControlName(21) = formlayout.AddField(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))

                ControlName(19) = formlayout.BuildHeading("Initialization Constraints")

                ' PushState and PopState wrap a SetBounds call and the three fields for slots 153,
                ' 154 and 156. SetRange is called only after PopState, so it shapes just the three
                ' fields that follow.
                formlayout.PushState()
                formlayout.SetBounds(95, 140)
                ControlName(153) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Mean (Binomial, Poiss) or Ave of Means(Normal)", "Mean (Bin, Poiss) or Average of the Three Means Values (Normal)")

                ControlName(154) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       ResourceStrings.Lookup(564861), "Power")
                ControlName(156) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Power", "Alpha")
                formlayout.PopState()
                ' SetRange takes three numbers here (325, 110, 140), while form 115 uses 340, 125
                ' and 140 for its second group.
                formlayout.SetRange(325, 110, 140)
                ControlName(150) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Sample Size Adjustment", "Sample Size Adjustm")
                ControlName(151) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Degrees of Freedom", "Degrees of Freedom Constraints")
                ControlName(152) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Effectsize", "Effect Size")

            ' Form 115 sizes ControlName to 301 and writes slot 301, so the array has no spare
            ' slot. A new control at index 302 or above would need MaxControl raised first, or the
            ' assignment would go out of range.
            Case 115
                FormText = ResourceStrings.Lookup(596287)
                MaxControl = 301
                ReDim ControlName(MaxControl)
                formlayout.Add(273, 270, True)
                ControlName(1) = formlayout.BuildRow(3, 352, formlayout.NormalizeSelection("Node 1; ", ""), 230)
                ControlName(38) = formlayout.BuildHeading("Output Column")
                ControlName(39) = formlayout.BuildHeading("Axes")
                ControlName(292) = formlayout.BuildHeading("Control Parameters")

                ControlName(9) = formlayout.AddRangeEntry(_RangeType.Power, _
                                                          "Alpha", "The alpha level required for the conducted test, expressed as a decimal.", 1286, 2747)

                ControlName(8) = formlayout.AddRangeEntry(_RangeType.Alpha, _
                                                          "Power", "The required power of the conducted test, expressed as a decimal.", 311, 1526)

                ControlName(293) = formlayout.BuildHeading("Distribution")

                ControlName(5) = formlayout.AddRangeEntry(_RangeType.NGroup, "Output Column", "Total Number of Trials Across Groups", 354, 1088)
                ' Slots 5 and 6 hold the two N-style range entries here, whereas in form 117 slot
                ' 6 is a selector and in form 114 it is a distribution entry.
                ControlName(6) = formlayout.AddRangeEntry(_RangeType.NGroup_Controls, "N Controls", "Number of Trials Control Parameters", 339, 1089)

                ControlName(294) = formlayout.BuildHeading("Control Parameters for Groups")

                ' Slot 123 is used only by this form, and it takes the tool button that forms 114
                ' and 117 place in slot 10.
                ControlName(123) = formlayout.AddToolButton(_ToolButton.OddsRatio)

                ' Slots 2, 3 and 4 use form-specific range types here: Prop01, Ratio_GT0 and
                ' Corr_GTNeg1_LT1.
                ControlName(3) = formlayout.AddRangeEntry(_RangeType.Prop01, "Prop from Bin Dist:", "Data column or single value greater than 0. Please refer to the documentation for details on the specific Distribution chosen.", 346, 1086)
                ControlName(2) = formlayout.AddRangeEntry(_RangeType.Ratio_GT0, "Ratio", "Ratio: Group size of Prop2 Relative to Prop1", 353, 1085)
                ControlName(4) = formlayout.AddRangeEntry(_RangeType.Corr_GTNeg1_LT1, "Correlation", "Correlation Between Data Sets", 341, 1087)


                formlayout.Add(90, 60)
                ControlName(296) = formlayout.BuildHeading("Mean Value")
                ControlName(11) = formlayout.AddCheckBox("Numeric Value or Column Containing Means ", 1, 1032, ResourceStrings.Lookup(611309))
                ControlName(161) = formlayout.AddCheckBox("Group: Mean", 1, 2104, formlayout.Indent + 20)
                ControlName(47) = formlayout.AddCheckBox("All-Group Mean", 1, 1450, formlayout.Indent + 20)
                ControlName(28) = formlayout.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                formlayout.Deactivate()
                ControlName(46) = formlayout.AddField(_ButtonType.ComboBox2, "Group", "", 0, 205)

                formlayout.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, ControlName, formlayout)

                ControlName(90) = formlayout.AddDefaultCheckBox()

                ControlName(300) = formlayout.BuildHeading("Mean")

                ControlName(20) = formlayout.AddField(_ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                ControlName(22) = formlayout.AddField(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(698413))


                ControlName(301) = formlayout.BuildHeading("DF Array")

                ControlName(13) = formlayout.AddField(_ButtonType.TextBox2, "DF Array Label", "DF Array label", 510, 0, 80)
                LabelLayout.AddStandardRow(380, ControlName, formlayout, 150)

                formlayout.Add(170, 150)
                ControlName(18) = formlayout.BuildHeading("Restrict to Data Column Range")

                formlayout.SetBounds(90, 60)
                ControlName(21) = formlayout.AddField(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))

                ControlName(19) = formlayout.BuildHeading("Initialization Constraints")

                ' Here the PushState/PopState block holds four fields (154, 155, 156 and 158), and
                ' four more follow SetRange. Form 114 splits its six fields three and three.
                formlayout.PushState()
                formlayout.SetBounds(145, 140)
                ControlName(154) = formlayout.AddField(_ButtonType.ComboBox2, ResourceStrings.Lookup(698438), ResourceStrings.Lookup(698459))

                ControlName(155) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Proportion1", "Proportion 1")
                ControlName(156) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       ResourceStrings.Lookup(564861), "Power")
                ControlName(158) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Power", "Alpha")
                formlayout.PopState()
                formlayout.SetRange(340, 125, 140)
                ControlName(150) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Power", "Sample Size Adjustm")
                ControlName(151) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Proportion2", "Ratio")

                ControlName(152) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Correlation", "Correlation")

                ' In this form slot 153 is the last field, added after SetRange, whereas in form
                ' 114 slot 153 is the first field inside PushState. Code that reads initialization
                ' slots by index must therefore take formId into account.
                ControlName(153) = formlayout.AddField(_ButtonType.ComboBox2, _
                                       "Sample Size Adjustment", "Sample Size Adjustm")

        End Select
    End Sub
End Module
