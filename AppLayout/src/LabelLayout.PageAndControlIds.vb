' Lays out a two-section settings panel and stores the text of each control it builds in an array
' the caller supplies, using index structures whose zero fields are filled in before use.
' BuildPage starts from a copy of PageControlIds and fills its key fields from keyValue. It then
' drives PanelState through two sections, each opened with Add. Each section holds a heading, two
' grouped subheadings built from the caller's texts, and a closing subheading with labels and list
' buttons. The panel calls come in fixed brackets: Deactivate before and Activate after an inset
' control, and StoreState or PushState before a detour with RestoreStored or PopState to return.
' EntryScope and ControlIds follow the same rule of replacing zero with a default.
Partial Module LabelLayout

    ''' <summary>
    ''' Because ids is a structure passed ByVal, the defaults and keys filled in here stay in this
    ''' copy and never reach the caller. texts and panel are ByRef, so the written strings and the
    ''' panel's final state do reach the caller. Every index read from ids must lie inside texts, or
    ''' the assignment throws IndexOutOfRangeException. If two fields hold the same value, the later
    ''' control's text overwrites the earlier one.
    ''' </summary>
    Sub BuildPage(ByVal groupOneText As String, ByVal groupTwoText As String, ByVal keyValue As Integer, ByVal ids As PageControlIds, ByRef texts As String(), ByRef panel As PanelState, Optional ByVal width As Integer = 150, Optional ByVal offset As Integer = 0)
        ids.ApplyDefaults()
        ' Keys are filled after the defaults and before any caption uses them; with keyValue 7 and
        ' a fresh ids, PrimaryKey1 to PrimaryKey5 all become 7, so the list-button captions below
        ' end in 7.
        ids.InitPrimaryKeys(keyValue)
        ' Opens the first section; the second section's Add reuses width and offset, and width
        ' also sizes the closing list buttons.
        panel.Add(140, width, offset)
        texts(ids.DefaultSetting01) = panel.BuildHeading(StringTable.Lookup(321233))
        texts(ids.DefaultSetting03) = panel.BuildSubHeading(groupOneText)
        ' The last argument joins the integer index of the list button built next with a looked-up
        ' string, so the check box refers to that button by its slot; if DefaultSetting21 held 12,
        ' the argument would be "12" followed by that text.
        texts(ids.DefaultSetting15) = panel.AddCheckBox(StringTable.Lookup(321250), 1, 1033, ids.DefaultSetting21 & StringTable.Lookup(320198))
        ' The left position is Indent plus 23, read at call time, so it follows whatever indent
        ' the panel has at this point.
        texts(ids.DefaultSetting21) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321269), StringTable.Lookup(321292), 173, panel.Indent + 23, 47)
        texts(ids.ApplyIndex) = panel.ScatterPlotButton()
        ' Deactivate, StoreState, the inset check box, Activate and RestoreStored form one
        ' bracket; the state stored just before the check box is what RestoreStored returns to, so
        ' the next subheading starts from there.
        panel.Deactivate()
        panel.StoreState()
        texts(ids.CancelIndex) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
        panel.Activate()
        panel.RestoreStored()
        ' The second group repeats the first group's four controls with its own slots; only the
        ' subheading text and the indices differ.
        texts(ids.DefaultSetting07) = panel.BuildSubHeading(groupTwoText)
        texts(ids.DefaultSetting18) = panel.AddCheckBox(StringTable.Lookup(321250), 1, 1033, ids.DefaultSetting24 & StringTable.Lookup(320198))
        texts(ids.DefaultSetting24) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321269), StringTable.Lookup(321292), 173, panel.Indent + 23, 47)
        texts(ids.DefaultSetting38) = panel.ScatterPlotButton()
        panel.Deactivate()
        panel.StoreState()
        texts(ids.DefaultSetting39) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
        panel.Activate()
        panel.RestoreStored()
        texts(ids.DefaultSetting09) = panel.BuildSubHeading(StringTable.Lookup(321322))
        texts(ids.DefaultSetting11) = panel.AddLabel(StringTable.Lookup(321375))
        ' The second label is placed at Indent plus Margin minus 3 while the panel is deactivated,
        ' and Activate is called again before the list buttons.
        panel.Deactivate()
        texts(ids.DefaultSetting13) = panel.AddLabel(StringTable.Lookup(321412), panel.Indent + panel.Margin - 3)
        panel.Activate()
        ' The caption is the looked-up text followed by PrimaryKey1, which & converts to text, so
        ' the key set by InitPrimaryKeys becomes part of the caption; these buttons take the full
        ' width passed in.
        texts(ids.DefaultSetting27) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321455) & ids.PrimaryKey1, StringTable.Lookup(321470), width)
        texts(ids.DefaultSetting28) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321511) & ids.PrimaryKey2, StringTable.Lookup(321526), width)
        ' Opens the second section with the same width and offset as the first.
        panel.Add(140, width, offset)
        texts(ids.DefaultSetting02) = panel.BuildHeading(StringTable.Lookup(321541))
        texts(ids.DefaultSetting04) = panel.BuildSubHeading(groupOneText)
        ' PushState saves the position before the left column, so that PopState can bring the
        ' panel back to it for the right column at offset 330.
        panel.PushState()
        texts(ids.DefaultSetting16) = panel.AddCheckBox(StringTable.Lookup(321558), 1, 1033, ids.DefaultSetting22 & StringTable.Lookup(320198))
        texts(ids.DefaultSetting22) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321581), StringTable.Lookup(321292), 173, panel.Indent + 23, 47)
        texts(ids.DefaultSetting34) = panel.ScatterPlot3DButton(PlotEnums.PlotSubTypes.Standard)
        panel.Deactivate()
        ' This is the only StoreState in the group, because the right column's inset check box has
        ' none; the RestoreStored that ends the group therefore returns to the state stored here.
        panel.StoreState()
        texts(ids.DefaultSetting35) = panel.AddCheckBox(StringTable.Lookup(321604), 0, 3045, 166)
        panel.Activate()
        panel.PopState()
        ' Moves the following controls to 330; together with width 215 instead of 173 and
        ' positions based on Indent, this forms the right-hand column.
        panel.SetControlOffset(330)
        texts(ids.DefaultSetting17) = panel.AddCheckBox(StringTable.Lookup(321637), 1, 1033, ids.DefaultSetting23 & StringTable.Lookup(320198))
        texts(ids.DefaultSetting23) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321684), StringTable.Lookup(321292), 215, panel.Indent + 23, 47)
        ' This overload takes an explicit left position, Indent plus 26, while the left column's
        ' call passes only the subtype.
        texts(ids.DefaultSetting36) = panel.ScatterPlot3DButton(panel.Indent + 26, PlotEnums.PlotSubTypes.Grouped)
        panel.Deactivate()
        ' Placed at Indent plus 132 instead of the fixed 166 used in the left column.
        texts(ids.DefaultSetting37) = panel.AddCheckBox(StringTable.Lookup(321604), 0, 3045, panel.Indent + 132)
        panel.Activate()
        panel.RestoreStored()
        texts(ids.DefaultSetting08) = panel.BuildSubHeading(groupTwoText)
        ' Same left/right bracket as the first group, using the DefaultSetting19, 25, 40 and 41
        ' slots on the left and 20, 26, 42 and 43 on the right.
        panel.PushState()
        texts(ids.DefaultSetting19) = panel.AddCheckBox(StringTable.Lookup(321558), 1, 1033, ids.DefaultSetting25 & StringTable.Lookup(320198))
        texts(ids.DefaultSetting25) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321581), StringTable.Lookup(321292), 173, panel.Indent + 23, 47)
        texts(ids.DefaultSetting40) = panel.ScatterPlot3DButton(PlotEnums.PlotSubTypes.Standard)
        panel.Deactivate()
        panel.StoreState()
        texts(ids.DefaultSetting41) = panel.AddCheckBox(StringTable.Lookup(321604), 0, 3045, 166)
        panel.Activate()
        panel.PopState()
        panel.SetControlOffset(330)
        texts(ids.DefaultSetting20) = panel.AddCheckBox(StringTable.Lookup(321637), 1, 1033, ids.DefaultSetting26 & StringTable.Lookup(320198))
        texts(ids.DefaultSetting26) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321684), StringTable.Lookup(321292), 215, panel.Indent + 23, 47)
        texts(ids.DefaultSetting42) = panel.ScatterPlot3DButton(panel.Indent + 26, PlotEnums.PlotSubTypes.Grouped)
        panel.Deactivate()
        texts(ids.DefaultSetting43) = panel.AddCheckBox(StringTable.Lookup(321604), 0, 3045, panel.Indent + 132)
        panel.Activate()
        panel.RestoreStored()
        texts(ids.DefaultSetting10) = panel.BuildSubHeading(StringTable.Lookup(321322))
        texts(ids.DefaultSetting12) = panel.AddLabel(StringTable.Lookup(321375))
        panel.Deactivate()
        texts(ids.DefaultSetting14) = panel.AddLabel(StringTable.Lookup(321412), panel.Indent + panel.Margin - 3)
        panel.Activate()
        ' This section has three list buttons where the first had two, keyed by PrimaryKey3 to
        ' PrimaryKey5.
        texts(ids.DefaultSetting29) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321707) & ids.PrimaryKey3, StringTable.Lookup(321470), width)
        texts(ids.DefaultSetting30) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321722) & ids.PrimaryKey4, StringTable.Lookup(321737), width)
        texts(ids.DefaultSetting31) = panel.AddButton2(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(321768) & ids.PrimaryKey5, StringTable.Lookup(321526), width)
        ' This final RestoreStored returns the panel to the state stored during the last group,
        ' and that state reaches the caller through the ByRef panel.
        panel.RestoreStored()
    End Sub

    ''' <summary>
    ''' Eight slot fields whose default equals the number in their name; a zero field counts as
    ''' unset.
    ''' </summary>
    Public Structure EntryScope
        Dim Slot102 As Integer
        Dim Slot103 As Integer
        Dim Slot104 As Integer
        Dim Slot105 As Integer
        Dim Slot106 As Integer
        Dim Slot107 As Integer
        Dim Slot108 As Integer
        Dim Slot109 As Integer

        ''' <summary>
        ''' Only zero fields are replaced, so set values survive and a second call changes nothing;
        ''' a field can therefore never stay 0: Slot104 = 0 becomes 104, while Slot104 = 9 stays 9.
        ''' </summary>
        Public Sub ApplyDefaults()
            If Me.Slot102 = 0 Then Me.Slot102 = 102
            If Me.Slot103 = 0 Then Me.Slot103 = 103
            If Me.Slot104 = 0 Then Me.Slot104 = 104
            If Me.Slot105 = 0 Then Me.Slot105 = 105
            If Me.Slot106 = 0 Then Me.Slot106 = 106
            If Me.Slot107 = 0 Then Me.Slot107 = 107
            If Me.Slot108 = 0 Then Me.Slot108 = 108
            If Me.Slot109 = 0 Then Me.Slot109 = 109
        End Sub
    End Structure

    ''' <summary>
    ''' Five key fields filled from one shared value and 27 slot fields with defaults matching their
    ''' names, plus the nested LabelStyle enum.
    ''' </summary>
    Public Structure ControlIds
        Dim PrimaryKey1 As Integer
        Dim PrimaryKey2 As Integer
        Dim PrimaryKey3 As Integer
        Dim PrimaryKey4 As Integer
        Dim PrimaryKey5 As Integer
        Dim Slot80 As Integer
        Dim Slot81 As Integer
        Dim Slot82 As Integer
        Dim Slot83 As Integer
        Dim Slot15 As Integer
        Dim Slot27 As Integer
        Dim Slot60 As Integer
        Dim Slot61 As Integer
        Dim Slot12 As Integer
        Dim Slot50 As Integer
        Dim Slot51 As Integer
        Dim Slot70 As Integer
        Dim Slot71 As Integer
        Dim Slot72 As Integer
        Dim Slot23 As Integer
        Dim Slot24 As Integer
        Dim Slot62 As Integer
        Dim Slot63 As Integer
        Dim Slot64 As Integer
        Dim Slot17 As Integer
        Dim Slot25 As Integer
        Dim Slot52 As Integer
        Dim Slot53 As Integer
        Dim Slot54 As Integer
        Dim Slot55 As Integer
        Dim Slot101 As Integer
        Dim Slot100 As Integer

        ''' <summary>
        ''' Gives every key still at zero the same value and leaves nonzero keys alone;
        ''' InitPrimaryKeys(7) with PrimaryKey3 = 4 yields 7, 7, 4, 7, 7. Passing 0 leaves unset
        ''' keys at zero, so a later call can still fill them.
        ''' </summary>
        Public Sub InitPrimaryKeys(ByVal value As Integer)
            If Me.PrimaryKey1 = 0 Then Me.PrimaryKey1 = value
            If Me.PrimaryKey2 = 0 Then Me.PrimaryKey2 = value
            If Me.PrimaryKey3 = 0 Then Me.PrimaryKey3 = value
            If Me.PrimaryKey4 = 0 Then Me.PrimaryKey4 = value
            If Me.PrimaryKey5 = 0 Then Me.PrimaryKey5 = value
        End Sub

        ''' <summary>
        ''' Slot101 is declared before Slot100, but each default is assigned by name, so declaration
        ''' order does not affect the values.
        ''' </summary>
        Public Sub ApplyDefaults()
            If Me.Slot80 = 0 Then Me.Slot80 = 80
            If Me.Slot81 = 0 Then Me.Slot81 = 81
            If Me.Slot82 = 0 Then Me.Slot82 = 82
            If Me.Slot83 = 0 Then Me.Slot83 = 83
            If Me.Slot15 = 0 Then Me.Slot15 = 15
            If Me.Slot27 = 0 Then Me.Slot27 = 27
            If Me.Slot60 = 0 Then Me.Slot60 = 60
            If Me.Slot61 = 0 Then Me.Slot61 = 61
            If Me.Slot12 = 0 Then Me.Slot12 = 12
            If Me.Slot50 = 0 Then Me.Slot50 = 50
            If Me.Slot51 = 0 Then Me.Slot51 = 51
            If Me.Slot70 = 0 Then Me.Slot70 = 70
            If Me.Slot71 = 0 Then Me.Slot71 = 71
            If Me.Slot72 = 0 Then Me.Slot72 = 72
            If Me.Slot23 = 0 Then Me.Slot23 = 23
            If Me.Slot24 = 0 Then Me.Slot24 = 24
            If Me.Slot62 = 0 Then Me.Slot62 = 62
            If Me.Slot63 = 0 Then Me.Slot63 = 63
            If Me.Slot64 = 0 Then Me.Slot64 = 64
            If Me.Slot17 = 0 Then Me.Slot17 = 17
            If Me.Slot25 = 0 Then Me.Slot25 = 25
            If Me.Slot52 = 0 Then Me.Slot52 = 52
            If Me.Slot53 = 0 Then Me.Slot53 = 53
            If Me.Slot54 = 0 Then Me.Slot54 = 54
            If Me.Slot55 = 0 Then Me.Slot55 = 55
            If Me.Slot100 = 0 Then Me.Slot100 = 100
            If Me.Slot101 = 0 Then Me.Slot101 = 101
        End Sub

        ''' <summary>
        ''' Members have no explicit values, so they run from 0 for Initial to 6 for Compact;
        ''' inserting a member shifts every later value.
        ''' </summary>
        Public Enum LabelStyle As Integer
            Initial
            Setup
            Review
            Confirm
            Finish
            Cancel
            Compact
        End Enum
    End Structure

    Partial Public Structure PageControlIds
        ''' <summary>
        ''' BuildPage appends PrimaryKey1 to PrimaryKey5 to the captions of its list buttons.
        ''' </summary>
        Dim PrimaryKey1 As Integer
        Dim PrimaryKey2 As Integer
        Dim PrimaryKey3 As Integer
        Dim PrimaryKey4 As Integer
        Dim PrimaryKey5 As Integer
        ''' <summary>
        ''' Each DefaultSetting, ApplyIndex and CancelIndex field is the index in texts where
        ''' BuildPage stores the text of one control.
        ''' </summary>
        Dim DefaultSetting01 As Integer
        Dim DefaultSetting02 As Integer
        Dim DefaultSetting03 As Integer
        Dim DefaultSetting04 As Integer
        Dim DefaultSetting05 As Integer
        Dim DefaultSetting06 As Integer
        Dim DefaultSetting07 As Integer
        Dim DefaultSetting08 As Integer
        Dim DefaultSetting09 As Integer
        Dim DefaultSetting10 As Integer
        Dim DefaultSetting11 As Integer
        Dim DefaultSetting12 As Integer
        Dim DefaultSetting13 As Integer
        Dim DefaultSetting14 As Integer
        Dim DefaultSetting15 As Integer
        Dim DefaultSetting16 As Integer
        Dim DefaultSetting17 As Integer
        Dim DefaultSetting18 As Integer
        Dim DefaultSetting19 As Integer
        Dim DefaultSetting20 As Integer
        Dim DefaultSetting21 As Integer
        Dim DefaultSetting22 As Integer
        Dim DefaultSetting23 As Integer
        Dim DefaultSetting24 As Integer
        Dim DefaultSetting25 As Integer
        Dim DefaultSetting26 As Integer
        Dim DefaultSetting27 As Integer
        Dim DefaultSetting28 As Integer
        Dim DefaultSetting29 As Integer
        Dim DefaultSetting30 As Integer
        Dim DefaultSetting31 As Integer
        Dim ApplyIndex As Integer
        Dim CancelIndex As Integer
        Dim DefaultSetting34 As Integer
        Dim DefaultSetting35 As Integer
        Dim DefaultSetting36 As Integer
        Dim DefaultSetting37 As Integer
        Dim DefaultSetting38 As Integer
        Dim DefaultSetting39 As Integer
        Dim DefaultSetting40 As Integer
        Dim DefaultSetting41 As Integer
        Dim DefaultSetting42 As Integer
        Dim DefaultSetting43 As Integer

        ''' <summary>
        ''' Same fill-if-zero rule as ControlIds.InitPrimaryKeys; BuildPage calls it with keyValue
        ''' right after ApplyDefaults.
        ''' </summary>
        Public Sub InitPrimaryKeys(ByVal value As Integer)
            If Me.PrimaryKey1 = 0 Then Me.PrimaryKey1 = value
            If Me.PrimaryKey2 = 0 Then Me.PrimaryKey2 = value
            If Me.PrimaryKey3 = 0 Then Me.PrimaryKey3 = value
            If Me.PrimaryKey4 = 0 Then Me.PrimaryKey4 = value
            If Me.PrimaryKey5 = 0 Then Me.PrimaryKey5 = value
        End Sub
    End Structure

End Module
