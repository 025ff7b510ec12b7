Imports Charting

Namespace BRAVATRO
    Partial Public NotInheritable Class VarSelFrm
        Inherits System.Windows.Forms.Form

#Region "Handlers"

        ''' <summary>
        ''' Draw handler for VarsListBox. Besides painting, it keeps the grid column selection in
        ''' step with the list: a selected item adds its column and an unselected one removes it.
        ''' Painting therefore changes grid state, so code that rearranges the lists sets
        ''' _isUpdating first.
        ''' </summary>
        Private Sub DrawFirstListItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles VarsListBox.DrawItem
            'This routine draws an item.

            'Return if the item is not drawable.
            If (e.Index < 0) Then
                Return
            End If

            'Draw the background color depending on the selection.
            Call e.DrawBackground()
            Call e.DrawFocusRectangle()

            'Declare the brush and font used to write the text.
            Dim textBrush As New SolidBrush(Drawing.Color.Black)
            Dim textFont As Font = e.Font

            'Calculate what our image will be
            Dim varname As String = CType(VarsListBox.Items(e.Index), String)
            Dim imag As Image
            Dim r As Rectangle
            ' ColumnNames entry i names grid column i - 1, so vnum is the zero-based grid column.
            ' A name not found in ColumnNames gives -2.
            Dim vnum As Integer = Array.IndexOf(ColumnNames, varname) - 1
            Dim searchIndex As Integer = PreviousSearchIndex(VarsListBox)
            Dim itemSelected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)

            If itemSelected Then
                If textBrush.Color = Drawing.Color.Black Then
                    textBrush.Color = Drawing.Color.White
                End If

                If Not _hasFilter Then
                    'Only if the control is in focus and is not being updated
                    If VarsListBox.Focused And Not _isUpdating Then
                        If Not fpunit_Sheet2.Models.Selection.IsSelected(0, vnum) Then
                            'Select the variable if it is not selected
                            fpunit_Sheet2.Models.Selection.AddSelection(-1, vnum, -1, 1)

                            If fpunit_Sheet2.Models.Selection.Count = 1 Then
                                'Scroll to make the selected column visible
                                ShowPreviewColumn(vnum, FarPoint.Win.Spread.HorizontalPosition.Center)
                            Else
                                'If there is more than one selection and the selection is not visible then
                                'scroll so that it becomes visible
                                If (vnum - 1) < fpUnit.GetViewportLeftColumn(0) Then
                                    ShowPreviewColumn(vnum - 1, FarPoint.Win.Spread.HorizontalPosition.Left)
                                End If
                                ' Same on the right: for vnum 20 with right column 21, 22 > 21
                                ' puts column 21 at the right edge.
                                If (vnum + 2) > fpUnit.GetViewportRightColumn(0) Then
                                    ShowPreviewColumn(vnum + 1, FarPoint.Win.Spread.HorizontalPosition.Right)
                                End If
                            End If
                        ElseIf fpunit_Sheet2.Models.Selection.Count = 1 And _isDirty Then
                            ShowPreviewColumn(vnum, FarPoint.Win.Spread.HorizontalPosition.Center)
                        End If
                    End If
                End If
            Else
                If Not _isUpdating And Not _hasFilter Then
                    If fpunit_Sheet2.Models.Selection.IsSelected(0, vnum) Then
                        'Deselect the variable if it is selected
                        fpunit_Sheet2.Models.Selection.RemoveSelection(-1, vnum, -1, 1)
                        ' Records that a column was dropped, so the next sole selected item is
                        ' recentered.
                        _isDirty = True
                    End If
                End If
            End If

            ' Remembers the last index scrolled to, so the grid scrolls once per change rather
            ' than on every repaint. The second list keeps its own value in _lastColumnIndex.
            If Not (_columnCount = searchIndex) And Not _isUpdating And Not _hasFilter Then
                _columnCount = searchIndex
                ShowPreviewColumn(searchIndex, FarPoint.Win.Spread.HorizontalPosition.Left)
            End If

            Dim varnum As Integer = 0

            ' Items containing this marker text get varnum 0 and _moveBottomImage. The marker is
            ' removed from the displayed name below.
            If (InStr(varname, StringTable2.GetText(181313)) = 0) Then
                varnum = 1
            Else
                varnum = 0
            End If

            ' Items that are also in SelectedVarsListBox are drawn grey and get the checked image:
            ' varnum 1 becomes 3 and 0 becomes 2.
            If SelectedVarsListBox.Items.Contains(varname) Then
                If itemSelected Then
                    textBrush.Color = Drawing.Color.FromArgb(HighlightTone, HighlightTone, HighlightTone)
                Else
                    textBrush.Color = Drawing.Color.FromArgb(120, 120, 120)
                End If

                If varnum = 1 Then
                    varnum = 3
                Else
                    varnum = 2
                End If
            End If

            Select Case varnum
                Case Is = 0
                    imag = _moveBottomImage
                Case Is = 1
                    imag = _markerImage
                Case Is = 2, 3
                    imag = _checkedHighlightImage
            End Select

            ' Without the item list box, every selected item gets the checked image and is
            ' recorded in _searchText. Setting varnum to 3 keeps the image drawn under a filter.
            If UseItemListBox = False And itemSelected Then
                varnum = 3
                imag = _checkedHighlightImage
                _searchText = varname
            End If

            ' The division yields a Double that is rounded on assignment: a height of 20 and an
            ' image of 15 give 2.5, which rounds to 2. imag is only assigned for varnum 0 to 3.
            Dim ImagOffset As Integer = (e.Bounds.Height - imag.Height) / 2
            r = New Rectangle(e.Bounds.X, e.Bounds.Y + ImagOffset, imag.Width, imag.Height)

            ' While a filter is active, only varnum 3 items get an image.
            If (Not _hasFilter) Or varnum = 3 Then
                Call e.Graphics.DrawImage(imag, r)
            End If

            ' Text starts 15 DPI-scaled pixels right of the item edge, leaving room for the image.
            Dim TextFromImage As Single = DpiScaler.ScaleByDpi(15)
            Dim xstartimage As Single = e.Bounds.X + TextFromImage
            Dim srcName As String = Replace(varname, StringTable2.GetText(181313), "")
            ' The column number shown is one-based: vnum + 1.
            Dim varcolname As String = StringTable2.GetText(50052) + CType(vnum + 1, String)

            'DrawString with Vertical Alignment set to Center
            Dim xstart, xsize As Single

            Dim ystart As Single = e.Bounds.Y + ImagOffset
            If ReportSettings.PlatformFlags.ShiftTextDown Then ystart = ystart + 1

            Dim TextSize As Single

            If ReportSettings.ShowColumnValues Then
                'Draw the column name followed by the variable name
                xstart = xstartimage
                xsize = e.Bounds.Width - TextFromImage
                Call e.Graphics.DrawString(varcolname, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
                xstart = xstartimage + _firstTextOffset
                xsize = e.Bounds.Width - TextFromImage - _firstTextOffset
                Call e.Graphics.DrawString(srcName, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
            Else
                xstart = xstartimage
                xsize = e.Bounds.Width - TextFromImage
                Call e.Graphics.DrawString(srcName, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
            End If

            If _isClosing Then
                ' _itemLabels shares the ColumnNames index, hence vnum + 1.
                If Me._itemLabels(vnum + 1) <> "" Then
                    ' Measured before srcName is replaced by the bracketed label, so the label
                    ' starts right after the name. xstart already includes _firstTextOffset when
                    ' column names are shown.
                    TextSize = e.Graphics.MeasureString(srcName, VarsListBox.Font).Width
                    If itemSelected Then
                        If textBrush.Color = Drawing.Color.Black Then
                            textBrush.Color = Drawing.Color.White
                        End If
                    Else
                        textBrush.Color = Drawing.Color.FromArgb(120, 120, 120)
                    End If
                    srcName = StringTable2.GetText(268981) + Me._itemLabels(vnum + 1) + StringTable2.GetText(177008)
                    xstart = xstart + TextSize
                    xsize = xsize - TextSize
                    Call e.Graphics.DrawString(srcName, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
                End If
            End If

        End Sub

        ''' <summary>
        ''' Draw handler for SelectedVarsListBox. It changes the grid selection only while VarsListBox
        ''' lacks focus, so the two lists never both push their selection at once. Only the two
        ''' marker images are used here, and no image is drawn while a filter is active.
        ''' </summary>
        Private Sub DrawSecondListItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles SelectedVarsListBox.DrawItem
            'This routine draws an item.

            'Return if the item is not drawable.
            If (e.Index < 0) Then
                Return
            End If

            'Draw the background color depending on the selection.
            Call e.DrawBackground()
            Call e.DrawFocusRectangle()

            'Declare the brush and font used to write the text.
            Dim textBrush As New SolidBrush(Drawing.Color.Black)
            Dim textFont As Font = e.Font

            'Calculate what our image will be
            Dim varname As String = CType(SelectedVarsListBox.Items(e.Index), String)
            Dim imag As Image
            Dim r As Rectangle
            Dim vnum As Integer = Array.IndexOf(ColumnNames, varname) - 1
            Dim searchIndex As Integer = PreviousSearchIndex(SelectedVarsListBox)
            Dim itemSelected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)

            If itemSelected Then
                If textBrush.Color = Drawing.Color.Black Then
                    textBrush.Color = Drawing.Color.White
                End If

                If Not _hasFilter Then
                    'Only if the first list is not in focus and no update is running
                    If Not VarsListBox.Focused And Not _isUpdating Then
                        If Not fpunit_Sheet2.Models.Selection.IsSelected(0, vnum) Then
                            'Select the variable if it is not selected
                            fpunit_Sheet2.Models.Selection.AddSelection(-1, vnum, -1, 1)

                            If fpunit_Sheet2.Models.Selection.Count = 1 Then
                                'Scroll to make the selected column visible
                                ShowPreviewColumn(vnum, FarPoint.Win.Spread.HorizontalPosition.Center)
                            Else
                                'If there is more than one selection and the selection is not visible then
                                'scroll so that it becomes visible
                                If (vnum - 1) < fpUnit.GetViewportLeftColumn(0) Then
                                    ShowPreviewColumn(vnum - 1, FarPoint.Win.Spread.HorizontalPosition.Left)
                                End If
                                If (vnum + 2) > fpUnit.GetViewportRightColumn(0) Then
                                    ShowPreviewColumn(vnum + 1, FarPoint.Win.Spread.HorizontalPosition.Right)
                                End If
                            End If
                        ElseIf fpunit_Sheet2.Models.Selection.Count = 1 And _isDirty Then
                            ShowPreviewColumn(vnum, FarPoint.Win.Spread.HorizontalPosition.Center)
                        End If
                    End If
                End If
            Else
                ' Deselection follows the same focus rule as selection above.
                If Not VarsListBox.Focused And Not _isUpdating And Not _hasFilter Then
                    If fpunit_Sheet2.Models.Selection.IsSelected(0, vnum) Then
                        'Deselect the variable if it is selected
                        fpunit_Sheet2.Models.Selection.RemoveSelection(-1, vnum, -1, 1)
                        _isDirty = True
                    End If
                End If
            End If

            If Not (_lastColumnIndex = searchIndex) And Not _isUpdating And Not _hasFilter Then
                _lastColumnIndex = searchIndex
                ShowPreviewColumn(searchIndex, FarPoint.Win.Spread.HorizontalPosition.Left)
            End If

            Dim varnum As Integer = 0

            If (InStr(varname, StringTable2.GetText(181313)) = 0) Then
                varnum = 1
            Else
                varnum = 0
            End If

            Select Case varnum
                Case Is = 0
                    imag = _moveBottomImage
                Case Is = 1
                    imag = _markerImage
            End Select

            Dim ImagOffset As Integer = (e.Bounds.Height - imag.Height) / 2
            r = New Rectangle(e.Bounds.X, e.Bounds.Y + ImagOffset, imag.Width, imag.Height)

            If Not _hasFilter Then
                Call e.Graphics.DrawImage(imag, r)
            End If

            Dim TextFromImage As Single = DpiScaler.ScaleByDpi(15)
            Dim xstartimage As Single = e.Bounds.X + TextFromImage
            Dim srcName As String = Replace(varname, StringTable2.GetText(181313), "")
            Dim varcolname As String = StringTable2.GetText(50052) + CType(vnum + 1, String)

            'DrawString with Vertical Alignment set to Center
            Dim xstart, xsize As Single

            Dim ystart As Single = e.Bounds.Y + ImagOffset
            If ReportSettings.PlatformFlags.ShiftTextDown Then ystart = ystart + 1

            Dim TextSize As Single

            If ReportSettings.ShowColumnValues Then
                'Draw the column name followed by the variable name
                xstart = xstartimage
                xsize = e.Bounds.Width - TextFromImage
                Call e.Graphics.DrawString(varcolname, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
                xstart = xstartimage + _lastTextWidth
                xsize = e.Bounds.Width - TextFromImage - _lastTextWidth
                Call e.Graphics.DrawString(srcName, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
            Else
                xstart = xstartimage
                xsize = e.Bounds.Width - TextFromImage
                Call e.Graphics.DrawString(srcName, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
            End If

            If _isClosing Then
                If Me._itemLabels(vnum + 1) <> "" Then
                    TextSize = e.Graphics.MeasureString(srcName, VarsListBox.Font).Width
                    If itemSelected Then
                        If textBrush.Color = Drawing.Color.Black Then
                            textBrush.Color = Drawing.Color.White
                        End If
                    Else
                        textBrush.Color = Drawing.Color.FromArgb(120, 120, 120)
                    End If
                    srcName = StringTable2.GetText(268981) + Me._itemLabels(vnum + 1) + StringTable2.GetText(177008)
                    xstart = xstart + TextSize
                    xsize = xsize - TextSize
                    Call e.Graphics.DrawString(srcName, textFont, textBrush, New RectangleF(xstart, ystart, xsize, e.Bounds.Height))
                End If
            End If

        End Sub

        Private Sub RestoreSelectedItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelAdd.Click
            'Save the original set of selected items.
            Dim count As Integer = VarsListBox.SelectedIndices.Count
            Dim items As String()
            ' items is one-based, and slot 0 stays unused. With no selection both loops do
            ' nothing.
            ReDim items(count)
            Dim i As Integer
            For i = 1 To count
                items(i) = VarsListBox.SelectedItems(i - 1)
            Next i

            ' The saved names are reselected after ClearItemList. IsReadOnly stays True for the
            ' whole rebuild.
            IsReadOnly = True
            ClearItemList()

            VarsListBox.BeginUpdate()
            ' The handler is detached so that re-adding items does not raise SelectedIndexChanged
            ' once per item.
            RemoveHandler VarsListBox.SelectedIndexChanged, AddressOf lstContinuous_SelectedIndexChanged
            For i = 1 To count
                VarsListBox.SelectedItems.Add(items(i))
            Next i
            AddHandler VarsListBox.SelectedIndexChanged, AddressOf lstContinuous_SelectedIndexChanged

            VarsListBox.EndUpdate()

            IsReadOnly = False
            ScrollToSelection()

        End Sub

        Private Sub ScrollToSelection(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelTop.Click
            ' _isUpdating keeps the draw handlers from editing the grid selection while items are
            ' moved.
            _isUpdating = True
            Dim index As Integer
            Dim list As ListBox = SelectedVarsListBox
            AppHelpers.MoveSelectedItems(list, 0)
            SyncSheetSelection(CType(list, RENLEVO1.ListBoxNC))
            _isUpdating = False
            UpdateButtonStates()
            ' If the last item is selected, scroll so the lowest selected index is at the top.
            For Each index In SelectedVarsListBox.SelectedIndices
                If index = SelectedVarsListBox.Items.Count - 1 Then
                    'Scroll to make the selected item visible
                    SelectedVarsListBox.TopIndex = SelectedVarsListBox.SelectedIndex
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets the menu checks from the flags. Some checks are inverted: contLbl is checked when
        ''' KeepSelection is False, and catLbl is checked when IsPreviewEnabled is False.
        ''' </summary>
        Private Sub UpdateMenuState(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSelView.DropDownOpening
            If Not _hasFilter Then
                If _allowMulti = True Then
                    MenuSel2.Visible = False
                    If _allowSingle Then
                        MenuSel3.Checked = ShowHidden
                    Else
                        MenuSel3.Visible = False
                    End If
                Else
                    MenuSel3.Visible = False
                    MenuSel2.Checked = Not KeepSelection
                End If
            Else
                MenuSel2.Visible = False
                MenuSel3.Visible = False
            End If

            If UseItemListBox = True Then
                MenuSel4.Checked = Not IsPreviewEnabled
            Else
                MenuSel4.Visible = False
            End If

            MenuSel7.Checked = ReportSettings.ShowColumnValues

            If Not _hideSecondaryMenu Then
                MenuSel8.Checked = _isClosing
            Else
                MenuSel8.Visible = False
            End If
            ' The two layout items act as a pair, and exactly one of them is checked.
            MenuSel5.Checked = Not (ReportSettings.IsAscending)
            MenuSel6.Checked = ReportSettings.IsAscending

        End Sub

        ''' <summary>
        ''' sender must be a ToolStripMenuItem, or CType throws InvalidCastException. Toggles that
        ''' change list content call SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled). Display-only toggles just repaint, since the
        ''' draw handlers read the flags.
        ''' </summary>
        Private Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSel2.Click, MenuSel3.Click, MenuSel4.Click, MenuSel7.Click, MenuSel8.Click, MenuSel5.Click, MenuSel6.Click
            'This routine handles any customized menu clicks.
            Dim nom As String = CType(sender, System.Windows.Forms.ToolStripMenuItem).Name

            If (nom = MenuSel2.Name) Then
                KeepSelection = Not (KeepSelection)
                SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            ElseIf (nom = MenuSel3.Name) Then
                ShowHidden = Not (ShowHidden)
                SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            ElseIf (nom = MenuSel4.Name) Then
                IsPreviewEnabled = Not (IsPreviewEnabled)
                SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            ElseIf (nom = MenuSel7.Name) Then
                'Toggle the display of column labels and values.
                ReportSettings.ShowColumnValues = Not (ReportSettings.ShowColumnValues)
                ' Header row 0 follows the same setting as the column names drawn in the lists.
                fpunit_Sheet2.ColumnHeader.Rows(0).Visible = ReportSettings.ShowColumnValues
                VarsListBox.Refresh()
                SelectedVarsListBox.Refresh()
            ElseIf (nom = MenuSel8.Name) Then
                _isClosing = Not (_isClosing)
                VarsListBox.Refresh()
                SelectedVarsListBox.Refresh()
            ElseIf (nom = MenuSel5.Name) Then
                'Change from one column to two columns
                ReportSettings.IsAscending = False
                SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            ElseIf (nom = MenuSel6.Name) Then
                'Change from two columns to one column
                ReportSettings.IsAscending = True
                SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            End If
        End Sub

        Private Sub UpdateButtonStates(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariableNameToolStripMenuItem.DropDownOpening
            Dim lst As RENLEVO1.ListBoxNC = SelectedVarsListBox

            'Enable the menu items based on whether items are selected or not.
            SortToolStripMenuItem1.Enabled = (lst.SelectedItems.Count > 0)
            SortByToolStripMenuItem.Enabled = (lst.SelectedItems.Count > 0)
            SortUpToolStripMenuItem2.Enabled = (lst.SelectedItems.Count > 0)
            SortDownToolStripMenuItem3.Enabled = (lst.SelectedItems.Count > 0)
            ' Select All is disabled when every item is selected, which includes an empty list (0
            ' = 0).
            VariableLabelToolStripMenuItem.Enabled = Not (lst.SelectedItems.Count = lst.Items.Count)

            lst = Nothing
        End Sub

        Private Sub OnListMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariableLabelToolStripMenuItem.Click, SortToolStripMenuItem1.Click, SortByToolStripMenuItem.Click, SortUpToolStripMenuItem2.Click, SortDownToolStripMenuItem3.Click
            'This routine handles the list's context menu clicks.
            Dim count, vnum As Integer
            Dim item As String
            Dim nom As String = CType(sender, System.Windows.Forms.ToolStripMenuItem).Name

            If (nom = VariableLabelToolStripMenuItem.Name) Then
                'Select the grid columns of the first hundred items in the list.
                PrepareSelection()
                ' DoEvents lets pending repaints, whose draw handlers edit the grid selection, run
                ' before the selection is cleared and again before it is rebuilt.
                Application.DoEvents()
                fpunit_Sheet2.Models.Selection.ClearSelection()
                Application.DoEvents()
                Dim lst As RENLEVO1.ListBoxNC = SelectedVarsListBox
                If lst.Items.Count > 0 Then
                    vnum = Array.IndexOf(ColumnNames, lst.Items(0)) - 1
                    ' Scrolls the first item's column to the left edge before selecting the
                    ' columns.
                    ShowPreviewColumn(vnum, FarPoint.Win.Spread.HorizontalPosition.Left)
                    count = 0
                    For Each item In lst.Items
                        count = count + 1
                        ' count is raised before the test, so items 1 to 100 are selected and the
                        ' rest are skipped.
                        If count > 100 Then
                            Exit For
                        End If
                        vnum = Array.IndexOf(ColumnNames, item) - 1
                        If Not fpunit_Sheet2.Models.Selection.IsSelected(0, vnum) Then
                            fpunit_Sheet2.Models.Selection.AddSelection(-1, vnum, -1, 1)
                        End If
                    Next
                End If
                lst = Nothing
                UpdateButtonStates()
            ElseIf (nom = SortToolStripMenuItem1.Name) Then
                RemoveSelectedItems()
            ElseIf (nom = SortByToolStripMenuItem.Name) Then
                ClearItemList()
                VarsListBox.Focus()
            ElseIf (nom = SortUpToolStripMenuItem2.Name) Then
                ' Blocks grid sync from the draw handlers while the items are reordered.
                _isUpdating = True
                SortListBoxItems(False)
                _isUpdating = False
                UpdateButtonStates()
            ElseIf (nom = SortDownToolStripMenuItem3.Name) Then
                _isUpdating = True
                SortListBoxItems(True)
                _isUpdating = False
                UpdateButtonStates()
            End If
        End Sub

#End Region

    End Class
End Namespace
