' Builds rows of labeled controls on a PanelState and stores each control's returned string in the
' caller's labels array, at an index taken from EntryScope slot numbers. FillButtonRow chooses one
' of two control layouts by page kind and feeds kind-specific ids into the combo boxes. It then
' flags the panel as having hidden items and selects its current item. The AddStandardRow,
' AddWideRow, AddCompactRow and AddRowWithOptions overloads all delegate to RenderLabel and differ
' only in default width and the LabelStyle they pass.
Partial Module LabelLayout

    ''' <summary>
    ''' labels and panel are ByRef, so the caller sees every stored string. Page kinds outside both
    ''' Case lists add no controls but still reach the two flag assignments at the end.
    ''' </summary>
    Private Sub FillButtonRow(ByVal kind As Layouts.PageKinds, ByVal scope As EntryScope, ByRef labels() As String, ByRef panel As PanelState)

        ' Runs before any slot is read, since every label index and selection string below comes
        ' from the scope's slots.
        scope.ApplyDefaults()
        Dim selection As String
        Dim firstId, secondId, thirdId As Integer
        Select Case kind
            Case Layouts.PageKinds.Footer, Layouts.PageKinds.RTR1, Layouts.PageKinds.ETR1, Layouts.PageKinds.ER2, Layouts.PageKinds.BEGBAL, Layouts.PageKinds.LTR1
                ' Among these six kinds only the combo box's id differs; the rest of the row is
                ' shared.
                Select Case kind
                    Case Layouts.PageKinds.Footer
                        firstId = 3732
                    Case Layouts.PageKinds.RTR1
                        firstId = 3739
                    Case Layouts.PageKinds.ER2
                        firstId = 3743
                    Case Layouts.PageKinds.BEGBAL
                        firstId = 3744
                    Case Layouts.PageKinds.ETR1
                        firstId = 3745
                    Case Layouts.PageKinds.LTR1
                        firstId = 3746
                End Select
                ' The selection is built from slot numbers, not from labels, so it can refer to
                ' Slot104 and Slot107 before those entries are filled below.
                selection = panel.NormalizeSelection(CStr(scope.Slot104) & ResourceStrings.Lookup(78786) & CStr(scope.Slot107) & ResourceStrings.Lookup(320198), "")
                labels(scope.Slot102) = panel.AddCheckBox(ResourceStrings.Lookup(320203), 1, 3733, selection)
                ' This combo box is added while the panel is still active; only the title after it
                ' falls between Deactivate and Activate.
                labels(scope.Slot104) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(320284), ResourceStrings.Lookup(1987), 2380, firstId, "", 60, panel.Indent + 23, 95)
                panel.Deactivate()
                labels(scope.Slot107) = panel.AddLabelTitle(ResourceStrings.Lookup(55064), panel.Indent + 180)
                panel.Activate()
            Case Layouts.PageKinds.Header, Layouts.PageKinds.TR2
                ' Header and TR2 need three ids, one per combo box. secondId and thirdId stay 0 in
                ' the first branch, which never uses them.
                Select Case kind
                    Case Layouts.PageKinds.Header
                        firstId = 3736
                        secondId = 3737
                        thirdId = 3738
                    Case Layouts.PageKinds.TR2
                        firstId = 3740
                        secondId = 3741
                        thirdId = 3742
                End Select
                selection = panel.NormalizeSelection(CStr(scope.Slot103) & ResourceStrings.Lookup(320198), "")
                labels(scope.Slot102) = panel.AddCheckBox(ResourceStrings.Lookup(320203), 1, 3733, selection)
                ' Joins six slot numbers with looked-up separator strings to form the list box's
                ' selection.
                selection = panel.NormalizeSelection(CStr(scope.Slot105) & ResourceStrings.Lookup(78786) & CStr(scope.Slot108) & ResourceStrings.Lookup(78786) & CStr(scope.Slot106) & ResourceStrings.Lookup(78786) & CStr(scope.Slot109) & ResourceStrings.Lookup(34324) & CStr(scope.Slot104) & ResourceStrings.Lookup(78786) & CStr(scope.Slot107), "")
                labels(scope.Slot103) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(320311), 0, 2381, 3735, selection, 90, panel.Indent + 23, 138)
                ' All three combo boxes and their titles are added while the panel is deactivated.
                ' Positions are offsets from panel.Indent: with Indent 10, the combo boxes sit at
                ' 133, 270 and 390.
                panel.Deactivate()
                labels(scope.Slot104) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(320352), ResourceStrings.Lookup(1987), 2380, firstId, "", 60, panel.Indent + 123, 135)
                labels(scope.Slot107) = panel.AddLabelTitle(ResourceStrings.Lookup(55064), panel.Indent + 320)
                labels(scope.Slot105) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(320399), ResourceStrings.Lookup(1987), 2382, secondId, "", 60, panel.Indent + 260, 25)
                labels(scope.Slot108) = panel.AddLabelTitle(ResourceStrings.Lookup(55064), panel.Indent + 347)
                labels(scope.Slot106) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(320466), ResourceStrings.Lookup(8390), 2382, thirdId, "", 60, panel.Indent + 380, 25)
                labels(scope.Slot109) = panel.AddLabelTitle(ResourceStrings.Lookup(55064), panel.Indent + 467)
                panel.Activate()
        End Select
        ' Runs for every kind, including kinds that matched no case, so CurrentIndex must point at
        ' an existing item.
        panel.HasHidden = True
        panel.Items(panel.CurrentIndex).IsSelected = True

    End Sub

    ''' <summary>
    ''' Passes an unassigned ControlIds local, so RenderLabel receives that type's default value;
    ''' the overload taking ids lets the caller supply them.
    ''' </summary>
    Public Sub AddStandardRow(ByVal id As Integer, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 150)

        Dim ids As ControlIds
        RenderLabel(id, ids, labels, panel, width, ControlIds.LabelStyle.Initial)

    End Sub

    Public Sub AddStandardRow(ByVal id As Integer, ByVal ids As ControlIds, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 150)

        RenderLabel(id, ids, labels, panel, width, ControlIds.LabelStyle.Initial)

    End Sub

    ''' <summary>
    ''' Wide and compact rows share a default width of 170 and differ only in LabelStyle, Review
    ''' versus Cancel.
    ''' </summary>
    Public Sub AddWideRow(ByVal id As Integer, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 170)

        Dim ids As ControlIds
        RenderLabel(id, ids, labels, panel, width, ControlIds.LabelStyle.Review)

    End Sub

    Public Sub AddCompactRow(ByVal id As Integer, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 170)

        Dim ids As ControlIds
        RenderLabel(id, ids, labels, panel, width, ControlIds.LabelStyle.Cancel)

    End Sub

    Public Sub AddWideRow(ByVal id As Integer, ByVal ids As ControlIds, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 170)

        RenderLabel(id, ids, labels, panel, width, ControlIds.LabelStyle.Review)

    End Sub

    Public Sub AddCompactRow(ByVal id As Integer, ByVal ids As ControlIds, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 170)

        RenderLabel(id, ids, labels, panel, width, ControlIds.LabelStyle.Cancel)

    End Sub

    ''' <summary>
    ''' Lets the caller choose the style, which defaults to Setup with width 150; the standard rows
    ''' use Initial instead.
    ''' </summary>
    Public Sub AddRowWithOptions(ByVal id As Integer, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 150, Optional ByVal style As ControlIds.LabelStyle = ControlIds.LabelStyle.Setup)

        Dim ids As ControlIds
        RenderLabel(id, ids, labels, panel, width, style)

    End Sub

    Public Sub AddRowWithOptions(ByVal id As Integer, ByVal ids As ControlIds, ByRef labels() As String, ByRef panel As PanelState, Optional ByVal width As Integer = 150, Optional ByVal style As ControlIds.LabelStyle = ControlIds.LabelStyle.Setup)

        RenderLabel(id, ids, labels, panel, width, style)

    End Sub

End Module
