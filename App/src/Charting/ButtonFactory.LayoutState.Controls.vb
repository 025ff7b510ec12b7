' Builds delimited text descriptors for check boxes, check-box buttons, radio buttons, labels,
' title labels and tool buttons, each returned as one string. Each builder follows the same
' pipeline: ComputeSize picks a size, layout Mode and TopHeld may advance the shared Position (and
' Adjustment), the current counter's UseCount is bumped, a 1-based field array is filled and
' joined with the StringTable2 separator, and UpdateState records the new control kind. The order
' matters: Position moves before field 5 reads it, UseCount rises before field 1 copies it, and
' UpdateState runs last, so the descriptor reflects the state from before that call.
Imports BRAVATRO.Enums
Namespace Charting
Partial Module ButtonFactory
    Partial Public Structure LayoutState
        ''' <summary>
        ''' Returns an 11-field check box descriptor. With TopHeld False, Position 100 and
        ''' HeadingPanel mode, Position becomes 110 and a zero top yields field 5 = 114. In Medium
        ''' mode it yields 111, and Adjustment falls by 10.
        ''' </summary>
        Function BuildCheckBox(ByVal text As String, ByVal value As Integer, ByVal helpTopic As Integer, Optional ByVal top As Integer = 0, Optional ByVal j As String = "", Optional ByVal level As Integer = 0, Optional ByVal sizeHint As Integer = 0) As String
            ' The size depends only on the control type, level and sizeHint, not on Position, so
            ' computing it first leaves the layout unaffected.
            Dim size As Integer = ComputeSize(_ButtonType.CheckBox_2, level, sizeHint, 0, False)
            ' Position advances only while TopHeld is False: by 10 in HeadingPanel mode, or by
            ' 7 in Medium mode, where Adjustment also drops by 10. Any other mode leaves both
            ' unchanged.
            If Not (Me.TopHeld) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            ' The counter is bumped before field 1 is filled, so the first control built under a
            ' counter that starts at 0 reports 1.
            Me.Counters(Me.Index).UseCount += 1
            Dim fieldCount As Integer = 11
            ' The array has elements 0 to fieldCount. Element 0 is never filled or joined, so the
            ' descriptor has exactly fieldCount fields.
            Dim fields(fieldCount) As String
            fields(1) = Me.Counters(Me.Index).UseCount
            fields(2) = CInt(_ButtonType.CheckBox_2).ToString
            ' Field 3 is one less than Index: with Index 1 the descriptor carries "0".
            fields(3) = CStr(Me.Index - 1)
            fields(4) = CStr(size)
            ' A nonzero top is used as given. Only a zero top falls back to the running Position
            ' plus 4, so a caller cannot request an explicit top of 0.
            fields(5) = If(top = 0, Me.Position + 4, top)
            fields(6) = CStr(0)
            fields(7) = StringTable2.GetText(5897)
            fields(8) = CStr(helpTopic)
            fields(9) = CStr(value)
            fields(10) = text
            fields(11) = j
            Dim command As String
            ' The separator goes only between fields, so 11 fields give 10 separators and no
            ' trailing one. command starts as Nothing, which VB concatenation treats as an empty string.
            For fieldIndex As Integer = 1 To fieldCount
                command &= fields(fieldIndex) & If(fieldIndex < fieldCount, StringTable2.GetText(76844), "")
            Next
            ' The current Mode is passed in as well as the new kind CheckBox2, so UpdateState sees
            ' both the previous and the requested layout state.
            Call Me.UpdateState(ButtonMode.CheckBox2, Me.Mode, Me.Dirty, level, Me.Highlight)
            Return command
        End Function
        ''' <summary>
        ''' Works like BuildCheckBox but also handles Button3 mode and takes an integer j for field
        ''' 7 in place of a fixed table string. Its default top is computed per mode, so unlisted
        ''' modes leave defaultTop at 0 and a zero top yields field 5 = 3.
        ''' </summary>
        Function BuildCheckBoxButton(ByVal text As String, ByVal value As Integer, ByVal helpTopic As Integer, Optional ByVal top As Integer = 0, Optional ByVal j As Integer = 0, Optional ByVal m As String = "", Optional ByVal level As Integer = 0, Optional ByVal sizeHint As Integer = 0) As String
            Dim defaultTop As Integer
            Dim size As Integer = ComputeSize(_ButtonType.CheckBoxButton_29, level, sizeHint, 0, False)
            ' HeadingPanel and Medium advance Position only when TopHeld is False, but they always
            ' use the resulting Position as defaultTop. Button3 never moves Position and instead
            ' offsets it by 5, so Position 100 gives field 5 = 108 when top is 0.
            Select Case Me.Mode
                Case Is = ButtonMode.HeadingPanel
                    If Not (Me.TopHeld) Then Me.Position += 10
                    defaultTop = Me.Position
                Case Is = ButtonMode.Medium
                    If Not (Me.TopHeld) Then
                        Me.Position += 7
                        Me.Adjustment -= 10
                    End If
                    defaultTop = Me.Position
                Case Is = ButtonMode.Button3
                    defaultTop = Me.Position + 5
            End Select
            Me.Counters(Me.Index).UseCount += 1
            Dim fieldCount As Integer = 11
            Dim fields(fieldCount) As String
            fields(1) = Me.Counters(Me.Index).UseCount
            fields(2) = CInt(_ButtonType.CheckBoxButton_29).ToString
            fields(3) = CStr(Me.Index - 1)
            fields(4) = CStr(size)
            ' The offset here is 3, not the 4 used by the check box and radio builders. With
            ' Position 110 after a HeadingPanel advance, field 5 is 113.
            fields(5) = If(top = 0, defaultTop + 3, top)
            fields(6) = CStr(0)
            fields(7) = If(j = 0, 0, j)
            fields(8) = CStr(helpTopic)
            fields(9) = CStr(value)
            fields(10) = text
            fields(11) = m
            Dim command As String
            For fieldIndex As Integer = 1 To fieldCount
                command &= fields(fieldIndex) & If(fieldIndex < fieldCount, StringTable2.GetText(76844), "")
            Next
            ' In Button3 mode the layout state is left untouched, so a later control still sees
            ' Button3 and the same Position.
            If Not (Me.Mode = ButtonMode.Button3) Then Call Me.UpdateState(ButtonMode.CheckBoxButton, Me.Mode, Me.Dirty, level, Me.Highlight)
            Return command
        End Function
        ''' <summary>
        ''' Identical in layout to BuildCheckBox, including the +4 top offset. It differs in its
        ''' button type, in field 2 formatted with CStr rather than CInt(...).ToString, and in
        ''' recording Lattice through UpdateState.
        ''' </summary>
        Function BuildRadioButton(ByVal text As String, ByVal value As Integer, ByVal helpTopic As Integer, Optional ByVal top As Integer = 0, Optional ByVal j As String = "", Optional ByVal level As Integer = 0, Optional ByVal sizeHint As Integer = 0) As String
            Dim size As Integer = ComputeSize(_ButtonType.RadioButton_25, level, sizeHint, 0, False)
            If Not (Me.TopHeld) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            Me.Counters(Me.Index).UseCount += 1
            Dim fieldCount As Integer = 11
            Dim fields(fieldCount) As String
            fields(1) = Me.Counters(Me.Index).UseCount
            fields(2) = CStr(_ButtonType.RadioButton_25)
            fields(3) = CStr(Me.Index - 1)
            fields(4) = CStr(size)
            fields(5) = If(top = 0, Me.Position + 4, top)
            fields(6) = CStr(0)
            fields(7) = StringTable2.GetText(5897)
            fields(8) = CStr(helpTopic)
            fields(9) = CStr(value)
            fields(10) = text
            fields(11) = j
            Dim command As String
            ' The same separator join as BuildCheckBox, so 11 fields produce 10 separators.
            For fieldIndex As Integer = 1 To fieldCount
                command &= fields(fieldIndex) & If(fieldIndex < fieldCount, StringTable2.GetText(76844), "")
            Next
            Call Me.UpdateState(ButtonMode.Lattice, Me.Mode, Me.Dirty, level, Me.Highlight)
            Return command
        End Function
        ''' <summary>
        ''' Builds a 10-field label descriptor. Its fields hold no helpTopic or value, and field 5
        ''' uses the advanced Position with no offset.
        ''' </summary>
        Function BuildLabel(ByVal text As String, Optional ByVal top As Integer = 0, Optional ByVal level As Integer = 0, Optional ByVal sizeHint As Integer = 0, Optional ByVal j As Integer = 0) As String
            Dim size As Integer = ComputeSize(_ButtonType.Label_6, level, sizeHint, 0, False)
            If Not (Me.TopHeld) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            Me.Counters(Me.Index).UseCount += 1
            Dim fieldCount As Integer = 10
            Dim fields(fieldCount) As String
            fields(1) = Me.Counters(Me.Index).UseCount
            fields(2) = CStr(_ButtonType.Label_6)
            fields(3) = CStr(Me.Index - 1)
            fields(4) = CStr(size)
            ' There is no offset here: Position 100 in Medium mode becomes 107, and field 5 is 107
            ' when top is 0.
            fields(5) = If(top = 0, Me.Position, top)
            fields(6) = CStr(0)
            fields(7) = StringTable2.GetText(5897)
            Dim n As String
            ' Only a zero j selects the first table string. Every other value, including negative
            ' ones, selects the second.
            Select Case j
                Case 0 : n = StringTable2.GetText(15024)
                Case Else : n = StringTable2.GetText(38299)
            End Select
            fields(8) = n
            fields(9) = StringTable2.GetText(28068)
            fields(10) = text
            Dim command As String
            For fieldIndex As Integer = 1 To fieldCount
                command &= fields(fieldIndex) & If(fieldIndex < fieldCount, StringTable2.GetText(76844), "")
            Next
            ' The label path records Extended. Because the array is sized to fieldCount 10, the
            ' join yields 9 separators.
            Call Me.UpdateState(ButtonMode.Extended, Me.Mode, Me.Dirty, level, Me.Highlight)
            Return command
        End Function
        ''' <summary>
        ''' Same steps and field layout as BuildLabel, differing only in the LabelTitle button type
        ''' and the Caption kind passed to UpdateState.
        ''' </summary>
        Function BuildLabelTitle(ByVal text As String, Optional ByVal top As Integer = 0, Optional ByVal level As Integer = 0, Optional ByVal sizeHint As Integer = 0, Optional ByVal j As Integer = 0) As String
            Dim size As Integer = ComputeSize(_ButtonType.LabelTitle_27, level, sizeHint, 0, False)
            If Not (Me.TopHeld) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            Me.Counters(Me.Index).UseCount += 1
            Dim fieldCount As Integer = 10
            Dim fields(fieldCount) As String
            fields(1) = Me.Counters(Me.Index).UseCount
            fields(2) = CStr(_ButtonType.LabelTitle_27)
            fields(3) = CStr(Me.Index - 1)
            fields(4) = CStr(size)
            fields(5) = If(top = 0, Me.Position, top)
            fields(6) = CStr(0)
            fields(7) = StringTable2.GetText(5897)
            Dim p As String
            ' As in BuildLabel, j is treated as a flag: 0 picks one string, and anything else
            ' picks the other.
            Select Case j
                Case 0 : p = StringTable2.GetText(15024)
                Case Else : p = StringTable2.GetText(38299)
            End Select
            fields(8) = p
            fields(9) = StringTable2.GetText(28068)
            fields(10) = text
            Dim command As String
            For fieldIndex As Integer = 1 To fieldCount
                command &= fields(fieldIndex) & If(fieldIndex < fieldCount, StringTable2.GetText(76844), "")
            Next
            Call Me.UpdateState(ButtonMode.Caption, Me.Mode, Me.Dirty, level, Me.Highlight)
            Return command
        End Function
        ''' <summary>
        ''' Builds a 10-field tool button descriptor. Unlike the other builders, it never reads or
        ''' advances Position or Adjustment. Its horizontal placement comes from a fixed per-mode
        ''' base, and its width and height are fixed.
        ''' </summary>
        Function BuildToolButton(ByVal tool As _ToolButton, Optional ByVal e As Integer = 0, Optional ByVal helpTopic As Integer = 0, Optional ByVal level As Integer = 0, Optional ByVal sizeHint As Integer = 0) As String
            Dim width As Integer = 27
            Dim height As Integer = 27
            Dim defaultPosition As Integer
            ' Modes other than HeadingPanel and Medium leave defaultPosition at 0. After the +4
            ' below, field 5 then becomes 4 unless e is given.
            Select Case Me.Mode
                Case Is = ButtonMode.HeadingPanel : defaultPosition = 611
                Case Is = ButtonMode.Medium : defaultPosition = 601
            End Select
            Dim buttonType As _ButtonType = _ButtonType.ButtonTools_24
            ' HeadingPanel gives 611 + 4 = 615 and Medium gives 601 + 4 = 605.
            defaultPosition += 4
            Dim size As Integer = ComputeSize(buttonType, level, sizeHint, 0, False)
            Dim caption As String
            ' A helpTopic of 0 is replaced by the tool's own default. For a tool not listed, helpTopic stays 0 and
            ' the caption field joins as empty.
            Select Case tool
                Case _ToolButton.ChiSquare
                    caption = StringTable2.GetText(399931)
                    If helpTopic = 0 Then helpTopic = 1777
                Case _ToolButton.OddsRatio : caption = StringTable2.GetText(399996) : If helpTopic = 0 Then helpTopic = 1460
                Case _ToolButton.Survival : caption = StringTable2.GetText(400115) : If helpTopic = 0 Then helpTopic = 2146
                Case _ToolButton.SDMeans : caption = StringTable2.GetText(400184) : If helpTopic = 0 Then helpTopic = 1425
                Case _ToolButton.StdDev : caption = StringTable2.GetText(400269) : If helpTopic = 0 Then helpTopic = 1424
            End Select
            Me.Counters(Me.Index).UseCount += 1
            Dim fieldCount As Integer = 10
            Dim fields(fieldCount) As String
            fields(1) = Me.Counters(Me.Index).UseCount
            fields(2) = CStr(buttonType)
            fields(3) = CStr(Me.Index - 1)
            fields(4) = CStr(size)
            ' A nonzero e overrides the per-mode default entirely; zero keeps it.
            fields(5) = If(e = 0, defaultPosition, e)
            ' Fields 6 and 7 carry the fixed 27 by 27 dimensions, where the other builders put 0
            ' and a table string.
            fields(6) = CStr(width)
            fields(7) = CStr(height)
            fields(8) = CStr(helpTopic)
            fields(9) = StringTable2.GetText(28068)
            fields(10) = caption
            Dim command As String
            For fieldIndex As Integer = 1 To fieldCount
                command &= fields(fieldIndex) & If(fieldIndex < fieldCount, StringTable2.GetText(76844), "")
            Next
            ' UpdateState records Compact even when the tool is unlisted and the caption is empty.
            Call Me.UpdateState(ButtonMode.Compact, Me.Mode, Me.Dirty, level, Me.Highlight)
            Return command
        End Function
    End Structure
End Module
End Namespace
