Imports PASS_15.Enums

''' <summary>
''' Builds the input screens for two screen ids, returning its results through the caller's ByRef
''' variables. BuildLayout branches on screenId, sets the PDF path and slot count, resizes xC, and
''' then adds headings, range fields, inputs and check boxes to the panel, storing each returned
''' value in a fixed xC slot. The same panel object is carried through every call, and calls such as
''' SetStart, SetBounds, PushState and Deactivate sit between the control additions, so moving one
''' of them changes which controls come after it. Each branch also inserts one row through
''' LabelLayout.AddStandardRow between the power inputs and the sample composition block.
''' </summary>
Friend Module LayoutPresets


    ''' <summary>
    ''' Fills the caller's pathPDF, maxN and xC for screen 370 or 371 and adds that screen's
    ''' controls to panel. Any other screenId leaves all four untouched, so the caller's earlier
    ''' values stay.
    ''' </summary>
    Public Sub BuildLayout(ByRef screenId As Integer,
                           ByRef pathPDF As String,
                           ByRef maxN As Integer,
                           ByRef xC As String(),
                           ByRef panel As LabelLayout.PanelState)

        ' screenId is only read here, even though it is passed ByRef, so the caller's value is
        ' never changed.
        Select Case screenId
            Case 370
                ' Both screens look up the same key for pathPDF, so 370 and 371 end up with the
                ' same path.
                pathPDF = StringTable.Lookup(596287)
                maxN = 292
                ' ReDim without Preserve drops any earlier contents. Bounds run 0 to maxN, giving
                ' 293 slots. Slots not assigned below stay Nothing, so code reading xC must allow
                ' for gaps. Slot indices above 292 would throw.
                ReDim xC(maxN)


                ' Screen 370 opens with a first argument of 160, while screen 371 opens with 180;
                ' the other two arguments are the same in both screens.
                panel.Add(160, 270, True)

                ' xC indices are fixed slots, not positions. The same index holds the same field
                ' in both screens, for example 6 for N and 2 and 3 for the proportion fields.
                xC(1) = panel.BuildRow(1, 2406, panel.NormalizeSelection("Sessions", ""), 170)
                xC(219) = panel.BuildHeading("Details")
                xC(161) = panel.AddInput(_ButtonType.ComboBox2, "", "Student test setting", 100)
                xC(216) = panel.BuildHeading("Scoring")
                ' The last two numbers, 309 and 3707, are the same for slot 6 in both screens;
                ' only the range type differs.
                xC(6) = panel.AddRangeField(_RangeType.AtLeastOne, "N: Student sample size, numbers", "N:Tamaño de la muestra (objetos de medida)", 309, 3707)
                xC(39) = panel.BuildHeading("Yi standardization needed?")
                ' Slots 2 and 3 use Prop01 here, unlike the Unbounded range type that screen 371
                ' uses for the same slots.
                xC(2) = panel.AddRangeField(_RangeType.Prop01, "Percentage of questions correct (0.00 if to standardize):", "Porcentaje de aciertos (0.00 si necesita estandarización)", 2409, 3708)
                xC(8) = panel.AddRangeField(_RangeType.Alpha, "α Error", "Error alfa", 311, 3709)
                xC(38) = panel.BuildHeading("Statistic α value")
                xC(3) = panel.AddRangeField(_RangeType.Prop01, "Observed difference", "Diferencia observada", 2408, 3710)
                xC(9) = panel.AddRangeField(_RangeType.Power, "Power [1-β(h1)]", "Potencia [1-β(h1)]", 2407, 3711)
                xC(218) = panel.BuildHeading("2-sided or 1-sided")
                xC(160) = panel.AddLinkedInput(_ButtonType.ComboBox2, "", "", 2325, 3712, 110)
                ' Both screens make this same Add(90, 60) call just before the observed
                ' significance heading.
                panel.Add(90, 60)
                xC(221) = panel.BuildHeading("Observed significance level")
                xC(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, "")
                ' Slots 176 and 47 pass panel.Indent + 20 as the last argument, while slots 11 and
                ' 28 pass an empty string.
                xC(176) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                xC(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                xC(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, "")
                ' The combo in slot 46 is the only control added between Deactivate and Activate,
                ' so if these calls move, other controls would be added in that state.
                panel.Deactivate()
                xC(46) = panel.AddInput(_ButtonType.ComboBox2, "", "", 0, 205)
                panel.Activate()
                xC(90) = panel.AddDefaultCheckBox()
                xC(225) = panel.BuildHeading("Power decision study")
                ' The 160 passed here matches the last argument that this screen passes to
                ' AddStandardRow below.
                panel.SetStart(160)
                xC(20) = panel.AddInput(_ButtonType.ListBox, "", "Power [1-β(h1)]")
                xC(40) = panel.AddInput(_ButtonType.ListBox, "", "α Error")
                xC(41) = panel.AddInput(_ButtonType.ListBox, "", "N: Student sample size")
                xC(224) = panel.BuildHeading("Power and sample size")
                xC(13) = panel.AddInput(_ButtonType.TextBox2, "Decimal number", "Expected decimal values, 3 digits", 510, 0, 80)

                ' Both screens build this ControlIds object with the same values, 56 and 57,
                ' before handing it to the shared row helper.
                Dim m_Tester_80 As New LabelLayout.ControlIds
                m_Tester_80.Slot54 = 56
                m_Tester_80.Slot55 = 57
                ' xC and panel are passed along so the helper works on the same slot table and
                ' panel as this method. The first argument differs by screen: 2410 here and 2416
                ' in screen 371.
                LabelLayout.AddStandardRow(2410, m_Tester_80, xC, panel, 160)

                panel.Add(170, 150)
                xC(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' Screen 370 calls SetBounds here ahead of its second set of list boxes; screen
                ' 371 has no matching block.
                panel.SetBounds(160, 60)
                xC(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(609147), "Power [1-β(h1)]")
                xC(42) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(595582), "α Error")
                xC(43) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(595632), "N: Student sample size")
                xC(19) = panel.BuildHeading("Sample composition")
                ' The state is saved before SetBounds narrows the area for the composition combo
                ' boxes.
                panel.PushState()
                panel.SetBounds(120, 140)
                xC(156) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(763465), StringTable.Lookup(763494))
                xC(154) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(763527), StringTable.Lookup(763558))
                xC(153) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(763591), "Sample proportion standard deviation")
                xC(151) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(763614), StringTable.Lookup(763641))
                xC(152) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(763650), StringTable.Lookup(763677))

            ' Screen 371 fills fewer slots than screen 370. For example, slots 8, 9, 28, 46, 154
            ' and 160 stay Nothing here.
            Case 371
                pathPDF = StringTable.Lookup(596287)
                maxN = 292
                ' Same table size as screen 370, so both screens share one slot numbering.
                ReDim xC(maxN)

                ' This screen has no BuildRow call, so the first heading directly follows this
                ' Add.
                panel.Add(180, 270, True)
                xC(219) = panel.BuildHeading("Details")
                xC(161) = panel.AddInput(_ButtonType.ComboBox2, "", "Student test setting", 100)
                xC(216) = panel.BuildHeading("Scoring")
                ' This screen accepts N from zero up, while screen 370 requires at least one.
                xC(6) = panel.AddRangeField(_RangeType.N_GE0, "N: Student sample size, numbers", "N:Tamaño de la muestra (objetos de medida)", 309, 3707)
                ' Unlike screen 370, these proportion fields take any value rather than the 0 to 1
                ' range.
                xC(2) = panel.AddRangeField(_RangeType.Unbounded, "Sample proportion", "Proporción muestra", 2421, 3713)
                xC(38) = panel.BuildHeading("Statistic α value")
                xC(3) = panel.AddRangeField(_RangeType.Unbounded, "Sample proportion standard deviation", "Desvío_Proporcion_Muestral", 2422, 3714)

                ' The significance block below repeats slots 11, 176 and 47 from screen 370 but
                ' has no slot 28 or slot 46 combo.
                panel.Add(90, 60)
                xC(221) = panel.BuildHeading("Observed significance level")
                xC(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, "")
                xC(176) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                xC(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                xC(90) = panel.AddDefaultCheckBox()
                xC(225) = panel.BuildHeading("Power decision study")
                ' SetStart uses 170 here instead of 160, and the same 170 is passed to
                ' AddStandardRow below.
                panel.SetStart(170)
                ' These list boxes are added in a different order than in screen 370, slot 41
                ' before slot 20, yet each field keeps its slot number.
                xC(41) = panel.AddInput(_ButtonType.ListBox, "", StringTable.Lookup(763975))
                xC(20) = panel.AddInput(_ButtonType.ListBox, "", "Power [1-β(h1)]")
                xC(224) = panel.BuildHeading("Power and sample size")
                xC(13) = panel.AddInput(_ButtonType.TextBox2, "Decimal number", "Expected decimal values, 3 digits", 510, 0, 80)

                Dim m_Tester_80 As New LabelLayout.ControlIds
                m_Tester_80.Slot54 = 56
                m_Tester_80.Slot55 = 57
                LabelLayout.AddStandardRow(2416, m_Tester_80, xC, panel, 170)

                panel.Add(170, 150)
                xC(19) = panel.BuildHeading("Sample composition")
                panel.PushState()
                ' This screen uses wider bounds than screen 370, 165 by 190 instead of 120 by 140,
                ' for its composition combo boxes.
                panel.SetBounds(165, 190)
                ' The first argument is empty for all four composition combos here, and slot 154
                ' is not filled on this screen.
                xC(156) = panel.AddInput(_ButtonType.ComboBox2, "", "Power [1-β(h1)]")
                xC(153) = panel.AddInput(_ButtonType.ComboBox2, "", "Sample proportion standard deviation")
                xC(151) = panel.AddInput(_ButtonType.ComboBox2, "", "N: Student sample size")
                xC(152) = panel.AddInput(_ButtonType.ComboBox2, "", StringTable.Lookup(763975))
        End Select

    End Sub
End Module
