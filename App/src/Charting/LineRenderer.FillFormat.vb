' Shows the fill editing dialogs and copies their results back into the caller's fill structures.
' It also applies change-all fill settings to groups 1 to ReportSettings.NumGroups, works out
' which fill a chart element should use, and draws a symbol when its point falls inside the axis
' bounds. Each dialog helper follows the same order: clone the incoming value as a fallback, give
' the dialog clones, show it modally, then use the dialog's cancel flag to take either the edited
' clone or the fallback, and finally dispose the form. ShowFillDefaultsDialog stores its result in
' the shared ReportSettings.FillChangeAll and passes it to ApplyFillChangeAll. When the
' GetFillFormat overloads find the fill groups deferring to Group, they fall through a chain of
' line or symbol group structures to find the fill.
Imports RENLEVO1
Imports BRAVATRO
Imports BRAVATRO.Enums
Imports Charting.ChartStructures

Namespace Charting
Partial Module LineRenderer
#Region "LineChanges"

    ''' <summary>
    ''' Draws the symbol only when the point lies inside the bounds taken from meta.AxisLoc. Points
    ''' outside are skipped silently, and nothing tells the caller which outcome happened.
    ''' </summary>
    Friend Sub HitTestSymbol(ByVal symbol As SymbolStructure, ByVal xValue As Single, ByVal yValue As Single, ByRef meta As MetaType, ByRef gr As Graphics)

        Dim lx As Single, ly As Single
        Dim lowx As Integer
        Dim highx As Integer
        Dim lowy As Integer
        Dim highy As Integer

        ' CInt rounds the axis locations to whole numbers (an AxisLoc of 40.6 becomes 41). The
        ' checks below are inclusive, so a point exactly on a rounded edge is drawn.
        lowy = CInt(meta.AxisLoc(meta.LoVert))
        highy = CInt(meta.AxisLoc(meta.HiVert))
        lowx = CInt(meta.AxisLoc(meta.LoHort))
        highx = CInt(meta.AxisLoc(meta.HiHort))
        ' On a rotated chart the two values trade places, so they are swapped before the bounds
        ' test and before DrawSymbol receives them.
        If meta.Rotated = True Then
            lx = yValue
            ly = xValue
        Else
            lx = xValue
            ly = yValue
        End If
        ' ly is tested against the HiHort and LoHort locations, with HiHort as the lower limit,
        ' and lx against LoVert and HiVert. For example, with HiHort 20, LoHort 300, LoVert 50 and
        ' HiVert 400, the point (lx 100, ly 150) is drawn and (lx 100, ly 310) is not.
        If ly >= highx And ly <= lowx Then
            If lx >= lowy And lx <= highy Then
                DrawSymbol(symbol, lx, ly, gr)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lets the user edit fillGroups in a modal dialog. fillGroups is ByRef and is reassigned in
    ''' both outcomes: to a clone of the edited groups, or to a clone of the value it had on entry.
    ''' </summary>
    Friend Sub ShowFillFormatDialog(ByVal title As String, ByRef fillGroups As FillGroupsStructure, ByVal allowTransparent As Boolean, ByVal initialFill As String, ByVal sourceType As _SourceType, ByVal changeGroups As FillGroupsStructure, ByVal formType As Integer, Optional ByVal showTransparency As Boolean = False)

        Dim holdfillgrp As FillGroupsStructure
        Dim frmFillFormat As FillFormatFrm

        frmFillFormat = AppContext.ChartFormFactory.CreateFillFormatForm()
        ' This fallback is taken before the dialog is shown, and fillGroups is reset to it when
        ' the dialog is cancelled.
        holdfillgrp = fillGroups.Clone
        frmFillFormat.SourceType = sourceType
        frmFillFormat.AllowTransparent = allowTransparent
        frmFillFormat.FormTitle = title
        frmFillFormat.InitialFill = initialFill
        frmFillFormat.InitialGroups = fillGroups.Clone
        frmFillFormat.ChangeGroups = changeGroups.Clone
        frmFillFormat.ShowTransparency = showTransparency
        frmFillFormat.FormType = formType
        frmFillFormat.ShowDialog()
        ' The Cancelled flag decides the outcome, not the DialogResult. On accept, the result is read back from
        ' InitialGroups, which the dialog edits in place.
        If frmFillFormat.Cancelled = False Then
            fillGroups = frmFillFormat.InitialGroups.Clone
        Else
            fillGroups = holdfillgrp.Clone
        End If
        ' The result is cloned out of the form before it is disposed, and the form is disposed on
        ' accept and cancel alike.
        frmFillFormat.Dispose()
        frmFillFormat = Nothing

    End Sub

    ''' <summary>
    ''' A fixed variant of ShowFillFormatDialog for choosing fill sources. The source type is always
    ''' Fills, transparency is neither allowed nor shown, the starting fill is empty, the change
    ''' groups are a new empty structure and multiple selection is enabled.
    ''' </summary>
    Friend Sub ShowFillSourceDialog(ByVal title As String, ByRef fillGroups As FillGroupsStructure, ByVal formType As Integer)

        Dim fillgrp As FillGroupsStructure
        Dim frmFillFormat As FillFormatFrm = AppContext.ChartFormFactory.CreateFillFormatForm()

        fillgrp = fillGroups.Clone
        frmFillFormat.SourceType = _SourceType.Fills
        frmFillFormat.AllowTransparent = False
        frmFillFormat.FormTitle = title
        frmFillFormat.InitialFill = ""
        frmFillFormat.InitialGroups = fillGroups.Clone
        frmFillFormat.ChangeGroups = New FillGroupsStructure
        frmFillFormat.ShowTransparency = False
        frmFillFormat.AllowMultiple = True
        frmFillFormat.FormType = formType
        frmFillFormat.ShowDialog()
        If frmFillFormat.Cancelled = False Then
            fillGroups = frmFillFormat.InitialGroups.Clone
        Else
            fillGroups = fillgrp.Clone
        End If
        frmFillFormat.Dispose()
        frmFillFormat = Nothing

    End Sub

    ''' <summary>
    ''' Edits the change-all fill defaults and, on accept, applies them to fillGroups and refreshes
    ''' the per-group controls. buttons and transparencyBoxes are read at indexes 1 to
    ''' ReportSettings.NumGroups, so each array needs at least NumGroups + 1 elements; index 0 is
    ''' not touched.
    ''' </summary>
    Friend Sub ShowFillDefaultsDialog(ByVal title As String, ByRef buttons As SplitButton(), ByRef transparencyBoxes As NumericUpDown(), ByRef fillGroups As FillGroupsStructure, ByVal initialFill As String, ByVal changeGroups As FillGroupsStructure, ByVal hasGroups As Boolean, ByVal formType As Integer, Optional ByVal useSolidColor As Boolean = False)

        Dim frmFillDefault As FillDefaultFrm = AppContext.ChartFormFactory.CreateFillDefaultForm()
        Dim g1 As Integer

        frmFillDefault.Text = title
        ' The shared ReportSettings.FillChangeAll is initialized with hasGroups only on first use.
        ' Later calls keep whatever it already holds.
        If ReportSettings.FillChangeAll.Initialized = False Then
            ReportSettings.FillChangeAll.Initialize(hasGroups)
        End If
        ' The dialog works on clones, and ReportSettings.FillChangeAll is reassigned only after an
        ' accepted dialog.
        frmFillDefault._fillFormat = ReportSettings.FillChangeAll.FillFmt.Clone
        frmFillDefault._fillGroups = changeGroups.Clone
        frmFillDefault._hasGroups = hasGroups
        frmFillDefault._selectedGroupName = initialFill
        frmFillDefault._isChangeAll = True
        frmFillDefault._useSolidColor = useSolidColor
        frmFillDefault._fillChangeAll = ReportSettings.FillChangeAll.Clone
        ' _groupKind receives the group currently selected in fillGroups.Grp.
        frmFillDefault._groupKind = fillGroups.Grp
        frmFillDefault._formType = formType
        frmFillDefault.ShowDialog()
        ' The dialog's own flag decides the outcome, not the DialogResult. On cancel, ReportSettings,
        ' fillGroups, the buttons and the boxes are all left unchanged.
        If frmFillDefault._isCancelled = False Then
            ' The shared settings are replaced first because ApplyFillChangeAll reads them. It
            ' also uses the dialog's edited groups as the source for the Groups change type.
            ReportSettings.FillChangeAll = frmFillDefault._fillChangeAll.Clone
            ApplyFillChangeAll(fillGroups, ReportSettings.FillChangeAll, frmFillDefault._fillGroups, useSolidColor)
            ' fillGroups.Grp is overwritten on each pass, so after the loop it holds NumGroups
            ' rather than its value on entry. With NumGroups at 0 the loop does nothing and Grp
            ' keeps its value.
            For g1 = 1 To ReportSettings.NumGroups
                fillGroups.Grp = g1
                ' useSolidColor decides whether each button shows a plain color swatch or the full
                ' fill style, matching how ApplyFillChangeAll builds defaults.
                If useSolidColor = True Then
                    ChartHelpers.RenderColorSwatchFromColor(0, buttons(g1), fillGroups.Group(g1).Fill.SolidColor)
                Else
                    ChartHelpers.ApplyFillStyle(1, 0, buttons(g1), fillGroups.Group(g1).Fill)
                End If
                ' NumericUpDown.Value throws ArgumentOutOfRangeException when the transparency
                ' lies outside the box's Minimum to Maximum range.
                transparencyBoxes(g1).Value = CDec(fillGroups.Group(g1).Transparency)
            Next g1
        End If
        frmFillDefault.Dispose()
        frmFillDefault = Nothing

    End Sub

    ''' <summary>
    ''' Overwrites only the Fill and Transparency of groups 1 to ReportSettings.NumGroups, following
    ''' changeAll. Group 0 and all other group members stay as they are. The fill change and the
    ''' transparency change are switched on separately, so either, both or neither may apply.
    ''' </summary>
    Friend Sub ApplyFillChangeAll(ByRef fillGroups As FillGroupsStructure, ByRef changeAll As FillChangeAllStructure, ByRef sourceGroups As FillGroupsStructure, Optional ByVal useSolidColor As Boolean = False)

        Dim g1 As Integer
        Dim g2 As Integer
        Dim blankfillgrp As New FillGroupsStructure

        ' An uninitialized changeAll is initialized with False, and because the parameter is ByRef
        ' the caller's variable sees that initialization.
        If changeAll.Initialized = False Then
            changeAll.Initialize(False)
        End If
        If changeAll.FillActive = True Then
            ' A FillChangeType outside the three cases below leaves every fill unchanged.
            Select Case changeAll.FillChangeType
                ' Groups copies each fill from the same-numbered group of sourceGroups, so
                ' sourceGroups must hold at least NumGroups groups.
                Case _ObjectFillChangeAllType.Groups
                    For g1 = 1 To ReportSettings.NumGroups
                        fillGroups.Group(g1).Fill = sourceGroups.Group(g1).Fill.Clone
                    Next g1
                ' SingleCustom gives every group a clone of the one fill held in
                ' changeAll.FillFmt.
                Case _ObjectFillChangeAllType.SingleCustom
                    For g1 = 1 To ReportSettings.NumGroups
                        fillGroups.Group(g1).Fill = changeAll.FillFmt.Fill.Clone
                    Next g1
                ' Defaults builds a fresh structure with NumGroups groups, Color.Black and
                ' useSolidColor, then copies only its fills. The rest of that structure is
                ' discarded.
                Case _ObjectFillChangeAllType.Defaults
                    blankfillgrp.Initialize(ReportSettings.NumGroups, Color.Black, useSolidColor)
                    For g2 = 1 To ReportSettings.NumGroups
                        fillGroups.Group(g2).Fill = blankfillgrp.Group(g2).Fill.Clone
                    Next g2
            End Select
        End If
        ' Each group from 1 to NumGroups gets the same transparency from changeAll.FillFmt, even
        ' when FillActive is False.
        If changeAll.TransparencyActive = True Then
            For g1 = 1 To ReportSettings.NumGroups
                fillGroups.Group(g1).Transparency = changeAll.FillFmt.Transparency
            Next g1
        End If

    End Sub

    ''' <summary>
    ''' Edits a single FillFormatStructure in the defaults dialog. Unlike ShowFillDefaultsDialog it
    ''' sets no change-all or group fields and leaves the shared settings alone. fillFormat becomes
    ''' the edited clone on accept or the entry clone on cancel.
    ''' </summary>
    Friend Sub EditFillFormat(ByVal title As String, ByRef fillFormat As FillFormatStructure, ByVal formType As Integer)

        Dim holdfillformat As FillFormatStructure
        Dim frmFillDefault As FillDefaultFrm = AppContext.ChartFormFactory.CreateFillDefaultForm()

        holdfillformat = fillFormat.Clone
        frmFillDefault.Text = title
        frmFillDefault._fillFormat = fillFormat.Clone
        frmFillDefault._formType = formType
        frmFillDefault.ShowDialog()
        If frmFillDefault._isCancelled = False Then
            fillFormat = frmFillDefault._fillFormat.Clone
        Else
            fillFormat = holdfillformat.Clone
        End If
        frmFillDefault.Dispose()
        frmFillDefault = Nothing

    End Sub

    ''' <summary>
    ''' Edits one fill in the color dialog. On accept the fill is replaced and targetButton is
    ''' restyled with it; on cancel the fill is restored from the entry clone and the button is not
    ''' touched.
    ''' </summary>
    Friend Sub ShowFillColorDialog(ByVal title As String, ByRef targetButton As Button, ByRef fill As FillStructure, ByVal formType As Integer)

        Dim holdfill As FillStructure
        Dim frmFillColor As FillColorFrm = AppContext.ChartFormFactory.CreateFillColorForm()

        holdfill = fill.Clone
        frmFillColor.Text = title
        frmFillColor.Fill = fill.Clone
        frmFillColor.FormType = formType
        frmFillColor.ShowDialog()
        If frmFillColor.Cancelled = False Then
            fill = frmFillColor.Fill.Clone
            ChartHelpers.ApplyFillStyle(1, 0, targetButton, fill)
        Else
            fill = holdfill.Clone
        End If
        frmFillColor.Dispose()
        frmFillColor = Nothing

    End Sub

    ''' <summary>
    ''' Works out the fill format for the current group, using wgrp from GetGroupIndex. SingleBase
    ''' returns group 0 and Multiple returns group wgrp. Group takes every member from the group at
    ''' ReportSettings.GroupTypeCount except Fill, which comes from lineGroups: group wgrp when its
    ''' source is Multiple, otherwise group 0. A FormatSource outside these three returns the type's
    ''' default value.
    ''' </summary>
    Friend Function GetFillFormat(ByVal fillGroups As FillGroupsStructure, ByVal lineGroups As LineGroupsStructure) As FillFormatStructure

        Dim wgrp As Integer

        wgrp = GetGroupIndex(fillGroups.Grp, fillGroups.NumGroups)
        Select Case fillGroups.FormatSource
            Case _ObjectFormatSource.Group
                GetFillFormat = fillGroups.Group(ReportSettings.GroupTypeCount).Clone
                If lineGroups.FormatSource = _ObjectFormatSource.Multiple Then
                    GetFillFormat.Fill = lineGroups.Group(wgrp).Fill
                Else
                    GetFillFormat.Fill = lineGroups.Group(0).Fill
                End If
            Case _ObjectFormatSource.SingleBase
                GetFillFormat = fillGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                GetFillFormat = fillGroups.Group(wgrp)
        End Select

    End Function

    ''' <summary>
    ''' Works like the single-structure overload, but with two line structures chained in the Group
    ''' case. firstLines supplies the fill unless its own source is also Group; then secondLines
    ''' chooses between wgrp and group 0. For example, with firstLines at Group, secondLines at
    ''' Multiple and wgrp 3, the fill is secondLines.Group(3).Fill.
    ''' </summary>
    Friend Function GetFillFormat(ByVal fillGroups As FillGroupsStructure, ByVal firstLines As LineGroupsStructure, ByVal secondLines As LineGroupsStructure) As FillFormatStructure

        Dim wgrp As Integer

        wgrp = GetGroupIndex(fillGroups.Grp, fillGroups.NumGroups)
        Select Case fillGroups.FormatSource
            Case _ObjectFormatSource.Group
                GetFillFormat = fillGroups.Group(ReportSettings.GroupTypeCount).Clone
                ' A firstLines source outside these three cases keeps the fill cloned from
                ' fillGroups.Group(GroupTypeCount).
                Select Case firstLines.FormatSource
                    Case _ObjectFormatSource.Group
                        If secondLines.FormatSource = _ObjectFormatSource.Multiple Then
                            GetFillFormat.Fill = secondLines.Group(wgrp).Fill
                        Else
                            GetFillFormat.Fill = secondLines.Group(0).Fill
                        End If
                    Case _ObjectFormatSource.SingleBase
                        GetFillFormat.Fill = firstLines.Group(0).Fill
                    Case _ObjectFormatSource.Multiple
                        GetFillFormat.Fill = firstLines.Group(wgrp).Fill
                End Select
            Case _ObjectFormatSource.SingleBase
                GetFillFormat = fillGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                GetFillFormat = fillGroups.Group(wgrp)
        End Select

    End Function

    ''' <summary>
    ''' Extends the chain to three line structures. Each structure whose source is Group defers to
    ''' the next one. The last uses wgrp when Multiple and group 0 for any other source, Group
    ''' included.
    ''' </summary>
    Friend Function GetFillFormat(ByVal fillGroups As FillGroupsStructure, ByVal firstLines As LineGroupsStructure, ByVal secondLines As LineGroupsStructure, ByVal thirdLines As LineGroupsStructure) As FillFormatStructure

        Dim wgrp As Integer

        wgrp = GetGroupIndex(fillGroups.Grp, fillGroups.NumGroups)
        Select Case fillGroups.FormatSource
            Case _ObjectFormatSource.Group
                GetFillFormat = fillGroups.Group(ReportSettings.GroupTypeCount).Clone
                Select Case firstLines.FormatSource
                    Case _ObjectFormatSource.Group
                        ' As at the outer level, an unmatched secondLines source keeps the fill
                        ' from the GroupTypeCount group.
                        Select Case secondLines.FormatSource
                            Case _ObjectFormatSource.Group
                                If thirdLines.FormatSource = _ObjectFormatSource.Multiple Then
                                    GetFillFormat.Fill = thirdLines.Group(wgrp).Fill
                                Else
                                    GetFillFormat.Fill = thirdLines.Group(0).Fill
                                End If
                            Case _ObjectFormatSource.SingleBase
                                GetFillFormat.Fill = secondLines.Group(0).Fill
                            Case _ObjectFormatSource.Multiple
                                GetFillFormat.Fill = secondLines.Group(wgrp).Fill
                        End Select
                    Case _ObjectFormatSource.SingleBase
                        GetFillFormat.Fill = firstLines.Group(0).Fill
                    Case _ObjectFormatSource.Multiple
                        GetFillFormat.Fill = firstLines.Group(wgrp).Fill
                End Select
            Case _ObjectFormatSource.SingleBase
                GetFillFormat = fillGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                GetFillFormat = fillGroups.Group(wgrp)
        End Select

    End Function

    ''' <summary>
    ''' Follows the same chain as the two-line overload, with lineGroups first. symbolGroups is the
    ''' final step, used when lineGroups is itself at Group.
    ''' </summary>
    Friend Function GetFillFormat(ByVal fillGroups As FillGroupsStructure, ByVal lineGroups As LineGroupsStructure, ByVal symbolGroups As SymbolGroupsStructure) As FillFormatStructure

        Dim wgrp As Integer

        wgrp = GetGroupIndex(fillGroups.Grp, fillGroups.NumGroups)
        Select Case fillGroups.FormatSource
            Case _ObjectFormatSource.Group
                GetFillFormat = fillGroups.Group(ReportSettings.GroupTypeCount).Clone
                Select Case lineGroups.FormatSource
                    Case _ObjectFormatSource.Group
                        If symbolGroups.FormatSource = _ObjectFormatSource.Multiple Then
                            GetFillFormat.Fill = symbolGroups.Group(wgrp).Fill
                        Else
                            GetFillFormat.Fill = symbolGroups.Group(0).Fill
                        End If
                    Case _ObjectFormatSource.SingleBase
                        GetFillFormat.Fill = lineGroups.Group(0).Fill
                    Case _ObjectFormatSource.Multiple
                        GetFillFormat.Fill = lineGroups.Group(wgrp).Fill
                End Select
            Case _ObjectFormatSource.SingleBase
                GetFillFormat = fillGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                GetFillFormat = fillGroups.Group(wgrp)
        End Select

    End Function

    ''' <summary>
    ''' Symbol-only counterpart of the single line overload. In the Group case the fill comes from
    ''' symbolGroups: group wgrp when Multiple, group 0 otherwise.
    ''' </summary>
    Friend Function GetFillFormat(ByVal fillGroups As FillGroupsStructure, ByVal symbolGroups As SymbolGroupsStructure) As FillFormatStructure

        Dim wgrp As Integer

        wgrp = GetGroupIndex(fillGroups.Grp, fillGroups.NumGroups)
        Select Case fillGroups.FormatSource
            Case _ObjectFormatSource.Group
                GetFillFormat = fillGroups.Group(ReportSettings.GroupTypeCount).Clone
                If symbolGroups.FormatSource = _ObjectFormatSource.Multiple Then
                    GetFillFormat.Fill = symbolGroups.Group(wgrp).Fill
                Else
                    GetFillFormat.Fill = symbolGroups.Group(0).Fill
                End If
            Case _ObjectFormatSource.SingleBase
                GetFillFormat = fillGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                GetFillFormat = fillGroups.Group(wgrp)
        End Select

    End Function

#End Region

End Module
End Namespace
