Imports BRAVATRO.Enums
Namespace Charting
Partial Module ButtonFactory
    Partial Public Structure LayoutState
        Function BuildCheckBox(ByVal d As String, ByVal e As Integer, ByVal g As Integer, Optional ByVal i As Integer = 0, Optional ByVal j As String = "", Optional ByVal m As Integer = 0, Optional ByVal n As Integer = 0) As String
            Dim o As Integer = ComputeSize(_ButtonType.CheckBox_2, m, n, 0, False)
            ' Position advances only while IsComplete is False: by 10 in HeadingPanel mode, or by
            ' 7 in Medium mode, where Adjustment also drops by 10. Any other mode leaves both
            ' unchanged.
            If Not (Me.IsComplete) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            ' The counter is raised before it is written, so the first control in a group gets 1.
            ' Counters must already hold an element at Index.
            Me.Counters(Me.Index).UseCount += 1
            Dim p As Integer = 11
            ' The array has elements 0 to p. Element 0 is never filled or joined, so the
            ' descriptor has exactly p fields.
            Dim q(p) As String
            q(1) = Me.Counters(Me.Index).UseCount
            q(2) = CInt(_ButtonType.CheckBox_2).ToString
            q(3) = CStr(Me.Index - 1)
            q(4) = CStr(o)
            ' A zero argument means "use the layout position". For example, Position 100 in
            ' HeadingPanel mode, not complete, becomes 110, and this field gets 114. An explicit
            ' top of 0 cannot be requested.
            q(5) = If(i = 0, Me.Position + 4, i)
            q(6) = CStr(0)
            q(7) = StringTable2.GetText(5897)
            q(8) = CStr(g)
            q(9) = CStr(e)
            q(10) = d
            q(11) = j
            Dim s As String
            ' The separator goes only between fields, so 11 fields give 10 separators and no
            ' trailing one. s starts as Nothing, which VB concatenation treats as an empty string.
            For r As Integer = 1 To p
                s &= q(r) & If(r < p, StringTable2.GetText(76844), "")
            Next
            ' State is updated only after the descriptor is built, so the returned text reflects
            ' the position before this update.
            Call Me.UpdateState(ButtonMode.CheckBox2, Me.Mode, Me.Dirty, m, Me.Highlight)
            Return s
        End Function
        Function BuildCheckBoxButton(ByVal d As String, ByVal e As Integer, ByVal g As Integer, Optional ByVal i As Integer = 0, Optional ByVal j As Integer = 0, Optional ByVal m As String = "", Optional ByVal n As Integer = 0, Optional ByVal o As Integer = 0) As String
            Dim r As Integer
            Dim p As Integer = ComputeSize(_ButtonType.CheckBoxButton_29, n, o, 0, False)
            Select Case Me.Mode
                Case Is = ButtonMode.HeadingPanel
                    If Not (Me.IsComplete) Then Me.Position += 10
                    r = Me.Position
                Case Is = ButtonMode.Medium
                    If Not (Me.IsComplete) Then
                        Me.Position += 7
                        Me.Adjustment -= 10
                    End If
                    r = Me.Position
                ' In Button3 mode, Position is read plus 5 but never advanced, and UpdateState is
                ' skipped below. The layout cursor therefore does not move for these controls.
                Case Is = ButtonMode.Button3
                    r = Me.Position + 5
            End Select
            Me.Counters(Me.Index).UseCount += 1
            Dim t As Integer = 11
            Dim u(t) As String
            u(1) = Me.Counters(Me.Index).UseCount
            u(2) = CInt(_ButtonType.CheckBoxButton_29).ToString
            u(3) = CStr(Me.Index - 1)
            u(4) = CStr(p)
            ' The default offset here is 3, not the 4 used by the plain check box and radio
            ' button.
            u(5) = If(i = 0, r + 3, i)
            u(6) = CStr(0)
            u(7) = If(j = 0, 0, j)
            u(8) = CStr(g)
            u(9) = CStr(e)
            u(10) = d
            u(11) = m
            Dim v As String
            For s As Integer = 1 To t
                v &= u(s) & If(s < t, StringTable2.GetText(76844), "")
            Next
            If Not (Me.Mode = ButtonMode.Button3) Then Call Me.UpdateState(ButtonMode.CheckBoxButton, Me.Mode, Me.Dirty, n, Me.Highlight)
            Return v
        End Function
        Function BuildRadioButton(ByVal d As String, ByVal e As Integer, ByVal g As Integer, Optional ByVal i As Integer = 0, Optional ByVal j As String = "", Optional ByVal m As Integer = 0, Optional ByVal n As Integer = 0) As String
            Dim o As Integer = ComputeSize(_ButtonType.RadioButton_25, m, n, 0, False)
            If Not (Me.IsComplete) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            Me.Counters(Me.Index).UseCount += 1
            Dim p As Integer = 11
            Dim q(p) As String
            q(1) = Me.Counters(Me.Index).UseCount
            q(2) = CStr(_ButtonType.RadioButton_25)
            q(3) = CStr(Me.Index - 1)
            q(4) = CStr(o)
            q(5) = If(i = 0, Me.Position + 4, i)
            q(6) = CStr(0)
            q(7) = StringTable2.GetText(5897)
            q(8) = CStr(g)
            q(9) = CStr(e)
            q(10) = d
            q(11) = j
            Dim r As String
            For s As Integer = 1 To p
                r &= q(s) & If(s < p, StringTable2.GetText(76844), "")
            Next
            Call Me.UpdateState(ButtonMode.Lattice, Me.Mode, Me.Dirty, m, Me.Highlight)
            Return r
        End Function
        Function BuildLabel(ByVal d As String, Optional ByVal e As Integer = 0, Optional ByVal g As Integer = 0, Optional ByVal i As Integer = 0, Optional ByVal j As Integer = 0) As String
            Dim k As Integer = ComputeSize(_ButtonType.Label_6, g, i, 0, False)
            If Not (Me.IsComplete) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            Me.Counters(Me.Index).UseCount += 1
            Dim l As Integer = 10
            Dim m(l) As String
            m(1) = Me.Counters(Me.Index).UseCount
            m(2) = CStr(_ButtonType.Label_6)
            m(3) = CStr(Me.Index - 1)
            m(4) = CStr(k)
            ' Labels and titles default to the layout position with no offset.
            m(5) = If(e = 0, Me.Position, e)
            m(6) = CStr(0)
            m(7) = StringTable2.GetText(5897)
            Dim n As String
            ' Only zero versus non-zero matters; every non-zero j selects the same text.
            Select Case j
                Case 0 : n = StringTable2.GetText(15024)
                Case Else : n = StringTable2.GetText(38299)
            End Select
            m(8) = n
            m(9) = StringTable2.GetText(28068)
            m(10) = d
            Dim o As String
            For p As Integer = 1 To l
                o &= m(p) & If(p < l, StringTable2.GetText(76844), "")
            Next
            Call Me.UpdateState(ButtonMode.Extended, Me.Mode, Me.Dirty, g, Me.Highlight)
            Return o
        End Function
        Function BuildLabelTitle(ByVal d As String, Optional ByVal e As Integer = 0, Optional ByVal g As Integer = 0, Optional ByVal i As Integer = 0, Optional ByVal j As Integer = 0) As String
            Dim m As Integer = ComputeSize(_ButtonType.LabelTitle_27, g, i, 0, False)
            If Not (Me.IsComplete) Then
                Select Case Me.Mode
                    Case Is = ButtonMode.HeadingPanel
                        Me.Position += 10
                    Case Is = ButtonMode.Medium
                        Me.Position += 7
                        Me.Adjustment -= 10
                End Select
            End If
            Me.Counters(Me.Index).UseCount += 1
            Dim n As Integer = 10
            Dim o(n) As String
            o(1) = Me.Counters(Me.Index).UseCount
            o(2) = CStr(_ButtonType.LabelTitle_27)
            o(3) = CStr(Me.Index - 1)
            o(4) = CStr(m)
            o(5) = If(e = 0, Me.Position, e)
            o(6) = CStr(0)
            o(7) = StringTable2.GetText(5897)
            Dim p As String
            Select Case j
                Case 0 : p = StringTable2.GetText(15024)
                Case Else : p = StringTable2.GetText(38299)
            End Select
            o(8) = p
            o(9) = StringTable2.GetText(28068)
            o(10) = d
            Dim q As String
            For r As Integer = 1 To n
                q &= o(r) & If(r < n, StringTable2.GetText(76844), "")
            Next
            Call Me.UpdateState(ButtonMode.Caption, Me.Mode, Me.Dirty, g, Me.Highlight)
            Return q
        End Function
        Function BuildToolButton(ByVal d As _ToolButton, Optional ByVal e As Integer = 0, Optional ByVal g As Integer = 0, Optional ByVal i As Integer = 0, Optional ByVal j As Integer = 0) As String
            ' Tool buttons have a fixed 27 by 27 size, written to fields 6 and 7.
            Dim k As Integer = 27
            Dim l As Integer = 27
            Dim m As Integer
            ' The default left position is 615 in HeadingPanel mode, 605 in Medium mode, and 4 in
            ' any other mode. Position is never advanced here.
            Select Case Me.Mode
                Case Is = ButtonMode.HeadingPanel : m = 611
                Case Is = ButtonMode.Medium : m = 601
            End Select
            Dim n As _ButtonType = _ButtonType.ButtonTools_24
            m += 4
            Dim o As Integer = ComputeSize(n, i, j, 0, False)
            Dim p As String
            ' A g of 0 is replaced by the tool's own default. For a tool not listed, g stays 0 and
            ' the caption field joins as empty.
            Select Case d
                Case _ToolButton.ChiSquare
                    p = StringTable2.GetText(399931)
                    If g = 0 Then g = 1777
                Case _ToolButton.OddsRatio : p = StringTable2.GetText(399996) : If g = 0 Then g = 1460
                Case _ToolButton.Survival : p = StringTable2.GetText(400115) : If g = 0 Then g = 2146
                Case _ToolButton.SDMeans : p = StringTable2.GetText(400184) : If g = 0 Then g = 1425
                Case _ToolButton.StdDev : p = StringTable2.GetText(400269) : If g = 0 Then g = 1424
            End Select
            Me.Counters(Me.Index).UseCount += 1
            Dim q As Integer = 10
            Dim r(q) As String
            r(1) = Me.Counters(Me.Index).UseCount
            r(2) = CStr(n)
            r(3) = CStr(Me.Index - 1)
            r(4) = CStr(o)
            r(5) = If(e = 0, m, e)
            r(6) = CStr(k)
            r(7) = CStr(l)
            r(8) = CStr(g)
            r(9) = StringTable2.GetText(28068)
            r(10) = p
            Dim s As String
            For t As Integer = 1 To q
                s &= r(t) & If(t < q, StringTable2.GetText(76844), "")
            Next
            Call Me.UpdateState(ButtonMode.Compact, Me.Mode, Me.Dirty, i, Me.Highlight)
            Return s
        End Function
    End Structure
End Module
End Namespace
