' Lets the user manage the active workbook's value label lists from this form: import a two-column
' text file onto the grid, save the grid as a new list, and create, duplicate, rename or delete
' lists. Lists live in WorkbookState.LabelLists at positions 1 to LabelCount, and ListNamesBox
' shows them in the same order, so each handler converts between the two with _arrayBase. Choosing
' a list in the box copies it onto SpreadSheet, and each handler that changes a list sets
' IsTruncated on the workbook state.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Imports only after a Yes answer when the grid already holds rows. The sheet is cleared
    ''' lazily, at the first line that parses into at least two columns, so a file with no usable
    ''' lines leaves the grid as it was.
    ''' </summary>
    Private Sub LoadLabelsClick(sender As System.Object, e As System.EventArgs) Handles ImportListButton.Click, ImportListButton2.Click
        Dim Proceed = True
        If ExportHelpers.GetMaxNonEmptyRowExtent(SpreadSheet, 0, 1) > 0 Then
            Proceed = (MessageBox.Show(StringTable2.GetText(319091), StringTable2.GetText(314869), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes)
        End If
        If Proceed Then

            Dim fName As String = ""
            Dim LabelFile As New DataFile
            Try
                Dim j As Integer = 0
                If ExportHelpers.ShowOpenDialog(fName, j, ValueModule._FileList.Value_Label) = System.Windows.Forms.DialogResult.OK Then
                    LabelFile.Open(FileHelpers.StorageFormat.Text, fName, False)
                    Dim Line As String
                    Dim words(0) As String
                    Dim Num As Integer
                    Dim row As Integer

                    ' Each line is split on a separator read from the string table; words(1) and
                    ' words(2) hold the first two columns, and lines with fewer columns are
                    ' skipped without using a grid row.
                    Do Until LabelFile.AtEndOfFile()
                        Line = LabelFile.ReadLine()
                        Num = LineParser.GetColumnCount(Line, StringTable2.GetText(171779), words)
                        If Num >= 2 Then
                            If row = 0 Then SpreadSheet.ClearRange(0, 0, SpreadSheet.NonEmptyRowCount, 2, True)
                            row = row + 1
                            ' Grows the grid 500 rows at a time. For example, with RowCount 500
                            ' the 501st usable line raises it to 1000 before the write.
                            If row > SpreadSheet.RowCount Then SpreadSheet.RowCount += 500
                            ExportHelpers.SetCellValueSafe(SpreadSheet, row, 1, words(1))
                            ExportHelpers.SetCellValueSafe(SpreadSheet, row, 2, words(2))
                        End If
                    Loop
                End If
            Catch exn As Exception
                MsgBox(StringTable2.GetText(175695) & FormatHelpers.AddQuotes(fName, False) & StringTable2.GetText(172067), MsgBoxStyle.OkOnly)
            End Try
            LabelFile.Close()
        End If
    End Sub


    ''' <summary>
    ''' Creates a new list and fills it from the grid. It relies on AddValueLabelList appending the
    ''' list at position LabelCount, since that slot is read straight after.
    ''' </summary>
    Private Sub AddLabelClick(sender As System.Object, e As System.EventArgs) Handles SaveAsListButton.Click
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim name As String = LabelHelpers.NextValueLabelName()
        If EditNameDescFrm.DoEdit(name, StringTable2.GetText(319331), StringTable2.GetText(319352), Me) = System.Windows.Forms.DialogResult.OK Then
            If Not LabelHelpers.LabelNameExists(0, name) Then
                LabelHelpers.AddValueLabelList(name)
                ReadSheetIntoLabelList(GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount))
                Dim Item As Integer = ListNamesBox.Items.Add(GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount).Name)
            Else
                MessageBox.Show(StringTable2.GetText(319379), StringTable2.GetText(319537), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' A duplicate name closes the whole form through the Cancel button instead of
                ' asking again.
                CancelButton.PerformClick()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Deletes the selected list after a warning built from FindMatchingLabels' count and names for
    ''' that list.
    ''' </summary>
    Private Sub DeleteLabelClick(sender As System.Object, e As System.EventArgs) Handles DeleteListButton.Click
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim MyResponse As System.Windows.Forms.DialogResult
        Dim Pos As Integer = ListNamesBox.SelectedIndex + _arrayBase
        Dim count As Integer
        Dim varnames(0) As String
        Dim Msg As String
        Dim Title As String

        FindMatchingLabels(GrdF.WorkbookState.LabelLists(Pos).Name, count, varnames)
        Title = StringTable2.GetText(319572) & FormatHelpers.AddQuotes(GrdF.WorkbookState.LabelLists(Pos).Name, False) & StringTable2.GetText(269294)
        Msg = StringTable2.GetText(319621)
        Msg = Msg & StringTable2.GetText(319708)
        Msg = Msg & StringTable2.GetText(319852)
        ' The warning has three forms: none found, exactly one name, or a count followed by at
        ' most five names. For example, count 8 lists varnames(1) to varnames(5) and then appends
        ' the extra note for the three left out.
        If count = 0 Then
            Msg = Msg & StringTable2.GetText(319939)
        ElseIf count = 1 Then
            Msg = Msg & StringTable2.GetText(320050)
            Msg = Msg & StringTable2.GetText(320153) & varnames(1) & StringTable2.GetText(278581)
            Msg = Msg & StringTable2.GetText(320162)
            Msg = Msg & StringTable2.GetText(320277)
        Else
            Msg = Msg & StringTable2.GetText(320322) & count & StringTable2.GetText(320365)
            Dim Max = MathHelper.Min(5, count)
            For i = 1 To Max
                Msg = Msg & StringTable2.GetText(320153) & varnames(i) & StringTable2.GetText(175687)
            Next i
            If count > Max Then Msg = Msg & StringTable2.GetText(320426)
            Msg = Msg & StringTable2.GetText(175687)
            Msg = Msg & StringTable2.GetText(320445)
            Msg = Msg & StringTable2.GetText(320564)
        End If
        Msg = Msg & StringTable2.GetText(320639)
        MyResponse = MessageBox.Show(Msg, Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If MyResponse = System.Windows.Forms.DialogResult.Yes Then


            ' Shifts later lists down one slot by cloning. With LabelCount 4 and Pos 2, slots 3
            ' and 4 move to 2 and 3. The count then drops to 3 and ReDim Preserve trims the stale
            ' last slot.
            For J As Integer = Pos To GrdF.WorkbookState.LabelCount - 1
                GrdF.WorkbookState.LabelLists(J) = CType(GrdF.WorkbookState.LabelLists(J + 1).Clone(), ImportSettings.ValueLabelListType)
            Next J

            GrdF.WorkbookState.LabelCount = GrdF.WorkbookState.LabelCount - 1
            ReDim Preserve GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount)
            Dim NewPos As Integer
            ' If the last list was deleted, selection moves to the new last one. Otherwise it
            ' stays at the same position, which now holds the list that followed.
            If Pos = GrdF.WorkbookState.LabelCount + 1 Then
                NewPos = GrdF.WorkbookState.LabelCount
            Else
                NewPos = Pos
            End If
            ListNamesBox.Items.RemoveAt(Pos - _arrayBase)
            ListNamesBox.SelectedIndex = NewPos - _arrayBase
            UpdateButtonsEnabled()
            GrdF.WorkbookState.IsTruncated = True
        End If
    End Sub


    ''' <summary>
    ''' Appends a clone of the selected list at a new last slot, then names it. The array is grown
    ''' before cloning so that the slot exists.
    ''' </summary>
    Private Sub DuplicateLabelClick(sender As System.Object, e As System.EventArgs) Handles DuplicateListButton.Click
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim name As String
        Dim J As Integer = 1
        Dim Pos As Integer = ListNamesBox.SelectedIndex + _arrayBase
        GrdF.WorkbookState.LabelCount = GrdF.WorkbookState.LabelCount + 1
        ReDim Preserve GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount)
        GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount) = CType(GrdF.WorkbookState.LabelLists(Pos).Clone(), ImportSettings.ValueLabelListType)
        ' Tries numbered names built around the source list's name, with J starting at 1, until
        ' LabelNameExists reports no clash. For example, if candidates 1 and 2 are taken, the copy
        ' gets number 3.
        Do
            name = StringTable2.GetText(320769) & CStr(J) & StringTable2.GetText(320780) & GrdF.WorkbookState.LabelLists(Pos).Name & StringTable2.GetText(36886)
            If Not LabelHelpers.LabelNameExists(0, name) Then Exit Do
            J = J + 1
        Loop
        GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount).Name = name
        Dim Item = ListNamesBox.Items.Add(GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount).Name)
        GrdF.WorkbookState.IsTruncated = True
    End Sub


    ''' <summary>
    ''' Renames the selected list. When FindMatchingLabels reports any matches, the user must first
    ''' confirm; with none, the dialog opens straight away.
    ''' </summary>
    Private Sub EditLabelClick(sender As System.Object, e As System.EventArgs) Handles RenameListButton.Click
        Dim Pos As Integer = ListNamesBox.SelectedIndex + _arrayBase
        Dim MyResponse As System.Windows.Forms.DialogResult
        ' The With block is bound to the array element at Pos, so assigning .Name below updates
        ' that stored list.
        With AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(Pos)
            Dim Name As String = .Name
            Dim Proceed = True
            Dim count As Integer
            Dim varnames(0) As String
            Dim Msg As String
            Dim Title As String
            FindMatchingLabels(.Name, count, varnames)
            If count > 0 And Proceed Then
                Title = StringTable2.GetText(320791) & FormatHelpers.AddQuotes(Name, False) & StringTable2.GetText(269294)
                Msg = StringTable2.GetText(320840)
                Msg = Msg & StringTable2.GetText(320970)
                If count = 1 Then
                    Msg = Msg & StringTable2.GetText(320050)
                    Msg = Msg & StringTable2.GetText(320153) & varnames(1) & StringTable2.GetText(278581)
                    Msg = Msg & StringTable2.GetText(320162)
                    Msg = Msg & StringTable2.GetText(320277)
                Else
                    Msg = Msg & StringTable2.GetText(320322) & count & StringTable2.GetText(320365)
                    Dim Max = MathHelper.Min(5, count)
                    For i = 1 To Max
                        Msg = Msg & StringTable2.GetText(320153) & varnames(i) & StringTable2.GetText(175687)
                    Next i
                    If count > Max Then Msg = Msg & StringTable2.GetText(320426)
                    Msg = Msg & StringTable2.GetText(175687)
                    Msg = Msg & StringTable2.GetText(321053)
                    Msg = Msg & StringTable2.GetText(321221)
                    Msg = Msg & StringTable2.GetText(321351)
                End If
                Msg = Msg & StringTable2.GetText(321396)
                MyResponse = MessageBox.Show(Msg, Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Else
                MyResponse = System.Windows.Forms.DialogResult.Yes
            End If


            If MyResponse = System.Windows.Forms.DialogResult.Yes Then
                ' Repeats the name dialog until a name passes the check or the user cancels. A
                ' clash shows an error and reopens the dialog holding the rejected name.
                Do
                    If EditNameDescFrm.DoEdit(Name, StringTable2.GetText(319331), StringTable2.GetText(321526), Me) = System.Windows.Forms.DialogResult.OK Then

                        ' Unlike the add and duplicate checks, which pass 0, this check passes Pos
                        ' as the first argument.
                        If Not LabelHelpers.LabelNameExists(Pos, Name) Then
                            .Name = Name
                            ListNamesBox.Items(Pos - _arrayBase) = .Name
                            AppContext.ChartFormFactory.ActiveForm().WorkbookState.IsTruncated = True
                            Exit Do
                        End If

                        MessageBox.Show(StringTable2.GetText(319379), StringTable2.GetText(319537), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Proceed = False
                    Else
                        Exit Do
                    End If
                Loop
            End If
        End With
    End Sub


    ''' <summary>
    ''' Creates an empty list, selects it, and then closes the form through the OK button. It relies
    ''' on AddValueLabelList placing the new list at position LabelCount, as AddLabelClick does.
    ''' </summary>
    Private Sub InsertLabelClick(sender As System.Object, e As System.EventArgs) Handles NewListButton.Click
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim name As String = LabelHelpers.NextValueLabelName()
        If EditNameDescFrm.DoEdit(name, StringTable2.GetText(319331), StringTable2.GetText(319352), Me) = System.Windows.Forms.DialogResult.OK Then

            If Not LabelHelpers.LabelNameExists(0, name) Then
                LabelHelpers.AddValueLabelList(name)
                Dim Item = ListNamesBox.Items.Add(GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount).Name)
                ' Setting SelectedItem raises ListSelectionChanged, which puts the new list on the
                ' grid before the form closes.
                ListNamesBox.SelectedItem = GrdF.WorkbookState.LabelLists(GrdF.WorkbookState.LabelCount).Name
                UpdateButtonsEnabled()
                GrdF.WorkbookState.IsTruncated = True
                OkButton.PerformClick()
            Else
                MessageBox.Show(StringTable2.GetText(319379), StringTable2.GetText(319537), MessageBoxButtons.OK, MessageBoxIcon.Error)
                CancelButton.PerformClick()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Keeps the grid and caption in step with the list box.
    ''' </summary>
    Private Sub ListSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListNamesBox.SelectedIndexChanged

        ' Passes only when SelectedIndex + _arrayBase is at least 1, a valid array position. No
        ' selection, which gives -1, falls to the else branch.
        If ListNamesBox.SelectedIndex >= 1 - _arrayBase Then
            Call PutListOnSheet(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(ListNamesBox.SelectedIndex + _arrayBase))
            ListLabel.Text = StringTable2.GetText(275789) & FormatHelpers.AddQuotes(CStr(ListNamesBox.SelectedItem), False) & StringTable2.GetText(318739)
        Else


            ' With no list chosen, the whole grid is cleared and the caption is reset.
            SpreadSheet.ClearRange(0, 0, SpreadSheet.RowCount, SpreadSheet.ColumnCount, True)
            ListLabel.Text = StringTable2.GetText(317775)

        End If

        UpdateButtonsEnabled()
    End Sub


    ''' <summary>
    ''' Despite its name, this handles the Browse button. It opens the file dialog starting from
    ''' _currentLabelName and applies the chosen file.
    ''' </summary>
    Private Sub FileNameLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileBrowseButton.Click

        Dim fName As String = ""
        Try
            fName = _currentLabelName
            Dim i As Integer = 0
            Dim MyResponse As System.Windows.Forms.DialogResult = ExportHelpers.ShowOpenDialog(fName, i, ValueModule._FileList.Value_Label)
            ' The comparison ignores case, so picking the same path in other letter case does not
            ' reload it. Only a different path updates the stored name and text box and calls
            ' ApplyValueLabelInput.
            If UCase(fName) <> UCase(_currentLabelName) Then
                _currentLabelName = fName
                FilePathTextBox.Text = fName
                ApplyValueLabelInput(fName)
            End If
        Catch exn As Exception
            ' An error from the dialog or from ApplyValueLabelInput is reported with the file
            ' name.
            MsgBox(StringTable2.GetText(175695) & FormatHelpers.AddQuotes(fName, False) & StringTable2.GetText(172067), MsgBoxStyle.OkOnly)
        End Try

    End Sub
End Class
End Namespace
