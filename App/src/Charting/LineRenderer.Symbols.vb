' Edits, looks up and converts the symbols of a chart's symbol groups. Two dialog routines hand a
' copy of the selected group's symbol to the shared symbol form. On return they either store the
' edited copy and redraw the caller's button image, or put the groups back as they were. The
' lookup functions resolve one symbol from a group set by its FormatSource: a group-format entry,
' the base entry 0, or a per-group entry found through GetGroupIndex. Some variants take the fill
' from a second set of groups, each keeps the text of the resolved group entry, and ToFillGroups
' derives a fill group set from symbol groups.
Imports Charting.ChartStructures

Namespace Charting
Partial Module LineRenderer

    Friend Sub EditSymbolWithFill(ByVal title As String, ByRef symbolButton As Button, ByRef symbolGroups As SymbolGroupsStructure, ByVal groupName As String, ByVal fillGroups As FillGroupsStructure, ByVal groupsAvailable As Boolean, ByVal formType As Integer)

        ' A copy of the whole group set, taken before the dialog opens and restored at the end if
        ' the dialog is not accepted; because symbolGroups is ByRef, the restore reaches the
        ' caller.
        Dim originalGroups As SymbolGroupsStructure = symbolGroups.Clone

        ' Uses the project's default form instance; because it is disposed at the end, the next
        ' access through My.Forms creates a new form rather than reusing this one.
        Dim symbolForm As BRAVATRO.Symbol3DFrm = My.Forms.Symbol3DFrm
        symbolForm.Height = 600
        symbolForm.Width = 450
        ' The fixed size is set first and scaling follows, so setting the size after this call
        ' would overwrite whatever the scaler applied.
        DpiScaler.ScaleForm(My.Forms.Symbol3DFrm, True)
        symbolForm.Text = title
        symbolForm._groupName = groupName
        ' The form is given clones of the selected group's symbol and of the fill groups, so edits
        ' made in the form land on copies rather than on the caller's entries.
        symbolForm._symbolSettings = symbolGroups.Group(symbolGroups.Grp).Clone
        symbolForm._fillGroups = fillGroups.Clone
        symbolForm._groupsAvailable = groupsAvailable
        symbolForm._formType = formType
        ' Grp is passed as stored, not through GetGroupIndex, and the same raw Grp picks the entry
        ' written back after the dialog.
        symbolForm._symbolIndex = symbolGroups.Grp

        symbolForm.ShowDialog()
        ' A _loadingFlag left False is taken as acceptance; any other value discards the edit.
        If symbolForm._loadingFlag = False Then
            ' The edited settings are stored as a clone, taken before the form is disposed.
            symbolGroups.Group(symbolGroups.Grp) = symbolForm._symbolSettings.Clone
            ' The image is drawn from GetCurrentSymbol, so it follows FormatSource: with a Group
            ' or SingleBase source the button can show a different entry than the one just
            ' written.
            AxisRangeCalculator.DrawSymbolImage(3, GetCurrentSymbol(symbolGroups), symbolButton.Image)
        Else
            symbolGroups = originalGroups.Clone
        End If
        symbolForm.Dispose()
        symbolForm = Nothing

    End Sub

    ''' <summary>
    ''' Same dialog flow as EditSymbolWithFill, but the form is given no group name, fill groups or
    ''' availability flag, so those keep whatever values the form instance has.
    ''' </summary>
    Friend Sub EditSymbol(ByVal title As String, ByRef symbolButton As Button, ByRef symbolGroups As SymbolGroupsStructure, ByVal formType As Integer)

        Dim originalGroups As SymbolGroupsStructure = symbolGroups.Clone

        Dim symbolForm As BRAVATRO.Symbol3DFrm = My.Forms.Symbol3DFrm
        symbolForm.Height = 600
        symbolForm.Width = 450
        DpiScaler.ScaleForm(My.Forms.Symbol3DFrm, True)
        symbolForm.Text = title
        symbolForm._symbolSettings = symbolGroups.Group(symbolGroups.Grp).Clone
        symbolForm._formType = formType
        symbolForm._symbolIndex = symbolGroups.Grp

        symbolForm.ShowDialog()
        If symbolForm._loadingFlag = False Then
            symbolGroups.Group(symbolGroups.Grp) = symbolForm._symbolSettings.Clone
            AxisRangeCalculator.DrawSymbolImage(3, GetCurrentSymbol(symbolGroups), symbolButton.Image)
        Else
            symbolGroups = originalGroups.Clone
        End If
        symbolForm.Dispose()
        symbolForm = Nothing

    End Sub

    Friend Sub ApplyPresetSymbol(ByVal presetIndex As Integer, ByRef symbol As SymbolStructure)

        ' Presets are numbered 1 to 110 across three tables, and each range is shifted by the
        ' counts of the tables before it; with a Row1Count of 70, preset 75 reads Row2(5). Numbers
        ' outside 1 to 110 leave symbol as it was and skip PushSymbol.
        Select Case presetIndex
            Case 1 To 70
                symbol = Tolerances.LayoutConstants.Row1(presetIndex).Clone
                ColorConversion.PushSymbol(symbol)
            Case 71 To 90
                symbol = Tolerances.LayoutConstants.Row2(presetIndex - Tolerances.LayoutConstants.Row1Count).Clone
                ColorConversion.PushSymbol(symbol)
            Case 91 To 110
                ' Both earlier counts are subtracted; with counts of 70 and 20, preset 91 reads
                ' Row3(1).
                symbol = Tolerances.LayoutConstants.Row3(presetIndex - Tolerances.LayoutConstants.Row1Count - Tolerances.LayoutConstants.Row2Count).Clone
                ColorConversion.PushSymbol(symbol)
        End Select

    End Sub

    ''' <summary>
    ''' The single-base counterpart of ApplyPresetSymbol: presets 1 to ButtonTable.Row1Count are the
    ''' fill presets of the wide drop-down (ChartHelpers.ConfigureWideSplitButton); any other
    ''' number leaves symbol unchanged.
    ''' </summary>
    Friend Sub InitializeSymbolProperties(ByVal presetIndex As Integer, ByRef symbol As SymbolStructure)
        If presetIndex >= 1 And presetIndex <= Tolerances.ButtonTable.Row1Count Then
            symbol = Tolerances.ButtonTable.Row1(presetIndex).Clone
        End If
    End Sub

    Friend Function GetSymbolFromLineGroups(ByVal symbolGroups As SymbolGroupsStructure, ByVal lineGroups As LineGroupsStructure) As SymbolStructure

        ' groupIndex wraps Grp onto groups 1 to NumGroups; it selects both the per-group entry and
        ' the source of the text below.
        Dim groupIndex As Integer = GetGroupIndex(symbolGroups.Grp, symbolGroups.NumGroups)
        Dim symbol As SymbolStructure
        ' For a Group source the symbol comes from the group-format entry at GroupTypeCount, and
        ' only its fill comes from the line groups: per group when those are Multiple, from their
        ' base entry otherwise.
        Select Case symbolGroups.FormatSource
            Case BRAVATRO.Enums._ObjectFormatSource.Group
                symbol = symbolGroups.Group(Tolerances.GroupTypeCount).Clone
                If lineGroups.FormatSource = BRAVATRO.Enums._ObjectFormatSource.Multiple Then
                    symbol.Fill = lineGroups.Group(groupIndex).Fill.Clone
                Else
                    symbol.Fill = lineGroups.Group(0).Fill.Clone
                End If
            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                symbol = symbolGroups.Group(0).Clone
            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                ' Multiple takes the wrapped group's entry directly, without the Clone used by the
                ' other two branches.
                symbol = symbolGroups.Group(groupIndex)
        End Select
        ' The text always comes from the wrapped group's own entry, whatever source supplied the
        ' rest, so each group's own text is kept.
        symbol.Text = symbolGroups.Group(groupIndex).Text
        Return symbol

    End Function

    ''' <summary>
    ''' Same resolution as GetSymbolFromLineGroups, except that the fill for a Group source comes
    ''' from another symbol group set instead of line groups.
    ''' </summary>
    Friend Function GetSymbolFromGroups(ByVal symbolGroups As SymbolGroupsStructure, ByVal fillSourceGroups As SymbolGroupsStructure) As SymbolStructure

        Dim groupIndex As Integer = GetGroupIndex(symbolGroups.Grp, symbolGroups.NumGroups)
        Dim symbol As SymbolStructure
        Select Case symbolGroups.FormatSource
            Case BRAVATRO.Enums._ObjectFormatSource.Group
                symbol = symbolGroups.Group(Tolerances.GroupTypeCount).Clone
                If fillSourceGroups.FormatSource = BRAVATRO.Enums._ObjectFormatSource.Multiple Then
                    symbol.Fill = fillSourceGroups.Group(groupIndex).Fill.Clone
                Else
                    symbol.Fill = fillSourceGroups.Group(0).Fill.Clone
                End If
            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                symbol = symbolGroups.Group(0).Clone
            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                symbol = symbolGroups.Group(groupIndex)
        End Select
        symbol.Text = symbolGroups.Group(groupIndex).Text
        Return symbol

    End Function

    ''' <summary>
    ''' For a Group source the fill is chosen in two steps: fillGroups.FormatSource decides first,
    ''' and only when that is itself Group does groupFillGroups supply the fill, per group or from
    ''' its base entry.
    ''' </summary>
    Friend Function GetSymbolWithFills(ByVal symbolGroups As SymbolGroupsStructure, ByVal fillGroups As FillGroupsStructure, ByVal groupFillGroups As FillGroupsStructure) As SymbolStructure

        Dim groupIndex As Integer = GetGroupIndex(symbolGroups.Grp, symbolGroups.NumGroups)
        Dim symbol As SymbolStructure
        Select Case symbolGroups.FormatSource
            Case BRAVATRO.Enums._ObjectFormatSource.Group
                symbol = symbolGroups.Group(Tolerances.GroupTypeCount).Clone
                Select Case fillGroups.FormatSource
                    Case BRAVATRO.Enums._ObjectFormatSource.Group
                        If groupFillGroups.FormatSource = BRAVATRO.Enums._ObjectFormatSource.Multiple Then
                            symbol.Fill = groupFillGroups.Group(groupIndex).Fill
                        Else
                            symbol.Fill = groupFillGroups.Group(0).Fill
                        End If
                    Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                        symbol.Fill = fillGroups.Group(0).Fill
                    Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                        symbol.Fill = fillGroups.Group(groupIndex).Fill
                End Select
            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                symbol = symbolGroups.Group(0).Clone
            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                symbol = symbolGroups.Group(groupIndex)
        End Select
        symbol.Text = symbolGroups.Group(groupIndex).Text
        Return symbol

    End Function

    ''' <summary>
    ''' Like GetSymbolFromGroups, but the fill for a Group source comes from a fill group set.
    ''' </summary>
    Friend Function GetSymbolWithFill(ByVal symbolGroups As SymbolGroupsStructure, ByVal fillGroups As FillGroupsStructure) As SymbolStructure

        Dim groupIndex As Integer = GetGroupIndex(symbolGroups.Grp, symbolGroups.NumGroups)
        Dim symbol As SymbolStructure
        Select Case symbolGroups.FormatSource
            Case BRAVATRO.Enums._ObjectFormatSource.Group
                symbol = symbolGroups.Group(Tolerances.GroupTypeCount).Clone
                If fillGroups.FormatSource = BRAVATRO.Enums._ObjectFormatSource.Multiple Then
                    symbol.Fill = fillGroups.Group(groupIndex).Fill.Clone
                Else
                    symbol.Fill = fillGroups.Group(0).Fill.Clone
                End If
            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                symbol = symbolGroups.Group(0).Clone
            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                symbol = symbolGroups.Group(groupIndex)
        End Select
        symbol.Text = symbolGroups.Group(groupIndex).Text
        Return symbol

    End Function

    ''' <summary>
    ''' The group whose format group number grp takes: groups 1 to numGroups in turn (group numGroups + 1 takes
    ''' group 1's format); 0, the base format, and numbers with no groups stay as they are.
    ''' </summary>
    Friend Function GetGroupIndex(ByVal grp As Integer, ByVal numGroups As Integer) As Integer
        ' Worked example: grp 5 with 3 groups gives ((5 - 1) Mod 3) + 1 = 2, and grp 3 stays 3; a
        ' count of 0 returns grp unchanged, so no division by zero occurs.
        If grp < 1 Or numGroups < 1 Then Return grp
        Return ((grp - 1) Mod numGroups) + 1
    End Function

    Friend Function GetCurrentSymbol(ByVal symbolGroups As SymbolGroupsStructure) As SymbolStructure

        ' Same resolution as the fill variants but without any fill override: a Group source reads
        ' the entry at GroupTypeCount exactly as stored.
        Dim groupIndex As Integer = GetGroupIndex(symbolGroups.Grp, symbolGroups.NumGroups)
        Dim symbol As SymbolStructure
        Select Case symbolGroups.FormatSource
            Case BRAVATRO.Enums._ObjectFormatSource.Group
                symbol = symbolGroups.Group(Tolerances.GroupTypeCount).Clone
            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                symbol = symbolGroups.Group(0).Clone
            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                symbol = symbolGroups.Group(groupIndex)
        End Select
        symbol.Text = symbolGroups.Group(groupIndex).Text
        Return symbol

    End Function

    ''' <summary>The symbol of group groupIndex of the symbol groups (see the overload without a group).</summary>
    Friend Function GetCurrentSymbol(ByVal groupIndex As Integer, ByVal symbolGroups As SymbolGroupsStructure) As SymbolStructure
        ' Grp is set on the parameter and then wrapped by the other overload, so groupIndex 5 with
        ' 3 groups and a Multiple source resolves to group 2.
        symbolGroups.Grp = groupIndex
        Return GetCurrentSymbol(symbolGroups)
    End Function

    ''' <summary>
    ''' The symbol a symbol dialog shows for group groupIndex: a copy of the edited symbol, so that
    ''' drawing it leaves the edit unchanged.
    ''' </summary>
    Friend Function GetDisplaySymbol(ByVal groupIndex As Integer, ByVal symbol As SymbolStructure) As SymbolStructure
        Return CType(symbol.Clone, SymbolStructure)
    End Function

    ''' <summary>Sets symbol to the defaults of the given shape in the given colour (SymbolStructure.Initialize).</summary>
    Friend Sub InitializeSymbol(ByRef symbol As SymbolStructure, ByVal shape As BRAVATRO.Enums._SymbolShapes, ByVal color As Color)
        symbol.Initialize(CInt(shape), color)
    End Sub

    Friend Function ToFillGroups(ByVal symbolGroups As SymbolGroupsStructure) As FillGroupsStructure

        ' FormatSource and NumGroups are carried over, so lookups on the result pick the base or
        ' per-group entry by the same rules as on the symbol groups.
        Dim fillGroups As FillGroupsStructure
        fillGroups.NumGroups = symbolGroups.NumGroups
        fillGroups.FormatSource = symbolGroups.FormatSource
        ' ReDim with NumGroups as the upper bound gives NumGroups + 1 entries, index 0 being the
        ' base; with 3 groups the set holds entries 0 to 3.
        ReDim fillGroups.Group(symbolGroups.NumGroups)
        Dim groupNumber As Integer
        For groupNumber = 0 To symbolGroups.NumGroups
            ' Only entries 0 to NumGroups are copied; each fill is cloned, and the symbol's
            ' FillTransparency becomes the fill entry's Transparency.
            fillGroups.Group(groupNumber).Fill = symbolGroups.Group(groupNumber).Fill.Clone
            fillGroups.Group(groupNumber).Transparency = symbolGroups.Group(groupNumber).FillTransparency
        Next groupNumber
        Return fillGroups

    End Function

End Module
End Namespace
