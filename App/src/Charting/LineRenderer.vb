' Drives the modal line-format dialogs for chart lines. Each editing method hands Clone copies of
' the caller's line groups and line-end settings to a form and shows it with ShowDialog. Unless
' the form reports Cancelled, it copies the edited values back out through the ByRef parameters;
' on cancel it restores snapshots taken before the form opened. The two default-style dialogs
' instead edit the shared defaults kept in ReportSettings, store them back there, and pass them
' through ApplyLineChangeAll onto the caller's lines. They then repaint one preview button per
' group with PaintPreview.
Imports RENLEVO1
Imports BRAVATRO
Imports BRAVATRO.Enums


Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Nothing reaches the caller until the form closes. The form receives clones rather than the
    ''' caller's own structures, and the ByRef parameters are assigned only after ShowDialog
    ''' returns.
    ''' </summary>
    Friend Sub ShowLineFormDialog(ByVal title As String, ByRef lines As ChartStructures.LineGroupsStructure, ByRef lineAddEnds As ChartStructures.LineAddEndsType, ByVal multiType As Boolean, ByVal commaString As String, ByVal sourceType As _SourceType, ByVal fill As ChartStructures.FillGroupsStructure, ByVal formType As Integer, Optional ByVal sight As Boolean = False)

        Dim savedLineAddEnds As ChartStructures.LineAddEndsType
        Dim savedLines As ChartStructures.LineGroupsStructure
        ' The form is disposed at the end, so the next call gets a new default instance from
        ' My.Forms instead of reusing a form with stale state.
        Dim lineForm As LineFormatFrm1 = My.Forms.LineFormatFrm1

        ' These snapshots are taken before the form sees anything. On cancel they are cloned back
        ' into the ByRef parameters, so the caller ends up with values equal to what it passed in.
        savedLineAddEnds = CType(lineAddEnds.Clone, ChartStructures.LineAddEndsType)
        savedLines = CType(lines.Clone, ChartStructures.LineGroupsStructure)

        lineForm.ImportType = sourceType
        lineForm.MultiType = multiType
        lineForm.Caption = title
        lineForm.CommaString = commaString

        lineForm.Lines = CType(lines.Clone, ChartStructures.LineGroupsStructure)
        lineForm.LineAddEnds = CType(lineAddEnds.Clone, ChartStructures.LineAddEndsType)
        ' Fill travels only one way. The form gets it as Color, but it is never read back, so fill
        ' edits made here are not returned to the caller.
        lineForm.Color = CType(fill.Clone, ChartStructures.FillGroupsStructure)

        lineForm.Sight = sight
        lineForm.FormType = formType

        lineForm.ShowDialog()

        ' ShowDialog blocks until the form closes, so Cancelled holds the user's final choice when
        ' it is read here.
        If Not lineForm.Cancelled Then
            lines = CType(lineForm.Lines.Clone, ChartStructures.LineGroupsStructure)
            lineAddEnds = CType(lineForm.LineAddEnds.Clone, ChartStructures.LineAddEndsType)

        Else
            lines = CType(savedLines.Clone, ChartStructures.LineGroupsStructure)
            lineAddEnds = CType(savedLineAddEnds.Clone, ChartStructures.LineAddEndsType)

        End If

        lineForm.Dispose()
        lineForm = Nothing

    End Sub

    ''' <summary>
    ''' Follows the same snapshot, edit and restore pattern as ShowLineFormDialog, with fixed
    ''' settings: Lines as the import type, a single type, an empty comma string, a blank fill,
    ''' sight off and SightArrow on.
    ''' </summary>
    Friend Sub ShowLineFormForLines(ByVal title As String, ByRef lines As ChartStructures.LineGroupsStructure, ByRef lineAddEnds As ChartStructures.LineAddEndsType, ByVal formType As Integer)

        Dim savedLineAddEnds As ChartStructures.LineAddEndsType
        Dim savedLines As ChartStructures.LineGroupsStructure
        Dim lineForm As LineFormatFrm1 = My.Forms.LineFormatFrm1

        savedLineAddEnds = CType(lineAddEnds.Clone, ChartStructures.LineAddEndsType)
        savedLines = CType(lines.Clone, ChartStructures.LineGroupsStructure)

        lineForm.ImportType = _SourceType.Lines
        lineForm.MultiType = False
        lineForm.Caption = title
        lineForm.CommaString = ""

        lineForm.Lines = CType(lines.Clone, ChartStructures.LineGroupsStructure)
        lineForm.LineAddEnds = CType(lineAddEnds.Clone, ChartStructures.LineAddEndsType)
        lineForm.Color = New ChartStructures.FillGroupsStructure

        lineForm.Sight = False
        lineForm.SightArrow = True
        lineForm.FormType = formType

        lineForm.ShowDialog()

        If Not lineForm.Cancelled Then
            lines = CType(lineForm.Lines.Clone, ChartStructures.LineGroupsStructure)
            lineAddEnds = CType(lineForm.LineAddEnds.Clone, ChartStructures.LineAddEndsType)

        Else
            lines = CType(savedLines.Clone, ChartStructures.LineGroupsStructure)
            lineAddEnds = CType(savedLineAddEnds.Clone, ChartStructures.LineAddEndsType)

        End If

        lineForm.Dispose()
        lineForm = Nothing

    End Sub

    ''' <summary>
    ''' Edits the shared 2D defaults rather than the caller's lines directly. On confirmation it
    ''' stores them, applies them to every group and repaints the buttons. buttons is read at
    ''' indexes 1 to CountGroups, so it needs at least CountGroups + 1 elements.
    ''' </summary>
    Friend Sub ShowDefaultStyleDialog(ByVal title As String, ByRef buttons() As SplitButton, ByRef lines As ChartStructures.LineGroupsStructure, ByRef lineAddEnds As ChartStructures.LineAddEndsType, ByVal commaString As String, ByRef fill As ChartStructures.FillGroupsStructure, ByVal multiType As Boolean, ByVal formType As Integer)

        Dim groupIndex As Integer

        With My.Forms.LineDefaultStyleFrm
            ' The height is set before DpiScaler.ScaleForm so that scaling starts from 750 rather
            ' than from whatever size the form last had.
            .Height = 750
            DpiScaler.ScaleForm(My.Forms.LineDefaultStyleFrm, True)

            .Text = title

            ' The defaults are initialized lazily on first use, with the multiType of whichever
            ' call gets here first.
            If ReportSettings.DefaultLineSettings.Initialized = False Then ReportSettings.DefaultLineSettings.Initialize(multiType)

            .Line = CType(ReportSettings.DefaultLineSettings.Line.Clone, ChartStructures.LineGroupsStructure)
            .LineAddEnds = CType(ReportSettings.DefaultLineSettings.LineAddEnds.Clone, ChartStructures.LineAddEndsType)
            ' The Active flag comes from the caller's line ends, not from the stored defaults, so
            ' the form reflects whether the current lines use extensions.
            .LineAddEnds.Active = lineAddEnds.Active

            .LineChange = CType(ReportSettings.DefaultLineSettings.Clone, LineChangeAllStructure)
            .CommaString = commaString
            .Color = CType(fill.Clone, ChartStructures.FillGroupsStructure)
            .MultiType = multiType
            .LineChangeEnabled = True
            .FormType = formType

            .ShowDialog()

            If Not .Cancelled Then
                ' The defaults are stored before they are applied, so the next opening of this
                ' dialog starts from these choices. The form's Color is read back here, before
                ' Dispose, as the per-group fill source.
                ReportSettings.DefaultLineSettings = CType(.LineChange.Clone, LineChangeAllStructure)
                ApplyLineChangeAll(lines, lineAddEnds, ReportSettings.DefaultLineSettings, .Color)

                ' Grp is stepped through each group before every paint. For example, with
                ' CountGroups = 3, buttons 1 to 3 are repainted and lines.Grp is left at 3.
                For groupIndex = 1 To ReportSettings.CountGroups
                    lines.Grp = groupIndex
                    PaintPreview(lines, buttons(groupIndex))
                Next

            End If

            .Dispose()

        End With

    End Sub

    ''' <summary>
    ''' Mirrors ShowDefaultStyleDialog but uses the separate DefaultLine3DSettings and the 3D form.
    ''' Choices made here do not alter the 2D defaults.
    ''' </summary>
    Friend Sub ShowDefaultStyle3DDialog(ByVal title As String, ByRef buttons() As SplitButton, ByRef lines As ChartStructures.LineGroupsStructure, ByRef lineAddEnds As ChartStructures.LineAddEndsType, ByVal commaString As String, ByRef fill As ChartStructures.FillGroupsStructure, ByVal multiType As Boolean, ByVal formType As Integer)

        Dim groupIndex As Integer

        With My.Forms.LineDefaultStyle3DFrm
            .Height = 750
            DpiScaler.ScaleForm(My.Forms.LineDefaultStyle3DFrm, True)

            .Text = title

            If ReportSettings.DefaultLine3DSettings.Initialized = False Then ReportSettings.DefaultLine3DSettings.Initialize(multiType)

            .Line = CType(ReportSettings.DefaultLine3DSettings.Line.Clone, ChartStructures.LineGroupsStructure)
            .LineAddEnds = CType(ReportSettings.DefaultLine3DSettings.LineAddEnds.Clone, ChartStructures.LineAddEndsType)
            .LineAddEnds.Active = lineAddEnds.Active

            .LineChange = CType(ReportSettings.DefaultLine3DSettings.Clone, LineChangeAllStructure)
            .CommaString = commaString
            .Color = CType(fill.Clone, ChartStructures.FillGroupsStructure)
            .MultiType = multiType
            .LineChangeEnabled = True
            .FormType = formType

            .ShowDialog()

            If Not .Cancelled Then
                ReportSettings.DefaultLine3DSettings = CType(.LineChange.Clone, LineChangeAllStructure)
                ApplyLineChangeAll(lines, lineAddEnds, ReportSettings.DefaultLine3DSettings, .Color)

                For groupIndex = 1 To ReportSettings.CountGroups
                    lines.Grp = groupIndex
                    PaintPreview(lines, buttons(groupIndex))
                Next

            End If

            .Dispose()

        End With

    End Sub

    ''' <summary>
    ''' Copies onto every group from 1 to CountGroups only the aspects whose Active flag is set.
    ''' Apart from the Groups fill case, each value comes from the template group
    ''' changeAll.Line.Grp. Aspects whose flag is off keep their current values.
    ''' </summary>
    Friend Sub ApplyLineChangeAll(ByRef lines As ChartStructures.LineGroupsStructure, ByRef lineAddEnds As ChartStructures.LineAddEndsType, ByRef changeAll As LineChangeAllStructure, ByRef fillGroups As ChartStructures.FillGroupsStructure)

        Dim defaultFill As ChartStructures.FillGroupsStructure

        ' changeAll is passed ByRef, so this initialization persists in the caller's structure.
        If changeAll.Initialized = False Then changeAll.Initialize(False)

        Dim fillIndex, customIndex, defaultIndex, transparencyIndex, widthIndex, styleIndex As Integer

        If changeAll.FillActive = True Then

            ' Groups copies each group's fill from the same index in fillGroups. SingleCustom
            ' copies the template group's fill to all groups. Defaults builds a fresh set. Any
            ' other change type leaves the fills untouched.
            Select Case changeAll.FillChangeType
                Case _ObjectFillChangeAllType.Groups

                    For fillIndex = 1 To ReportSettings.CountGroups
                        lines.Group(fillIndex).Fill = CType(fillGroups.Group(fillIndex).Fill.Clone, ChartStructures.FillStructure)
                    Next

                Case _ObjectFillChangeAllType.SingleCustom

                    For customIndex = 1 To ReportSettings.CountGroups
                        lines.Group(customIndex).Fill = CType(changeAll.Line.Group(changeAll.Line.Grp).Fill.Clone, ChartStructures.FillStructure)
                    Next

                Case _ObjectFillChangeAllType.Defaults
                    ' The default set is built for CountGroups groups with black on every call, so
                    ' it never depends on earlier calls.
                    defaultFill.Initialize(ReportSettings.CountGroups, Color.Black, False)

                    For defaultIndex = 1 To ReportSettings.CountGroups
                        lines.Group(defaultIndex).Fill = CType(defaultFill.Group(defaultIndex).Fill.Clone, ChartStructures.FillStructure)
                    Next

            End Select

        End If

        If changeAll.TransparencyActive = True Then

            For transparencyIndex = 1 To ReportSettings.CountGroups
                ' A single value is copied to every group. For example, if the template's Grp is 2
                ' and group 2 has transparency 40, every group ends with 40.
                lines.Group(transparencyIndex).Transparency = changeAll.Line.Group(changeAll.Line.Grp).Transparency
            Next

        End If

        If changeAll.WidthActive = True Then

            For widthIndex = 1 To ReportSettings.CountGroups
                ' Width has its own flag, separate from pattern and arrows, so it can change
                ' without touching them.
                lines.Group(widthIndex).Style.Width = changeAll.Line.Group(changeAll.Line.Grp).Style.Width
            Next

        End If

        If changeAll.StyleActive = True Then

            For styleIndex = 1 To ReportSettings.CountGroups
                ' The pattern and both arrows are copied together under StyleActive, so they
                ' cannot be applied one at a time.
                lines.Group(styleIndex).Style.Pattern.PatternChoice = changeAll.Line.Group(changeAll.Line.Grp).Style.Pattern.PatternChoice
                lines.Group(styleIndex).Style.BeginArrow = changeAll.Line.Group(changeAll.Line.Grp).Style.BeginArrow
                lines.Group(styleIndex).Style.EndArrow = changeAll.Line.Group(changeAll.Line.Grp).Style.EndArrow
            Next

        End If

        If changeAll.ExtensionsActive = True Then

            ' Extensions are copied only when the caller already has line ends active. The Active
            ' flag itself is never changed here.
            If lineAddEnds.Active <> 0 Then
                lineAddEnds.AddToStart = changeAll.LineAddEnds.AddToStart
                lineAddEnds.AddToEnd = changeAll.LineAddEnds.AddToEnd

            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the default-style form to edit the caller's own lines instead of the stored defaults.
    ''' It never touches ReportSettings and repaints only the single button it is given.
    ''' </summary>
    Friend Sub ShowLineFormFromButton(ByVal title As String, ByRef button As System.Windows.Forms.Button, ByRef lines As ChartStructures.LineGroupsStructure, ByRef lineAddEnds As ChartStructures.LineAddEndsType, ByVal commaString As String, ByVal fill As ChartStructures.FillGroupsStructure, ByVal multiType As Boolean, ByVal formType As Integer)

        Dim savedLines As ChartStructures.LineGroupsStructure
        Dim savedLineAddEnds As ChartStructures.LineAddEndsType

        savedLines = CType(lines.Clone, ChartStructures.LineGroupsStructure)
        savedLineAddEnds = CType(lineAddEnds.Clone, ChartStructures.LineAddEndsType)

        With My.Forms.LineDefaultStyleFrm
            ' This smaller size is set before scaling, like the 750 height in the default dialogs.
            .Height = 600
            .Width = 550

            DpiScaler.ScaleForm(My.Forms.LineDefaultStyleFrm, True)

            .Text = title
            .CommaString = commaString

            .Line = CType(lines.Clone, ChartStructures.LineGroupsStructure)
            .LineAddEnds = CType(lineAddEnds.Clone, ChartStructures.LineAddEndsType)
            .Color = CType(fill.Clone, ChartStructures.FillGroupsStructure)
            .MultiType = multiType
            .FormType = formType

            .ShowDialog()

            If Not .Cancelled Then
                lines = CType(.Line.Clone, ChartStructures.LineGroupsStructure)
                lineAddEnds = CType(.LineAddEnds.Clone, ChartStructures.LineAddEndsType)
                ' Only confirmation repaints the button; on cancel it keeps showing the previous
                ' lines.
                PaintPreview(lines, button)

            Else
                lines = CType(savedLines.Clone, ChartStructures.LineGroupsStructure)
                lineAddEnds = CType(savedLineAddEnds.Clone, ChartStructures.LineAddEndsType)

            End If

            .Dispose()

        End With

    End Sub

    ''' <summary>
    ''' Resets a line of groups (the pie's slice borders, read per slice group): inactive, the base
    ''' line (group 0) solid, width 1, in the given direction and color, the groups' lines from the
    ''' group defaults, no line ends, and every option and position at zero.
    ''' </summary>
    Public Sub Erase_Line(ByVal direction As _LineDirection, ByVal color As System.Drawing.Color, ByRef line As ChartStructures.LineType)
        line.Version = 0
        line.Active = 0
        ' This Initialize call is the only step that uses the direction and color arguments; every
        ' other field is set to a constant.
        line.Line.Initialize(_ObjectNumType.Group, direction, 1, color)
        line.LineAddEnds.Erase_LineAddEndsType(0)
        line.Option1 = 0
        line.Option2 = 0
        line.Option3 = 0
        line.Alpha = 0
        line.ID = 0
        line.NumCalcs = 0
        line.Length = 0
        ' The endpoints, Length and NumCalcs are also zeroed, so no geometry from earlier drawing
        ' survives in the record.
        line.X0 = 0
        line.X1 = 0
        line.Y0 = 0
        line.Y1 = 0
    End Sub

End Module
End Namespace
