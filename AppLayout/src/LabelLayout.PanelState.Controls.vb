' Builds one separator-joined descriptor string per call for panel headings, subheadings and input
' controls, and updates layout state held on the PanelState structure as it goes. BuildHeading,
' BuildSubHeading and FormatControl each bump Items(CurrentIndex).Count to number the entry. Each
' then shifts Indent and Margin according to the ControlType already recorded, joins its fields in
' a fixed order, and passes the new kind to UpdateTrackingState. The Add* overloads only fill
' defaults or choose button and range types before reaching FormatControl, either directly or
' through AddButton2, which unpacks delimited value and text strings. Indent, Margin, IsOpen and
' ControlType carry over between calls, so call order decides where each control lands.
Imports PASS_15

Partial Module LabelLayout
#Region "Helper Methods"
    Public Partial Structure PanelState

        ''' <summary>
        ''' Produces a heading descriptor of ten fields joined by the separator from
        ''' ResourceStrings.Lookup(33410). Fields one to ten hold the item number, a fixed lookup
        ''' string, the zero-based index, the computed height, the top position, two more lookups,
        ''' the width, another lookup and the caption with a suffix.
        ''' </summary>
        Public Function BuildHeading(ByVal caption As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal lineCount As Integer) As String
            Dim fieldCount As Integer
            Dim result As String
            Dim fields() As String
            ' Level and explicit height are passed as 0, so only the button type and lineCount
            ' affect the height written to field 4.
            Dim panelHeight As Integer = ComputeControlHeight(Enums._ButtonType.HeadingPanel_36, 0, lineCount, 0, False)
            ' Indent is reset rather than adjusted, so each heading restarts the offset that later
            ' subheadings and controls add to. It is also the default top position written to
            ' field 5.
            Indent = 25
            ' Margin is the default left position used by FormatControl, so the heading re-bases
            ' it on Anchor before any controls follow.
            Margin = Anchor
            ' The count is incremented before it is read into field 1, so the first entry under a
            ' given CurrentIndex is numbered 1, not 0.
            Items(CurrentIndex).Count += 1
            fieldCount = 10
            ' ReDim gives indexes 0 to 10. Slot 0 is never filled or joined, because the loop
            ' below starts at 1.
            ReDim fields(fieldCount)
            fields(1) = Items(CurrentIndex).Count
            fields(2) = ResourceStrings.Lookup(10455)
            ' CurrentIndex is emitted zero-based. For example, CurrentIndex 3 writes "2".
            fields(3) = CurrentIndex - 1
            fields(4) = panelHeight
            ' A top of 0 means "not given". With topPosition 0 the heading is placed at the Indent
            ' of 25 just set, and with 140 it is placed at 140.
            fields(5) = If(topPosition <> 0, topPosition, Indent)
            fields(6) = ResourceStrings.Lookup(2009)
            ' A width of 0 falls back to 600, while subheadings fall back to 595.
            fields(7) = If(width = 0, 600, width)
            fields(8) = ResourceStrings.Lookup(240736)
            fields(9) = ResourceStrings.Lookup(20279)
            fields(10) = caption & ResourceStrings.Lookup(321815)
            ' result starts as Nothing, which & treats as an empty string. The separator goes
            ' after every field except the last, so ten fields yield nine separators.
            For index As Integer = 1 To fieldCount
                result = result & fields(index) & If(index < fieldCount, ResourceStrings.Lookup(33410), "")
            Next
            ' The previous ControlType is passed in alongside the new Heading kind, and
            ' FirstControlPending and IsActive go with them; level is 0 for headings.
            UpdateTrackingState(Enums._PanelControlType.Heading, ControlType, FirstControlPending, 0, IsActive)

            ' Clearing IsOpen makes the next subheading that follows a non-heading, non-subheading
            ' control add 3 to Indent instead of subtracting 7.
            IsOpen = False
            BuildHeading = result

        End Function
        ''' <summary>
        ''' Shorter overloads pass 0 for each missing argument, and 0 means "use the default" in
        ''' width, top and line count.
        ''' </summary>
        Public Function BuildHeading(ByVal caption As String, ByVal width As Integer, ByVal topPosition As Integer) As String
            Return BuildHeading(caption, width, topPosition, 0)
        End Function
        Public Function BuildHeading(ByVal caption As String, ByVal width As Integer) As String
            Return BuildHeading(caption, width, 0, 0)
        End Function
        Public Function BuildHeading(ByVal caption As String) As String
            Return BuildHeading(caption, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Same ten-field layout as BuildHeading, but Indent is adjusted relative to the preceding
        ''' control instead of reset, level reaches both ComputeControlHeight and
        ''' UpdateTrackingState, and IsOpen is set afterwards.
        ''' </summary>
        Public Function BuildSubHeading(ByVal caption As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Dim fieldCount As Integer
            Dim result As String
            Dim fields() As String

            Dim panelHeight As Integer = ComputeControlHeight(Enums._ButtonType.SubHeadingPanel_71, level, lineCount, 0, False)
            ' The offset depends on what came just before. Directly after a heading at Indent 25,
            ' a subheading sits at 38. After another subheading, Indent is unchanged.
            Select Case ControlType
                Case Enums._PanelControlType.Heading
                    Indent += 13
                Case Enums._PanelControlType.SubHeading
                ' For any other previous control, IsOpen tells whether a subheading already opened
                ' the group. With IsOpen False, an Indent of 50 becomes 53; with it True, 50
                ' becomes 43.
                Case Else
                    If Not IsOpen Then
                        Indent += 3
                    Else
                        Indent += -7
                    End If
            End Select
            ' Margin is re-based on Anchor as in BuildHeading, which undoes the −10 that
            ' FormatControl applies to the first control after a subheading.
            Margin = Anchor
            Items(CurrentIndex).Count += 1
            fieldCount = 10
            ReDim fields(fieldCount)
            fields(1) = Items(CurrentIndex).Count
            fields(2) = ResourceStrings.Lookup(10455)
            fields(3) = CurrentIndex - 1
            fields(4) = panelHeight
            ' Same rule as BuildHeading written the other way round: 0 takes the adjusted Indent,
            ' any other value is used as given.
            fields(5) = If(topPosition = 0, Indent, topPosition)
            fields(6) = ResourceStrings.Lookup(2009)
            ' Default width is 595 here against 600 for headings.
            fields(7) = If(width = 0, 595, width)
            fields(8) = ResourceStrings.Lookup(240736)
            fields(9) = ResourceStrings.Lookup(1976)
            fields(10) = caption & ResourceStrings.Lookup(218476)
            For index As Integer = 1 To fieldCount
                result = result & fields(index) & If(index < fieldCount, ResourceStrings.Lookup(33410), "")
            Next
            UpdateTrackingState(Enums._PanelControlType.SubHeading, ControlType, FirstControlPending, level, IsActive)

            ' Marks a subheading group as open, which the Case Else branch above reads on the next
            ' subheading.
            IsOpen = True
            BuildSubHeading = result

        End Function
        Public Function BuildSubHeading(ByVal caption As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal level As Integer) As String
            Return BuildSubHeading(caption, width, topPosition, level, 0)
        End Function
        Public Function BuildSubHeading(ByVal caption As String, ByVal width As Integer, ByVal topPosition As Integer) As String
            Return BuildSubHeading(caption, width, topPosition, 0, 0)
        End Function
        Public Function BuildSubHeading(ByVal caption As String, ByVal width As Integer) As String
            Return BuildSubHeading(caption, width, 0, 0, 0)
        End Function
        Public Function BuildSubHeading(ByVal caption As String) As String
            Return BuildSubHeading(caption, 0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Central builder behind every Add* wrapper. It emits up to fifteen fields: number,
        ''' numeric button type, index, computed height, a combined "top sep left" position, height,
        ''' width, selection, value, choice, caption, list text, numeric range type, minimum and
        ''' maximum. Every caller in this file passes the full Double range for minimum and maximum.
        ''' </summary>
        Public Function FormatControl(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer, Optional ByVal rangeType As Enums._RangeType = Enums._RangeType.Unbounded, Optional ByVal minimum As Double = Double.MinValue, Optional ByVal maximum As Double = Double.MaxValue) As String

            ' panelType is the control kind derived from the button type. It decides whether the
            ' choice field is dropped and is what UpdateTrackingState records.
            Dim panelType As Enums._PanelControlType = MapToControlType(buttonType)
            Dim fieldCount As Integer
            Dim result As String
            Dim fields() As String

            ' Unlike the heading builders, the explicit height argument is passed through, so it
            ' can influence the computed height in field 4 as well as field 6.
            Dim controlHeight As Integer = ComputeControlHeight(buttonType, level, lineCount, height, False)
            ' Only the first control after a heading or subheading is shifted. After a heading,
            ' Indent grows by 10. After a subheading, Indent grows by 7 and Margin shrinks by 10.
            ' After any other control, both stay unchanged.
            Select Case ControlType
                Case Enums._PanelControlType.Heading
                    Indent += 10
                Case Enums._PanelControlType.SubHeading
                    Indent += 7
                    Margin += -10
            End Select

            Items(CurrentIndex).Count += 1
            ' ReDim gives indexes 0 to 15, and slot 0 is never joined.
            fieldCount = 15
            ReDim fields(fieldCount)
            fields(1) = Items(CurrentIndex).Count
            fields(2) = CInt(buttonType).ToString()
            fields(3) = CurrentIndex - 1
            fields(4) = controlHeight
            ' Top and left share one field, joined by their own separator from Lookup(78786). With
            ' both 0, Indent 35 and Margin 20, the field reads 35, that separator, then 20.
            fields(5) = If(topPosition <> 0, topPosition, Indent) & ResourceStrings.Lookup(78786) & If(leftPosition = 0, Margin, leftPosition)
            ' A height of 0 becomes 24 in the descriptor, while ComputeControlHeight above
            ' received the raw 0.
            fields(6) = If(height = 0, 24, height)
            ' A width of 0 falls back to the DefaultWidth member, not a fixed number as in the
            ' heading builders.
            fields(7) = If(width = 0, DefaultWidth, width)
            fields(8) = selection.ToString()
            fields(9) = value.ToString()
            fields(10) = choice.ToString()
            fields(11) = caption
            fields(12) = listText
            fields(13) = CInt(rangeType).ToString()
            ' The Double bounds are converted implicitly to text when stored.
            fields(14) = minimum
            fields(15) = maximum
            For index As Integer = 1 To fieldCount
                ' For text boxes the choice field and its separator are both skipped, so the
                ' string has fourteen fields and thirteen separators. Field 15 still closes
                ' without a trailing separator.
                If index = 10 AndAlso panelType = Enums._PanelControlType.TextBox Then Continue For
                result = result & fields(index) & If(index < fieldCount, ResourceStrings.Lookup(33410), "")
            Next
            ' The ControlType read above is passed in as well, so the Indent shifts above saw the
            ' kind recorded before this control.
            UpdateTrackingState(panelType, ControlType, FirstControlPending, level, IsActive)

            FormatControl = result

        End Function

        ''' <summary>
        ''' Combo box entry point. It passes the full Double range, so only rangeType varies the
        ''' last three fields.
        ''' </summary>
        Public Function AddComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer, Optional ByVal rangeType As Enums._RangeType = Enums._RangeType.Unbounded) As String
            AddComboBox = FormatControl(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount, rangeType, Double.MinValue, Double.MaxValue)
        End Function
        Public Function AddComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            ' Shorter combo overloads pass 0 for height, level and lineCount and an empty list
            ' text where none is given, leaving FormatControl to apply its defaults.
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, 0, 0, 0, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal width As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, "", width, 0, 0, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, "", 0, 0, 0, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function

        ''' <summary>
        ''' Same as AddComboBox but with the Alpha range type fixed.
        ''' </summary>
        Public Function AddAlphaComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, listText, width, topPosition, leftPosition, 0, 0, 0, Enums._RangeType.Alpha)
        End Function
        Public Function AddAlphaComboBox(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(buttonType, caption, value, choice, selection, "", 0, 0, 0, 0, 0, 0, Enums._RangeType.Alpha)
        End Function

        ''' <summary>
        ''' Range combos always use ComboMultVal_80 and let the caller choose the range type.
        ''' </summary>
        Public Function AddRange(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(Enums._ButtonType.ComboMultVal_80, caption, value, choice, selection, "", 0, 0, 0, 0, 0, 0, rangeType)
        End Function
        Public Function AddRange(ByVal rangeType As Enums._RangeType, ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(Enums._ButtonType.ComboMultVal_80, caption, value, choice, selection, listText, width, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function

        ''' <summary>
        ''' Power combos fix both the ComboPowerBeta_45 button type and the Power range type.
        ''' </summary>
        Public Function AddPowerComboBox(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddComboBox(Enums._ButtonType.ComboPowerBeta_45, caption, value, choice, selection, "", 0, 0, 0, 0, 0, 0, Enums._RangeType.Power)
        End Function
        Public Function AddPowerComboBox(ByVal caption As String, ByVal value As String, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddComboBox(Enums._ButtonType.ComboPowerBeta_45, caption, value, choice, selection, listText, width, topPosition, leftPosition, 0, 0, 0, Enums._RangeType.Power)
        End Function

        ''' <summary>
        ''' The integer value is turned into text before reaching FormatControl, which stores it in
        ''' field 9.
        ''' </summary>
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            AddButton = FormatControl(buttonType, caption, value.ToString(), choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount, Enums._RangeType.Unbounded, Double.MinValue, Double.MaxValue)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton(buttonType, caption, value.ToString(), choice, selection, listText, width, topPosition, leftPosition, 0, 0, 0)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddButton(buttonType, caption, value.ToString(), choice, selection, listText, width, 0, 0, 0, 0, 0)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String) As String
            Return AddButton(buttonType, caption, value.ToString(), choice, selection, listText, 0, 0, 0, 0, 0, 0)
        End Function
        Public Function AddButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer) As String
            Return AddButton(buttonType, caption, value.ToString(), choice, selection, "", 0, 0, 0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Short form of AddAlphaButton: zero top, left, height, level and lineCount let
        ''' FormatControl fall back to Indent, Margin and its default sizes.
        ''' </summary>
        Public Function AddAlphaButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer) As String
            Return AddAlphaButton(buttonType, caption, value.ToString(), choice, selection, listText, width, 0, 0, 0, 0, 0)
        End Function
        Public Function AddAlphaButton(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As Integer, ByVal choice As Integer, ByVal selection As Integer, ByVal listText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            AddAlphaButton = FormatControl(buttonType, caption, value.ToString(), choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount, Enums._RangeType.Alpha, Double.MinValue, Double.MaxValue)
        End Function

        ''' <summary>
        ''' choice is fixed at 0. When the button type maps to a TextBox, FormatControl leaves that
        ''' field out entirely.
        ''' </summary>
        Public Function AddTextInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer) As String
            Return FormatControl(buttonType, caption, value, 0, selection, "", width, topPosition, leftPosition, height, level, lineCount, Enums._RangeType.Unbounded, Double.MinValue, Double.MaxValue)
        End Function
        Public Function AddTextInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, width, topPosition, leftPosition, 0, 0, 0)
        End Function
        Public Function AddTextInput(ByVal buttonType As Enums._ButtonType, ByVal caption As String, ByVal value As String, ByVal selection As Integer) As String
            Return AddTextInput(buttonType, caption, value, selection, 0, 0, 0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Unpacks two separator-delimited strings into FormatControl's separate arguments.
        ''' packedValues carries selection, value text and choice in that order. packedText carries
        ''' caption and list text, read from index 1.
        ''' </summary>
        Public Function AddButton2(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer, ByVal lineCount As Integer, Optional ByVal rangeType As Enums._RangeType = Enums._RangeType.Unbounded) As String

            Dim parts(0) As String
            Dim valueText, listText As String, choice, selection As Integer
            ' The separator is the same Lookup(33410) string that joins descriptor fields, so
            ' packed input is split on the output delimiter.
            Dim partCount As Integer = ColumnParser.SplitColumns(packedValues, ResourceStrings.Lookup(33410), parts)
            ' Missing parts fall back to 0 or an empty string. For example, packedValues "2", sep,
            ' "abc", sep, "5" gives selection 2, value "abc", choice 5, while "3" alone gives
            ' selection 3, an empty value and choice 0. A non-numeric first or third part makes
            ' CInt throw.
            selection = If(partCount >= 1, CInt(parts(1)), 0)
            valueText = If(partCount >= 2, parts(2), "")
            choice = If(partCount >= 3, CInt(parts(3)), 0)
            ' parts is reused for the second split, so the value parts read above are not touched
            ' after this point.
            partCount = ColumnParser.SplitColumns(packedText, ResourceStrings.Lookup(33410), parts)
            Dim captionText As String
            ' For power combos the range type passed in is overridden with Power. The caption is
            ' the whole packedText, not its first part.
            If buttonType = Enums._ButtonType.ComboPowerBeta_45 Then
                rangeType = Enums._RangeType.Power
                captionText = packedText
                ' Power list text is taken only when the text splits into exactly four parts; any
                ' other count gives an empty list.
                listText = If(partCount = 4, parts(4), "")
            Else
                ' Every other button type uses part 1 as the caption and part 2 as the list text,
                ' and ignores any further parts.
                captionText = If(partCount >= 1, parts(1), "")
                listText = If(partCount >= 2, parts(2), "")
            End If
            AddButton2 = FormatControl(buttonType, captionText, valueText, choice, selection, listText, width, topPosition, leftPosition, height, level, lineCount, rangeType, Double.MinValue, Double.MaxValue)

        End Function
        Public Function AddButton2(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer, ByVal height As Integer, ByVal level As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition, height, level, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddButton2(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, topPosition, leftPosition, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddButton2(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, 0, topPosition, leftPosition, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddButton2(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            Return AddButton2(buttonType, packedValues, packedText, width, 0, 0, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function
        Public Function AddButton2(ByVal buttonType As Enums._ButtonType, ByVal packedValues As String, ByVal packedText As String) As String
            Return AddButton2(buttonType, packedValues, packedText, 0, 0, 0, 0, 0, 0, Enums._RangeType.Unbounded)
        End Function

        ''' <summary>
        ''' Multi-value combo built from packed strings, with ComboMultVal_80 and all position and
        ''' size arguments left at 0.
        ''' </summary>
        Public Function AddMultiValue(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            AddMultiValue = AddButton2(Enums._ButtonType.ComboMultVal_80, packedValues, packedText, 0, 0, 0, 0, 0, 0, rangeType)
        End Function

        ''' <summary>
        ''' headText, pairIndex and labelText are joined with the Lookup(297705) string into one
        ''' packedText. That text is then split on the field separator in AddButton2 like any other
        ''' packedText.
        ''' </summary>
        Public Function BuildPowerLabel(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal labelText As String, ByVal headText As String, ByVal pairIndex As Integer) As String
            BuildPowerLabel = AddButton2(Enums._ButtonType.ComboPairChiSq_83, packedValues, headText & ResourceStrings.Lookup(297705) & pairIndex & ResourceStrings.Lookup(297705) & labelText, 0, 0, 0, 0, 0, 0, rangeType)
        End Function

        Public Function AddMultiValue(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            AddMultiValue = AddButton2(Enums._ButtonType.ComboMultVal_80, packedValues, packedText, width, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function
        Public Function AddMultiValue(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            AddMultiValue = AddButton2(Enums._ButtonType.ComboMultVal_80, packedValues, packedText, 0, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function

        ''' <summary>
        ''' Variable-selection combos differ only in button type: ComboMultVal_VarSel_N_43 here and
        ''' ComboMultVal_VarSel_1_44 in AddVariableSelectSingle. Each overload forwards width, top
        ''' and left or zero.
        ''' </summary>
        Public Function AddVariableSelectMulti(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            AddVariableSelectMulti = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_N_43, packedValues, packedText, 0, 0, 0, 0, 0, 0, rangeType)
        End Function
        Public Function AddVariableSelectMulti(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            AddVariableSelectMulti = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_N_43, packedValues, packedText, width, 0, 0, 0, 0, 0, rangeType)
        End Function
        Public Function AddVariableSelectMulti(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            AddVariableSelectMulti = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_N_43, packedValues, packedText, width, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function
        Public Function AddVariableSelectMulti(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            AddVariableSelectMulti = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_N_43, packedValues, packedText, 0, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function

        ''' <summary>
        ''' Mirrors AddVariableSelectMulti with the ComboMultVal_VarSel_1_44 button type;
        ''' unspecified positions stay 0 so Indent and Margin supply them.
        ''' </summary>
        Public Function AddVariableSelectSingle(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String) As String
            AddVariableSelectSingle = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_1_44, packedValues, packedText, 0, 0, 0, 0, 0, 0, rangeType)
        End Function
        Public Function AddVariableSelectSingle(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer) As String
            AddVariableSelectSingle = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_1_44, packedValues, packedText, width, 0, 0, 0, 0, 0, rangeType)
        End Function
        Public Function AddVariableSelectSingle(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal width As Integer, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            AddVariableSelectSingle = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_1_44, packedValues, packedText, width, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function
        Public Function AddVariableSelectSingle(ByVal rangeType As Enums._RangeType, ByVal packedValues As String, ByVal packedText As String, ByVal topPosition As Integer, ByVal leftPosition As Integer) As String
            AddVariableSelectSingle = AddButton2(Enums._ButtonType.ComboMultVal_VarSel_1_44, packedValues, packedText, 0, topPosition, leftPosition, 0, 0, 0, rangeType)
        End Function

#End Region '/ Helper Methods


    End Structure
End Module
