Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
    Inherits System.Windows.Forms.Form


    Private Sub LoadLabelsClick(sender As System.Object, e As System.EventArgs)
        Dim Proceed = True
        ' The user is asked to confirm only when the sheet already holds data. An empty sheet is
        ' loaded without a prompt.
        If ExportHelpers.GetMaxNonEmptyRowExtent(DataSheet(), 0, 1) > 0 Then
            Proceed = (MessageBox.Show(StringTable2.GetText(319091), StringTable2.GetText(314869), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes)
        End If
        If Proceed Then

            Dim fName As String = ""
            Dim LabelFile As New DataFile
            Try
                Dim j As Integer = 0
                If ExportHelpers.ShowOpenDialog(fName, j, ValueModule._FileList.Value_Label) = System.Windows.Forms.DialogResult.OK Then
                    Dim good As Boolean = LabelFile.Open(FileHelpers.StorageFormat.Text, fName, False)
                    Dim Line As String
                    Dim words(0) As String
                    Dim Num As Integer
                    Dim row As Integer

                    ' Lines with fewer than two columns are skipped. The sheet is cleared only
                    ' when the first usable line arrives, so a file with no usable lines leaves
                    ' the current contents untouched.
                    Do Until LabelFile.AtEndOfFile()
                        Line = LabelFile.ReadLine()
                        Num = LineParser.GetColumnCount(Line, StringTable2.GetText(171779), words)
                        If Num >= 2 Then
                            If row = 0 Then DataSheet().ClearRange(0, 0, DataSheet().NonEmptyRowCount, 2, True)
                            row = row + 1
                            ' Rows are added 500 at a time when a value would fall past the last
                            ' row. Data starts at row 1.
                            If row > DataSheet().RowCount Then DataSheet().RowCount += 500
                            ' The split fields are read from index 1, and only the first two
                            ' columns are kept.
                            ExportHelpers.SetCellValueSafe(DataSheet(), row, 1, words(1))
                            ExportHelpers.SetCellValueSafe(DataSheet(), row, 2, words(2))
                        End If
                    Loop
                End If
            Catch exn As Exception
                Dim MyResponse As MsgBoxResult = MsgBox(StringTable2.GetText(175695) & FormatHelpers.AddQuotes(fName, False) & StringTable2.GetText(172067), MsgBoxStyle.OkOnly)
            End Try
            ' Close runs whether or not the read failed or the dialog was cancelled.
            Dim ok As Boolean = LabelFile.Close()
        End If
    End Sub


    Private Sub AddLabelClick(sender As System.Object, e As System.EventArgs)
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim name As String = LabelHelpers.NewLabelName()
        If EditNameDescFrm.DoEdit(name, StringTable2.GetText(319331), StringTable2.GetText(319352), Me) = System.Windows.Forms.DialogResult.OK Then
            If Not LabelHelpers.LabelNameExists(0, name) Then
                LabelHelpers.AddValueLabelList(name)
                ' AddValueLabelList places the new list at index Cnt, so the sheet contents are
                ' copied into that last entry.
                ReadSheetIntoLabelList(GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt))
                Dim Item As Integer = LabelListBox.Items.Add(GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt).Name)
            Else
                Dim d = MessageBox.Show(StringTable2.GetText(319379), StringTable2.GetText(319537), MessageBoxButtons.OK, MessageBoxIcon.Error)
                CancelBut.PerformClick()
            End If
        End If
    End Sub


    Private Sub DeleteLabelClick(sender As System.Object, e As System.EventArgs)
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim MyResponse As System.Windows.Forms.DialogResult
        Dim Pos As Integer = LabelListBox.SelectedIndex + _arrayBase
        Dim count As Integer
        Dim varnames(0) As String
        Dim Msg As String
        Dim Title As String

        ' varnames is filled from index 1. At most five names are listed, and one extra line is
        ' added when more variables use the list.
        FindMatchingLabels(GrdF.WorkbookState.Labels(Pos).Name, count, varnames)
        Title = StringTable2.GetText(319572) & FormatHelpers.AddQuotes(GrdF.WorkbookState.Labels(Pos).Name, False) & StringTable2.GetText(269294)
        Msg = StringTable2.GetText(319621)
        Msg = Msg & StringTable2.GetText(319708)
        Msg = Msg & StringTable2.GetText(319852)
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


            ' Each later entry is shifted down one slot as a clone, so no two slots refer to the
            ' same list object. Slot Cnt is then dropped by the ReDim below.
            For J As Integer = Pos To GrdF.WorkbookState.Cnt - 1
                GrdF.WorkbookState.Labels(J) = CType(GrdF.WorkbookState.Labels(J + 1).Clone(), ImportSettings.ValueLabelListType)
            Next J

            GrdF.WorkbookState.Cnt = GrdF.WorkbookState.Cnt - 1
            ReDim Preserve GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt)
            Dim NewPos As Integer
            ' If the last entry was deleted, the selection moves to the new last entry. Otherwise
            ' it stays at Pos, which now holds the entry that followed. For example, with Cnt = 4
            ' and Pos = 4, Cnt becomes 3 and NewPos is 3.
            If Pos = GrdF.WorkbookState.Cnt + 1 Then
                NewPos = GrdF.WorkbookState.Cnt
            Else
                NewPos = Pos
            End If
            ' The list box is updated only after the array has shrunk, so list positions and array
            ' positions line up again.
            LabelListBox.Items.RemoveAt(Pos - _arrayBase)
            LabelListBox.SelectedIndex = NewPos - _arrayBase
            UpdateButtonsEnabled()
            GrdF.WorkbookState.Modified = True
        End If
    End Sub


    Private Sub DuplicateLabelClick(sender As System.Object, e As System.EventArgs)
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim name As String
        Dim J As Integer = 1
        Dim Pos As Integer = LabelListBox.SelectedIndex + _arrayBase
        ' The array grows by one, and a clone of the selected list goes into the new last slot
        ' before its name is chosen.
        GrdF.WorkbookState.Cnt = GrdF.WorkbookState.Cnt + 1
        ReDim Preserve GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt)
        GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt) = CType(GrdF.WorkbookState.Labels(Pos).Clone(), ImportSettings.ValueLabelListType)
        ' J counts up from 1 until the built name is free, so the first free numbered variant of
        ' the original name is used.
        Do
            name = StringTable2.GetText(320769) & CStr(J) & StringTable2.GetText(320780) & GrdF.WorkbookState.Labels(Pos).Name & StringTable2.GetText(36886)
            If LabelHelpers.IsLabelNameFree(name, 0) Then Exit Do
            J = J + 1
        Loop
        GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt).Name = name
        Dim Item = LabelListBox.Items.Add(GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt).Name)
        GrdF.WorkbookState.Modified = True
    End Sub


    Private Sub EditLabelClick(sender As System.Object, e As System.EventArgs)
        Dim Pos As Integer = LabelListBox.SelectedIndex + _arrayBase
        Dim MyResponse As System.Windows.Forms.DialogResult
        With AppContext.ChartFormFactory.ActiveForm().WorkbookState.Labels(Pos)
            Dim Name As String = .Name
            Dim Proceed = True
            Dim count As Integer
            Dim varnames(0) As String
            Dim Msg As String
            Dim Title As String
            FindMatchingLabels(.Name, count, varnames)
            ' Proceed is always True here, so the warning depends only on whether any variable
            ' uses the list.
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
                ' The rename dialog is shown again after each duplicate name until a unique name
                ' is entered or the dialog is cancelled.
                Do
                    If EditNameDescFrm.DoEdit(Name, StringTable2.GetText(319331), StringTable2.GetText(321526), Me) = System.Windows.Forms.DialogResult.OK Then

                        If Not LabelHelpers.LabelNameExists(Pos, Name) Then
                            .Name = Name
                            LabelListBox.Items(Pos - _arrayBase) = .Name
                            AppContext.ChartFormFactory.ActiveForm().WorkbookState.Modified = True
                            Exit Do
                        End If

                        MyResponse = MessageBox.Show(StringTable2.GetText(319379), StringTable2.GetText(319537), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Proceed = False
                    Else
                        Exit Do
                    End If
                Loop
            End If
        End With
    End Sub


    Private Sub InsertLabelClick(sender As System.Object, e As System.EventArgs)
        Dim GrdF As GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim name As String = LabelHelpers.NewLabelName()
        If EditNameDescFrm.DoEdit(name, StringTable2.GetText(319331), StringTable2.GetText(319352), Me) = System.Windows.Forms.DialogResult.OK Then

            ' Unlike AddLabelClick, this does not copy the sheet into the new list. It selects the
            ' new entry and then confirms the form.
            If Not LabelHelpers.LabelNameExists(0, name) Then
                LabelHelpers.AddValueLabelList(name)
                Dim Item = LabelListBox.Items.Add(GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt).Name)
                LabelListBox.SelectedItem = GrdF.WorkbookState.Labels(GrdF.WorkbookState.Cnt).Name
                UpdateButtonsEnabled()
                GrdF.WorkbookState.Modified = True
                OK.PerformClick()
            Else
                Dim d = MessageBox.Show(StringTable2.GetText(319379), StringTable2.GetText(319537), MessageBoxButtons.OK, MessageBoxIcon.Error)
                CloseBut.PerformClick()
            End If
        End If
    End Sub


    Private Sub ListSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The list maps to Labels by adding _arrayBase, and only array entries from 1 up are shown
        ' in the sheet. With _arrayBase = 1, SelectedIndex 0 shows Labels(1), and SelectedIndex -1
        ' (no selection) maps to 0 and clears the sheet instead.
        If LabelListBox.SelectedIndex >= 1 - _arrayBase Then
            Call ShowLabelListInSheet(AppContext.ChartFormFactory.ActiveForm().WorkbookState.Labels(LabelListBox.SelectedIndex + _arrayBase))
            LabelName.Text = StringTable2.GetText(275789) & FormatHelpers.AddQuotes(CStr(LabelListBox.SelectedItem), False) & StringTable2.GetText(318739)
        Else


            DataSheet().ClearRange(0, 0, DataSheet().RowCount, DataSheet().ColumnCount, True)
            LabelName.Text = StringTable2.GetText(317775)

        End If

        UpdateButtonsEnabled()
    End Sub


    Private Sub FileNameLeave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim fName As String = ""
        Try
            fName = _currentLabelName
            Dim i As Integer = 0
            Dim MyResponse As System.Windows.Forms.DialogResult = ExportHelpers.ShowOpenDialog(fName, i, ValueModule._FileList.Value_Label)
            ' The name is compared without regard to case, so picking the same file with different
            ' casing does not reload it.
            If UCase(fName) <> UCase(_currentLabelName) Then
                _currentLabelName = fName
                FnameBox.Text = fName
                ApplyValueLabelInput(fName)
            End If
        Catch exn As Exception
            Dim MyResponse As MsgBoxResult = MsgBox(StringTable2.GetText(175695) & FormatHelpers.AddQuotes(fName, False) & StringTable2.GetText(172067), MsgBoxStyle.OkOnly)
        End Try

    End Sub
End Class
End Namespace
