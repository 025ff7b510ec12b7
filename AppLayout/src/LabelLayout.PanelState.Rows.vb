' Computes vertical positions for controls stacked on a panel and builds separator-joined row
' strings, keeping a running level in the PanelState structure. ComputeControlHeight turns a
' button kind into a panel control category with MapToControlType. It picks a gap from that
' category and from the previously recorded category held in ControlType, advances CurrentLevel
' and returns the new position. UpdateTrackingState then records what was placed and manages
' FirstControlPending, which shortens the gap for the first check box or radio button that follows
' a text control placed after such controls. The BuildRow overloads add a whole row height to
' CurrentLevel, emit a twelve-field string, and reset the tracking state as if a SolveForSection
' had been placed. Calls must come in layout order, because each gap depends on the control
' recorded just before it.
Partial Module LabelLayout


    Partial Public Structure PanelState


        ''' <summary>
        ''' Returns the Y position for a control of buttonType. A nonzero position is returned
        ''' unchanged, with no gap and no change to CurrentLevel. When IsActive, the gap comes from
        ''' the new category (outer Select) and the previous one (inner Select), and CurrentLevel is
        ''' advanced. Otherwise only a one-unit adjustment may be made and CurrentLevel plus spacing
        ''' is returned. The height argument only matters for SolveForSection and text boxes. Even
        ''' with updateState False, the call can still move CurrentLevel and clear
        ''' FirstControlPending.
        ''' </summary>
        Function ComputeControlHeight(buttonType As PASS_15.Enums._ButtonType _
                                      , Optional position As Integer = 0 _
                                      , Optional spacing As Integer = 0 _
                                      , Optional height As Integer = 0 _
                                      , Optional updateState As Boolean = False _
                                      ) As Integer

            Dim panelType As PASS_15.Enums._PanelControlType
            Dim result As Integer
            ' VB initialises gap to 0, so categories that set no gap (NoSet) end up adding only
            ' spacing.
            Dim gap As Integer

            panelType = MapToControlType(buttonType)

            ' Jumping to Done still lets updateState record the control, but UpdateTrackingState
            ' ignores labels, text boxes, check boxes and radio buttons when position is nonzero.
            If position <> 0 Then
                result = position
                GoTo Done
            End If

            If IsActive Then
                Select Case panelType
                    Case PASS_15.Enums._PanelControlType.NoSet

                    ' The spacer's gap is the spacing itself; the VertSpacer branch below adds gap
                    ' alone, so spacing is not counted twice.
                    Case PASS_15.Enums._PanelControlType.VertSpacer
                        gap = spacing

                    ' The caller's height is used as the gap, or 50 when height is 0.
                    Case PASS_15.Enums._PanelControlType.SolveForSection
                        Dim defaultHeight As Integer = 50
                        gap = If(height = 0, defaultHeight, height)

                    Case PASS_15.Enums._PanelControlType.Heading

                        ' Inner selects key on ControlType, the category of the previously
                        ' recorded control. A Heading after a PlotButton gets 130 + PlotOffset,
                        ' but after a text box it falls to Case Else and gets 45 + PlotOffset.
                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet
                                gap = 10
                            Case PASS_15.Enums._PanelControlType.SolveForSection
                                gap = 10
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130 + PlotOffset
                            Case Else
                                gap = 45 + PlotOffset
                        End Select

                    Case PASS_15.Enums._PanelControlType.SubHeading
                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet
                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading
                                gap = 25 + Direction
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130 + Bottom
                            Case Else
                                gap = 35 + Bottom
                        End Select


                    ' The three text-type categories share one table. Each offset field is added
                    ' according to which control came before.
                    Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet
                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading
                                gap = 25 + Direction
                            Case PASS_15.Enums._PanelControlType.SubHeading
                                gap = 27 + Direction
                            Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                                gap = 30 + Pivot
                            Case PASS_15.Enums._PanelControlType.CheckBox
                                gap = 35 + Pivot
                            Case PASS_15.Enums._PanelControlType.RadioButton
                                gap = 30 + Pivot
                            Case PASS_15.Enums._PanelControlType.Label_Title
                                gap = 22
                            Case PASS_15.Enums._PanelControlType.Label
                                gap = 30 + Pivot
                            Case PASS_15.Enums._PanelControlType.ToolButton
                                gap = 12
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130 + Pivot
                            Case Else
                                gap = 30 + Pivot
                        End Select
                    Case PASS_15.Enums._PanelControlType.CheckBox

                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet

                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading
                                ' Math.Min(0, Direction + 2) lets only a negative shift through.
                                ' Direction = -5 gives -3 and a gap of 20, while Direction = 3
                                ' gives 0 and leaves 23.
                                gap = 23 + Math.Min(0, Direction + 2)
                            Case PASS_15.Enums._PanelControlType.SubHeading
                                gap = 28 + Math.Min(0, Direction + 2)
                            Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                                ' A check box after a text control that set FirstControlPending
                                ' gets 30 instead of 33, and the flag is cleared, so only the
                                ' first one is shortened.
                                If FirstControlPending Then
                                    gap = 30 + Center
                                    FirstControlPending = False
                                Else
                                    gap = 33 + Center
                                End If
                            Case PASS_15.Enums._PanelControlType.CheckBox
                                gap = 25 + Center
                            Case PASS_15.Enums._PanelControlType.RadioButton
                                gap = 25 + Center
                            Case PASS_15.Enums._PanelControlType.Label_Title
                                gap = 22
                            Case PASS_15.Enums._PanelControlType.Label
                                gap = 30 + Center
                            Case PASS_15.Enums._PanelControlType.ToolButton
                                gap = 12
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 120 + Center
                            Case Else
                                gap = 30 + Center
                        End Select

                    ' Same shape as the CheckBox table, but with Left as the offset and 130 for a
                    ' preceding plot button.
                    Case PASS_15.Enums._PanelControlType.RadioButton
                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet

                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading
                                gap = 25 + Direction
                            Case PASS_15.Enums._PanelControlType.SubHeading
                                gap = 30 + Direction
                            Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                                ' FirstControlPending is consumed here just as for check boxes:
                                ' the first radio button gets 30 + Left, later ones 33 + Left.
                                If FirstControlPending Then
                                    gap = 30 + Left
                                    FirstControlPending = False
                                Else
                                    gap = 33 + Left
                                End If
                            Case PASS_15.Enums._PanelControlType.CheckBox
                                gap = 25 + Left
                            Case PASS_15.Enums._PanelControlType.RadioButton
                                gap = 25 + Left
                            Case PASS_15.Enums._PanelControlType.Label_Title
                                gap = 22
                            Case PASS_15.Enums._PanelControlType.Label
                                gap = 30 + Left
                            Case PASS_15.Enums._PanelControlType.ToolButton
                                gap = 12
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130 + Left
                            Case Else
                                gap = 30 + Left
                        End Select

                    Case PASS_15.Enums._PanelControlType.Label
                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet

                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading
                                gap = 25 + Direction
                            Case PASS_15.Enums._PanelControlType.SubHeading
                                gap = 27 + Direction
                            Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                                ' Both branches give the same gap, but the pending branch still
                                ' clears the flag, so a later check box or radio button uses its
                                ' 33 gap.
                                If FirstControlPending Then
                                    gap = 30 + LabelOffset
                                    FirstControlPending = False
                                Else
                                    gap = 30 + LabelOffset
                                End If
                            Case PASS_15.Enums._PanelControlType.CheckBox
                                gap = 35 + LabelOffset
                            Case PASS_15.Enums._PanelControlType.RadioButton
                                gap = 35 + LabelOffset
                            Case PASS_15.Enums._PanelControlType.Label_Title
                                gap = 22
                            Case PASS_15.Enums._PanelControlType.Label
                                gap = 30 + LabelOffset
                            Case PASS_15.Enums._PanelControlType.ToolButton
                                gap = 12
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130 + LabelOffset
                            Case Else
                                gap = 35 + LabelOffset
                        End Select

                    ' Several entries in this table use fixed gaps with no offset added.
                    Case PASS_15.Enums._PanelControlType.Label_Title
                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet

                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading
                                gap = 25 + Direction
                            Case PASS_15.Enums._PanelControlType.SubHeading
                                gap = 25 + Direction
                            Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                                If FirstControlPending Then
                                    gap = 35 + LabelOffset
                                    FirstControlPending = False
                                Else
                                    gap = 35 + LabelOffset
                                End If
                            Case PASS_15.Enums._PanelControlType.CheckBox
                                gap = 30 + LabelOffset
                            Case PASS_15.Enums._PanelControlType.RadioButton
                                gap = 40
                            Case PASS_15.Enums._PanelControlType.Label_Title
                                gap = 15
                            Case PASS_15.Enums._PanelControlType.Label
                                gap = 28
                            Case PASS_15.Enums._PanelControlType.ToolButton
                                gap = 12
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130
                            Case Else
                                gap = 40 + LabelOffset
                        End Select

                    ' Tool button gaps are fixed numbers. Because CurrentLevel is not advanced for
                    ' a tool button, the next control is still measured from the level before it.
                    Case PASS_15.Enums._PanelControlType.ToolButton

                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.NoSet

                                gap = 10
                            Case PASS_15.Enums._PanelControlType.Heading, PASS_15.Enums._PanelControlType.SubHeading
                                gap = 13
                            Case PASS_15.Enums._PanelControlType.PlotButton
                                gap = 130
                            Case Else
                                gap = 35
                        End Select


                    ' There is no NoSet entry here, so a plot button with nothing before it falls
                    ' to Case Else and gets 30 + Extent.
                    Case PASS_15.Enums._PanelControlType.PlotButton

                        Select Case ControlType
                            Case PASS_15.Enums._PanelControlType.Heading
                                gap = 30 + Direction
                            Case PASS_15.Enums._PanelControlType.Label_Title
                                gap = 18
                            Case Else
                                gap = 30 + Extent
                        End Select

                End Select

                ' Second pass: turns the chosen gap into a position and decides whether
                ' CurrentLevel keeps it.
                Select Case panelType

                    Case PASS_15.Enums._PanelControlType.ToolButton
                        ' Returned without storing, so CurrentLevel is left where it was.
                        result = CurrentLevel + gap + spacing
                        GoTo Done

                    ' Example: CurrentLevel 100, previous Heading, Direction 5, spacing 0, height
                    ' 48. The gap is 30, CurrentLevel becomes 130 and 130 is returned, then 24
                    ' more is added, leaving 154 for the next control.
                    Case PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox

                        CurrentLevel = CurrentLevel + (gap + spacing)
                        result = CurrentLevel

                        ' Only the part of height above 24 pushes later controls down; a height
                        ' below 24 pulls CurrentLevel back up.
                        If height <> 0 Then
                            CurrentLevel = CurrentLevel + (height - 24)
                        End If

                        GoTo Done

                    Case PASS_15.Enums._PanelControlType.VertSpacer
                        CurrentLevel = CurrentLevel + gap
                        result = CurrentLevel
                        GoTo Done


                    ' Covers ComboBox, headings, labels, check boxes, radio buttons, plot buttons,
                    ' SolveForSection and NoSet, which all keep gap plus spacing in CurrentLevel.
                    Case Else
                        CurrentLevel = CurrentLevel + (gap + spacing)
                        result = CurrentLevel
                        GoTo Done


                End Select

            End If

            ' Inactive path: CurrentLevel moves by exactly 1, and only when a text-type control
            ' follows a check box or radio button. The spacing is returned but not kept.
            Select Case panelType
                Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox
                    Select Case ControlType
                        Case PASS_15.Enums._PanelControlType.CheckBox, PASS_15.Enums._PanelControlType.RadioButton
                            gap = 1
                            CurrentLevel = CurrentLevel + gap
                        Case Else
                            gap = 0
                    End Select
            End Select

            result = CurrentLevel + spacing

Done:

            ' ControlType and FirstControlPending are passed ByRef, so the call rewrites the
            ' structure's own fields. Position and IsActive decide whether several categories
            ' record themselves.
            If updateState Then
                UpdateTrackingState(panelType, ControlType, FirstControlPending, position, IsActive)
            End If

            Return result

        End Function

        ''' <summary>
        ''' Records newType into lastType and adjusts pending, according to the category and to
        ''' whether the control was auto-placed (active with position 0). Headings, sections and
        ''' plot buttons always record themselves. Text and toggle controls placed while inactive
        ''' record themselves only after specific predecessors.
        ''' </summary>
        Sub UpdateTrackingState(newType As PASS_15.Enums._PanelControlType _
                                , ByRef lastType As PASS_15.Enums._PanelControlType _
                                , ByRef pending As Boolean _
                                , ByVal position As Integer _
                                , ByVal active As Boolean
                                )

            ' Starting from lastType means unlisted categories such as VertSpacer, and unmet
            ' conditions, leave the previous control recorded.
            Dim updatedType As PASS_15.Enums._PanelControlType = lastType

            Select Case newType

                ' An empty case: VB Select Case never falls through, so NoSet changes nothing.
                Case PASS_15.Enums._PanelControlType.NoSet
                Case PASS_15.Enums._PanelControlType.SolveForSection
                    updatedType = newType
                    pending = False
                Case PASS_15.Enums._PanelControlType.Heading, PASS_15.Enums._PanelControlType.SubHeading
                    updatedType = newType
                    pending = False

                ' Recorded regardless of position or active state; pending is left as it was.
                Case PASS_15.Enums._PanelControlType.PlotButton

                    updatedType = newType

                ' Labels count as the previous control only when auto-placed; with an explicit
                ' position, the earlier control stays recorded.
                Case PASS_15.Enums._PanelControlType.Label_Title, PASS_15.Enums._PanelControlType.Label

                    If active And position = 0 Then
                        updatedType = newType
                    End If

                Case PASS_15.Enums._PanelControlType.ComboBox, PASS_15.Enums._PanelControlType.TextBox, PASS_15.Enums._PanelControlType.MultValTextBox

                    If active And position = 0 Then
                        updatedType = newType
                    ElseIf position = 0 Then

                        ' In the inactive path, a text control following a check box, label title,
                        ' label or radio button is recorded and sets pending. After any other
                        ' control, lastType is kept.
                        Select Case lastType

                            Case PASS_15.Enums._PanelControlType.CheckBox, PASS_15.Enums._PanelControlType.Label_Title, PASS_15.Enums._PanelControlType.Label, PASS_15.Enums._PanelControlType.RadioButton
                                updatedType = newType
                                pending = True
                        End Select

                    End If

                Case PASS_15.Enums._PanelControlType.CheckBox, PASS_15.Enums._PanelControlType.RadioButton

                    If active And position = 0 Then
                        updatedType = newType
                    ElseIf position = 0 Then

                        ' An inactive check box or radio button is recorded only when it follows a
                        ' Label.
                        If lastType = PASS_15.Enums._PanelControlType.Label Then
                            updatedType = newType
                        End If


                    End If

                ' Clears pending but keeps lastType, so the next gap is computed against the
                ' control before the tool button.
                Case PASS_15.Enums._PanelControlType.ToolButton
                    pending = False


            End Select

            ' Written back through ByRef, which updates the caller's field.
            lastType = updatedType

        End Sub

        ''' <summary>
        ''' Groups the many button kinds into the categories used by the gap tables. Any kind not
        ''' listed stays NoSet, which adds only spacing and changes no tracking state.
        ''' </summary>
        Function MapToControlType(buttonType As PASS_15.Enums._ButtonType) As PASS_15.Enums._PanelControlType

            Dim mappedType As PASS_15.Enums._PanelControlType = PASS_15.Enums._PanelControlType.NoSet

            Select Case buttonType

                Case PASS_15.Enums._ButtonType.MultiLineTextBox,
                     PASS_15.Enums._ButtonType.TextBox2,
                     PASS_15.Enums._ButtonType.TextBoxSingleVar_5,
                     PASS_15.Enums._ButtonType.Spin_7,
                     PASS_15.Enums._ButtonType.TextBoxSingleVar_13,
                     PASS_15.Enums._ButtonType.TextBox_15,
                     PASS_15.Enums._ButtonType.TextBoxVarsMultiLine_30,
                     PASS_15.Enums._ButtonType.TextBoxSingleVar_31,
                     PASS_15.Enums._ButtonType.TextBoxDataBaseName_32,
                     PASS_15.Enums._ButtonType.TextBoxScro1l_33,
                     PASS_15.Enums._ButtonType.TextBoxSingleVar_49

                    mappedType = PASS_15.Enums._PanelControlType.TextBox

                Case PASS_15.Enums._ButtonType.ComboMultVal_VarSel_N_43,
                     PASS_15.Enums._ButtonType.ComboMultVal_VarSel_1_44,
                     PASS_15.Enums._ButtonType.ComboPowerBeta_45,
                     PASS_15.Enums._ButtonType.ComboMultVal_80,
                     PASS_15.Enums._ButtonType.ComboMultValKM_83

                    mappedType = PASS_15.Enums._PanelControlType.MultValTextBox

                Case PASS_15.Enums._ButtonType.ListBox,
                     PASS_15.Enums._ButtonType.ComboBox2,
                     PASS_15.Enums._ButtonType.List_40,
                     PASS_15.Enums._ButtonType.Combo_41,
                     PASS_15.Enums._ButtonType.List_42,
                     PASS_15.Enums._ButtonType.Combo_VarSel_N_81,
                     PASS_15.Enums._ButtonType.Combo_VarSel_1_82
                    mappedType = PASS_15.Enums._PanelControlType.ComboBox

                Case PASS_15.Enums._ButtonType.HeadingPanel_36
                    mappedType = PASS_15.Enums._PanelControlType.Heading

                Case PASS_15.Enums._ButtonType.SubHeadingPanel_71
                    mappedType = PASS_15.Enums._PanelControlType.SubHeading

                Case PASS_15.Enums._ButtonType.SolveForList_70
                    mappedType = PASS_15.Enums._PanelControlType.SolveForSection

                Case PASS_15.Enums._ButtonType.CheckBox_2
                    mappedType = PASS_15.Enums._PanelControlType.CheckBox

                Case PASS_15.Enums._ButtonType.Label_6
                    mappedType = PASS_15.Enums._PanelControlType.Label

                Case PASS_15.Enums._ButtonType.LabelTitle_72
                    mappedType = PASS_15.Enums._PanelControlType.Label_Title

                Case PASS_15.Enums._ButtonType.RadioButton_25
                    mappedType = PASS_15.Enums._PanelControlType.RadioButton

                Case PASS_15.Enums._ButtonType.ButtonTools_24,
                     PASS_15.Enums._ButtonType.ButtonSpreadSheet_48
                    mappedType = PASS_15.Enums._PanelControlType.ToolButton


                Case PASS_15.Enums._ButtonType.ButtonScatterPlot_46,
                     PASS_15.Enums._ButtonType.ButtonHistogram_47,
                     PASS_15.Enums._ButtonType.ButtonScatterPlotGS_50,
                     PASS_15.Enums._ButtonType.ButtonScatterPlot_60,
                     PASS_15.Enums._ButtonType.Button3DScatterPlot_61
                    mappedType = PASS_15.Enums._PanelControlType.PlotButton


                Case PASS_15.Enums._ButtonType.VertSpacer_73
                    mappedType = PASS_15.Enums._PanelControlType.VertSpacer

            End Select

            Return mappedType

        End Function

        ''' <summary>
        ''' Zero means keep the current value, so DefaultWidth can't be set to 0 through this
        ''' method.
        ''' </summary>
        Sub SetTextOffset(value As Integer)
            Me.DefaultWidth = If(value <> 0, value, DefaultWidth)
        End Sub
        ''' <summary>
        ''' Same rule as SetTextOffset: a zero value leaves Indent unchanged.
        ''' </summary>
        Sub SetControlOffset(value As Integer)
            Me.Indent = If(value <> 0, value, Indent)
        End Sub

        ''' <summary>
        ''' Builds one row description and advances CurrentLevel by its height. The numeric
        ''' arguments arrive as strings, and any of them parsing to 0 selects a default. The current
        ''' item's Count is incremented and used as the row's first field.
        ''' </summary>
        Function BuildRow(positionX As Integer _
                          , positionY As Integer _
                          , ByVal width As Integer _
                          , text As String _
                          , labelWidth As String _
                          , columnSpan As String _
                          , rowSpan As String _
                          ) As String

            Dim row As String

            Dim colSpan As Integer
            Dim fieldCount As Integer
            Dim index As Integer
            Dim defaultHeight As Integer
            Dim rowHeight As Integer

            defaultHeight = 50
            ' CDbl parses rowSpan, and "0" (what the Integer overloads pass for an omitted value)
            ' selects 50. Any other value is converted back to Integer as the row height.
            rowHeight = If(CDbl(rowSpan) = 0, defaultHeight, rowSpan)

            ' "/" is floating division, and assigning to Integer rounds to the nearest even value.
            ' A height of 50 gives 6 and 80 gives 21, while 81 gives 21.5, which rounds to 22.
            colSpan = (rowHeight - 50) / 2 + 6

            ' CurrentLevel moves by the full row height. The row's own coordinates come from
            ' positionX and positionY, not from CurrentLevel.
            CurrentLevel = CurrentLevel + rowHeight

            With Me.Items(CurrentIndex)

                ' Count is incremented before it is written to fields(1), so an item's first row
                ' carries 1.
                .Count += 1

                fieldCount = 12

                ' Dim fields(12) gives indices 0 to 12; index 0 is never used and the loop reads 1
                ' to 12.
                Dim fields(fieldCount) As String

                fields(1) = Me.Items(CurrentIndex).Count 'TagId
                fields(2) = 70 'NextCommand
                fields(3) = CurrentIndex - 1 'ParentId
                ' A zero columnSpan falls back to the value derived from the row height above.
                fields(4) = If(CDbl(columnSpan) = 0, colSpan, columnSpan)  'ColSpan
                fields(5) = StringTable.Lookup(321783)
                fields(6) = rowHeight 'RowSpan
                ' A zero labelWidth becomes 200, and a zero width on the next line becomes 1022.
                fields(7) = If(CDbl(labelWidth) = 0, 200, labelWidth)
                fields(8) = If(width = 0, 1022, width)
                fields(9) = positionX.ToString()
                fields(10) = positionY.ToString()
                fields(11) = StringTable.Lookup(321794)
                fields(12) = text

                For index = 1 To fieldCount

                    ' The separator follows every field but the twelfth, so twelve fields give
                    ' eleven separators. row starts as Nothing, which VB string concatenation
                    ' treats as empty.
                    row += fields(index) & If(index < fieldCount, StringTable.Lookup(33410), "")

                Next


            End With


            ' After each row, ControlType becomes SolveForSection and FirstControlPending is
            ' cleared. A following Heading then gets a gap of 10, and a text box falls to its Case
            ' Else (30 + Pivot).
            UpdateTrackingState(PASS_15.Enums._PanelControlType.SolveForSection, ControlType, FirstControlPending, 0, IsActive)


            Return row

        End Function

        ''' <summary>
        ''' The omitted Integer zeros become "0" strings, so every default applies: width 1022,
        ''' label width 200, row height 50 and column span 6.
        ''' </summary>
        Function BuildRow(positionX As Integer _
                          , positionY As Integer _
                          , text As String) As String

            Return BuildRow(positionX, positionY, 0, text, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Only labelWidth is supplied; width, column span and row height take their defaults.
        ''' </summary>
        Function BuildRow(positionX As Integer _
                          , positionY As Integer _
                          , text As String _
                          , labelWidth As Integer) As String

            Return BuildRow(positionX, positionY, 0, text, labelWidth, 0, 0)

        End Function

        ''' <summary>
        ''' A nonzero rowSpan here also changes the derived column span; for example, 90 gives (90 -
        ''' 50) / 2 + 6 = 26.
        ''' </summary>
        Function BuildRow(positionX As Integer _
                          , positionY As Integer _
                          , text As String _
                          , labelWidth As Integer _
                          , rowSpan As Integer) As String

            Return BuildRow(positionX, positionY, 0, text, labelWidth, 0, rowSpan)

        End Function

        ''' <summary>
        ''' Supplies width and labelWidth; the row height stays 50 and the column span 6.
        ''' </summary>
        Function BuildRow(positionX As Integer _
                          , positionY As Integer _
                          , width As Integer _
                          , text As String _
                          , labelWidth As Integer) As String


            Return BuildRow(positionX, positionY, width, text, labelWidth, 0, 0)

        End Function

        ''' <summary>
        ''' Supplies only width; a width of 0 still falls back to 1022 in the main overload.
        ''' </summary>
        Function BuildRow(positionX As Integer _
                          , positionY As Integer _
                          , width As Integer _
                          , text As String) As String

            Return BuildRow(positionX, positionY, width, text, 0, 0, 0)

        End Function

    End Structure

End Module
