' Lets the user edit 101 integer values kept in ValueGroups, one per spin box, and switch every
' group between a constant mode and a data mode. SetupForm runs first: it shows the mode panel,
' wires handlers once, maps the designer spin boxes into _spinBoxes, clamps each stored value to
' the range chosen by ValueIndex and loads it into its box. After that, user edits flow back
' through OnSpinValueChanged, OnModeChecked and OnPresetSelected, and each ends by calling
' SetSaveButton. The shared flag _isDirty mutes these handlers while the form itself is setting
' control values.
Option Strict Off
Option Explicit On

Imports RENLEVO1
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ValuesFrm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True after the first spin box loop, so each box's ValueChanged handler is attached
    ''' only once; attaching again on a later showing would run the handler twice per edit.
    ''' </summary>
    Private _isLoaded As Boolean


    ''' <summary>
    ''' Runs on every showing. Steps guarded by _isDirty = False happen only on the first run, and
    ''' _isDirty is False from the spin box loop until the end so value-change events raised there are ignored.
    ''' </summary>
    Private Sub SetupForm(ByVal EventSender As System.Object, ByVal EventArgs As System.EventArgs)

        Dim j As Integer
        Dim Val As Integer

        Dim CandSpin As SpinBoxNC
        Me.BackColor = ReportSettings.ThemeColors.BackgroundColor
        Text = ValueText

        ' _hasPreset records whether a title text exists; OnPresetSelected uses it to map dropdown
        ' positions to preset cases.
        If TitleText.Length = 0 Then
            _hasPreset = False
        Else
            _hasPreset = True
        End If

        StateTimer.Interval = 10
        StateTimer.Enabled = True

        ' The mode shown comes from group 0 alone; OnModeChecked writes one ValueType into all 101
        ' groups, so group 0 stands for the rest.
        If ValueGroups.Group(0).ValueType = 1 Then
            DataPanel.Visible = False
            ConstantPanel.Visible = True
            ConstantRadio.Checked = True
        Else
            ConstantPanel.Visible = False
            DataPanel.Visible = True
            DataRadio.Checked = True
        End If

        If _isDirty = False Then

            AddHandler ConstantRadio.CheckedChanged, AddressOf OnModeChecked
            AddHandler DataRadio.CheckedChanged, AddressOf OnModeChecked
            RichTextHelper.ApplyAnchors(Me, RichTextHelper.AnchorMode.Standard)
            AddHandler ChooseValueCB.ButtonClicked, AddressOf OnPresetSelected
            ' Scaling happens only on the first run; scaling again would enlarge an already scaled
            ' splitter distance. The scaled value is kept in _savedSplitterDistance as well.
            _groupCount = DpiScaler.ScaleByDpi(SplitContainer1.SplitterDistance)
            _savedSplitterDistance = _groupCount
            SplitContainer1.SplitterDistance = _groupCount
            SplitContainer1.IsSplitterFixed = False
        End If

        ' CreateSpinBoxes must run before the loop below, which reads _spinBoxes. ApplyLabelTexts
        ' only does work while _isDirty is still False, which is only true on the first run.
        Call ApplyLabelTexts()
        Call CreateSpinBoxes()
        Call RefreshControls()

        _isDirty = False

        ' Indexes 0 to 100 cover all 101 groups; group 0 is the lead value and groups 1 to 100 are
        ' the rest, as the tags in CreateSpinBoxes show.
        For j = 0 To 100

            ValueGroups.GroupIndex = j

            CandSpin = _spinBoxes(j)
            Val = ValueGroups.Group(j).Value

            ' ValueIndex 1 gives a range of 0 to 200 in steps of 5, and 2 gives 1 to 500 in steps
            ' of 1. Any other value leaves the box's limits unchanged.
            Select Case ValueIndex

                Case 1

                    CandSpin.Minimum = 0
                    CandSpin.Maximum = 200
                    CandSpin.Increment = 5

                Case 2

                    CandSpin.Minimum = 1
                    CandSpin.Maximum = 500
                    CandSpin.Increment = 1

            End Select

            ' Out of range values are corrected in the store too, so the store and the box agree.
            ' For example, with ValueIndex 2 a stored 0 becomes 1, and a stored 600 becomes 500.
            If Val < CandSpin.Minimum Then

                Val = CandSpin.Minimum
                ValueGroups.Group(j).Value = CInt(CandSpin.Minimum)

            End If

            If Val > CandSpin.Maximum Then

                Val = CandSpin.Maximum
                ValueGroups.Group(j).Value = CInt(CandSpin.Maximum)

            End If

            CandSpin.Value = Val
            CandSpin = Nothing

            If _isLoaded = False Then

                ' On the first run the handler is attached after the box value is set, so that
                ' assignment does not call it.
                AddHandler _spinBoxes(j).ValueChanged, AddressOf OnSpinValueChanged

            End If

        Next j

        _isLoaded = True

        _isDirty = True

    End Sub

    Private Sub OnModeChecked(ByVal EventSender As System.Object, ByVal EventArgs As System.EventArgs)

        ' Ignored while SetupForm or OnPresetSelected is setting controls.
        If _isDirty = True Then

            ' Selecting one radio raises CheckedChanged on both; only the newly checked one acts.
            If CType(EventSender, RadioButton).Checked Then

                Dim j As Integer
                Dim i As Integer

                ' Both radios share this handler, so the sender's Name decides which mode was
                ' chosen.
                Select Case CType(EventSender, RadioButton).Name

                    Case ConstantRadio.Name

                        DataPanel.Visible = False
                        ConstantPanel.Visible = True

                        For j = 0 To 100

                            ValueGroups.Group(j).ValueType = 1

                        Next j

                    Case DataRadio.Name

                        ConstantPanel.Visible = False
                        DataPanel.Visible = True

                        For i = 0 To 100

                            ValueGroups.Group(i).ValueType = 0

                        Next
                End Select

                Call SetSaveButton()

            End If

        End If

    End Sub

    Private Sub OnSpinValueChanged(ByVal EventSender As System.Object, ByVal EventArgs As System.EventArgs)

        If _isDirty = True Then

            Dim S As String
            Dim I2 As Integer

            ' The extracted part of the box's name must be numeric, and non-numeric results are
            ' ignored. One is subtracted to get the array index, because in CreateSpinBoxes box
            ' numbers run one above their index, for example SpinBox_05 at index 4.
            S = FormatHelpers.ExtractPart(CType(EventSender, SpinBoxNC).Name, StringTable2.GetText(496077), "")

            If IsNumeric(S) = True Then

                I2 = CInt(S) - 1

                With ValueGroups.Group(I2)
                    ' The value is read from the box at the derived index, not from the sender.
                    .Value = _spinBoxes(I2).Value
                End With

                Call SetSaveButton()

            End If

        End If

    End Sub

    Private Sub OnPresetSelected(ByVal EventSender As System.Object, ByVal EventArgs As System.EventArgs)

        Dim SelectedVal As Integer
        Dim Plot As Integer
        Dim DataSteps As Integer

        Dim j As Integer
        Dim X2 As Integer
        Dim X3 As Integer
        Dim L5 As Integer
        Dim Temp As Double
        Dim ErrorCode As Integer
        Dim DialogTitle As String
        Dim DialogText As String

        Dim OldVal As Integer
        Dim VariableValue As Integer
        Dim OldValue As Integer

        Dim OtherContinue As Boolean

        ' SelectedVal is one-based. Without a preset, later entries shift up by one, so the second
        ' entry (index 1) becomes 3 and reaches the reset case. With a preset, the third entry
        ' reaches case 3. Case 2 has no branch here, so only SetSaveButton runs.
        SelectedVal = ChooseValueCB.SelectedIndex + 1

        ' Keeps OnSpinValueChanged from writing back while the loops below set box values.
        _isDirty = False

        If _hasPreset = False Then

            If SelectedVal > 1 Then
                SelectedVal = SelectedVal + 1
            End If

        End If

        Select Case SelectedVal

            Case 1

                ValueGroups.GroupIndex = 0

                OtherContinue = True

                VariableValue = ValueGroups.Group(0).Value
                OldValue = ValueGroups.Group(0).Value

                ' L5 and X2 match the spin box limits SetupForm sets for the same ValueIndex. X3
                ' is the value boxes 1 to 100 take if the dialog is not continued. Plot is passed
                ' to the dialog unchanged.
                Select Case ValueIndex

                    Case 1

                        DialogTitle = StringTable2.GetText(496096)
                        DialogText = StringTable2.GetText(496141)
                        L5 = 0
                        X2 = 200
                        X3 = 0
                        Plot = 609

                    Case 2

                        DialogTitle = StringTable2.GetText(496156)
                        DialogText = StringTable2.GetText(64366)
                        L5 = 1
                        X2 = 500
                        X3 = 100
                        Plot = 610

                End Select

                ChartHelpers.ShowSpinValueDialog(0, DialogTitle, DialogText, L5, X2, X3, Plot, VariableValue, OldVal, DataSteps, ErrorCode, Temp, _displayIndex, OtherContinue)

                ' OtherContinue is read after the dialog. If it is False, group 0 gets back the
                ' value it held before the dialog, and groups 1 to 100 and their boxes are set to
                ' X3. Box 0 is not touched here.
                If OtherContinue = False Then

                    ValueGroups.Group(0).Value = OldValue

                    For j = 1 To 100

                        ValueGroups.Group(j).Value = X3

                        _spinBoxes(j).Value = ValueGroups.Group(j).Value

                    Next j

                End If

            ' Resets groups 1 to 100 and their boxes to 0 for ValueIndex 1 or to 100 for
            ' ValueIndex 2, leaving group 0 as it is. Each group is written first and then copied
            ' into its box.
            Case 3

                Select Case ValueIndex

                    Case 1

                        For j = 1 To 100

                            ValueGroups.Group(j).Value = 0

                            _spinBoxes(j).Value = ValueGroups.Group(j).Value

                        Next j

                    Case 2

                        For j = 1 To 100

                            ValueGroups.Group(j).Value = 100

                            _spinBoxes(j).Value = ValueGroups.Group(j).Value

                        Next j

                End Select

        End Select

        ' Turns the edit handlers back on before the save button state is refreshed.
        _isDirty = True

        SetSaveButton()

    End Sub

    Private Sub ApplyLabelTexts()

        ' The dropdown is set up only while _isDirty is False, which holds only during the first
        ' SetupForm. It shows two buttons in one column, and the label and button texts depend on
        ' ValueIndex.
        If _isDirty = False Then

            Dim CSTB As DropDownButton

            CSTB = ChooseValueCB

            CSTB.DDWT.ButtonHeightInc = 7
            CSTB.DDWT.ButtonWidthInc = 7
            CSTB.DDWT.ColumnCount = 1
            CSTB.DDWT.ButtonHeight = 0

            CSTB.DDWT.ButtonWidth = 265

            CSTB.DDWT.CustomButtonShow = False
            CSTB.DDWT.ButtonCount = 2
            CSTB.DDWT.LabelLayoutString = StringTable2.GetText(28068)

            Select Case ValueIndex

                Case 1

                    CSTB.DDWT.LabelTextString = StringTable2.GetText(496197)
                    CSTB.DDWT.ButtonTextString = StringTable2.GetText(496240)

                Case 2

                    CSTB.DDWT.LabelTextString = StringTable2.GetText(496287)
                    CSTB.DDWT.ButtonTextString = StringTable2.GetText(496326)

            End Select

        End If

    End Sub

    Private Sub CreateSpinBoxes()

        ' ReDim with an upper bound of 100 gives 101 slots, 0 to 100. The array is rebuilt on
        ' every SetupForm, but it holds the same designer controls, so handlers already attached
        ' to them stay in place.
        ReDim _spinBoxes(100)

        _spinBoxes(0) = SpinBox_01
        _spinBoxes(1) = SpinBox_02
        _spinBoxes(2) = SpinBox_03
        _spinBoxes(3) = SpinBox_04
        _spinBoxes(4) = SpinBox_05
        _spinBoxes(5) = SpinBox_06
        _spinBoxes(6) = SpinBox_07
        _spinBoxes(7) = SpinBox_08
        _spinBoxes(8) = SpinBox_09
        _spinBoxes(9) = SpinBox_10
        _spinBoxes(10) = SpinBox_11
        _spinBoxes(11) = SpinBox_12
        _spinBoxes(12) = SpinBox_13
        _spinBoxes(13) = SpinBox_14
        _spinBoxes(14) = SpinBox_15
        _spinBoxes(15) = SpinBox_16
        _spinBoxes(16) = SpinBox_17
        _spinBoxes(17) = SpinBox_18
        _spinBoxes(18) = SpinBox_19
        _spinBoxes(19) = SpinBox_20
        _spinBoxes(20) = SpinBox_21
        _spinBoxes(21) = SpinBox_22
        _spinBoxes(22) = SpinBox_23
        _spinBoxes(23) = SpinBox_24
        _spinBoxes(24) = SpinBox_25
        _spinBoxes(25) = SpinBox_26
        _spinBoxes(26) = SpinBox_27
        _spinBoxes(27) = SpinBox_28
        _spinBoxes(28) = SpinBox_29
        _spinBoxes(29) = SpinBox_30
        _spinBoxes(30) = SpinBox_31
        _spinBoxes(31) = SpinBox_32
        _spinBoxes(32) = SpinBox_33
        _spinBoxes(33) = SpinBox_34
        _spinBoxes(34) = SpinBox_35
        _spinBoxes(35) = SpinBox_36
        _spinBoxes(36) = SpinBox_37
        _spinBoxes(37) = SpinBox_38
        _spinBoxes(38) = SpinBox_39
        _spinBoxes(39) = SpinBox_40
        _spinBoxes(40) = SpinBox_41
        _spinBoxes(41) = SpinBox_42
        _spinBoxes(42) = SpinBox_43
        _spinBoxes(43) = SpinBox_44
        _spinBoxes(44) = SpinBox_45
        _spinBoxes(45) = SpinBox_46
        _spinBoxes(46) = SpinBox_47
        _spinBoxes(47) = SpinBox_48
        _spinBoxes(48) = SpinBox_49
        _spinBoxes(49) = SpinBox_50
        _spinBoxes(50) = SpinBox_51
        _spinBoxes(51) = SpinBox_52
        _spinBoxes(52) = SpinBox_53
        _spinBoxes(53) = SpinBox_54
        _spinBoxes(54) = SpinBox_55
        _spinBoxes(55) = SpinBox_56
        _spinBoxes(56) = SpinBox_57
        _spinBoxes(57) = SpinBox_58
        _spinBoxes(58) = SpinBox_59
        _spinBoxes(59) = SpinBox_60
        _spinBoxes(60) = SpinBox_61
        _spinBoxes(61) = SpinBox_62
        _spinBoxes(62) = SpinBox_63
        _spinBoxes(63) = SpinBox_64
        _spinBoxes(64) = SpinBox_65
        _spinBoxes(65) = SpinBox_66
        _spinBoxes(66) = SpinBox_67
        _spinBoxes(67) = SpinBox_68
        _spinBoxes(68) = SpinBox_69
        _spinBoxes(69) = SpinBox_70
        _spinBoxes(70) = SpinBox_71
        _spinBoxes(71) = SpinBox_72
        _spinBoxes(72) = SpinBox_73
        _spinBoxes(73) = SpinBox_74
        _spinBoxes(74) = SpinBox_75
        _spinBoxes(75) = SpinBox_76
        _spinBoxes(76) = SpinBox_77
        _spinBoxes(77) = SpinBox_78
        _spinBoxes(78) = SpinBox_79
        _spinBoxes(79) = SpinBox_80
        _spinBoxes(80) = SpinBox_81
        _spinBoxes(81) = SpinBox_82
        _spinBoxes(82) = SpinBox_83
        _spinBoxes(83) = SpinBox_84
        _spinBoxes(84) = SpinBox_85
        _spinBoxes(85) = SpinBox_86
        _spinBoxes(86) = SpinBox_87
        _spinBoxes(87) = SpinBox_88
        _spinBoxes(88) = SpinBox_89
        _spinBoxes(89) = SpinBox_90
        _spinBoxes(90) = SpinBox_91
        _spinBoxes(91) = SpinBox_92
        _spinBoxes(92) = SpinBox_93
        _spinBoxes(93) = SpinBox_94
        _spinBoxes(94) = SpinBox_95
        _spinBoxes(95) = SpinBox_96
        _spinBoxes(96) = SpinBox_97
        _spinBoxes(97) = SpinBox_98
        _spinBoxes(98) = SpinBox_99
        _spinBoxes(99) = SpinBox_100
        _spinBoxes(100) = SpinBox_101

        ' The lead box 0 gets its own tag, separate from boxes 1 to 100, and both tags depend on
        ' ValueIndex.
        Select Case ValueIndex

            Case 1

                _spinBoxes(0).Tag = 611

            Case 2

                _spinBoxes(0).Tag = 612

        End Select

        Dim I2 As Integer

        For I2 = 1 To 100

            Select Case ValueIndex

                Case 1

                    _spinBoxes(I2).Tag = 613

                Case 2

                    _spinBoxes(I2).Tag = 614

            End Select

        Next I2
    End Sub
End Class
End Namespace
