' Builds the text records that each describe one layout element (plot buttons, headings,
' subheadings and input controls) by joining numbered fields with the "@^&!" separator, while
' moving a shared layout cursor made of Position and Adjustment. Each builder adds one to the use
' counter of the current Counters entry and writes that count as the first field. It then reads or
' moves the cursor and ends by passing the element's mode to UpdateState, so the next call can
' react to what came before. Headings and subheadings reset the cursor and set the mode that
' decides the gap above the next control. The wrappers and row helpers only supply defaults or set
' TopHeld, Highlight and the cursor, which the builders and UpdateState read.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ButtonFactory
    Partial Public Structure LayoutState

#Region "Declarations"
#End Region

        ''' <summary>
        ''' Decides whether an element of kind newMode takes over the layout mode, and writes the
        ''' answer back through currentMode. It also clears or sets isDirty for some kinds.
        ''' Structural kinds always win. Text boxes, lists and similar kinds win only at level 0,
        ''' either inside a highlighted group or right after a check box, radio button or label
        ''' kind. Level and isHighlighted only matter in the branches that test them.
        ''' </summary>
        Sub UpdateState(newMode As ButtonMode, ByRef currentMode As ButtonMode, ByRef isDirty As Boolean, level As Integer, isHighlighted As Boolean)

            Dim result As ButtonMode
            ' Starting from the current mode means that any kind with no branch that assigns
            ' result leaves the mode unchanged.
            result = currentMode
            Select Case newMode
                ' None2, and any kind with no Case here such as VertSpacer, change neither the
                ' mode nor isDirty.
                Case ButtonMode.None2
                ' Headings, subheadings, lines and plot commands take over at any level and
                ' highlight state, and they clear isDirty.
                Case ButtonMode.Default2, ButtonMode.HeadingPanel, ButtonMode.Medium, ButtonMode.Line2
                    result = newMode
                    isDirty = False
                ' Plot buttons take over the mode but leave isDirty as it was.
                Case ButtonMode.Button3
                    result = newMode
                ' Labels and titles never take over outside a highlighted group at level 0, so
                ' they do not disturb the spacing of the controls around them.
                Case ButtonMode.Caption, ButtonMode.Extended
                    If isHighlighted = True And level = 0 Then result = newMode
                ' Example: after a CheckBox2 at level 0 with no group open, a text box (Divider)
                ' becomes the mode and sets isDirty to True. The same text box at level 1 changes
                ' nothing. Inside a group at level 0 it takes over whatever came before.
                Case ButtonMode.Label3, ButtonMode.Divider, ButtonMode.Action2, ButtonMode.Pair, ButtonMode.DateTimeBox, ButtonMode.CheckedListBox2
                    If isHighlighted = True And level = 0 Then
                        result = newMode
                    ElseIf level = 0 Then
                        Select Case currentMode
                            Case ButtonMode.CheckBox2, ButtonMode.Caption, ButtonMode.Extended, ButtonMode.Lattice, ButtonMode.CheckBoxButton
                                result = newMode
                                isDirty = True
                        End Select
                    End If
                ' Outside a group, a check box or radio button at level 0 only follows a label
                ' (Extended). After a heading, for example, the mode stays HeadingPanel.
                Case ButtonMode.CheckBox2, ButtonMode.Lattice, ButtonMode.CheckBoxButton
                    If isHighlighted = True And level = 0 Then
                        result = newMode
                    ElseIf level = 0 Then
                        If currentMode = ButtonMode.Extended Then result = newMode
                    End If
                ' Tool and spreadsheet buttons keep the current mode and only clear isDirty.
                Case ButtonMode.Compact
                    isDirty = False
            End Select
            ' Written back through ByRef. Callers pass the structure's Mode and Dirty, so this
            ' updates them in place.
            currentMode = result
        End Sub
        ''' <summary>
        ''' Folds the many control types into the few modes that UpdateState and BuildControlCommand
        ''' tell apart. Any type not listed maps to None2, which UpdateState ignores.
        ''' </summary>
        Friend Function MapElementKind(buttonType As _ButtonType) As ButtonMode
            Dim kind As ButtonMode
            kind = ButtonMode.None2
            Select Case buttonType
                Case _ButtonType.TextBoxVarsMultiLine_0, _ButtonType.TextBox_3, _ButtonType.TextBoxSingleVar_5, _
                    _ButtonType.Spin_7, _ButtonType.TextBoxSingleVar_13, _ButtonType.TextBox_15, _
                    _ButtonType.TextBoxVarsMultiLine_30, _ButtonType.TextBoxSingleVar_31, _
                    _ButtonType.TextBoxDataBaseName_32, _ButtonType.TextBoxScroll_33, _
                    _ButtonType.TextBoxSingleVarOutput_49, _ButtonType.TextBoxVarsMultiLineOutput_99
                    ' Every text box kind maps to Divider. BuildControlCommand checks for this
                    ' value to leave firstValue out of the record.
                    kind = ButtonMode.Divider
                Case _ButtonType.List_1, _ButtonType.Combo_4, _ButtonType.List_40, _
                    _ButtonType.Combo_41, _ButtonType.List_42, _ButtonType.ComboVarSel_43, _
                    _ButtonType.ComboVarSel_44, _ButtonType.Combo_45
                    kind = ButtonMode.Label3
                Case _ButtonType.HeadingPanel_36 : kind = ButtonMode.HeadingPanel
                Case _ButtonType.SubHeadingPanel_26 : kind = ButtonMode.Medium
                Case _ButtonType.Line_51 : kind = ButtonMode.Line2
                Case _ButtonType.SolveForList_100 : kind = ButtonMode.Default2
                Case _ButtonType.CheckBox_2 : kind = ButtonMode.CheckBox2
                Case _ButtonType.CheckBoxButton_29 : kind = ButtonMode.CheckBoxButton
                Case _ButtonType.ButtonAction_97 : kind = ButtonMode.Action2
                Case _ButtonType.Label_6 : kind = ButtonMode.Extended
                Case _ButtonType.LabelTitle_27 : kind = ButtonMode.Caption
                Case _ButtonType.VertSpacer_28 : kind = ButtonMode.VertSpacer
                Case _ButtonType.RadioButton_25 : kind = ButtonMode.Lattice
                ' Tool and spreadsheet buttons share Compact, which only clears the dirty flag.
                Case _ButtonType.ButtonTools_24, _ButtonType.ButtonSpreadSheet_48 : kind = ButtonMode.Compact
                Case _ButtonType.Spreadsheet_101 : kind = ButtonMode.Pair
                Case _ButtonType.CheckedListBox_102 : kind = ButtonMode.CheckedListBox2
                Case _ButtonType.ButtonScatterPlot_46, _ButtonType.ButtonHistogram_47, _
                    _ButtonType.ButtonScatterPlotGS_50, _ButtonType.ButtonScatterPlot3D_52, _
                    _ButtonType.ButtonSurfacePlot3D_53, _ButtonType.ButtonScatterPlotError_54, _
                    _ButtonType.Button3DBarChart1_56, _ButtonType.Button3DBarChart2_57, _
                    _ButtonType.ButtonDemingRegPlot_58, _ButtonType.ButtonBlandAltman_59, _
                    _ButtonType.ButtonProbPlot_60, _ButtonType.ButtonBoxPlot1_61, _
                    _ButtonType.ButtonBoxPlot2_62, _ButtonType.ButtonDensityPlot1_63, _
                    _ButtonType.ButtonDensityPlot2_64, _ButtonType.ButtonDotPlot1_65, _
                    _ButtonType.ButtonDotPlot2_66, _ButtonType.ButtonErrorBarPlot1_67, _
                    _ButtonType.ButtonErrorBarPlot2_68, _ButtonType.ButtonPercentilePlot1_69, _
                    _ButtonType.ButtonPercentilePlot2_70, _ButtonType.ButtonBarChart1_71, _
                    _ButtonType.ButtonBarChart2_72, _ButtonType.ButtonParetoChart_73, _
                    _ButtonType.ButtonPieChart_77, _ButtonType.ButtonContourPlot_78, _
                    _ButtonType.ButtonLinePlot_79, _ButtonType.ButtonRosePlot_80, _
                    _ButtonType.ButtonHistogram1_81, _ButtonType.ButtonHistogram2_82, _
                    _ButtonType.ButtonDendrogram_83, _ButtonType.ButtonForestPlot_84, _
                    _ButtonType.ButtonQCPlot_85, _ButtonType.ButtonMosaicPlot_86, _
                    _ButtonType.ButtonCFPlot_94, _ButtonType.ButtonComboPlot1_95, _
                    _ButtonType.ButtonComboPlot2_96
                    ' Each plot button maps to Button3, which always takes over the mode.
                    kind = ButtonMode.Button3
                ' Any value not matched above falls through with kind still None2.
                Case _ButtonType.DateTimeBox_98 : kind = ButtonMode.DateTimeBox
            End Select
            Return kind
        End Function
        ''' <summary>
        ''' Builds the 12-field record for a plot. heightText, widthText and offsetText are compared
        ''' with 0 through VB's implicit string-to-number conversion, and "0" selects each default.
        ''' The record ends the call with Mode set to Default2 and Dirty cleared.
        ''' </summary>
        Function BuildPlotCommand(text As String, firstValue As Integer, secondValue As Integer, identifier As Integer, tag As String, widthText As String, offsetText As String, Optional heightText As String = "0", Optional textIndex As Integer = 0) As String

            Dim defaultHeight As Integer = 50

            ' Example: heightText "0" gives 50, and heightText "80" gives 80.
            Dim height As Integer = If(heightText = 0, defaultHeight, heightText)
            ' Centres against the default height of 50. Height 80 gives (80 - 50) / 2 + 6 = 21,
            ' and height 50 gives 6. The division is floating point, so odd differences are
            ' rounded when the result is stored as an Integer.
            Dim offset As Integer = (height - 50) / 2 + 6

            ' IntegerDigits grows by the height of every plot command built, so it holds a running
            ' total rather than the last height.
            IntegerDigits += height

            Dim fieldCount As Integer, result As String, fields() As String, fieldIndex As Integer
            ' The counter is raised before it is written, so the first record for an entry carries
            ' 1.
            Counters(Index).UseCount += 1
            fieldCount = 12

            ' ReDim gives indexes 0 to fieldCount. Index 0 stays unused because the join loop
            ' starts at 1.
            ReDim fields(fieldCount)
            fields(1) = Counters(Index).UseCount
            fields(2) = 100
            fields(3) = Index - 1
            ' An explicit offset replaces the centred one as text. Field 7 below falls back to
            ' 200, and field 8 falls back to 1022 when no identifier is given.
            fields(4) = If(offsetText = 0, offset, offsetText)
            fields(5) = "_text" & textIndex.ToString
            fields(6) = height
            fields(7) = If(widthText = 0, 200, widthText)
            fields(8) = If(identifier = 0, 1022, identifier)
            fields(9) = firstValue.ToString
            fields(10) = secondValue.ToString
            fields(11) = text
            fields(12) = tag

            ' result starts as Nothing, which & treats as empty. The separator goes after every
            ' field but the last, so 12 fields give 11 separators.
            For fieldIndex = 1 To fieldCount : result &= fields(fieldIndex) & CStr(If(fieldIndex < fieldCount, "@^&!", "")) : Next
            UpdateState(ButtonMode.Default2, Mode, Dirty, 0, Highlight)

            Return result
        End Function
        ''' <summary>
        ''' Emits a 10-field heading record and restarts the cursor for the section below it.
        ''' </summary>
        Function BuildHeading(text As String, Optional width As Integer = 0, Optional top As Integer = 0, Optional level As Integer = 0) As String
            Dim fieldCount As Integer, result As String, fields() As String, fieldIndex As Integer

            Dim size As Integer = ComputeSize(_ButtonType.HeadingPanel_36, 0, level, 0, False)
            ' The cursor returns to a top of 25 and the base indent. Clearing TopHeld also ends
            ' any row left open with BeginRow.
            Position = 25
            Adjustment = BaseIndent
            TopHeld = False

            Counters(Index).UseCount += 1
            fieldCount = 10
            ReDim fields(fieldCount)
            fields(1) = Counters(Index).UseCount
            fields(2) = "_text"
            fields(3) = Index - 1
            fields(4) = size
            ' A top of 0 means the reset Position of 25. A width of 0 means 600.
            fields(5) = If(top = 0, Position, top)
            fields(6) = 0
            fields(7) = If(width = 0, 600, width)
            fields(8) = "_error"
            fields(9) = "-404"
            fields(10) = text & "_font"

            For fieldIndex = 1 To fieldCount : result &= fields(fieldIndex) & CStr(If(fieldIndex < fieldCount, "@^&!", "")) : Next
            ' With the mode now HeadingPanel, a subheading that follows adds 13 to Position and a
            ' control that follows adds 10.
            UpdateState(ButtonMode.HeadingPanel, Mode, Dirty, 0, Highlight)
            ' Tells a later subheading that the last heading call was a main heading, which gives
            ' a gap of +3 instead of -7.
            IsNumeric = False
            Return result
        End Function
        ''' <summary>
        ''' Emits a 10-field subheading record. The vertical gap above it depends on the current
        ''' mode.
        ''' </summary>
        Function BuildSubHeading(text As String, Optional width As Integer = 0, Optional top As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Dim fieldCount As Integer, result As String, fields() As String, fieldIndex As Integer
            Dim size As Integer = ComputeSize(_ButtonType.SubHeadingPanel_26, level, sizeHint, 0, False)

            ' Example: after a heading at 25 the subheading lands at 38. A subheading straight
            ' after another one does not move. After other controls, the gap is +3 when the last
            ' heading call was BuildHeading and -7 when it was BuildSubHeading.
            Select Case Mode
                Case ButtonMode.HeadingPanel
                    Position += 13
                Case ButtonMode.Medium
                Case Else
                    Position += If(Not IsNumeric, 3, -7)
            End Select
            ' Like a heading, a subheading restores the base indent and closes any open row.
            Adjustment = BaseIndent
            TopHeld = False


            Counters(Index).UseCount += 1
            fieldCount = 10
            ReDim fields(fieldCount)
            fields(1) = Counters(Index).UseCount
            fields(2) = "_text"
            fields(3) = Index - 1
            fields(4) = size
            fields(5) = If(top = 0, Position, top)
            fields(6) = 0
            ' A width of 0 defaults to 595, slightly narrower than the 600 used for a heading.
            fields(7) = If(width = 0, 595, width)
            fields(8) = "_error"
            fields(9) = "auto"
            fields(10) = text & "_head"

            For fieldIndex = 1 To fieldCount : result &= fields(fieldIndex) & CStr(If(fieldIndex < fieldCount, "@^&!", "")) : Next
            ' Medium takes over at every level, so the next control below moves down 7 and its
            ' indent is pulled 10 to the left.
            UpdateState(ButtonMode.Medium, Mode, Dirty, level, Highlight)
            ' Marks that the last heading call was a subheading, which gives the -7 gap above the
            ' next subheading once other controls have come between.
            IsNumeric = True
            Return result
        End Function
        ''' <summary>
        ''' Shared builder behind every control wrapper. It maps the type to a mode, shifts the
        ''' cursor when a heading or subheading came just before, writes up to 14 fields and then
        ''' lets the control's mode update the layout state. The function name acts as the string
        ''' being built.
        ''' </summary>
        Private Function BuildControlCommand(buttonType As _ButtonType, text As String, secondText As String, _
                                                       firstValue As Integer, secondValue As Integer, Optional tag As String = "", Optional spacing As Integer = 0, Optional top As Integer = 0, _
                                                       Optional indent As Integer = 0, Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0, Optional extraFirst As Integer = 0, Optional extraSecond As Integer = 0) As String
            Dim fieldIndex As Integer
            Dim elementKind As ButtonMode = MapElementKind(buttonType)
            Dim fieldCount As Integer, fields() As String, size As Integer = ComputeSize(buttonType, level, sizeHint, height, False)
            ' Inside BeginRow ... EndRow the shift is skipped, so every control in the row keeps
            ' the same top.
            If TopHeld = False Then
                ' The shift repeats for each control while the mode is still HeadingPanel or
                ' Medium. This happens, for example, with text boxes at level 0 outside a group,
                ' which do not take over from a heading.
                Select Case Mode
                    Case ButtonMode.HeadingPanel
                        Position += 10
                    Case ButtonMode.Medium
                        Position += 7
                        ' Unlike the top, the indent shift builds up: two such controls in a row
                        ' end up 20 to the left of BaseIndent.
                        Adjustment -= 10
                    Case Else
                End Select
            End If
            Counters(Index).UseCount += 1
            fieldCount = 14
            ReDim fields(fieldCount)
            fields(1) = Counters(Index).UseCount
            fields(2) = CInt(buttonType).ToString
            fields(3) = Index - 1
            fields(4) = size
            ' Packs top and left into one field. Example: top 0 and indent 0 with Position 45 and
            ' Adjustment 30 give "45_left30", while top 60 gives "60_left30".
            fields(5) = CStr(If(top = 0, Position, top)) & "_left" & CStr(If(indent = 0, Adjustment, indent))
            fields(6) = height
            ' The width parameter of the wrappers arrives here as spacing. A value of 0 falls back
            ' to DefaultSpacing.
            fields(7) = If(spacing = 0, DefaultSpacing, spacing)
            fields(8) = secondValue.ToString
            fields(9) = secondText.ToString
            fields(10) = firstValue.ToString
            fields(11) = text
            fields(12) = tag
            fields(13) = extraFirst.ToString
            fields(14) = extraSecond.ToString
            For fieldIndex = 1 To fieldCount
                ' Text box kinds (Divider) leave out field 10, so their records carry 13 fields
                ' and no firstValue. The separator logic still ends the record without a trailing
                ' "@^&!".
                If fieldIndex = 10 AndAlso elementKind = ButtonMode.Divider Then
                Else
                    BuildControlCommand &= fields(fieldIndex) & CStr(If(fieldIndex < fieldCount, "@^&!", ""))
                End If
            Next
            ' This runs after the record is built, so the mode set by this control only affects
            ' the cursor shift of the next control.
            UpdateState(elementKind, Mode, Dirty, level, Highlight)

        End Function

        ' The control builders the layout modules call. Each appends the record that ParseRecord
        ' reads back, through BuildControlCommand: kind, texts, the two values, tag, width (the
        ' spacing field), top, indent, height, level and size hint.

        Function BuildList(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            ' The only wrapper that fills in a height: 0 becomes ListHeight before it reaches
            ' ComputeSize and field 6.
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, If(height = 0, ListHeight, height), level, sizeHint)
        End Function

        Function BuildCombo(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            ' Passes everything through unchanged. A height of 0 stays 0 in field 6.
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildListBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildComboButton(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildListButton(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildComboBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0, Optional extra As Integer = 0) As String
            ' extra becomes extraFirst and is written as field 13. Field 14 stays 0.
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint, extra)
        End Function

        Function BuildScrollTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0, Optional extra As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint, extra)
        End Function

        Function BuildScrollBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0, Optional extra As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, sizeHint, extra)
        End Function

        Function BuildSingleVarTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            ' The single-value wrappers pass 0 as secondValue, so field 8 is always "0" for them.
            Return BuildControlCommand(buttonType, text, secondText, firstValue, 0, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildVariableBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, 0, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildSingleVarBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, 0, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildVariableTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, 0, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildSingleVariableBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, 0, tag, width, top, indent, height, level, sizeHint)
        End Function

        Function BuildMultiLineTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            ' lines travels as secondValue in field 8. No size hint is passed, so ComputeSize gets
            ' 0 for it.
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildMultiLineBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildVarsTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildVariablesBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildVarTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildVariablesTextBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildVariableList(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildMultiVarBox(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, lines As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            Return BuildControlCommand(buttonType, text, secondText, firstValue, lines, tag, width, top, indent, height, level)
        End Function

        Function BuildCheckedList(buttonType As _ButtonType, text As String, secondText As String, firstValue As Integer, secondValue As Integer, rows As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0) As String
            ' rows travels as extraFirst in field 13. The size hint is fixed at 0.
            Return BuildControlCommand(buttonType, text, secondText, firstValue, secondValue, tag, width, top, indent, height, level, 0, rows)
        End Function

        ' The row helpers. Within BeginRow ... EndRow the controls keep the row's top: the first
        ' control after a heading does not shift it again. NextColumn and NextLine move the
        ' cursor by the level's spacing; BeginGroup ... EndGroup marks the controls between as
        ' highlighted, so each of them takes over the layout mode.
        Sub BeginRow()
            ' BuildControlCommand skips its heading shift while this is set. Any BuildHeading or
            ' BuildSubHeading call clears it again.
            TopHeld = True
        End Sub

        Sub EndRow()
            TopHeld = False
        End Sub

        Sub NextColumn()
            ' Moves right by DefaultSpacing and leaves Position alone, for a control beside the
            ' previous one.
            Adjustment += DefaultSpacing
        End Sub

        Sub NextLine()
            ' Returns to the base indent and moves down by the same DefaultSpacing that NextColumn
            ' uses to the right.
            Adjustment = BaseIndent
            Position += DefaultSpacing
        End Sub

        Sub BeginGroup()
            ' UpdateState reads this through every builder. At level 0 it lets labels, text boxes,
            ' lists and check boxes take over the mode, which they otherwise do only in narrow
            ' cases.
            Highlight = True
        End Sub

        Sub EndGroup()
            ' Clearing it only affects the UpdateState calls made from now on. The mode already
            ' set by controls in the group stays.
            Highlight = False
        End Sub

        ''' <summary>The top of the controls that follow.</summary>
        Sub SetTop(top As Integer)
            ' Replaced again by the 25 set in BuildHeading, and still shifted by the +10 or +7
            ' that BuildControlCommand adds when the mode is HeadingPanel or Medium.
            Position = top
        End Sub

        ''' <summary>The left of the controls that follow.</summary>
        Sub SetLeft(left As Integer)
            ' Replaced by BaseIndent at the next heading, subheading or NextLine.
            Adjustment = left
        End Sub

        ''' <summary>Back to the top of the level, for a new column beside the controls above.</summary>
        Sub ReturnToTop()
            ' Only Position goes back to 0. Adjustment is left as it is, so calling SetLeft or
            ' NextColumn first chooses where the new column starts.
            Position = 0
        End Sub

    End Structure

End Module
End Namespace
