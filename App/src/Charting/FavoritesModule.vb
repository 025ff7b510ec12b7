' These routines push one update step, or a close, to every open chart frame in the same order:
' the main form, the pass window when a pass exists, panel forms for entries with nonzero state
' that need a panel, the editor host, the summary output, and each non-null output form.
' RefreshFavorites also saves the favorites list as one delimited setting. PushRecentItem keeps a
' most-recent-first list of at most eight items and saves it. ResetPanelState rebuilds the
' active-entry index before the Reset step. The ReportSettings lists used here store their count
' at index 0 and their items from index 1.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module FavoritesModule

	Sub RefreshFavorites()

		UpdateFrame(LoadStep.Refresh, AppContext.ChartFormFactory.GetMainForm(), False)

		If (Not AppContext.ChartFormFactory.ActivePass Is Nothing) Then
			UpdateFrame(LoadStep.Refresh, AppContext.ChartFormFactory.PassWindow, False)
		End If

		Dim c As Integer
		' Entries and PanelForms share the same 1-based index, so a panel form is only touched
		' when its entry has nonzero state and FrameNavigator reports it needs a panel.
		For c = 1 To ReportSettings.EntryCount
			If (ReportSettings.Entries(c).State <> 0) Then
				If (FrameNavigator.NeedsPanel(c)) Then
					UpdateFrame(LoadStep.Refresh, ReportSettings.PanelForms(c), False)
				End If
			End If
		Next

		Dim i, e As Integer
		UpdateFrame(LoadStep.Refresh, ReportSettings.EditorHost, False)

		UpdateFrame(LoadStep.Refresh, ReportSettings.SummaryOutput, False)

		For i = 1 To ReportSettings.OutputCount
			If (Not ReportSettings.OutputForms(i) Is Nothing) Then
				UpdateFrame(LoadStep.Refresh, ReportSettings.OutputForms(i), False)
			End If
		Next

		Dim S As String

		' FavList(0) is the count, so it becomes the first field. Example: count 2 with items a
		' and b gives "2", a, b joined by the separator text.
		S = ReportSettings.FavList(0)

		' With a count of zero this loop is skipped and the saved string holds only the count.
		For e = 1 To ReportSettings.FavList(0)
			S = S & StringTable2.GetText(76844) & ReportSettings.FavList(e)
		Next

		DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(496504), StringTable2.GetText(496525), S, True)

		' The list box is refilled from the Favorites node only when the first 19 characters of
		' the pass window caption match the table text.
		If (Left(AppContext.ChartFormFactory.PassWindow.CaptionLabel.Text, 19) = StringTable2.GetText(408896)) Then
			AppContext.ChartFormFactory.PassWindow.FillListBoxfromNode(BRAVATRO.Enums._OutLineTop.Favorites)
		End If
	End Sub

	''' <summary>
	''' Moves d to the front of RecentItems. Example: count 3 with [5,7,9], push 7: 7 is found at 2,
	''' 9 shifts left giving [5,9,9], and the count stays 3. The shift right then gives [5,5,9], and
	''' slot 1 becomes 7, giving [7,5,9].
	''' </summary>
	Sub PushRecentItem(ByVal d As Integer)

		Dim e, i, b As Integer

		For i = 1 To ReportSettings.RecentItems(0)
			If (ReportSettings.RecentItems(i) = d) Then
				' Marks d as already present, so the count does not grow.
				e = 1
				For b = i To ReportSettings.RecentItems(0) - 1
					ReportSettings.RecentItems(b) = ReportSettings.RecentItems(b + 1)
				Next
				Exit For
			End If
		Next
		If (e = 0) Then
			' When the list already holds 8 items, the count stays at 8, and the shift right below
			' drops the last item.
			ReportSettings.RecentItems(0) = CInt(MathHelper.MinValue(ReportSettings.RecentItems(0) + 1, 8))
		End If

		For i = ReportSettings.RecentItems(0) To 2 Step -1
			ReportSettings.RecentItems(i) = ReportSettings.RecentItems(i - 1)
		Next

		ReportSettings.RecentItems(1) = d

		UpdateFrame(LoadStep.Reorder, AppContext.ChartFormFactory.GetMainForm(), False)

		If (Not AppContext.ChartFormFactory.ActivePass Is Nothing) Then
			UpdateFrame(LoadStep.Reorder, AppContext.ChartFormFactory.PassWindow, False)
		End If

		For i = 1 To ReportSettings.EntryCount
			If (ReportSettings.Entries(i).State <> 0) Then
				If (FrameNavigator.NeedsPanel(i)) Then
					UpdateFrame(LoadStep.Reorder, ReportSettings.PanelForms(i), False)
				End If
			End If
		Next

		UpdateFrame(LoadStep.Reorder, ReportSettings.EditorHost, False)

		UpdateFrame(LoadStep.Reorder, ReportSettings.SummaryOutput, False)

		For i = 1 To ReportSettings.OutputCount
			If (Not ReportSettings.OutputForms(i) Is Nothing) Then
				UpdateFrame(LoadStep.Reorder, ReportSettings.OutputForms(i), False)
			End If
		Next

		' The count is written first, then one key per item built from a prefix plus its 1-based
		' position.
		DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(496540), StringTable2.GetText(496561), CStr(ReportSettings.RecentItems(0)), True)

		For i = 1 To ReportSettings.RecentItems(0)
			DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(496540), StringTable2.GetText(496588) & CStr(i), CStr(ReportSettings.RecentItems(i)), True)
		Next
	End Sub

	Sub ResetPanelState()

		' Clears the index to slots 0 to 20, so at most 20 entries with state 1 can be recorded.
		ReDim ReportSettings.ActiveEntries(20)

		Dim b As Integer = 0

		Dim e, i, d As Integer
		For d = 1 To ReportSettings.EntryCount
			' Only state 1 counts as active here, while the frame loops treat any nonzero state as
			' open.
			If (ReportSettings.Entries(d).State = 1) Then
				b = b + 1
				ReportSettings.ActiveEntries(b) = d
			End If
		Next d
		ReportSettings.ActiveEntries(0) = b

		UpdateFrame(LoadStep.Reset, AppContext.ChartFormFactory.GetMainForm(), False)

		If (Not AppContext.ChartFormFactory.ActivePass Is Nothing) Then
			' Unlike the Refresh and Reorder paths, Reset and ReleaseFrames also require the pass
			' window to be active.
			If (AppContext.ChartFormFactory.PassWindow.IsActive) Then
				UpdateFrame(LoadStep.Reset, AppContext.ChartFormFactory.PassWindow, False)
			End If
		End If

		For e = 1 To ReportSettings.EntryCount
			If (ReportSettings.Entries(e).State <> 0) Then
				If (FrameNavigator.NeedsPanel(e)) Then
					UpdateFrame(LoadStep.Reset, ReportSettings.PanelForms(e), False)
				End If
			End If
		Next

		UpdateFrame(LoadStep.Reset, ReportSettings.EditorHost, False)

		UpdateFrame(LoadStep.Reset, ReportSettings.SummaryOutput, False)

		For i = 1 To ReportSettings.OutputCount
			If (Not ReportSettings.OutputForms(i) Is Nothing) Then
				UpdateFrame(LoadStep.Reset, ReportSettings.OutputForms(i), False)
			End If
		Next
	End Sub

	''' <summary>
	''' Closes frames in the same order and under the same conditions as ResetPanelState uses to
	''' send Reset.
	''' </summary>
	Sub ReleaseFrames()

		Dim c, e As Integer

		CloseFrame(AppContext.ChartFormFactory.GetMainForm())

		If (Not AppContext.ChartFormFactory.ActivePass Is Nothing) Then
			If (AppContext.ChartFormFactory.PassWindow.IsActive) Then
				CloseFrame(AppContext.ChartFormFactory.PassWindow)
			End If
		End If

		For e = 1 To ReportSettings.EntryCount
			If (ReportSettings.Entries(e).State <> 0) Then
				If (FrameNavigator.NeedsPanel(e)) Then
					CloseFrame(ReportSettings.PanelForms(e))
				End If
			End If
		Next

		CloseFrame(ReportSettings.EditorHost)

		CloseFrame(ReportSettings.SummaryOutput)

		For c = 1 To ReportSettings.OutputCount
			If (Not ReportSettings.OutputForms(c) Is Nothing) Then
				CloseFrame(ReportSettings.OutputForms(c))
			End If
		Next
	End Sub
End Module
End Namespace
