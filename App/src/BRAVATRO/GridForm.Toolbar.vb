' Routes clicks from the form's panel buttons and tool strip items to the matching menu items, and
' swaps each button image for a DPI-scaled copy. It also configures the two spread controls and
' their header renderers, shows or hides the button panel, and handles double-clicks on column
' headers. WireButtonHandlers attaches every handler, and the two dispatchers match the sender by
' Name and call PerformClick on a menu item, so the menu handlers do the real work.
' ConfigureSpreads sets up the FpSpread1 values that FpSpread2 and the other renderers copy, so
' those must be set first.
Imports RENLEVO1
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

#Region "Implementation Variables"
    ''' <summary>
    ''' Set by OnSpreadDoubleClick when a double-click lands on a column's resize edge, together
    ''' with the index of that column.
    ''' </summary>
    Private _isColumnResizing As Boolean
    Private _resizingColumnIndex As Integer
    ''' <summary>
    ''' OnMenuButtonClick reads the entries from index 1 up to Count, so Items is treated as
    ''' 1-based.
    ''' </summary>
    Friend TransformTable As ImportSettings.SheetState
#End Region
#Region "Button / Menu Item Handlers"
    ''' <summary>
    ''' Only ButtonOrange children of the two panels are found by the loops, so every other control
    ''' is wired by name below. Each call adds handlers again, so calling it twice would run each
    ''' menu action twice per click.
    ''' </summary>
    Private Sub WireButtonHandlers()

        ' Controls holds only direct children, so ButtonOrange buttons nested inside another
        ' container here are not wired.
        For Each ctrl As Control In TrueToolStripContainer.Controls
            If TypeOf ctrl Is ButtonOrange Then
                Dim b As ButtonOrange = CType(ctrl, ButtonOrange)
                AddHandler b.Click, AddressOf OnMenuButtonClick
                If b.Image IsNot Nothing Then
                    b.Image = DpiScaler.ResizeImage(b.Image, 1.0, True)
                End If
            End If
        Next

        For Each ctrl As Control In RecentPanel.Controls
            If TypeOf ctrl Is ButtonOrange Then
                Dim b As ButtonOrange = CType(ctrl, ButtonOrange)
                AddHandler b.Click, AddressOf OnMenuButtonClick

                If b.Image IsNot Nothing Then
                    b.Image = DpiScaler.ResizeImage(b.Image, 1.0, True)
                End If
            End If
        Next

        ' These controls are not reached by the two loops, so they are wired explicitly to the
        ' same dispatcher.
        AddHandler TXT_DatasetName.Click, AddressOf OnMenuButtonClick
        AddHandler GroupBox_DataTransformations.Click, AddressOf OnMenuButtonClick
        AddHandler Button_DataVariableList.Click, AddressOf OnMenuButtonClick

        Button_Help_Useful_Links.Image = DpiScaler.ResizeImage(Button_Help_Useful_Links.Image, 1.0, True)
        AddHandler Button_Help_Useful_Links.Click, AddressOf OnMenuButtonClick

        ' The button is hidden when the package flag is True, but it is still scaled and wired
        ' either way.
        Button_Help_PurchaseInfo.Visible = Not ReportSettings.Package.Page_Help_PurchaseInfo
        Button_Help_PurchaseInfo.Image = DpiScaler.ResizeImage(Button_Help_PurchaseInfo.Image, 1.0, True)
        Button_Data_Transformations_Edit.Image = DpiScaler.ResizeImage(Button_Data_Transformations_Edit.Image, 1.0, True)
        AddHandler Button_Help_PurchaseInfo.Click, AddressOf OnMenuButtonClick
        AddHandler Button_Data_Transformations_Edit.Click, AddressOf OnMenuButtonClick


        'Add handler to all other TSToolStrip items
        For Each ctrl As ToolStripItem In MainTSToolStrip.Items
            ' Every item goes to OnToolbarButtonClick, which casts the sender to ToolStripButton,
            ' so the items in this strip are expected to be buttons.
            AddHandler ctrl.Click, AddressOf OnToolbarButtonClick
            If ctrl.Image IsNot Nothing Then
                ctrl.Image = DpiScaler.ResizeImage(ctrl.Image, 1.0, True)
            End If

        Next

        ' Takes its back colour from VarInfoSheet's default style, the sheet that ConfigureSpreads
        ' makes active on FpSpread2.
        PASSReadyButton.BackColor = VarInfoSheet.DefaultStyle.BackColor

        TrueToolStripContainer.BackgroundImage = CType(PanelImageScaler.ResizeForDPI(TrueToolStripContainer, 2), Image)
        RecentPanel.BackgroundImage = CType(PanelImageScaler.ResizeForDPI(RecentPanel, 2), Image)

        ' These images are rescaled only when the recent-option flag is set. Inside that branch, a
        ' DPI value below 1, such as 0.75, also resizes the five edit buttons by 0.9 with False as
        ' the last argument, while a DPI of exactly 1 skips them.
        If ReportSettings.PlatformFlags.Page_Home_RecentOption Then
            RecentButton.Image = DpiScaler.ResizeImage(RecentButton.Image, 1.0, True)
            FavoritesButton.Image = DpiScaler.ResizeImage(FavoritesButton.Image, 1.0, True)
            CurrentButton.Image = DpiScaler.ResizeImage(CurrentButton.Image, 1.0, True)
            Button_FullSize.Image = DpiScaler.ResizeImage(Button_FullSize.Image, 1.0, True)
            Button_DefaultSize.Image = DpiScaler.ResizeImage(Button_DefaultSize.Image, 1.0, True)
            Panel_PASTE.BackgroundImage = DpiScaler.ResizeImage(Panel_PASTE.BackgroundImage, 1.0, True)
            Panel_General.BackgroundImage = DpiScaler.ResizeImage(Panel_General.BackgroundImage, 1.0, True)
            If ReportSettings.PlatformFlags.DPI < 1 Then
                Button_Edit_Cut.Image = DpiScaler.ResizeImage(Button_Edit_Cut.Image, 0.9, False)
                Button_Edit_Copy.Image = DpiScaler.ResizeImage(Button_Edit_Copy.Image, 0.9, False)
                Button_Edit_Paste.Image = DpiScaler.ResizeImage(Button_Edit_Paste.Image, 0.9, False)
                Button_Edit_Undo.Image = DpiScaler.ResizeImage(Button_Edit_Undo.Image, 0.9, False)
                Button_Edit_Redo.Image = DpiScaler.ResizeImage(Button_Edit_Redo.Image, 0.9, False)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Matches the sender's Name against each button's Name, so the first matching Case wins and an
    ''' unmatched name does nothing. The wait cursor set here is reset to the default once the
    ''' Select ends.
    ''' </summary>
    Private Sub OnMenuButtonClick(sender As Object, e As EventArgs)
        Cursor.Current = Cursors.WaitCursor
        Dim index As Integer
        Select Case CType(sender, Control).Name
            Case Button_File_New.Name
                Menu_File_New.PerformClick()
            Case Button_File_Open.Name
                Menu_File_Open.PerformClick()
            Case Button_File_Last1.Name
                Menu_File_Last1.PerformClick()
            Case Button_File_Save.Name
                Menu_File_Save.PerformClick()
            ' Both buttons open the same transformation editor.
            Case Button_Data_Transformations.Name, Button_Recent_Transformations.Name
                Menu_Data_Transformations_Edit.PerformClick()
            Case Button_Data_IfThen.Name
                Menu_Data_Transformations_IfThenEdit.PerformClick()
            Case Button_Data_Recode.Name
                Menu_Data_Transformations_Recode.PerformClick()
            ' Clicking the dataset name text triggers the same full recalculation as the RecalcAll
            ' button.
            Case Button_Data_RecalcAll.Name, TXT_DatasetName.Name
                Menu_Data_Transformations_RecalcAll.PerformClick()
            Case GroupBox_DataTransformations.Name
                ' Stops at the first Equation or IfThenEquation entry and passes its VarCount and
                ' 0 to EditTransform. For example, if entry 1 is any other format and entry 2 is
                ' IfThenEquation, entry 2 is edited. If no entry matches, nothing opens.
                For index = 1 To TransformTable.Count
                    Select Case TransformTable.Items(index).Format
                        Case ImportSettings.ValueFormat.Equation, ImportSettings.ValueFormat.IfThenEquation
                            EditTransform(TransformTable.Items(index).VarCount, 0)
                            Exit For
                    End Select
                Next
                ' Enabled is switched off and straight back on, so the group box ends up enabled
                ' after every click. The same pattern follows Button_DataVariableList below.
                GroupBox_DataTransformations.Enabled = False
                GroupBox_DataTransformations.Enabled = True
            Case Button_Home_VariableList.Name
                Menu_Data_VariableList.PerformClick()
            ' Goes to the same menu item as Button_Home_VariableList. Only this button gets the
            ' Enabled toggle afterwards.
            Case Button_DataVariableList.Name
                Menu_Data_VariableList.PerformClick()
                Button_DataVariableList.Enabled = False
                Button_DataVariableList.Enabled = True
            Case Button_Window_Home.Name
                Menu_Window_PASSHome.PerformClick()
            Case Button_Window_Output.Name
                Menu_Window_Output.PerformClick()
            Case Button_Window_OutputGallery.Name
                Menu_Window_OutputGallery.PerformClick()
            Case Button_Help_Useful_Links.Name
                Menu_Help_SpreadsheetHelp.PerformClick()
            Case Button_Help_PurchaseInfo.Name
                Menu_Help_PurchaseInfo.PerformClick()
            Case Button_Data_Transformations_Edit.Name
                Menu_Data_Transformations_Open.PerformClick()
            Case Button_Data_Fill.Name
                Menu_Data_Fill.PerformClick()
            Case Button_Data_Sort.Name
                Menu_Data_Sort.PerformClick()
        End Select
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uses the same name-based dispatch as OnMenuButtonClick, but only for the five edit actions.
    ''' </summary>
    Private Sub OnToolbarButtonClick(sender As Object, e As EventArgs)
        Cursor.Current = Cursors.WaitCursor
        Select Case CType(sender, ToolStripButton).Name
            Case Button_Edit_Cut.Name
                Menu_Edit_Cut.PerformClick()
            Case Button_Edit_Copy.Name
                Menu_Edit_Copy.PerformClick()
            Case Button_Edit_Paste.Name
                Menu_Edit_Paste.PerformClick()
            Case Button_Edit_Undo.Name
                Menu_Edit_Undo.PerformClick()
            Case Button_Edit_Redo.Name
                Menu_Edit_Redo.PerformClick()
        End Select
    End Sub
#End Region

#Region "Panel / Spread Setup"
    ''' <summary>
    ''' Keeps the panel's visibility, ShowToolbar and the View menu check mark in step with each
    ''' other. The panel is rescaled only when it is shown, RecentPanel is rescaled either way, and
    ''' the toggle image and tooltip are chosen from one of two pairs according to the new state.
    ''' </summary>
    Friend Sub SetPanelExpanded(expanded As Boolean)
        TrueToolStripContainer.Visible = expanded
        ShowToolbar = expanded
        Menu_View_Panel.Checked = expanded
        If expanded Then
            DpiScaler.ScalePanel(TrueToolStripContainer)
            Button_PanelToggle.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1.0, True)
        Else
            Button_PanelToggle.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1.0, True)
        End If
        DpiScaler.ScalePanel(RecentPanel)
        ToolTipHelper.SetToolTip(ToolTip1, Button_PanelToggle, If(expanded, StringTable2.GetText(267680), StringTable2.GetText(267645)))
    End Sub

    ' The two view settings that HandleFormLoad restores and ConfirmClose saves under the same keys.
    Private Sub SetShowPrefixCharacters(ByVal Show As Boolean)
        ShowStatusBar = Show
    End Sub

    ''' <summary>
    ''' Only sets ShowRuler to the value passed in.
    ''' </summary>
    Private Sub SetLocalize(ByVal Value As Boolean)
        ShowRuler = Value
    End Sub

    ''' <summary>
    ''' Resets the sort row and column indexes to their defaults before any spread setting is
    ''' applied.
    ''' </summary>
    Private Sub ConfigureSpreads()
        ReportSettings.SortColumnIndex = ReportSettings.DefaultSortColumnIndex
        ReportSettings.SortRowIndex = ReportSettings.DefaultSortRowIndex
        With FpSpread1
            .Skin = ReportSettings.SpreadSkin
            .AllowCellOverflow = False
            .AutoClipboard = False
            .HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
            .VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
            .AllowDragDrop = True
            .AllowDragFill = True
            .AllowEditOverflow = True
            .AllowUserFormulas = False
            .ClipboardPasteToFill = True
            .EditModeReplace = True
            .ScrollBarShowMax = False
            .ScrollBarMaxAlign = True
            .ScrollTipPolicy = FarPoint.Win.Spread.ScrollTipPolicy.Off
            .ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
            .SuspendAnimations = True
            ' The font family name comes from the string table and is paired with a fixed size of
            ' 10 points.
            .Font = New Font(StringTable2.GetText(2164), 10.0F, FontStyle.Regular)
            .BorderCollapse = FarPoint.Win.Spread.BorderCollapse.Enhanced
        End With
        ' ECRHR2 gets the same colour set as ECHR_Filter but no picture or text alignment.
        With ECRHR2
            .WordWrap = False
            .ActiveBackgroundColor = Color.LightGray
            .NormalBackgroundColor = Color.FromArgb(235, 235, 235)
            .NormalGridLineColor = Color.DarkGray
            .SelectedActiveBackgroundColor = Color.FromArgb(241, 192, 92)
            .SelectedBackgroundColor = Color.FromArgb(255, 213, 141)
            .SelectedGridLineColor = Color.FromArgb(242, 149, 54)
        End With
        With ECHR_Filter
            .WordWrap = False
            .ActiveBackgroundColor = Color.LightGray
            .NormalBackgroundColor = Color.FromArgb(235, 235, 235)
            .NormalGridLineColor = Color.DarkGray
            .SelectedActiveBackgroundColor = Color.FromArgb(241, 192, 92)
            .SelectedBackgroundColor = Color.FromArgb(255, 213, 141)
            .SelectedGridLineColor = Color.FromArgb(242, 149, 54)
            ' The filter icon is scaled to 0.7 so it fits beside the header text, which TextAlign
            ' places to its right.
            .Picture = DpiScaler.ResizeImage(ImageResources.Data_Filter, 0.7, True)
            .TextAlign = FarPoint.Win.ButtonTextAlign.TextRightPictureLeft
        End With
        With ECHR_Trans
            ' ECHR_Trans and ECHR_TransFilter copy their colours and alignment from ECHR_Filter,
            ' so ECHR_Filter must be configured before them. Only their pictures differ.
            .WordWrap = ECHR_Filter.WordWrap
            .ActiveBackgroundColor = ECHR_Filter.ActiveBackgroundColor
            .NormalBackgroundColor = ECHR_Filter.NormalBackgroundColor
            .NormalGridLineColor = ECHR_Filter.NormalGridLineColor
            .SelectedActiveBackgroundColor = ECHR_Filter.SelectedActiveBackgroundColor
            .SelectedBackgroundColor = ECHR_Filter.SelectedBackgroundColor
            .SelectedGridLineColor = ECHR_Filter.SelectedGridLineColor
            .Picture = DpiScaler.ResizeImage(ImageResources.Data_TransLock, 0.7, True)
            .TextAlign = ECHR_Filter.TextAlign
        End With
        With ECHR_TransFilter
            .WordWrap = ECHR_Filter.WordWrap
            .ActiveBackgroundColor = ECHR_Filter.ActiveBackgroundColor
            .NormalBackgroundColor = ECHR_Filter.NormalBackgroundColor
            .NormalGridLineColor = ECHR_Filter.NormalGridLineColor
            .SelectedActiveBackgroundColor = ECHR_Filter.SelectedActiveBackgroundColor
            .SelectedBackgroundColor = ECHR_Filter.SelectedBackgroundColor
            .SelectedGridLineColor = ECHR_Filter.SelectedGridLineColor
            .Picture = DpiScaler.ResizeImage(ImageResources.Data_FilterTransLock, 0.7, True)
            .TextAlign = ECHR_Filter.TextAlign
        End With
        ' FpSpread2 copies most of its settings from FpSpread1, so it must be configured after
        ' FpSpread1. It differs only in horizontal scroll policy and ScrollBarShowMax.
        With FpSpread2
            .Skin = FpSpread1.Skin
            .AllowCellOverflow = FpSpread1.AllowCellOverflow
            .AutoClipboard = FpSpread1.AutoClipboard
            .HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            .VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
            .AllowDragDrop = FpSpread1.AllowDragDrop
            .AllowDragFill = FpSpread1.AllowDragFill
            .AllowEditOverflow = FpSpread1.AllowEditOverflow
            .AllowUserFormulas = FpSpread1.AllowUserFormulas
            .ClipboardPasteToFill = FpSpread1.ClipboardPasteToFill
            .EditModeReplace = FpSpread1.EditModeReplace
            .ScrollBarTrackPolicy = FpSpread1.ScrollBarTrackPolicy
            .ScrollTipPolicy = FarPoint.Win.Spread.ScrollTipPolicy.Off
            ' FpSpread2 is assigned FpSpread1's UndoManager, the same object whose three events
            ' are subscribed to below.
            .UndoManager = FpSpread1.UndoManager
            .SuspendAnimations = FpSpread1.SuspendAnimations
            .Font = FpSpread1.Font
            .BorderCollapse = FpSpread1.BorderCollapse
            .ScrollBarShowMax = True
            .ScrollBarMaxAlign = True
            .ActiveSheet = VarInfoSheet
        End With
        ' Action, undo and redo completion all go to the one OnUndoRedoComplete handler.
        AddHandler FpSpread1.UndoManager.ActionComplete, AddressOf OnUndoRedoComplete
        AddHandler FpSpread1.UndoManager.UndoComplete, AddressOf OnUndoRedoComplete
        AddHandler FpSpread1.UndoManager.RedoComplete, AddressOf OnUndoRedoComplete
        ' The splitter distance and Panel1's minimum size are set before Panel1 is collapsed, so
        ' the grid starts with Panel1 hidden.
        GridSplitContainer.SplitterDistance = CurrentLastRow
        GridSplitContainer.Panel1MinSize = PanelMinSize
        GridSplitContainer.Panel1Collapsed = True
        ColumnEditor.SearchText = StringTable2.GetText(267715)
        RowFilterState.FormatString = StringTable2.GetText(171782)
    End Sub

    ''' <summary>
    ''' Only a left-button double-click on FpSpread1 is handled. A double-click on a column's resize
    ''' edge records that column and runs a ColumnWidthUndoAction2 for it through the undo manager.
    ''' A double-click elsewhere in the column header clears the selection and opens the variable
    ''' name dialog through its menu item.
    ''' </summary>
    Private Sub OnSpreadDoubleClick(sender As Object, e As MouseEventArgs) Handles FpSpread1.MouseDoubleClick
        If e.Clicks = 2 And e.Button = MouseButtons.Left Then
            ' Hit testing uses FpSpread1's coordinates. Hits outside the column header are
            ' ignored.
            Dim hit As FarPoint.Win.Spread.HitTestInformation = FpSpread1.HitTest(e.X, e.Y)
            If hit.Type = FarPoint.Win.Spread.HitTestType.ColumnHeader Then
                If hit.HeaderInfo.InColumnResize Then
                    _isColumnResizing = True
                    _resizingColumnIndex = hit.HeaderInfo.ResizingColumn
                    ' The column is made non-resizable before the undo action is performed on it.
                    DataSheet.Columns(hit.HeaderInfo.ResizingColumn).Resizable = False
                    Dim action As ColumnWidthUndoAction2
                    action = New ColumnWidthUndoAction2(hit.HeaderInfo.ResizingColumn)
                    FpSpread1.UndoManager.PerformUndoAction(action)
                Else
                    ' The selection is cleared before the menu item runs.
                    DataSheet.Models.Selection.ClearSelection()
                    Menu_Data_VariableInfo_Name.PerformClick()
                End If
            End If
        End If
    End Sub
#End Region


End Class
End Namespace
