' Builds a page layout for one of several numbered procedures. The procedure number selects a
' Select Case branch. That branch sets the title and item count, resizes the caller's item array,
' and then calls builder methods on the shared panel object, storing each result in a numbered
' slot. The panel is passed ByRef and is called in sequence, so the order of calls inside a branch
' fixes the order in which the panel receives its controls; slot numbers do not. Every caption and
' label is fetched through Lookup with an integer key, and AddRow later refers back to slot
' numbers.
Imports PASS_15.Enums
Imports StringTable

''' <summary>
''' Holds one routine that turns a procedure number into a title, an item count and an array of
''' built item strings, while driving the panel's builder calls.
''' </summary>
Module PageLayoutBuilder
''' <summary>
''' All five parameters are ByRef. title, itemCount and items are outputs, and panel is changed by
''' each call made on it. There is no Case Else, so a procedureId outside 27 to 35 returns with
''' every argument exactly as the caller passed it, including the old items array.
''' </summary>
Sub BuildPage(ByRef procedureId As Integer, ByRef title As String, ByRef itemCount As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)

        ' Each branch follows the same outline: title, count, ReDim, an opening panel.Add, a first
        ' heading, input controls, an output heading with its group, a final panel.Add, and a last
        ' heading with its checkbox group.
        Select Case procedureId
            Case 27
                ' Every branch uses key 666535 for the title, so the title differs by procedure
                ' only if Lookup itself depends on other state.
                title = Lookup(666535)
                itemCount = 20

                ' ReDim without Preserve replaces the caller's array with a new one of itemCount +
                ' 1 elements. Here that is 21 elements, indexed 0 to 20. Slot 0 is not assigned by
                ' any branch, so usable slots start at 1.
                ReDim items(itemCount)
                ' This first panel call of the branch comes before any heading. Its two arguments
                ' (137, 100 here) are the per-branch value that most differs between branches.
                panel.Add(137, 100)

                ' The first control created goes into slot 16, not slot 1. Slot numbers are
                ' identifiers fixed per procedure, and they are independent of the order in which
                ' the panel receives calls.
                items(16) = panel.BuildHeading(Lookup(735855))
                items(1) = panel.AddControl(_ButtonType.TextBox2, Lookup(735892), Lookup(735903))
                items(2) = panel.AddControl(_ButtonType.ListBox, Lookup(735930), Lookup(735947))
                items(3) = panel.AddControl(_ButtonType.ListBox, Lookup(735970), Lookup(735987))
                items(18) = panel.BuildSubHeading(Lookup(736010))
                ' SetBounds is called after the subheading and before the combo boxes, so the
                ' values 0 and 200 are in place when slots 7 to 13 are added.
                panel.SetBounds(0, 200)
                ' Keys 736037 and 736117 are each reused as the first argument across several
                ' combo boxes, while the second key is distinct for each one.
                items(7) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736060))
                items(8) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736079))
                items(9) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736098))
                items(10) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736132))
                items(11) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736151))
                items(12) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736170))
                items(13) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736189))
                ' Key 736208 heads the output group in every branch. It is always followed by an
                ' OutputSpreadsheet tool button, a checkbox built with 0 and 3105 plus a fourth
                ' Lookup key, and one or two single-variable text boxes.
                items(17) = panel.BuildHeading(Lookup(736208))
                items(4) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(20) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(736314))
                items(5) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736329), Lookup(736340))
                items(6) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736367), Lookup(736378))
                ' A second panel.Add with 65 and 200 opens the last group. Every branch except 34
                ' uses exactly these values.
                panel.Add(65, 200)
                items(14) = panel.BuildHeading(Lookup(736419))
                ' AddDefaultCheckBox takes no arguments, and in each branch its result lands in a
                ' slot of the final group.
                items(15) = panel.AddDefaultCheckBox()
            
            Case 28
                title = Lookup(666535)
                itemCount = 32

                ReDim items(itemCount)
                panel.Add(85, 100)

                ' Here the first heading goes to slot 26. The total is 32 slots, because this
                ' branch holds sixteen combo boxes in slots 7 to 22.
                items(26) = panel.BuildHeading(Lookup(735855))
                items(1) = panel.AddControl(_ButtonType.ListBox, Lookup(736448), Lookup(736465))
                items(2) = panel.AddControl(_ButtonType.ListBox, Lookup(736476), Lookup(735947))
                items(3) = panel.AddControl(_ButtonType.ListBox, Lookup(735970), Lookup(735987))
                items(28) = panel.BuildSubHeading(Lookup(736010))
                ' PushState is called before SetBounds(0, 200), and it is paired with the PopState
                ' after slot 14, so the two calls bracket the first eight combo boxes.
                panel.PushState()
                panel.SetBounds(0, 200)
                items(7) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736493), Lookup(736060))
                items(8) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736493), Lookup(736079))
                items(9) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736493), Lookup(736098))
                items(10) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736493), Lookup(736132))
                items(11) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736151))
                items(12) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736170))
                items(13) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736189))
                items(14) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736516))
                panel.PopState()
                ' SetRange is called after PopState and before slot 15. Its values 337, 90 and 0
                ' are therefore in effect for the second run of eight combo boxes, slots 15 to 22.
                panel.SetRange(337, 90, 0)
                items(15) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736535))
                items(16) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736554))
                items(17) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736575))
                items(18) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736596))
                items(19) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736617))
                items(20) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736638))
                items(21) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736659))
                items(22) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736680))
                items(27) = panel.BuildHeading(Lookup(736208))
                items(4) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(32) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(736314))
                ' SetBounds(137, 200) is called after the checkbox in slot 32 and before the two
                ' text boxes in slots 5 and 6.
                panel.SetBounds(137, 200)
                items(5) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736329), Lookup(736340))
                items(6) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736367), Lookup(736378))
                ' The twenty numbers match the slots already filled: combo boxes 7 to 22, checkbox
                ' 32, text boxes 5 and 6, and tool button 4. AddRow is called only after all of
                ' them are assigned, and its result is not stored in any slot.
                panel.AddRow({7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 32, 5, 6, 4})

                panel.Add(65, 200)
                items(30) = panel.BuildHeading(Lookup(736419))
                ' These checkboxes use the three-argument form, with 1 and 226, unlike the output
                ' checkbox, which takes 0, 3105 and a fourth key.
                items(24) = panel.AddCheckBox(Lookup(736701), 1, 226)
                items(25) = panel.AddCheckBox(Lookup(736738), 1, 226)
                items(29) = panel.AddDefaultCheckBox()
                ' Key 643427 opens an extra closing section that appears only in this branch and
                ' branch 34. It is followed by a list box given a trailing argument of 60.
                items(31) = panel.BuildHeading(Lookup(643427))
                items(23) = panel.AddControl(_ButtonType.ListBox, Lookup(736767), Lookup(736784), 60)

            Case 29
                title = Lookup(666535)
                itemCount = 9

                ReDim items(itemCount)
                panel.Add(137, 200)

                items(5) = panel.BuildHeading(Lookup(735855))
                ' AddControl also accepts a trailing numeric argument (60 and 460 here), which
                ' most calls leave out.
                items(3) = panel.AddControl(_ButtonType.ListBox, Lookup(736801), Lookup(735947), 60)
                items(4) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736820), Lookup(736851), 460)
                items(6) = panel.BuildHeading(Lookup(736208))
                items(2) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(7) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(736886))
                ' With itemCount 9, the array has slots 0 to 9. This text box takes slot 1 even
                ' though it is created near the end of the branch.
                items(1) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736895), Lookup(736908))
                panel.Add(65, 200)
                items(8) = panel.BuildHeading(Lookup(736419))
                items(9) = panel.AddDefaultCheckBox()

            Case 30
                title = Lookup(666535)
                itemCount = 14

                ReDim items(itemCount)
                panel.Add(200, 200)

                items(9) = panel.BuildHeading(Lookup(735855))
                items(3) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736953), Lookup(736984))
                items(4) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736953), Lookup(737007))
                items(5) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736953), Lookup(737036))
                items(6) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737075), Lookup(737092))
                ' The subheading here is followed by two list boxes rather than combo boxes, using
                ' key 737131 instead of the 736010 used in branches 27, 28, 31 and 32.
                items(11) = panel.BuildSubHeading(Lookup(737131))
                items(7) = panel.AddControl(_ButtonType.ListBox, Lookup(737168), Lookup(737187), 60)
                items(8) = panel.AddControl(_ButtonType.ListBox, Lookup(737242), Lookup(737261), 60)
                items(10) = panel.BuildHeading(Lookup(736208))
                items(2) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(12) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(736886))
                items(1) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(737318), Lookup(736908))
                panel.Add(65, 200)
                items(13) = panel.BuildHeading(Lookup(736419))
                items(14) = panel.AddDefaultCheckBox()
            
            Case 31
                title = Lookup(666535)
                itemCount = 17

                ReDim items(itemCount)
                panel.Add(137, 200)

                items(12) = panel.BuildHeading(Lookup(735855))
                ' Both list boxes here pass 140 as the trailing argument. The first one reuses
                ' label key 631745, which branch 33 also uses.
                items(1) = panel.AddControl(_ButtonType.ListBox, Lookup(737329), Lookup(631745), 140)
                items(2) = panel.AddControl(_ButtonType.ListBox, Lookup(735970), Lookup(735987), 140)
                items(14) = panel.BuildSubHeading(Lookup(736010))
                items(6) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737350), Lookup(736060))
                items(7) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737350), Lookup(736079))
                items(8) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737350), Lookup(736098))
                items(9) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737373), Lookup(736132))
                items(10) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737373), Lookup(736151))
                items(11) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737373), Lookup(736170))
                items(13) = panel.BuildHeading(Lookup(736208))
                items(3) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(15) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(737388))
                items(4) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736329), Lookup(736340))
                items(5) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(736367), Lookup(736378))
                panel.Add(65, 200)
                items(16) = panel.BuildHeading(Lookup(736419))
                items(17) = panel.AddDefaultCheckBox()

            Case 32
                title = Lookup(666535)
                itemCount = 43

                ReDim items(itemCount)
                ' This opening Add is the only one with a third argument, -3.
                panel.Add(80, 200, -3)
                items(39) = panel.BuildHeading(Lookup(735855))
                items(1) = panel.AddControl(_ButtonType.ListBox, Lookup(737403), Lookup(736465), 100)
                items(2) = panel.AddControl(_ButtonType.ListBox, Lookup(735970), Lookup(735987), 100)

                items(40) = panel.BuildSubHeading(Lookup(736010))
                ' PushState starts a bracket around the first sixteen combo boxes (slots 5 to 20).
                ' Unlike branch 28, there is no SetBounds before them.
                panel.PushState()
                items(5) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736060))
                items(6) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736079))
                items(7) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736098))
                items(8) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736132))
                items(9) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736151))
                items(10) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736037), Lookup(736170))
                items(11) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736189))
                items(12) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736516))
                items(13) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736535))
                items(14) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736554))
                items(15) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736575))
                items(16) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736596))
                items(17) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736617))
                items(18) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736638))
                items(19) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736659))
                items(20) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(736680))
                
                ' StoreState is called while the panel is still at the point reached after slot
                ' 20, and before PopState. The order matters, because RestoreStored later refers
                ' to whatever StoreState recorded.
                panel.StoreState()
                panel.PopState()
                ' After PopState, SetRange(340, 80, 200) is applied to the second run of fifteen
                ' combo boxes, slots 21 to 35.
                panel.SetRange(340, 80, 200)

                items(21) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737420))
                items(22) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737441))

                items(23) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737462))
                items(24) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737483))
                items(25) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737504))
                items(26) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737525))
                items(27) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737546))
                items(28) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737567))
                items(29) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737588))
                items(30) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737609))
                items(31) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737630))
                items(32) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737651))
                items(33) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737672))
                items(34) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737693))
                items(35) = panel.AddControl(_ButtonType.ComboBox2, Lookup(736117), Lookup(737714))

                ' RestoreStored is called only after slot 35, so the output heading and its group
                ' are built from the state recorded at StoreState, not from the state left after
                ' slot 35.
                panel.RestoreStored()
                items(37) = panel.BuildHeading(Lookup(736208))
                panel.SetBounds(137, 200)
                items(3) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(41) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(737735))
                items(4) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(737318), Lookup(736378))
                ' The list holds 34 slot numbers: 5 to 35 (31 entries), then 41, 4 and 3. It is
                ' built after all of them are filled, as in branch 28.
                panel.AddRow({5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 41, 4, 3})
                panel.Add(65, 200)
                items(42) = panel.BuildHeading(Lookup(736419))
                items(43) = panel.AddDefaultCheckBox()

            Case 33
                title = Lookup(666535)
                itemCount = 13

                ReDim items(itemCount)
                panel.Add(137, 200)

                items(9) = panel.BuildHeading(Lookup(735855))
                items(1) = panel.AddControl(_ButtonType.ListBox, Lookup(737744), Lookup(631745), 150)
                items(10) = panel.BuildSubHeading(Lookup(737767))
                items(4) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737808), Lookup(737829))
                items(5) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737862), Lookup(737883))
                items(6) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737916), Lookup(737937))
                items(7) = panel.AddControl(_ButtonType.ComboBox2, Lookup(737970), Lookup(737991))
                items(8) = panel.BuildHeading(Lookup(736208))
                items(2) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)

                items(11) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(738024))
                items(3) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(737318), Lookup(736378))
                panel.Add(65, 200)
                items(12) = panel.BuildHeading(Lookup(736419))
                items(13) = panel.AddDefaultCheckBox()

            Case 34
                title = Lookup(666535)
                itemCount = 44

                ' With itemCount 44, the array spans slots 0 to 44. The output tool button takes
                ' slot 44, the highest one.
                ReDim items(itemCount)
                panel.Add(245, 120)

                items(43) = panel.BuildHeading(Lookup(735855))
                ' Only this branch adds an InputSpreadsheet tool button, and it does so right
                ' after the first heading.
                items(33) = panel.AddToolButton(_ToolButton.InputSpreadsheet)
                items(1) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738033), Lookup(738054))
                ' A multi-line text box is used only here. Like other extended calls, it takes a
                ' trailing argument (300).
                items(2) = panel.AddControl(_ButtonType.MultiLineTextBox, Lookup(738079), Lookup(738088), 300)
                items(25) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738163), Lookup(738182))
                items(4) = panel.AddControl(_ButtonType.ListBox, Lookup(738219), Lookup(738238))
                items(5) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738271), Lookup(738296))
                ' This AddControl call passes five extra numeric arguments, 327, 0, 0, 100 and 0.
                ' The call on slot 11 passes only the first of these values.
                items(6) = panel.AddControl(_ButtonType.TextBox2, Lookup(738325), Lookup(738368), _
                    327, 0, 0, 100, 0)
                items(8) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738439), Lookup(738458))
                items(11) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738489), Lookup(738506), _
                    327)
                ' Slot 3 is filled after slots 8 and 11, which again shows that slot order and
                ' creation order are unrelated here.
                items(3) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738569), Lookup(738588))
                items(14) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738619), Lookup(738638))
                items(13) = panel.AddControl(_ButtonType.ComboBox2, Lookup(738673), Lookup(738692))
                items(10) = panel.AddCheckBox(Lookup(738723), 1, 987)
                items(31) = panel.BuildHeading(Lookup(736208))
                ' SetBounds(155, 200) is called after the output heading and before the tool
                ' button. The other branches that call SetBounds in the output group use 137.
                panel.SetBounds(155, 200)
                items(44) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)
                items(41) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(738758))
                items(7) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(738799), Lookup(736378))
                items(27) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(738810), Lookup(738819))
                ' A subheading inside the output group adds two checkboxes, built with 0 and 992
                ' and with 0 and 991.
                items(32) = panel.BuildSubHeading(Lookup(738864))
                items(23) = panel.AddCheckBox(Lookup(738895), 0, 992)
                items(24) = panel.AddCheckBox(Lookup(738976), 0, 991)
                ' The closing panel.Add uses 110 and 120 here, instead of the 65 and 200 used in
                ' every other branch.
                panel.Add(110, 120)
                items(34) = panel.BuildHeading(Lookup(736419))
                items(16) = panel.AddCheckBox(Lookup(739015), 1, 226)
                items(17) = panel.AddCheckBox(Lookup(739042), 1, 226)
                items(18) = panel.AddCheckBox(Lookup(739083), 1, 226)
                items(22) = panel.AddCheckBox(Lookup(739130), 1, 226)
                items(26) = panel.AddCheckBox(Lookup(739185), 1, 226)
                ' The closing checkboxes in this group all use 226 as the third argument. The
                ' first five pass 1 as the second argument, and the last two pass 0.
                items(19) = panel.AddCheckBox(Lookup(739206), 0, 226)
                items(20) = panel.AddCheckBox(Lookup(739253), 0, 226)
                items(30) = panel.AddDefaultCheckBox()
                items(35) = panel.BuildHeading(Lookup(643427))
                items(21) = panel.AddControl(_ButtonType.ListBox, Lookup(662776), Lookup(643508))
                ' This branch ends with a list box and a combo box under the 643427 heading, so
                ' slot 15 is one of the last filled.
                items(15) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739312), Lookup(739331))

            Case 35
                title = Lookup(666535)
                itemCount = 21

                ReDim items(itemCount)
                panel.Add(142, 200)

                items(18) = panel.BuildHeading(Lookup(735855))
                ' Three combo boxes with distinct keys are followed by nine that share first key
                ' 739566, filling slots 6 to 14.
                items(3) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739362), Lookup(739385))
                items(4) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739426), Lookup(739453))
                items(5) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739494), Lookup(739525))
                items(6) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739583))
                items(7) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739624))
                items(8) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739665))
                items(9) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739706))
                items(10) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739747))
                items(11) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739788))
                items(12) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739829))
                items(13) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739872))
                items(14) = panel.AddControl(_ButtonType.ComboBox2, Lookup(739566), Lookup(739915))
                items(17) = panel.BuildHeading(Lookup(736208))
                items(2) = panel.AddToolButton(_ToolButton.OutputSpreadsheet)

                items(19) = panel.AddCheckBox(Lookup(736263), 0, 3105, Lookup(736886))
                ' As in branches 29, 30, 33 and 35, the single text box takes slot 1 and is
                ' created last in the output group.
                items(1) = panel.AddControl(_ButtonType.TextBoxSingleVar_49, Lookup(737318), Lookup(736908))
                panel.Add(65, 200)
                items(20) = panel.BuildHeading(Lookup(736419))
                items(21) = panel.AddDefaultCheckBox()


        End Select

    End Sub


End Module
