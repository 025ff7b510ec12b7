' Builds the grid form's menus and routes their clicks to numbered file actions. InitializeMenus
' fills two 1-based lookup arrays, one for the eight recent-file items and one for twenty
' generated example items, and attaches context handlers to every menu by kind. It also prepares
' the window menu and shows or hides help entries from the report settings. HandleMenuClick
' matches the sender's name to a FileSubs code, sometimes first storing part of that name in
' _filePath or _exportTarget. InitializeMenus must run before any click, because the recent and
' example codes come from the arrays it fills.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

#Region "Program Variables"

    ''' <summary>
    ''' Set by HandleMenuClick immediately before some FileSubs calls.
    ''' </summary>
    Dim _filePath As String
    ''' <summary>
    ''' Holds the upper-cased, trimmed part of the clicked item's name for the import, export and
    ''' merge cases.
    ''' </summary>
    Dim _exportTarget As String
    Public MnuWindow() As ToolStripMenuItem
    ''' <summary>
    ''' Index 0 stays empty, so each item's index equals the digit in its name.
    ''' </summary>
    Dim _recentFileItems() As ToolStripMenuItem
    ''' <summary>
    ''' Indexes 1 to 20 hold the generated example items, and index 0 is unused.
    ''' </summary>
    Dim _exampleMenuItems() As ToolStripMenuItem

    Private Sub InitializeMenus()
        Dim C As Integer, T1 As Integer
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(16, 16)

        ' ReDim(8) creates slots 0 to 8.
        ReDim _recentFileItems(8)
        _recentFileItems(1) = Me.Menu_File_Last1
        _recentFileItems(2) = Me.Menu_File_Last2
        _recentFileItems(3) = Me.Menu_File_Last3
        _recentFileItems(4) = Me.Menu_File_Last4
        _recentFileItems(5) = Me.Menu_File_Last5
        _recentFileItems(6) = Me.Menu_File_Last6
        _recentFileItems(7) = Me.Menu_File_Last7
        _recentFileItems(8) = Me.Menu_File_Last8

        ReDim _exampleMenuItems(20)
        For C = 1 To 20
            ' Each caption is the same text followed by the item's number 1 to 20. The Case Else
            ' branch in HandleMenuClick relies on that shared prefix to recognise these items.
            _exampleMenuItems(C) = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(262569) & C)
            _exampleMenuItems(C).Name = StringTable2.GetText(187849) & C
            T1 = Menu_File_Examples.DropDownItems.Add(_exampleMenuItems(C))
        Next C
        ' Only the first example item gets an icon.
        _exampleMenuItems(1).Image = ImageResources.File_OpenLast

        For Each Item As ToolStripItem In Me.Menu_File.DropDownItems
            AttachContextHandlers(Item, MenuHelpers.MenuKind.File)
        Next
        For Each Item As ToolStripItem In Me.Menu_Edit.DropDownItems
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Edit)
        Next
        For Each Item As ToolStripItem In Me.Menu_Edit_Format.DropDownItems
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Format)
        Next
        For Each Item As ToolStripItem In Me.Menu_Edit_Row.DropDownItems
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Row)
        Next
        ' Menu_Edit_Data, Menu_Edit_Orig and Menu_Edit_Creativity are enumerated through Items
        ' rather than DropDownItems. All three are registered as the Context kind.
        For Each Item As ToolStripItem In Me.Menu_Edit_Data.Items
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Context)
        Next
        For Each Item As ToolStripItem In Me.Menu_Edit_Orig.Items
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Context)
        Next
        For Each Item As ToolStripItem In Me.Menu_Edit_Creativity.Items
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Context)
        Next
        For Each Item As ToolStripItem In Me.Menu_Data.DropDownItems
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Data)
        Next

        ' The array is sized to indexes 0 to 16 before Charting fills it from Menu_Window.
        ReDim MnuWindow(16)
        Charting.Constants.InitializeWindowMenu(Menu_Window, MnuWindow)

        Menu_Window_Spreadsheet.Visible = False
        Menu_Window_Cascade.Visible = False
        For Each Item As ToolStripItem In Me.Menu_Help.DropDownItems
            AttachContextHandlers(Item, MenuHelpers.MenuKind.Help)
        Next
        ' Help Contents and Send Info show only when SysDir is RENLEVO. Purchase and video
        ' entries show only while unregistered.
        Menu_Help_Contents.Visible = (ReportSettings.Settings.SysDir = MessageKinds.MessageKind.RENLEVO)
        ' Both entries are compared with the same value, so they are always shown or hidden
        ' together.
        Menu_Help_SendInfo.Visible = (ReportSettings.Settings.SysDir = MessageKinds.MessageKind.RENLEVO)
        ' The purchase and video entries share one flag, so registering hides all three.
        Menu_Help_PurchaseInfo.Visible = (Not ReportSettings.Settings.Registered)
        Menu_Help_DemoVideo.Visible = (Not ReportSettings.Settings.Registered)
        Menu_Help_FeaturesVideo.Visible = (Not ReportSettings.Settings.Registered)
    End Sub

#End Region

#Region "Sub Menu Functions"


    Private Sub HandleMenuClick(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' Processes pending window messages before the selected action runs.
        System.Windows.Forms.Application.DoEvents()
        Dim Action As String = CType(Sender, ToolStripMenuItem).Name
        Select Case Action
            Case Menu_File_New.Name : FileSubs(0)
            Case Menu_File_Open.Name : _filePath = StringTable2.GetText(173115) : FileSubs(1)

            Case Menu_File_OpenExample.Name : _filePath = StringTable2.GetText(173115) : FileSubs(21)

            Case Menu_File_Add.Name, Menu_File_Append.Name, Menu_File_DeletePlots.Name, Menu_File_DeleteData.Name, Menu_File_DeleteData_Old.Name _
                , Menu_File_AppendNew.Name
                ' The item's own name is split with LineParser, and the element at the returned
                ' index becomes _filePath. All six menu items then run FileSubs code 2.
                Dim T0 As Integer, Temp As String() : T0 = LineParser.GetColumnCount(CType(Sender, ToolStripMenuItem).Name, StringTable2.GetText(77092), Temp)
                _filePath = Trim(UCase(Temp(T0)))
                FileSubs(2)
            Case Menu_File_Last1.Name, Menu_File_Last2.Name, Menu_File_Last3.Name, Menu_File_Last4.Name, Menu_File_Last5.Name _
            , Menu_File_Last6.Name, Menu_File_Last7.Name, Menu_File_Last8.Name
                Dim T0 As Integer, Temp() As String : T0 = LineParser.GetColumnCount(CType(Sender, ToolStripMenuItem).Name, StringTable2.GetText(77092), Temp)
                If Microsoft.VisualBasic.Strings.Left(Temp(T0), 4) = StringTable2.GetText(265197) Then
                    ' The recent item's position in _recentFileItems, plus 2, gives the code. For
                    ' example, Menu_File_Last3 is at index 3 and runs FileSubs(5), so codes 3 to
                    ' 10 map to the eight recent files.
                    Dim RecentIndex As Integer : RecentIndex = Array.IndexOf(_recentFileItems, Sender)
                    FileSubs(RecentIndex + 2)
                End If
            Case Menu_File_Save.Name : FileSubs(11)
            Case Menu_File_SaveAs.Name : FileSubs(12)
            Case Menu_File_SaveAsText.Name : FileSubs(13)

            Case Menu_File_Import.Name, Menu_File_Enter.Name, Menu_File_Merge.Name, Menu_File_SaveTableToDat.Name, Menu_File_Subset.Name _
                , Menu_File_FromAnother.Name, Menu_File_FromAnotherNew.Name, Menu_File_MergeAnother.Name, Menu_File_MergeAnotherNew.Name _
                , Menu_File_SubsetNew.Name
                ' This group runs code 14 and the next group runs code 15. Both groups take
                ' _exportTarget from the parsed item name.
                Dim T0 As Integer, Temp() As String : T0 = LineParser.GetColumnCount(CType(Sender, ToolStripMenuItem).Name, StringTable2.GetText(77092), Temp)
                _exportTarget = Trim(UCase(Temp(T0)))
                FileSubs(14)

            Case Menu_File_AppendText.Name, Menu_File_ImportText.Name, Menu_File_ImportExcel.Name, Menu_File_ImportMtw.Name _
                , Menu_File_SaveExcel.Name, Menu_File_SaveMtw.Name, Menu_File_ImportFromWord.Name, Menu_File_SaveToWord.Name _
                , Menu_File_SaveToWordFile.Name, Menu_File_SaveToWordTemplate.Name
                Dim T0 As Integer, Temp() As String : T0 = LineParser.GetColumnCount(CType(Sender, ToolStripMenuItem).Name, StringTable2.GetText(77092), Temp)
                _exportTarget = Trim(UCase(Temp(T0)))
                FileSubs(15)

            Case Menu_File_Print.Name : FileSubs(16)
            Case Menu_File_PrinterSetup.Name : FileSubs(17)
            Case Menu_File_PrintSetup.Name : FileSubs(18)
            ' This is the only File entry that goes to RunSpreadCommand instead of FileSubs.
            Case Menu_File_SelectColumns.Name : RunSpreadCommand(30)
            Case Menu_File_ShowFolder.Name : FileSubs(19)
            Case Menu_File_Exit.Name : FileSubs(20)
            Case Else
                Dim T0 As Integer, Temp() As String : T0 = LineParser.GetColumnCount(CType(Sender, ToolStripMenuItem).Name, StringTable2.GetText(77092), Temp)
                ' Any name not matched above reaches this branch. The name is handled only if its
                ' parsed part starts with the example caption prefix.
                If Microsoft.VisualBasic.Strings.Left(Temp(T0), 6) = StringTable2.GetText(262569) Then
                    Dim ExampleIndex As Integer : ExampleIndex = Array.IndexOf(_exampleMenuItems, Sender)
                    ' The example's array index plus 21 gives the code. Example 1 runs
                    ' FileSubs(22) and example 20 runs FileSubs(41), which places them after code
                    ' 21 used by OpenExample.
                    FileSubs(ExampleIndex + 21)
                End If
        End Select
    End Sub

#End Region


    ''' <summary>Disables the menus while a procedure runs (PanelFrm.RunProcedure).</summary>
    Friend Sub DisableOptions()
        ' Disabling the MenuStrip itself disables every top-level menu at once, so no click can
        ' reach HandleMenuClick until EnableOptions runs.
        Me.MenuStrip1.Enabled = False
    End Sub

    ''' <summary>Enables the menus again when the procedure has run.</summary>
    Friend Sub EnableOptions()
        Me.MenuStrip1.Enabled = True
    End Sub
End Class
End Namespace
