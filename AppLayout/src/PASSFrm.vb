''' <summary>
''' The main window: the procedure catalogue that CatalogBuilder builds, by group. The group list
''' holds Favorites and then the catalogue's groups in their order; the procedure list shows the
''' chosen group's entries (for Favorites the stored favourite procedures), and choosing one
''' opens its procedure. The menus list the favourites, the recent and the open procedures
''' (SetFormAccess) and the open output windows (SyncFormTexts).
''' </summary>
Partial Public Class PASSFrm

    ''' <summary>One line of the procedure list: its text and the procedure numbers it stands for.</summary>
    Private Class ProcedureItem
        Public ReadOnly Name As String
        Public ReadOnly Ids As String

        Public Sub New(ByVal name As String, ByVal ids As String)
            Me.Name = name
            Me.Ids = ids
        End Sub

        ''' <summary>The first procedure number of the list (0 when there is none).</summary>
        Public ReadOnly Property FirstId As Integer
            Get
                Dim fields() As String = Nothing
                If ColumnParser.SplitFields(Ids, StringTable.Lookup(34324), fields) = 0 Then Return 0
                Return CInt(Val(fields(1)))
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' The entries of the Window menu by position; 4 to 8 are the output windows that
    ''' SyncFormTexts lists (with OutputSeparator above them).
    ''' </summary>
    Public ReadOnly Property WindowMenuItem(ByVal index As Integer) As ToolStripItem
        Get
            Return WindowMenu.DropDownItems(index)
        End Get
    End Property

    Private Sub PASSFrm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = SharedState.ApplicationTitle
        GroupListBox.Items.Clear()
        GroupListBox.Items.Add(ResourceStrings.Lookup(229902))
        For i As Integer = 1 To CatalogBuilder.Catalog.Capacity
            GroupListBox.Items.Add(CatalogBuilder.Catalog.Groups(i).Name)
        Next
        LoadFavoritesView()
        SetFormAccess(PageUtilities.AccessMode.Selected, Me, False)
        SetFormAccess(PageUtilities.AccessMode.Locked, Me, False)
        GroupListBox.SelectedIndex = 0
    End Sub

    Private Sub PASSFrm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' The splash that Startup showed stays up until the main window is there.
        My.Forms.SplashScreenFrm.Close()
    End Sub

    Private Sub PASSFrm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' CloseAllWindows asks the output windows, closes everything and then this window; a
        ' Cancel from its prompts leaves the program open.
        If Not SharedState.IsClosing Then
            e.Cancel = True
            CalendarState.CloseAllWindows()
        End If
    End Sub

    Private Sub ExitMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitMenuItem.Click
        CalendarState.CloseAllWindows()
    End Sub

    Private Sub GroupListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GroupListBox.SelectedIndexChanged
        If GroupListBox.SelectedIndex = 0 Then
            FillListBoxfromNode(PASS_15.Enums._OutLineTop.Favorites)
        ElseIf GroupListBox.SelectedIndex > 0 Then
            FillListBoxfromNode(CatalogBuilder.Catalog.Groups(GroupListBox.SelectedIndex).Anchor)
        End If
    End Sub

    ''' <summary>
    ''' Fills the procedure list with one group of the catalogue and puts its name in HeaderLabel.
    ''' A group lists the entries of its sections, a section without entries stands for itself,
    ''' and a group without sections for itself. Favorites lists the favourite procedures
    ''' (FavoriteIds), each under the name of the catalogue line that starts with it.
    ''' </summary>
    Public Sub FillListBoxfromNode(ByVal node As PASS_15.Enums._OutLineTop)
        ProcedureListBox.BeginUpdate()
        ProcedureListBox.Items.Clear()
        If node = PASS_15.Enums._OutLineTop.Favorites Then
            HeaderLabel.Text = ResourceStrings.Lookup(229902)
            For k As Integer = 1 To SharedState.FavoriteIds(0)
                ProcedureListBox.Items.Add(New ProcedureItem(ProcedureName(SharedState.FavoriteIds(k)), CStr(SharedState.FavoriteIds(k))))
            Next
        Else
            For i As Integer = 1 To CatalogBuilder.Catalog.Capacity
                If CatalogBuilder.Catalog.Groups(i).Anchor = node Then
                    For Each item As ProcedureItem In GroupItems(CatalogBuilder.Catalog.Groups(i))
                        ProcedureListBox.Items.Add(item)
                    Next
                    HeaderLabel.Text = CatalogBuilder.Catalog.Groups(i).Name
                    Exit For
                End If
            Next
        End If
        ProcedureListBox.EndUpdate()
    End Sub

    Private Shared Function GroupItems(ByVal group As ReportModule.ItemGroup) As List(Of ProcedureItem)
        Dim items As New List(Of ProcedureItem)
        If group.Level = 0 Then
            items.Add(New ProcedureItem(group.Name, group.Caption))
        End If
        For s As Integer = 1 To group.Level
            With group.Sections(s)
                If .Position = 0 Then
                    items.Add(New ProcedureItem(.Name, .Label))
                End If
                For n As Integer = 1 To .Position
                    items.Add(New ProcedureItem(.Entries(n).Name, .Entries(n).Title))
                Next
            End With
        Next
        Return items
    End Function

    ''' <summary>The name of the first catalogue line whose procedures start with procId, else the number.</summary>
    Friend Shared Function ProcedureName(ByVal procId As Integer) As String
        For i As Integer = 1 To CatalogBuilder.Catalog.Capacity
            For Each item As ProcedureItem In GroupItems(CatalogBuilder.Catalog.Groups(i))
                If item.FirstId = procId Then Return item.Name
            Next
        Next
        Return CStr(procId)
    End Function

    Private Sub ProcedureListBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ProcedureListBox.DoubleClick
        OpenSelectedProcedure()
    End Sub

    Private Sub ProcedureListBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ProcedureListBox.KeyDown
        If e.KeyCode = Keys.Enter Then OpenSelectedProcedure()
    End Sub

    Private Sub OpenSelectedProcedure()
        Dim item As ProcedureItem = TryCast(ProcedureListBox.SelectedItem, ProcedureItem)
        If item IsNot Nothing Then OpenProcedure(item.FirstId)
    End Sub

    ''' <summary>
    ''' Fills one procedure menu from its list of procedure numbers (count in slot 0): the
    ''' favourites (Unset, FavoriteIds), the recent procedures (Selected, RecentIds) or the open
    ''' ones (Locked, OpenProcedureIds).
    ''' </summary>
    Friend Sub FillProcedureMenu(ByVal mode As PageUtilities.AccessMode)
        Dim menu As ToolStripMenuItem
        Dim ids() As Integer
        Select Case mode
            Case PageUtilities.AccessMode.Unset
                menu = FavoritesMenu : ids = SharedState.FavoriteIds
            Case PageUtilities.AccessMode.Selected
                menu = RecentMenu : ids = SharedState.RecentIds
            Case Else
                menu = OpenProceduresMenuItem : ids = SharedState.OpenProcedureIds
        End Select
        menu.DropDownItems.Clear()
        For k As Integer = 1 To ids(0)
            Dim entry As New ToolStripMenuItem(ProcedureName(ids(k)))
            entry.Tag = ids(k)
            AddHandler entry.Click, AddressOf ProcedureMenuItem_Click
            menu.DropDownItems.Add(entry)
        Next
        menu.Enabled = ids(0) > 0
    End Sub

    Private Sub ProcedureMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        OpenProcedure(CInt(DirectCast(sender, ToolStripMenuItem).Tag))
    End Sub

    Private Sub Means2SmButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Means2SmButton.Click, Means2SmMenuItem.Click
        OpenProcedure(75)
    End Sub

    Private Sub ChiSquareButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChiSquareButton.Click, ChiSquareMenuItem.Click
        OpenProcedure(138)
    End Sub

    Private Sub ProbCalcButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProbCalcButton.Click, ProbCalcMenuItem.Click
        OpenProcedure(72)
    End Sub

    Private Sub OddsRatioButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OddsRatioButton.Click, OddsRatioMenuItem.Click
        OpenProcedure(144)
    End Sub

    Private Sub SigmaButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SigmaButton.Click, SigmaMenuItem.Click
        OpenProcedure(137)
    End Sub

    Private Sub SurviveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurviveButton.Click, SurviveMenuItem.Click
        OpenProcedure(305)
    End Sub

    ''' <summary>
    ''' Opens a procedure: the tools (72, 75, 137, 138, 144, 305) in their own windows, every other
    ''' one in its procedure panel. It then becomes the newest recent page and the open
    ''' procedures are listed again.
    ''' </summary>
    Friend Sub OpenProcedure(ByVal procId As Integer)
        If procId <= 0 Then Exit Sub
        Select Case procId
            Case 72
                ShowTool(My.Forms.ProbCalcForm)
            Case 75
                ShowTool(My.Forms.Means2SmForm)
            Case 137
                ShowTool(My.Forms.SigmaForm)
            Case 138
                ShowTool(My.Forms.ChiSquareForm)
            Case 144
                ShowTool(My.Forms.OddsRatioForm)
            Case 305
                ShowTool(My.Forms.SurviveForm)
            Case Else
                ShowPanel(procId)
        End Select
        SharedState.RecordTable(procId).Status = 1
        AddRecentPage(procId)
        IndexActiveItems()
    End Sub

    Private Shared Sub ShowTool(ByVal tool As Form)
        tool.Show()
        tool.Activate()
    End Sub
End Class
