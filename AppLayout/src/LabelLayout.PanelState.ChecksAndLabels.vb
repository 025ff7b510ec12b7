' Builds delimited text records that describe panel controls (check boxes, radio buttons, labels,
' label titles, tool buttons and plot buttons) and updates the PanelState layout bookkeeping as
' each control is added. Each full-argument method computes a height with ComputeControlHeight,
' may adjust Indent and Margin when the current ControlType is a heading or sub-heading, and
' increments the count of the current item. It then fills a 1-based array of fields, joins them
' with the separator from ResourceStrings.Lookup(33410), and finally passes the new control kind
' to UpdateTrackingState. Shorter overloads only supply zeros or empty strings and forward to the
' full versions, so all real work happens in one method per control kind.
Imports PASS_15

Partial Module LabelLayout

    Partial Structure PanelState

        ''' <summary>
        ''' Returns an 11-field check-box record. The height is computed before Indent changes. The
        ''' Indent and Margin adjustments run on every call made while ControlType is Heading or
        ''' SubHeading, so they build up over repeated calls. For example, three check boxes under a
        ''' Heading raise Indent by 30 in total.
        ''' </summary>
        Public Function AddCheckBox(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Dim upper As Integer
            Dim result As String
            Dim height As Integer
            Dim parts() As String

            height = ComputeControlHeight(Enums._ButtonType.CheckBox_2, lines, spacing, 0, False)

            Select Case ControlType
                Case Enums._PanelControlType.Heading
                    Indent += 10
                Case Enums._PanelControlType.SubHeading
                    Indent += 7
                    Margin -= 10
            End Select

            ' For group creation/incrementing
            Items(CurrentIndex).Count += 1

            Dim n As Integer
            upper = 11
            ' Element 0 is never filled or joined; fields live at 1 through upper, so the loop
            ' below reads indexes 1 to 11.
            ReDim parts(upper)

            parts(1) = CStr(Items(CurrentIndex).Count) ' group
            parts(2) = ResourceStrings.Lookup(9032) ' type checkbox
            ' Stores the index one below CurrentIndex, so a CurrentIndex of 5 writes "4".
            parts(3) = CStr(CurrentIndex - 1) ' Index was current line num
            parts(4) = CStr(height) ' Value
            ' When width is zero, the default is Indent plus 4, taken after the heading adjustment
            ' above. An Indent of 20 under a Heading becomes 30, which gives a width of 34.
            parts(5) = CStr(If(width <> 0, width, Indent + 4)) ' Width
            parts(6) = ResourceStrings.Lookup(2009)
            parts(7) = ResourceStrings.Lookup(68669)
            parts(8) = CStr(position)
            parts(9) = CStr(groupId)
            parts(10) = text
            parts(11) = variable
            ' Joins the fields with the separator between each pair and none after the last, so 11
            ' fields give 10 separators. result starts as Nothing, which VB concatenation treats
            ' as an empty string.
            For n = 1 To upper
                result &= parts(n) & If(n < upper, ResourceStrings.Lookup(33410), "")
            Next n

            ' Runs only after the record is built, so the record reflects the ControlType, Indent
            ' and Margin values from before this tracking update.
            UpdateTrackingState(Enums._PanelControlType.CheckBox, ControlType, FirstControlPending, lines, IsActive)

            Return result

        End Function

        ''' <summary>
        ''' Each of the following overloads forwards to the seven-argument version, using 0 for
        ''' omitted lines, spacing and width and "" for an omitted variable.
        ''' </summary>
        Public Function AddCheckBox(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String, ByVal width As Integer, ByVal lines As Integer) As String

            Return AddCheckBox(text, groupId, position, variable, width, lines, 0)

        End Function

        Public Function AddCheckBox(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String, ByVal width As Integer) As String

            Return AddCheckBox(text, groupId, position, variable, width, 0, 0)

        End Function

        Public Function AddCheckBox(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String) As String

            Return AddCheckBox(text, groupId, position, variable, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Takes width as an Integer where the neighbouring overload takes variable as a String, so
        ''' the argument's type picks the overload; this one leaves variable empty.
        ''' </summary>
        Public Function AddCheckBox(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal width As Integer) As String

            Return AddCheckBox(text, groupId, position, "", width, 0, 0)

        End Function

        Public Function AddCheckBox(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer) As String

            Return AddCheckBox(text, groupId, position, "", 0, 0, 0)

        End Function

        Public Function AddDefaultCheckBox() As String

            ' Adds a check box with fixed text, group 1 and position 1127 through the
            ' three-argument overload.
            Return AddCheckBox(ResourceStrings.Lookup(321826), 1, 1127)

        End Function

        ' Version with strings as parameters
        Public Function AddCheckBox(ByVal indexes As String, ByVal labels As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Dim fields() As String
            ReDim fields(0)

            Dim count As Integer

            ' GetParams refills fields and returns how many values it found; the values are read
            ' from index 1. The same array is reused for the second split, so the numbers are
            ' taken out first.
            count = ColumnParser.GetParams(indexes, ResourceStrings.Lookup(33410), fields)
            Dim position, groupId As Integer
            ' The first value in indexes is the position and the second is the group, the reverse
            ' of the parameter order in the full overload.
            position = If(count >= 1, CInt(fields(1)), 0)
            groupId = If(count >= 2, CInt(fields(2)), 0)

            count = ColumnParser.GetParams(labels, ResourceStrings.Lookup(33410), fields)
            Dim text, variable As String
            text = If(count >= 1, fields(1), "")
            variable = If(count >= 2, fields(2), "")

            Return AddCheckBox(text, groupId, position, variable, width, lines, spacing)

        End Function

        ''' <summary>
        ''' Forwards with zero lines and spacing; the two-argument overload below also sets width to
        ''' zero.
        ''' </summary>
        Public Function AddCheckBox(ByVal indexes As String, ByVal labels As String, ByVal width As Integer) As String

            Return AddCheckBox(indexes, labels, width, 0, 0)

        End Function

        Public Function AddCheckBox(ByVal indexes As String, ByVal labels As String) As String

            Return AddCheckBox(indexes, labels, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Builds the same 11-field layout as AddCheckBox and makes the same Indent, Margin and
        ''' count updates. It differs in the height button type, the literal type code 25 in field
        ''' 2, and the RadioButton kind passed to the tracking update.
        ''' </summary>
        Public Function AddRadioButton(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Dim upper As Integer
            Dim result As String
            Dim height As Integer
            Dim parts() As String

            height = ComputeControlHeight(Enums._ButtonType.RadioButton_25, lines, spacing, 0, False)

            Select Case ControlType
                Case Enums._PanelControlType.Heading
                    Indent += 10
                Case Enums._PanelControlType.SubHeading
                    Indent += 7
                    Margin -= 10
            End Select

            ' For group creation/incrementing
            Items(CurrentIndex).Count += 1

            Dim n As Integer
            upper = 11
            ReDim parts(upper)

            parts(1) = CStr(Items(CurrentIndex).Count) ' group
            parts(2) = CStr(25) ' type
            parts(3) = CStr(CurrentIndex - 1) ' Index was current line num
            parts(4) = CStr(height) ' Value
            ' Same width default as check boxes: Indent plus 4 when width is zero.
            parts(5) = CStr(If(width <> 0, width, Indent + 4)) ' Width
            parts(6) = ResourceStrings.Lookup(2009)
            parts(7) = ResourceStrings.Lookup(68669)
            parts(8) = CStr(position)
            parts(9) = CStr(groupId)
            parts(10) = text
            parts(11) = variable
            ' Joins fields 1 to 11 with the separator; no separator follows the last field.
            For n = 1 To upper
                result &= parts(n) & If(n < upper, ResourceStrings.Lookup(33410), "")
            Next n

            ' Records a RadioButton in the tracking state after the record string is complete.
            UpdateTrackingState(Enums._PanelControlType.RadioButton, ControlType, FirstControlPending, lines, IsActive)

            Return result

        End Function

        ''' <summary>
        ''' These overloads fill in zeros or an empty variable and forward to the seven-argument
        ''' version.
        ''' </summary>
        Public Function AddRadioButton(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String, ByVal width As Integer, ByVal lines As Integer) As String

            Return AddRadioButton(text, groupId, position, variable, width, lines, 0)

        End Function

        Public Function AddRadioButton(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String, ByVal width As Integer) As String

            Return AddRadioButton(text, groupId, position, variable, width, 0, 0)

        End Function

        Public Function AddRadioButton(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal variable As String) As String

            Return AddRadioButton(text, groupId, position, variable, 0, 0, 0)

        End Function

        Public Function AddRadioButton(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer, ByVal width As Integer) As String

            Return AddRadioButton(text, groupId, position, "", width, 0, 0)

        End Function

        Public Function AddRadioButton(ByVal text As String, ByVal groupId As Integer, ByVal position As Integer) As String

            Return AddRadioButton(text, groupId, position, "", 0, 0, 0)

        End Function

        ''' <summary>
        ''' Splits indexes into position then group, and labels into text then variable, with
        ''' defaults of 0 and "" for missing values. It then forwards to the full overload.
        ''' </summary>
        Public Function AddRadioButton(ByVal indexes As String, ByVal labels As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Dim fields() As String
            Dim count As Integer

            ReDim fields(0)

            ' The fields array is reused by both GetParams calls, so position and group must be
            ' converted before labels is split.
            count = ColumnParser.GetParams(indexes, ResourceStrings.Lookup(33410), fields)
            Dim position, groupId As Integer
            position = If(count >= 1, CInt(fields(1)), 0)
            groupId = If(count >= 2, CInt(fields(2)), 0)

            count = ColumnParser.GetParams(labels, ResourceStrings.Lookup(33410), fields)
            Dim text, variable As String
            text = If(count >= 1, fields(1), "")
            variable = If(count >= 2, fields(2), "")

            Return AddRadioButton(text, groupId, position, variable, width, lines, spacing)

        End Function

        ''' <summary>
        ''' Forwards with zero lines and spacing; the next overload also zeroes width.
        ''' </summary>
        Public Function AddRadioButton(ByVal indexes As String, ByVal labels As String, ByVal width As Integer) As String

            Return AddRadioButton(indexes, labels, width, 0, 0)

        End Function

        Public Function AddRadioButton(ByVal indexes As String, ByVal labels As String) As String

            Return AddRadioButton(indexes, labels, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Builds a 10-field label record. Field 2 holds the type code 6, field 8 holds the
        ''' justification, and the text goes last in field 10 because there is no variable field.
        ''' Indent, Margin and the item count are adjusted in the same way as for the button kinds.
        ''' </summary>
        Public Function AddLabel(ByVal text As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer, ByVal justify As Integer) As String

            Dim upper As Integer
            Dim parts() As String
            Dim justification, result As String
            Dim height As Integer

            height = ComputeControlHeight(Enums._ButtonType.Label_6, lines, spacing, 0, False)

            Select Case ControlType
                Case Enums._PanelControlType.Heading
                    Indent += 10
                Case Enums._PanelControlType.SubHeading
                    Indent += 7
                    Margin -= 10
            End Select

            ' For group creation/incrementing
            Items(CurrentIndex).Count += 1

            upper = 10
            Dim n As Integer
            ReDim parts(upper)

            parts(1) = CStr(Items(CurrentIndex).Count) ' group
            parts(2) = CStr(6) ' type
            parts(3) = CStr(CurrentIndex - 1) ' Index was current line num
            parts(4) = CStr(height) ' Value
            ' Unlike the button kinds, a zero width defaults to Indent itself with no extra 4. An
            ' Indent of 30 therefore gives 30.
            parts(5) = CStr(If(width <> 0, width, Indent)) ' Width
            parts(6) = ResourceStrings.Lookup(2009)
            parts(7) = ResourceStrings.Lookup(68669)
            ' A justify of 0 selects one resource string and any other value selects the other.
            ' Negative values and 2 therefore give the same result as 1.
            Select Case justify
                Case 0 : justification = ResourceStrings.Lookup(240736)
                Case Else : justification = ResourceStrings.Lookup(63452)
            End Select
            parts(8) = justification ' Justify
            parts(9) = ResourceStrings.Lookup(20279)
            parts(10) = text
            ' Joins the 10 fields with 9 separators between them.
            For n = 1 To upper
                result &= parts(n) & If(n < upper, ResourceStrings.Lookup(33410), "")
            Next

            ' The Label kind is recorded only after the record is built, as in the other Add
            ' methods.
            UpdateTrackingState(Enums._PanelControlType.Label, ControlType, FirstControlPending, lines, IsActive)

            Return result

        End Function

        ''' <summary>
        ''' Each shorter overload forwards to the next longer one, ending at the five-argument
        ''' version with justify 0 and zeros for omitted width, lines and spacing.
        ''' </summary>
        Public Function AddLabel(ByVal text As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Return AddLabel(text, width, lines, spacing, 0)

        End Function

        Public Function AddLabel(ByVal text As String, ByVal width As Integer, ByVal lines As Integer) As String

            Return AddLabel(text, width, lines, 0)

        End Function

        Public Function AddLabel(ByVal text As String, ByVal width As Integer) As String

            Return AddLabel(text, width, 0, 0)

        End Function

        Public Function AddLabel(ByVal text As String) As String

            Return AddLabel(text, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Identical in layout to AddLabel. It differs in using the LabelTitle_72 button type for
        ''' the height, the literal 72 in field 2, and the Label_Title tracking kind.
        ''' </summary>
        Public Function AddLabelTitle(ByVal text As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer, ByVal justify As Integer) As String

            Dim upper As Integer
            Dim parts() As String
            Dim justification, result As String
            Dim height As Integer

            height = ComputeControlHeight(Enums._ButtonType.LabelTitle_72, lines, spacing, 0, False)

            Select Case ControlType
                Case Enums._PanelControlType.Heading
                    Indent += 10
                Case Enums._PanelControlType.SubHeading
                    Indent += 7
                    Margin -= 10
            End Select

            ' For group creation/incrementing
            Items(CurrentIndex).Count += 1

            upper = 10
            Dim n As Integer
            ReDim parts(upper)

            parts(1) = CStr(Items(CurrentIndex).Count) ' group
            parts(2) = CStr(72) ' type
            parts(3) = CStr(CurrentIndex - 1) ' Index was current line num
            parts(4) = CStr(height) ' Value
            ' A zero width falls back to Indent with no extra 4, the same as plain labels.
            parts(5) = CStr(If(width <> 0, width, Indent)) ' Width
            parts(6) = ResourceStrings.Lookup(2009)
            parts(7) = ResourceStrings.Lookup(68669)
            ' justify 0 selects the first resource string; every other value selects the second.
            Select Case justify
                Case 0 : justification = ResourceStrings.Lookup(240736)
                Case Else : justification = ResourceStrings.Lookup(63452)
            End Select
            parts(8) = justification ' Justify
            parts(9) = ResourceStrings.Lookup(20279)
            parts(10) = text
            For n = 1 To upper
                result &= parts(n) & If(n < upper, ResourceStrings.Lookup(33410), "")
            Next

            ' Records a Label_Title after the record string is assembled.
            UpdateTrackingState(Enums._PanelControlType.Label_Title, ControlType, FirstControlPending, lines, IsActive)

            Return result

        End Function

        ''' <summary>
        ''' The overload chain supplies justify 0, then zero spacing, lines and width as arguments
        ''' are dropped.
        ''' </summary>
        Public Function AddLabelTitle(ByVal text As String, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Return AddLabelTitle(text, width, lines, spacing, 0)

        End Function

        Public Function AddLabelTitle(ByVal text As String, ByVal width As Integer, ByVal lines As Integer) As String

            Return AddLabelTitle(text, width, lines, 0)

        End Function

        Public Function AddLabelTitle(ByVal text As String, ByVal width As Integer) As String

            Return AddLabelTitle(text, width, 0, 0)

        End Function

        Public Function AddLabelTitle(ByVal text As String) As String

            Return AddLabelTitle(text, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Builds a 10-field tool-button record whose type code, default width, caption and label
        ''' id all come from the chosen tool. It does not change Indent or Margin.
        ''' </summary>
        Public Function AddToolButton(ByVal tool As Enums._ToolButton, ByVal width As Integer, ByVal labelId As Integer, ByVal lines As Integer, ByVal spacing As Integer) As String

            Dim caption As String
            Dim height As Integer
            Dim defaultWidth As Integer

            ' The fixed 27 by 27 values are written into fields 6 and 7 in place of the resource
            ' strings that other control kinds use there.
            Dim iconWidth As Integer = 27, iconHeight As Integer = 27

            ' defaultWidth starts at 0 and is set only under Heading (611) or SubHeading (601).
            ' Under any other ControlType the default width is 0 or 4.
            Select Case ControlType
                Case Enums._PanelControlType.Heading : defaultWidth = 611
                Case Enums._PanelControlType.SubHeading : defaultWidth = 601
                Case Else
            End Select

            ' Type of button
            Dim buttonType As Enums._ButtonType

            ' Every tool gets ButtonTools_24 except InputSpreadsheet. The default width grows by 4
            ' except for InputSpreadsheet and OutputSpreadsheet. For example, ChiSquare under a
            ' Heading gives 615, while OutputSpreadsheet under a SubHeading stays 601.
            Select Case tool
                Case Enums._ToolButton.InputSpreadsheet : buttonType = Enums._ButtonType.ButtonSpreadSheet_48

                Case Enums._ToolButton.ChiSquare, Enums._ToolButton.Survival, Enums._ToolButton.SDMeans, Enums._ToolButton.StdDev
                    buttonType = Enums._ButtonType.ButtonTools_24 : defaultWidth += 4
                Case Enums._ToolButton.OutputSpreadsheet
                    buttonType = Enums._ButtonType.ButtonTools_24

                Case Else : buttonType = Enums._ButtonType.ButtonTools_24 : defaultWidth += 4
            End Select

            ' The height is computed from the button type chosen above, so the tool switch must
            ' come first.
            height = ComputeControlHeight(buttonType, lines, spacing, 0, False)

            ' Default label and caption for each button
            Select Case tool
                ' A nonzero labelId passed in is kept, and only 0 is replaced by the tool's
                ' default. A tool that reaches Case Else leaves caption as Nothing and labelId
                ' unchanged.
                Case Enums._ToolButton.InputSpreadsheet
                    caption = ResourceStrings.Lookup(96606) : If labelId = 0 Then labelId = 2908
                Case Enums._ToolButton.ChiSquare
                    caption = ResourceStrings.Lookup(15322) : If labelId = 0 Then labelId = 1777
                Case Enums._ToolButton.OddsRatio
                    caption = ResourceStrings.Lookup(92864) : If labelId = 0 Then labelId = 1460
                Case Enums._ToolButton.Survival
                    caption = ResourceStrings.Lookup(218254) : If labelId = 0 Then labelId = 2146
                Case Enums._ToolButton.SDMeans
                    caption = ResourceStrings.Lookup(218323) : If labelId = 0 Then labelId = 1425
                Case Enums._ToolButton.StdDev
                    caption = ResourceStrings.Lookup(218408) : If labelId = 0 Then labelId = 1424
                Case Enums._ToolButton.OutputSpreadsheet
                    caption = ResourceStrings.Lookup(96260) : If labelId = 0 Then labelId = 3037
                Case Enums._ToolButton.Kappa
                    caption = ResourceStrings.Lookup(78713) : If labelId = 0 Then labelId = 3037
                Case Else
            End Select

            ' For group creation/incrementing
            Items(CurrentIndex).Count += 1

            Dim upper As Integer
            Dim parts() As String
            Dim result As String
            Dim n As Integer

            ' The record has 10 fields. The caption sits last in field 10, and the label id in
            ' field 8 is written after any defaulting.
            upper = 10
            ReDim parts(upper)
            parts(1) = CStr(Items(CurrentIndex).Count) ' group
            ' Writes the numeric value of the button type rather than a name, for example the
            ' value behind ButtonSpreadSheet_48 for the input spreadsheet.
            parts(2) = CInt(buttonType).ToString()
            parts(3) = CStr(CurrentIndex - 1) ' Index was current line num
            parts(4) = CStr(height) ' Value
            ' A zero width takes the default computed above; any other value is written as given.
            parts(5) = CStr(If(width = 0, defaultWidth, width)) ' Width
            parts(6) = iconWidth.ToString()
            parts(7) = iconHeight.ToString()
            parts(8) = labelId.ToString()
            parts(9) = ResourceStrings.Lookup(20279)
            parts(10) = caption
            ' Joins fields 1 to 10 with the separator between each pair.
            For n = 1 To upper
                result &= parts(n) & If(n < upper, ResourceStrings.Lookup(33410), "")
            Next n

            ' Updates tracking as a ToolButton once the record is built.
            UpdateTrackingState(Enums._PanelControlType.ToolButton, ControlType, FirstControlPending, lines, IsActive)

            Return result

        End Function

        ''' <summary>
        ''' Forwards with zero lines and spacing; the shorter overloads also zero labelId and width,
        ''' so the tool's default label id applies.
        ''' </summary>
        Public Function AddToolButton(ByVal tool As Enums._ToolButton, ByVal width As Integer, ByVal labelId As Integer) As String

            Return AddToolButton(tool, width, labelId, 0, 0)

        End Function

        Public Function AddToolButton(ByVal tool As Enums._ToolButton, ByVal width As Integer) As String

            Return AddToolButton(tool, width, 0, 0, 0)

        End Function

        Public Function AddToolButton(ByVal tool As Enums._ToolButton) As String

            Return AddToolButton(tool, 0, 0, 0, 0)

        End Function

        ''' <summary>
        ''' Maps a button type back to a tool. ButtonTools_24 always returns OddsRatio, even though
        ''' several tools share that type, so the mapping does not reverse AddToolButton. Any other
        ''' type returns Nothing, which for an enum is its zero value.
        ''' </summary>
        Public Function MapToToolButton(ByVal buttonType As Enums._ButtonType) As Enums._ToolButton

            Select Case buttonType

                Case Enums._ButtonType.ButtonSpreadSheet_48 : Return Enums._ToolButton.InputSpreadsheet
                Case Enums._ButtonType.ButtonTools_24 : Return Enums._ToolButton.OddsRatio

            End Select

            Return Nothing

        End Function

        ''' <summary>
        ''' Builds a plot-button record. Unlike the other Add methods, it makes no Indent or Margin
        ''' adjustment for headings. It uses a fixed default width of 60 and a default label id of
        ''' 1423 when 0 is passed.
        ''' </summary>
        Public Function AddPlotButton(ByVal buttonType As Enums._ButtonType, ByVal labelId As Integer, ByVal width As Integer, ByVal lines As Integer, ByVal spacing As Integer, Optional ByVal listWidth As Integer = 0) As String

            Dim defaultWidth As Integer
            Dim result As String
            Dim n As Integer, upper As Integer
            Dim parts() As String

            ' Set Sizes
            Dim height As Integer = ComputeControlHeight(buttonType, lines, spacing, 0, False)
            defaultWidth = 60
            If labelId = 0 Then labelId = 1423

            ' For group creation/incrementing
            Items(CurrentIndex).Count += 1

            ' Every plot type gets 10 fields, with field 10 left empty. Only the 3D scatter type
            ' gains an eleventh field, so listWidth is ignored for all other types.
            upper = 10
            ReDim parts(upper)

            parts(1) = CStr(Items(CurrentIndex).Count) ' group
            parts(2) = CInt(buttonType).ToString() 'type - varies here
            parts(3) = CStr(CurrentIndex - 1) ' Index was current line num
            parts(4) = CStr(height) ' Value
            parts(5) = CStr(If(width = 0, defaultWidth, width)) ' Width
            parts(6) = ResourceStrings.Lookup(2002)
            parts(7) = ResourceStrings.Lookup(2002)
            parts(8) = labelId.ToString()
            parts(9) = ResourceStrings.Lookup(68947)
            parts(10) = ""
            Select Case buttonType

                Case Enums._ButtonType.Button3DScatterPlot_61

                    ' Add extra settings for 3DScatter
                    upper = 11
                    ' ReDim Preserve keeps fields 1 to 10 while growing the array to 11. The join
                    ' loop below then uses the enlarged upper bound, so listWidth is appended
                    ' after one more separator.
                    ReDim Preserve parts(upper)
                    parts(11) = listWidth.ToString()

            End Select

            ' The loop bound is read after the optional resize, giving 10 or 11 joined fields.
            For n = 1 To upper
                result &= parts(n) & If(n < upper, ResourceStrings.Lookup(33410), "")
            Next n

            ' Records a PlotButton after the record is built, whatever the specific plot type.
            UpdateTrackingState(Enums._PanelControlType.PlotButton, ControlType, FirstControlPending, lines, IsActive)

            Return result

        End Function

        ''' <summary>
        ''' Always builds a scatter-plot button with zero spacing and listWidth, since the type is
        ''' not 3D scatter and field 11 is never added.
        ''' </summary>
        Public Function AddPlotButton(ByVal labelId As Integer, ByVal width As Integer, ByVal lines As Integer) As String

            Return AddPlotButton(Enums._ButtonType.ButtonScatterPlot_46, labelId, width, lines, 0, 0)

        End Function

        ''' <summary>
        ''' Same as the overload above, with labelId 0 so the default label id 1423 is used.
        ''' </summary>
        Public Function AddPlotButton(ByVal width As Integer, ByVal lines As Integer) As String

            Return AddPlotButton(Enums._ButtonType.ButtonScatterPlot_46, 0, width, lines, 0, 0)

        End Function

    End Structure

End Module
