Imports PASS_15

Partial Module LabelLayout

    ''' <summary>
    ''' The names under which the layout files call the control builders. Each name keeps the
    ''' argument forms its callers use and returns the control line of the builder it stands for:
    ''' (type, packed values, packed text[, width][, top, left]) is AddButton2; (type, caption,
    ''' value, list, tag[, width | list text, width, top, left]) with a text value is AddComboBox
    ''' and with a number value AddButton; (range, caption, value, list, tag ...) is AddRange and
    ''' (range, packed values, packed text) AddMultiValue; (type, caption, value, tag, width, top,
    ''' left) is AddTextInput; (caption, value, list, tag ...) is AddPowerComboBox; a caption alone
    ''' is a heading; (type, caption, list text[, width], top, left) for AddField, AddInput and
    ''' AddTextControl is AddComboBox with no value, as their callers pass plain captions there.
    ''' </summary>
    Partial Public Structure PanelState

        Public Function Add_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function Add_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function Add_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function Add_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function Add_Input_Button(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function Add_Linked_Button(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function Add_Linked_Button(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function Add_Option_Button(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function Add_Option_Button(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddBoundControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddButtonCombo(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function

        Public Function AddButtonFrame(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddButtonFrame(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddButtonItem(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddButtonItem(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddButtonItem(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddButtonItem(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function AddButtonList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddButtonText(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function AddButtonText(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddChoice(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddChoice(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddChoice(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddChoice(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function AddChoiceButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, width)
        End Function
        Public Function AddChoiceButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddChoiceControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddChoiceInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddChoiceList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddChoiceList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddCodeLine(ByVal caption As String) As String
            Return BuildHeading(caption)
        End Function

        Public Function AddCombo(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, width)
        End Function
        Public Function AddCombo(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddComboControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddComboControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddComboField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddComboField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddComboItem(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddComboItem(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function
        Public Function AddControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition, height, level)
        End Function

        Public Function AddDropDown(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddDropDown(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddDropDown(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddDropDown(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText)
        End Function
        Public Function AddDropDown(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddEditBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function
        Public Function AddEditBox(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddPowerComboBox(caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, width)
        End Function
        Public Function AddEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddEntryBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddEntryBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddField(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal listText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, "", 0, 0, listText, 0, topPosition, leftPosition)
        End Function
        Public Function AddField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, "", 0, 0, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddFormulaButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddGroupSizeInput(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddIndexedInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddIndexedInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddInput(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddInput(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddInput(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, "", 0, 0, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddInputBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddInputBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddInputControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddInputControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddInputControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddInputControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function AddInputField(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddPowerComboBox(caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddKeyedInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddKeyedInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddKeyedTextInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddLabeledButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddLinkedChoice(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddLinkedComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddLinkedControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddLinkedControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddLinkedControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddLinkedEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddLinkedInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, width)
        End Function

        Public Function AddList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function
        Public Function AddList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount)
        End Function

        Public Function AddListBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddListBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddListBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount)
        End Function

        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function
        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function
        Public Function AddListButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddListControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddListControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText)
        End Function
        Public Function AddListControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function
        Public Function AddListControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddListControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount)
        End Function

        Public Function AddListEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddListEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function
        Public Function AddListEntry(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddListField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddListField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount)
        End Function

        Public Function AddListItem(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddListItem(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function
        Public Function AddListItem(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddListItem(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount)
        End Function

        Public Function AddListSelector(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddOption(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddOption(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddOption(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, Optional ByVal topPosition As Integer = 0, Optional ByVal leftPosition As Integer = 0) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function AddOptionList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddOptionList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function
        Public Function AddOptionList(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddPowerRange(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddPowerComboBox(caption, value, choice, selection)
        End Function

        Public Function AddPropInput(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddRangeBox(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function AddRangeBox(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddRangeCaption(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddRangeCheck(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function

        Public Function AddRangedControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function

        Public Function AddRangeEntry(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function AddRangeEntry(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddRangeField(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function AddRangeField(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddRangeHeader(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddRangeInput(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function AddRangeInput(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddRangeInput(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddRangeItem(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function AddRangeItem(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddRangeProp(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddRangeRow(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddMultiValue(rangeType, packedValues, packedText)
        End Function

        Public Function AddReportOption(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function AddSecondaryCombo(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddSelector(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddSelector(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddSelector(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function AddSelector(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, width)
        End Function
        Public Function AddSelector(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function
        Public Function AddSelector(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddPowerComboBox(caption, value, choice, selection)
        End Function
        Public Function AddSelector(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddPowerComboBox(caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddSimpleBox(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function AddSimpleBox(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function AddSimpleBox(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function AddSimpleBox(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function AddSizedButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection, listText, width)
        End Function

        Public Function AddTextBox(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function
        Public Function AddTextBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddTextBoxFrame(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddTextControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal listText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, "", 0, 0, listText, 0, topPosition, leftPosition)
        End Function
        Public Function AddTextControl(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function
        Public Function AddTextControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddTextField(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddValueBox(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddPowerComboBox(caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function AddValueTextBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddVariableButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function

        Public Function AddVariableSelector(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function

        Public Function AddVariableTextBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function AddVarSelCombo(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function

        Public Function CBO(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection)
        End Function
        Public Function CBO(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, width)
        End Function
        Public Function CBO(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function Create_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function Create_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function Create_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function Create_Button(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function

        Public Function Create_Range(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function

        Public Function ProcessComboLink(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function

        Public Function ProcessComboSingle(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function ProcessListSingle(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value, choice, selection)
        End Function

        Public Function ProcessRange(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function
        Public Function ProcessRange(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection, listText, width, topPosition, leftPosition)
        End Function

        Public Function ProcessTextBoxSingle(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition)
        End Function

        Public Function RAN(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddRange(rangeType, caption, value, choice, selection)
        End Function

        Public Function TXT(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText)
        End Function
        Public Function TXT(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width)
        End Function
        Public Function TXT(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, topPosition, leftPosition)
        End Function
        Public Function TXT(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition)
        End Function
    End Structure

End Module
