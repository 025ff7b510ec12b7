Imports System.Windows.Forms

Namespace Charting
Partial Module FavoritesModule

	''' <summary>
	''' The procedure list of a window that a step brings up to date: Refresh the favourites
	''' (ReportSettings.FavList, in the window's FavoritesList), Reorder the recent procedures
	''' (RecentItems, in RecentList), Reset the open ones (ActiveEntries, in CurrentsList). Slot 0 of
	''' each list holds its count, slots 1 to count the procedure ids.
	''' </summary>
	Public Enum LoadStep
		Refresh = 0
		Reorder = 1
		Reset = 2
	End Enum

	' The name of the menu items UpdateFrame puts in a list, so that other entries of the list stay.
	Private Const ProcedureItemName As String = "ProcedureListItem"

	''' <summary>
	''' Fills the list that stepKind names in frm (the data window or a procedure panel; the other
	''' windows have no procedure lists) with one item per procedure, at the top, in the list's
	''' order; choosing an item opens its procedure. Every caller passes False for reload.
	''' </summary>
	Public Sub UpdateFrame(ByVal stepKind As LoadStep, ByVal frm As Object, ByVal reload As Boolean)
		Dim menu As ContextMenuStrip = ListMenu(stepKind, frm)
		If menu Is Nothing Then Exit Sub
		Dim ids() As String
		Select Case stepKind
			Case LoadStep.Refresh
				ids = ReportSettings.FavList
			Case LoadStep.Reorder
				ids = ReportSettings.RecentItems
			Case Else
				ids = ReportSettings.ActiveEntries
		End Select
		RemoveProcedureItems(menu)
		If ids Is Nothing Then Exit Sub
		For k As Integer = 1 To CInt(Val(ids(0)))
			Dim item As New ToolStripMenuItem(ReportSettings.Entries(CInt(ids(k))).ProcTitle)
			item.Name = ProcedureItemName
			item.Tag = CInt(ids(k))
			AddHandler item.Click, AddressOf ProcedureItem_Click
			menu.Items.Insert(k - 1, item)
		Next
	End Sub

	''' <summary>Takes the procedure items out of the three lists of a window that closes.</summary>
	Public Sub CloseFrame(ByVal frm As Object)
		For Each stepKind As LoadStep In New LoadStep() {LoadStep.Refresh, LoadStep.Reorder, LoadStep.Reset}
			Dim menu As ContextMenuStrip = ListMenu(stepKind, frm)
			If menu IsNot Nothing Then RemoveProcedureItems(menu)
		Next
	End Sub

	Private Function ListMenu(ByVal stepKind As LoadStep, ByVal frm As Object) As ContextMenuStrip
		Dim main As BRAVATRO.GridForm = TryCast(frm, BRAVATRO.GridForm)
		If main IsNot Nothing Then Return CType(Choose(stepKind + 1, main.FavoritesList, main.RecentList, main.CurrentsList), ContextMenuStrip)
		Dim panel As BRAVATRO.PanelFrm = TryCast(frm, BRAVATRO.PanelFrm)
		If panel IsNot Nothing Then Return CType(Choose(stepKind + 1, panel.FavoritesList, panel.RecentList, panel.CurrentsList), ContextMenuStrip)
		Return Nothing
	End Function

	Private Sub RemoveProcedureItems(ByVal menu As ContextMenuStrip)
		For i As Integer = menu.Items.Count - 1 To 0 Step -1
			Dim item As ToolStripItem = menu.Items(i)
			If item.Name = ProcedureItemName Then
				RemoveHandler item.Click, AddressOf ProcedureItem_Click
				menu.Items.RemoveAt(i)
				item.Dispose()
			End If
		Next
	End Sub

	Private Sub ProcedureItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		FrameNavigator.ShowProcedure(CInt(CType(sender, ToolStripItem).Tag))
	End Sub

End Module
End Namespace
