' Lets the user edit the favorites list, stored in ReportSettings.FavList as a count in element 0
' followed by indexes into ReportSettings.Entries. Load fills one list box with the current
' favorites' titles and another with every titled procedure. The add and remove buttons change
' only the favorites list box. OK writes that list back into FavList by matching titles against
' Entries, then refreshes favorites and closes, so closing any other way leaves FavList unchanged.
Imports Charting

Namespace BRAVATRO
Public NotInheritable Class FavoritesFrm
    Public ProcNum() As Integer

    Private Sub FavoritesFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TempIndex As Integer

        DpiScaler.ScaleForm(Me, True)
        AddtoFavsBtn.Image = DpiScaler.ResizeImage(AddtoFavsBtn.Image, 1, True)
        SplitContainer1.Panel1MinSize = DpiScaler.ScaleHeight(160)
        SplitContainer1.SplitterDistance = DpiScaler.ScaleHeight(242)

        'Add the current favorites to the listbox.
        For Index As Integer = 1 To ReportSettings.FavList(0)
            ' Favorites stored as index 55 or 59 are not shown, so OK drops them from FavList.
            Select Case ReportSettings.FavList(Index)
                Case 55, 59
                Case Else
                    TempIndex = FavoritesListBox.Items.Add(ReportSettings.Entries(ReportSettings.FavList(Index)).ProcTitle)
            End Select
        Next Index

        'Add the other procedures to the listbox.
        For Index As Integer = 1 To ReportSettings.NumProcs
            ' Entries without a title are skipped.
            If ReportSettings.Entries(Index).ProcTitle IsNot Nothing Then
                TempIndex = ProcedureListBox.Items.Add(ReportSettings.Entries(Index).ProcTitle)
            End If
        Next Index

        ' Setting Sorted after filling also sorts the items already added.
        ProcedureListBox.Sorted = True
    End Sub


    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Dim TempIndex As Integer

        TempIndex = FavoritesListBox.SelectedIndex
        If TempIndex <> -1 Then
            FavoritesListBox.Items.Remove(FavoritesListBox.Items(TempIndex))
            ' Keeps the selection at the same position so repeated clicks remove consecutive
            ' items, e.g. removing index 2 of 3 items leaves 2 and selects index 1.
            If FavoritesListBox.Items.Count > 0 Then
                If FavoritesListBox.Items.Count > TempIndex Then
                    FavoritesListBox.SelectedIndex = TempIndex
                Else
                    FavoritesListBox.SelectedIndex = FavoritesListBox.Items.Count - 1
                End If
            End If
        End If
    End Sub


    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click


        ReportSettings.FavList(0) = FavoritesListBox.Items.Count
        ' Resizes FavList to count + 1; Preserve keeps the count just stored in element 0.
        ReDim Preserve ReportSettings.FavList(ReportSettings.FavList(0))
        For FavIndex As Integer = 0 To FavoritesListBox.Items.Count - 1
            For Index As Integer = 1 To ReportSettings.NumProcs
                ' Matching is by title, so if titles repeat, the highest matching index wins.
                If FavoritesListBox.Items(FavIndex) = ReportSettings.Entries(Index).ProcTitle Then
                    ReportSettings.FavList(FavIndex + 1) = Index
                End If
            Next Index
        Next FavIndex
        FavoritesModule.RefreshFavorites()

        Me.Close()
    End Sub


    Private Sub AddtoFavsBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddtoFavsBtn.Click
        Dim AlreadyAdded As Boolean = False
        Dim TempIndex As Integer

        If ProcedureListBox.SelectedIndex <> -1 Then
            For Each Item As String In FavoritesListBox.Items
                ' Compares titles so the same procedure cannot be added twice.
                If Item = ProcedureListBox.SelectedItem Then
                    AlreadyAdded = True
                    Exit For
                End If
            Next
            If AlreadyAdded = False Then
                TempIndex = FavoritesListBox.Items.Add(ProcedureListBox.SelectedItem)
            End If
        End If
    End Sub


End Class
End Namespace
