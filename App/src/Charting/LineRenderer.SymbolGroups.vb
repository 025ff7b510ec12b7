' Sets up chart symbol groups with default shapes and fill colors, and runs the modal dialogs that
' edit them. InitializeSymbolGroups sizes the group, value and reference arrays and fills in
' per-index defaults. Each dialog routine gives its form cloned copies of the caller's data and
' shows it modally. A flag read from the form afterwards decides whether its result is copied back
' into the ByRef structure or a snapshot is restored. The button variants keep their change-all
' settings on Tolerances between calls, apply them to groups 1 through CurveColorGroupNumLevels,
' and then redraw one button image per group.
Imports BRAVATRO
Imports RENLEVO1
Imports Charting.ChartStructures

Namespace Charting
Partial Module LineRenderer
	''' <summary>
	''' Resets every field of the structure, so any earlier contents are lost; groups get defaults
	''' that depend only on their index.
	''' </summary>
	Friend Sub InitializeSymbolGroups(ByVal NumGroups As Integer, ByVal NumRefs As Integer, ByRef SymbolGroup As SymbolGroupsStructure)

        Dim i, j As Integer
        With SymbolGroup
            .Version = 0
            .NumGroups = NumGroups
            .NumRefs = NumRefs
            .ShowSymbols = 1
            ' ReDim bounds are inclusive, so each array holds one more entry than its count:
            ' NumGroups 10 gives Group(0) to Group(10), and the loops below cover index 0 as well.
            ReDim .Group(NumGroups)
            ReDim .Value(NumGroups)
            ReDim .Ref(NumRefs)
            ' Every reference starts with empty locations and Active 0, including Ref(0).
            For i = 0 To NumRefs
                .Ref(i).LocationX = ""
                .Ref(i).LocationY = ""
                .Ref(i).Active = 0
            Next i
            For j = 0 To NumGroups
                .Value(j) = ""
                With .Group(j)
                    .Radius = Tolerances.DefaultRadius
                    .PcntSize = 100.0!
                    .FillTransparency = 0
                    .BorderColorTransparency = 0
                    .BorderColor = Color.Black
                    .BorderWidth = 1.0!
                    .Shape.FontName = ResourceStrings.GetString(2164)
                    ' Indices 0 to 10 use fixed colors; the higher bands take colors from
                    ' Tolerances.ColorPalettes.Row1, and each band above 20 changes Shape.Value.
                    ' For example, j = 45 falls in 41 To 60, giving shape -5 and Row1(45 - 40) =
                    ' Row1(5).
                    Select Case j 'Default Values
                        Case 0
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Red)
                        Case 1
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Red)
                        Case 2
                            .Shape.Value = -3
                            .Fill.Initialize(Color.LimeGreen)
                        Case 3
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Blue)
                        Case 4 'Orange
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Orange)
                        Case 5
                            .Shape.Value = -3
                            .Fill.Initialize(Color.LightBlue)
                        Case 6
                            .Shape.Value = -3 'Purple
                            .Fill.Initialize(Color.Purple)
                        Case 7
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Brown)
                        Case 8
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Pink)
                        Case 9
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Yellow)
                        Case 10
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Black)
                        ' The range 11 To 19 reads palette entries Row1(1) to Row1(9).
                        Case 11 To 11 + 8
                            .Shape.Value = -3
                            .Fill.Initialize(Color.FromArgb(Tolerances.ColorPalettes.Row1(j - 10)))
                        ' Index 20 alone gets Gold.
                        Case 11 + 9
                            .Shape.Value = -3
                            .Fill.Initialize(Color.Gold)
                        ' The range 21 To 40 reads Row1(1) to Row1(20) again, with a different
                        ' shape.
                        Case 11 + 9 + 1 To 11 + 9 + 20
                            .Shape.Value = -4
                            .Fill.Initialize(Color.FromArgb(Tolerances.ColorPalettes.Row1(j - 20 - 0)))
                        Case 41 To 60
                            .Shape.Value = -5
                            .Fill.Initialize(Color.FromArgb(Tolerances.ColorPalettes.Row1(j - 20 - 20)))
                        Case 61 To 80
                            .Shape.Value = -6
                            .Fill.Initialize(Color.FromArgb(Tolerances.ColorPalettes.Row1(j - 20 - 40)))
                        ' Every index above 80 reads Row1(j - 80); for example j = 81 reads
                        ' Row1(1), so the palette must have at least NumGroups - 80 entries.
                        Case Else
                            .Shape.Value = -17
                            .Fill.Initialize(Color.FromArgb(Tolerances.ColorPalettes.Row1(j - 80)))
                    End Select

                End With 'Symbol values
            Next j
        End With 'SymbolGroup values

    End Sub


	''' <summary>
	''' The form works on its own clone of the groups, so the caller's structure changes only
	''' through the assignment after ShowDialog.
	''' </summary>
	Friend Sub ShowSymbolGroupDialog(ByVal vTitle As String, ByRef vSymbolGroups As SymbolGroupsStructure, ByVal UpdateSymbols As Boolean, ByVal vHelpUsage As String, ByVal vSharedDataSource As Enums._SourceType, ByVal vFill As FillGroupsStructure, ByVal vGraphType As Integer, Optional ByVal ShapeOnly As Boolean = False)

		Dim Frm As SymbolFormatFrm = My.Forms.SymbolFormatFrm
		Dim TempVars As SymbolGroupsStructure
		' This snapshot is taken before the form sees any data, so the original can be restored
		' whatever the form does to its copy.
		Dim TempSymbolGroups = vSymbolGroups.Clone
		TempVars = CType(TempSymbolGroups, SymbolGroupsStructure)
        Frm._sourceType = vSharedDataSource
        Frm.IsLocked = UpdateSymbols
		Frm.FormTitle = vTitle
		Frm.ButtonTextSuffix = vHelpUsage
		Frm.SymbolGroups = CType(vSymbolGroups.Clone, SymbolGroupsStructure)
		Frm._fillGroups = CType(vFill.Clone, FillGroupsStructure)
		Frm.UseSingleBase = ShapeOnly
		Frm._formType = CType(vGraphType, Enums._FormType)
		Frm.ShowDialog()
        ' When _isDirty is False the form's groups are copied back; when it is True the pre-dialog
        ' snapshot is written back instead.
        If Not Frm._isDirty Then
            vSymbolGroups = CType(Frm.SymbolGroups.Clone, SymbolGroupsStructure)
        Else
            vSymbolGroups = CType(TempVars.Clone, SymbolGroupsStructure)
        End If
		' The form is the My.Forms default instance, so after Dispose the next access to
		' My.Forms.SymbolFormatFrm creates a new instance.
		Frm.Dispose()
		Frm = Nothing

	End Sub 'ShowSymbolGroupDialog

    ''' <summary>
    ''' Edits the shared 2D change-all settings rather than one group, then applies them to every
    ''' level and redraws the matching buttons.
    ''' </summary>
    Friend Sub ShowSymbolFormForButtons(ByVal vTitle As String, ByRef SymbolButton() As SplitButton, ByRef vSymbolGroups As SymbolGroupsStructure, ByVal vHelpUsage As String, ByVal vFill As FillGroupsStructure, ByVal vUpdateSymbols As Boolean, ByVal vGraphType As Integer)

		Dim i As Integer
		'Initialize symbol form
        Dim SymbolFrm As SymbolFrm = My.Forms.SymbolFrm
		SymbolFrm.Height = 750
        DpiScaler.ScaleForm(My.Forms.SymbolFrm, True)
		SymbolFrm.Text = vTitle 'Assign text to form caption
		'Initialize Change All Structure
		If Tolerances.SymbolChangeAll.Initialized = False Then
			Tolerances.SymbolChangeAll.Initialize(vUpdateSymbols)
		End If
		SymbolFrm._symbolSettings = CType(Tolerances.SymbolChangeAll.Symbol.Clone, SymbolStructure)
		SymbolFrm._fillGroups = CType(vFill.Clone, FillGroupsStructure)
		SymbolFrm._groupsAvailable = vUpdateSymbols
		SymbolFrm._groupName = vHelpUsage
		SymbolFrm._previewMode = True
		SymbolFrm._changeAllSettings = CType(Tolerances.SymbolChangeAll.Clone, SymbolChangeAllStructure)
		SymbolFrm._symbolIndex = vSymbolGroups.Grp
		SymbolFrm._formType = vGraphType
		SymbolFrm.ShowDialog()
		' Results are applied only when _loadingFlag is False; otherwise the shared settings, the
		' groups and the buttons keep their pre-dialog state.
		If Not SymbolFrm._loadingFlag Then
			Tolerances.SymbolChangeAll = CType(SymbolFrm._changeAllSettings.Clone, SymbolChangeAllStructure)
			' Passes the form's fill groups, so the Groups fill mode copies fills edited in the
			' dialog.
			Call ApplySymbolChangeAll(vSymbolGroups, Tolerances.SymbolChangeAll, SymbolFrm._fillGroups)
			' Grp is set before each GetCurrentSymbol call so the structure points at that level.
			' After the loop Grp is left at CurveColorGroupNumLevels, or unchanged when that count
			' is 0. SymbolButton must have indices up to that count.
			For i = 1 To Tolerances.CurveColorGroupNumLevels
				vSymbolGroups.Grp = i
				Call AxisRangeCalculator.DrawSymbolImage(3, GetCurrentSymbol(vSymbolGroups), SymbolButton(i).Image)
			Next i
		End If
		SymbolFrm.Dispose()
		SymbolFrm = Nothing

	End Sub 'ShowSymbolFormForButtons

	''' <summary>
	''' Follows ShowSymbolFormForButtons step for step but uses Symbol3DFrm and
	''' Tolerances.Symbol3DChangeAll, so 2D and 3D change-all choices are stored separately.
	''' </summary>
	Friend Sub ShowSymbol3DFormForButtons(ByVal vTitle As String, ByRef SymbolButton() As SplitButton, ByRef vSymbolGroups As SymbolGroupsStructure, ByVal vHelpUsage As String, ByVal vFill As FillGroupsStructure, ByVal vUpdateSymbols As Boolean, ByVal vGraphType As Integer)

        Dim i As Integer
        'Initialize symbol form
        Dim SymbolFrm As Symbol3DFrm = My.Forms.Symbol3DFrm
        SymbolFrm.Height = 750
        DpiScaler.ScaleForm(My.Forms.Symbol3DFrm, True)
        SymbolFrm.Text = vTitle 'Assign text to form caption
        'Initialize Change All Structure
        If Tolerances.Symbol3DChangeAll.Initialized = False Then
            Tolerances.Symbol3DChangeAll.Initialize(vUpdateSymbols)
        End If
        SymbolFrm._symbolSettings = CType(Tolerances.Symbol3DChangeAll.Symbol.Clone, SymbolStructure)
        SymbolFrm._fillGroups = CType(vFill.Clone, FillGroupsStructure)
        SymbolFrm._groupsAvailable = vUpdateSymbols
        SymbolFrm._groupName = vHelpUsage
        SymbolFrm._previewMode = True
        SymbolFrm._changeAllSettings = CType(Tolerances.Symbol3DChangeAll.Clone, SymbolChangeAllStructure)
        SymbolFrm._symbolIndex = vSymbolGroups.Grp
        SymbolFrm._formType = vGraphType
        SymbolFrm.ShowDialog()
        ' Applies results under the same _loadingFlag rule as the 2D routine.
        If Not SymbolFrm._loadingFlag Then
            Tolerances.Symbol3DChangeAll = CType(SymbolFrm._changeAllSettings.Clone, SymbolChangeAllStructure)
            Call ApplySymbolChangeAll(vSymbolGroups, Tolerances.Symbol3DChangeAll, SymbolFrm._fillGroups)
            For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Grp = i
                Call AxisRangeCalculator.DrawSymbolImage(3, GetCurrentSymbol(vSymbolGroups), SymbolButton(i).Image)
            Next i
        End If
        SymbolFrm.Dispose()
        SymbolFrm = Nothing

    End Sub 'ShowSymbol3DFormForButtons

    ''' <summary>
    ''' Each Active flag independently copies one property from vSymbolChangeAll.Symbol into groups
    ''' 1 to CurveColorGroupNumLevels. Group 0 and any groups above that count are never touched.
    ''' With no flag set, nothing changes.
    ''' </summary>
    Friend Sub ApplySymbolChangeAll(ByRef vSymbolGroups As SymbolGroupsStructure, ByRef vSymbolChangeAll As SymbolChangeAllStructure, ByRef vFillData As FillGroupsStructure)
		Dim i As Integer

		' The settings are ByRef, so an uninitialized structure is initialized in the caller's
		' variable too, not just locally.
		If vSymbolChangeAll.Initialized = False Then
			vSymbolChangeAll.Initialize(False)
		End If
		'Change shapes
		If vSymbolChangeAll.SymbolShapeActive = True Then
			For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Group(i).FontSize = vSymbolChangeAll.Symbol.FontSize
                ' Shape and font size go together, so a font-based shape keeps a consistent size.
                vSymbolGroups.Group(i).Shape = CType(vSymbolChangeAll.Symbol.Shape.Clone, ShapeStructure)
			Next i
		End If

		'Change fills
		If vSymbolChangeAll.SymbolFillActive = True Then
			' Groups copies each level's fill from vFillData at the same index, so vFillData needs
			' at least CurveColorGroupNumLevels groups. SingleCustom gives every level the one
			' custom fill. Defaults rebuilds fills from a fresh FillGroupsStructure. Any other
			' FillChangeType leaves fills as they are.
			Select Case vSymbolChangeAll.FillChangeType
				Case Enums._ObjectFillChangeAllType.Groups
					For i = 1 To Tolerances.CurveColorGroupNumLevels
                        vSymbolGroups.Group(i).Fill = CType(vFillData.Group(i).Fill.Clone, FillStructure)
					Next i
				Case Enums._ObjectFillChangeAllType.SingleCustom
					For i = 1 To Tolerances.CurveColorGroupNumLevels
                        vSymbolGroups.Group(i).Fill = CType(vSymbolChangeAll.Symbol.Fill.Clone, FillStructure)
					Next i
				Case Enums._ObjectFillChangeAllType.Defaults
					' A new local structure is built on each call, so the Defaults fills don't
					' depend on any earlier fill state.
					Dim SaveTransparentFill As FillGroupsStructure
                    SaveTransparentFill.Initialize(Tolerances.CurveColorGroupNumLevels, Color.Black, False)
                    For i = 1 To Tolerances.CurveColorGroupNumLevels
                        vSymbolGroups.Group(i).Fill = CType(SaveTransparentFill.Group(i).Fill.Clone, FillStructure)
                    Next i
            End Select
        End If

        If vSymbolChangeAll.SymbolTransparencyActive = True Then
            For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Group(i).FillTransparency = vSymbolChangeAll.Symbol.FillTransparency
            Next i
        End If

        'Change radius
        If vSymbolChangeAll.SymbolSizeActive = True Then
            For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Group(i).Radius = vSymbolChangeAll.Symbol.Radius
                vSymbolGroups.Group(i).PcntSize = vSymbolChangeAll.Symbol.PcntSize
            Next i
        End If

        'Change Borderwidth
        If vSymbolChangeAll.BorderWidthActive = True Then
            For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Group(i).BorderWidth = vSymbolChangeAll.Symbol.BorderWidth
            Next i
        End If

        'Change border color
        If vSymbolChangeAll.BorderColorActive = True Then
            For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Group(i).BorderColor = vSymbolChangeAll.Symbol.BorderColor
            Next i
        End If

        'Change border color transparency
        If vSymbolChangeAll.BorderTransparencyActive = True Then
            For i = 1 To Tolerances.CurveColorGroupNumLevels
                vSymbolGroups.Group(i).BorderColorTransparency = vSymbolChangeAll.Symbol.BorderColorTransparency
            Next i
        End If

    End Sub 'ApplySymbolChangeAll

    ''' <summary>
    ''' Edits only the group selected by vSymbolGroups.Grp and redraws the single button passed in.
    ''' Grp must be a valid index into Group.
    ''' </summary>
    Friend Sub EditSingleSymbolGroup(ByVal vTitle As String, ByRef SymbolButton As System.Windows.Forms.Button, ByRef vSymbolGroups As SymbolGroupsStructure, ByVal vHelpUsage As String, ByVal vFill As FillGroupsStructure, ByVal vUpdateSymbols As Boolean, ByVal vGraphType As Integer)

        ' Snapshot of the whole structure, written back when the form reports _loadingFlag True.
        Dim TempVars As SymbolGroupsStructure = CType(vSymbolGroups.Clone, SymbolGroupsStructure)
        Dim SymbolFrm As SymbolFrm = My.Forms.SymbolFrm
        SymbolFrm.Height = 600
        SymbolFrm.Width = 450
        DpiScaler.ScaleForm(My.Forms.SymbolFrm, True)
        SymbolFrm.Text = vTitle 'Assign text to form caption
        SymbolFrm._groupName = vHelpUsage
        ' The form receives a clone of only the selected group; other groups reach the form only
        ' through vFill and the index.
        SymbolFrm._symbolSettings = CType(vSymbolGroups.Group(vSymbolGroups.Grp).Clone, SymbolStructure)
        SymbolFrm._fillGroups = CType(vFill.Clone, FillGroupsStructure)
        SymbolFrm._groupsAvailable = vUpdateSymbols
        SymbolFrm._formType = vGraphType
        SymbolFrm._symbolIndex = vSymbolGroups.Grp
        SymbolFrm.ShowDialog()
        ' On acceptance only the selected group is replaced; every other group, and Grp itself,
        ' stays as it was.
        If Not SymbolFrm._loadingFlag Then
            vSymbolGroups.Group(vSymbolGroups.Grp) = CType(SymbolFrm._symbolSettings.Clone, SymbolStructure)
            Call AxisRangeCalculator.DrawSymbolImage(3, GetCurrentSymbol(vSymbolGroups), SymbolButton.Image)
        Else
            vSymbolGroups = CType(TempVars.Clone, SymbolGroupsStructure)
        End If
        SymbolFrm.Dispose()
        SymbolFrm = Nothing

    End Sub 'EditSingleSymbolGroup

End Module
End Namespace
