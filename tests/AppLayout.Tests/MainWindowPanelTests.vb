Imports App.Layout
Imports System.Windows.Forms

''' <summary>The main window: its catalogue by group, and a chosen procedure's panel built and filled from its layout.</summary>
Public Class MainWindowPanelTests
    Private Shared Function MainWindow() As PASSFrm
        IniFile.Open(IO.Path.GetTempFileName())
        SharedState.Store = New ReportModule.ExportOptions()
        SharedState.Store.Status = ReportModule.StatusCode.Pending
        CatalogBuilder.Build()
        Return New PASSFrm()
    End Function

    <Fact>
    Public Sub CatalogueListsItsGroups()
        Dim main As PASSFrm = MainWindow()
        main.Show()
        Assert.Equal(CatalogBuilder.Catalog.Capacity + 1, main.GroupListBox.Items.Count)
        main.GroupListBox.SelectedIndex = 1
        Assert.Equal(CatalogBuilder.Catalog.Groups(1).Name, main.HeaderLabel.Text)
        Assert.NotEmpty(main.ProcedureListBox.Items)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub FavoritesAreListedFirstAndStoredWhenTheWindowLoads()
        Dim main As PASSFrm = MainWindow()
        ReDim SharedState.FavoriteIds(1)
        SharedState.FavoriteIds(0) = 1
        SharedState.FavoriteIds(1) = 383
        main.Show()
        Assert.Equal(ResourceStrings.Lookup(229902), main.HeaderLabel.Text)
        Assert.Equal(PASSFrm.ProcedureName(383), main.ProcedureListBox.Items(0).ToString())
        Assert.Equal("1" & ResourceStrings.Lookup(33410) & "383", IniFile.ReadValue(IniFile.IniSections.Settings, ResourceStrings.Lookup(294600), ResourceStrings.Lookup(294621), "", 500))
        main.Dispose()
        ReDim SharedState.FavoriteIds(0)
    End Sub

    <Fact>
    Public Sub ChosenProcedureOpensItsPanelFilledFromItsLayout()
        Dim main As PASSFrm = MainWindow()
        ' The panel's Load reaches App's data window for the tab font; what it raises is kept here.
        Dim raised As New List(Of Exception)
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) raised.Add(e.Exception)
        AddHandler Application.ThreadException, handler
        Try
            main.OpenProcedure(134)
        Finally
            RemoveHandler Application.ThreadException, handler
        End Try
        Dim panel As BRAVATRO.PanelFrm = SharedState.PanelForms(134)
        Assert.Equal(45, panel.NumFields)
        Assert.Equal(2, panel.NumTabs)
        ' The layout's name line is its tab captions.
        Assert.Equal(ResourceStrings.Lookup(666535), panel.TabButton1(1).Text)
        ' Item 21 (page 1) is a value box with default 1; item 5 a combo box with its default text.
        Assert.Same(panel.LayoutPanel1(2), panel.Textbox1(21).Parent)
        Assert.Equal("1", panel.Textbox1(21).Text)
        Assert.Equal(ResourceStrings.Lookup(585577), panel.Combobox1(5).Text)
        Assert.Equal(134, SharedState.RecentIds(1))
        ' What is typed into a field goes to its item once the field is validated.
        panel.Textbox1(21).Text = "2"
        panel.ValidateChildren(ValidationConstraints.None)
        Assert.Equal("2", CStr(panel.Field(21).V(0)))
        panel.Dispose()
        main.Dispose()
    End Sub

    <Fact>
    Public Sub MoreThanTwentyOpenProceduresAreAllListed()
        Dim main As PASSFrm = MainWindow()
        If SharedState.PanelForms Is Nothing Then ReDim SharedState.PanelForms(UBound(SharedState.RecordTable))
        Dim saved(SharedState.SlotCount) As Integer, savedBuffer() As Integer = SharedState.OpenProcedureIds
        For n As Integer = 1 To SharedState.SlotCount
            saved(n) = SharedState.RecordTable(n).Status
            SharedState.RecordTable(n).Status = If(n <= 21, 1, 0)
        Next
        Try
            PageUtilities.IndexActiveItems()
            Assert.Equal(21, SharedState.OpenProcedureIds(0))
            Assert.Equal(21, SharedState.OpenProcedureIds(21))
        Finally
            For n As Integer = 1 To SharedState.SlotCount
                SharedState.RecordTable(n).Status = saved(n)
            Next
            SharedState.OpenProcedureIds = savedBuffer
            main.Dispose()
        End Try
    End Sub
End Class
