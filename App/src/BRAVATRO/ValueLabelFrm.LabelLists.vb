' Moves value-label lists between the workbook, an editing grid and delimited text. Distinct
' values from a data column can be loaded into the grid, and grid rows can be read back into a
' 1-based value/label list. A list can also be joined into a single delimited string. A label
' specification is parsed into a list-column, file or named source, and a stored list is edited in
' a nested copy of this form whose result is written back. Screen modes switch control visibility
' and grid editability, and button enablement follows the selected list and the workbook's label
' count.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Text
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A path ending in .TXT that exists is handed to the shell to open. Any other path is opened
    ''' by the program associated with an empty temporary file, as reported by FindExecutableA, or
    ''' by a fallback program from the string table when no association is found. Any exception ends
    ''' in a message box.
    ''' </summary>
    Private Sub OnViewOutputClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditFileButton.Click
        Try
            If File.Exists(_currentLabelName) And Strings.Right(UCase(_currentLabelName), 4) = ".TXT" Then
                System.Diagnostics.Process.Start(_currentLabelName)
            Else
                ' The temporary file must exist on disk for the association lookup to work; it is
                ' deleted once the executable path is in Buffer.
                Dim FileName As String = Path.GetTempFileName()
                Dim F As FileStream = File.Create(FileName)
                F.Close()
                Dim Buffer As New StringBuilder(260)
                Dim StartDir As String = Nothing
                LabelHelpers.FindExecutableA(FileName, StartDir, Buffer)
                File.Delete(FileName)
                If Buffer.Length > 0 Then
                    System.Diagnostics.Process.Start(Buffer.ToString(), """" & _currentLabelName & """")
                Else
                    System.Diagnostics.Process.Start(StringTable2.GetText(321568), """" & _currentLabelName & """")
                End If
            End If
        Catch e As Exception
            MsgBox("Unable to put selected file on queue for printing", MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the string from entries 1 to NumValueLabels as value, separator text 180058, label,
    ''' DefaultCode for each pair. Two pairs 1/A and 2/B give "1", separator, "A", DefaultCode, "2",
    ''' separator, "B" after the final trim. An empty list returns "".
    ''' </summary>
    Private Function BuildValueLabelString() As String
        Dim Label As String
        Dim Result As String = ""
        For I As Integer = 1 To _valueLabelList.NumValueLabels
            Dim Value As String = _valueLabelList.Values(I)
            Label = _valueLabelList.Labels(I)
            If Not IsNumeric(Value) Then
                ' InStr positions are zero or positive, so their bitwise Or is nonzero exactly
                ' when at least one marker occurs. Only then is the text passed through
                ' GeneralUnTic.
                If (InStr(Value, StringTable2.GetText(50052)) Or InStr(Value, StringTable2.GetText(180058)) Or InStr(Value, ValueModule.DefaultCode)) <> 0 Then
                    Value = FormatHelpers.GeneralUnTic(Value, False)
                End If
            End If
            If Not IsNumeric(Label) Then
                If (InStr(Label, StringTable2.GetText(50052)) Or InStr(Label, StringTable2.GetText(180058)) Or InStr(Label, ValueModule.DefaultCode)) <> 0 Then
                    Label = FormatHelpers.GeneralUnTic(Label, False)
                End If
            End If
            Result = Result & Value & StringTable2.GetText(180058) & Label & ValueModule.DefaultCode
        Next
        ' Only the last character is compared and removed, so this strips the trailing separator
        ' when DefaultCode is one character.
        If Strings.Right(Result, 1) = ValueModule.DefaultCode Then
            Result = Strings.Left(Result, Len(Result) - 1)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Reads rows 1 to LastRow of the given data-sheet column into Values, leaving index 0 empty,
    ''' and sorts them ascending. It then rewrites the grid with each distinct non-Nothing value,
    ''' one per row from row 1.
    ''' </summary>
    Private Sub LoadLabelsIntoSheet(ByVal ColumnIndex As Integer)
        Dim LastRow As Integer
        Dim Count As Integer
        Dim J As Integer
        Dim Values(0) As Object
        Dim RowCount As Integer = AppContext.ChartFormFactory.GetMainForm().DataSheet.NonEmptyRowCount
        LastRow = ExportHelpers.FindLastFilledRow(ColumnIndex, RowCount)
        ReDim Values(LastRow)
        Count = LastRow
        For N As Integer = 1 To LastRow
            Values(N) = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, N, ColumnIndex)
        Next
        RankUtilities.SortValues(ValueModule.DataKind.Ascending2, Count, Values)
        ' Clears only the cell data of the first column, from row 0 for NonEmptyRowCount rows,
        ' before the distinct values are written.
        SpreadSheet.ClearRange(0, 0, SpreadSheet.NonEmptyRowCount, 1, True)
        For I As Integer = 1 To Count
            ' Duplicates are dropped by comparing each sorted value with its predecessor. For the
            ' first value that predecessor is the unset Values(0), which compares as an empty
            ' string.
            If CStr(Values(I)) <> CStr(Values(I - 1)) AndAlso Values(I) IsNot Nothing Then
                J = J + 1
                ' The grid grows in steps of 500 rows whenever the next output row passes its
                ' current row count.
                If J > SpreadSheet.RowCount Then SpreadSheet.RowCount += 500
                ExportHelpers.SetCellValueSafe(SpreadSheet, J, 1, Values(I))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds VList from the grid, taking value and label from helper columns 1 and 2 of each
    ''' non-empty row, trimmed. A row is kept when either cell has text, so blank rows are squeezed
    ''' out and entries stay contiguous from index 1. Index 0 is unused.
    ''' </summary>
    Private Sub ReadSheetIntoLabelList(ByRef VList As ImportSettings.ValueLabelListType)
        Dim V As String
        Dim NumNonEmptyRows As Integer = SpreadSheet.NonEmptyRowCount - 1

        ' Sized for every non-empty row plus the unused slot 0; the arrays are shrunk to the real
        ' count afterwards.
        ReDim VList.Values(NumNonEmptyRows + 1)
        ReDim VList.Labels(NumNonEmptyRows + 1)
        VList.NumValueLabels = 0
        For I As Integer = 0 To NumNonEmptyRows
            Dim O As String = Trim(CStr(ExportHelpers.GetCellValue(SpreadSheet, I + 1, 1)))
            V = Trim(CStr(ExportHelpers.GetCellValue(SpreadSheet, I + 1, 2)))
            If O <> "" Or V <> "" Then
                VList.NumValueLabels = VList.NumValueLabels + 1
                VList.Values(VList.NumValueLabels) = O
                VList.Labels(VList.NumValueLabels) = V
            End If

        Next

        ' With no kept rows both arrays end with a single unused element and NumValueLabels is 0.
        ReDim Preserve VList.Values(VList.NumValueLabels)
        ReDim Preserve VList.Labels(VList.NumValueLabels)

    End Sub

    ''' <summary>
    ''' Returns ListColumn or FileSource when the upper-cased spec starts with one of two
    ''' four-character prefixes and ends with the closing text 36886. The remainder must also start
    ''' with the opening text 37187. Otherwise the whole trimmed spec is the list name.
    ''' </summary>
    Friend Function ParseLabelSpec(ByVal Spec As String, ByRef ListName As String) As ImportSettings.LabelSource
        Spec = Trim(Spec)
        Dim Upper As String = UCase(Spec)
        Dim Chars As String
        If Strings.Left(Upper, 4) = StringTable2.GetText(321718) And Strings.Right(Upper, 1) = StringTable2.GetText(36886) Then
            ' Although stored in Upper, this remainder is cut from the original Spec, so ListName
            ' keeps the user's casing.
            Upper = Trim(Strings.Right(Spec, Len(Spec) - 4))
            If Strings.Left(Upper, 1) = StringTable2.GetText(37187) Then
                ' Mid drops the first and last characters, the opener and closer. Characters from
                ' text 175864 are then removed from the name.
                ListName = Trim(Mid(Upper, 2, Len(Upper) - 2))
                Chars = StringTable2.GetText(175864)
                FormatHelpers.RemoveChars(ListName, Chars)
                Return ImportSettings.LabelSource.ListColumn
            End If
        ElseIf Strings.Left(Upper, 4) = StringTable2.GetText(321727) And Strings.Right(Upper, 1) = StringTable2.GetText(36886) Then
            Upper = Trim(Strings.Right(Spec, Len(Spec) - 4))
            If Strings.Left(Upper, 1) = StringTable2.GetText(37187) Then
                ListName = Trim(Mid(Upper, 2, Len(Upper) - 2))
                Chars = StringTable2.GetText(175864)
                FormatHelpers.RemoveChars(ListName, Chars)
                Return ImportSettings.LabelSource.FileSource
            End If
        End If
        ' Also reached when a prefix matched but no opener followed it, so such a spec is treated
        ' as a plain named list.
        ListName = Spec
        Return ImportSettings.LabelSource.NamedList
    End Function

    Private Sub EditListClick(sender As System.Object, e As System.EventArgs) Handles EditListButton.Click
        ' The list box index is zero-based; _arrayBase shifts it to the base of
        ' WorkbookState.LabelLists.
        EditValueLabelList(ListNamesBox.SelectedIndex + _arrayBase)
    End Sub

    ''' <summary>
    ''' Opens a nested ValueLabelFrm on the stored list, with this form as the third argument. On
    ''' OK, a clone of the edited list replaces the stored one, so the workbook keeps its own copy.
    ''' The list is shown on this form's grid and IsTruncated is set. The dialog is disposed
    ''' whatever its result.
    ''' </summary>
    Public Sub EditValueLabelList(ByVal Index As Integer)
        Dim I As New ValueLabelFrm(_currentIndex, AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelLists(Index), Me)
        If I.ShowDialog() = Windows.Forms.DialogResult.OK Then
            AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelLists(Index) = I._valueLabelList.Clone
            PutListOnSheet(I._valueLabelList)
            AppContext.ChartFormFactory.GetMainForm().WorkbookState.IsTruncated = True
        End If
        I.Dispose()
    End Sub

    ''' <summary>
    ''' Mode 0 makes the list editable. Mode 1 shows the selected list read-only with the named-list
    ''' panel. Mode 2 hides the list and shows only import. Mode 3 is editable without browse or the
    ''' named-list panel. Mode 4 is a read-only export layout.
    ''' </summary>
    Public Sub SetScreenInputState(ByVal Type As Integer)
        Select Case Type
            Case 0 'Editing the current list
                FileBrowseButton.Visible = True
                EditListButton.Visible = True
                ListLabel.Text = StringTable2.GetText(316014)
                _optSymbol_0.Visible = True
                _optSymbol_1.Visible = True
                _chkVList_0.Visible = True
                cmdPasteFrom.Visible = True
                SetSpreadInputState(0)
                NamedListPanel.Visible = False
                ImportListButton.Visible = False
                ListPanel.Visible = True
            Case 1 'No list selected

                FileBrowseButton.Visible = True
                EditListButton.Visible = True
                If ListNamesBox.SelectedIndex >= 0 Then
                    ListLabel.Text = "Current List : " & FormatHelpers.GeneralUnTic(CStr(ListNamesBox.SelectedItem), False) & " (Read-Only, Press Allow Edit to Change)"
                Else
                    ListLabel.Text = "No List Selected, Press New to Create a Value Label List."
                End If

                _optSymbol_0.Visible = False
                _optSymbol_1.Visible = False
                _chkVList_0.Visible = False
                cmdPasteFrom.Visible = False
                SetSpreadInputState(1)
                ImportListButton.Visible = False
                ListPanel.Visible = True
                NamedListPanel.Visible = True
            Case 2
                FileBrowseButton.Visible = True
                ListPanel.Visible = False
                NamedListPanel.Visible = False
                ImportListButton.Visible = True
            Case 3
                FileBrowseButton.Visible = False
                NamedListPanel.Visible = False
                ImportListButton.Visible = False

                ListPanel.Visible = True
                SetSpreadInputState(0)

                'Kludge to get the manual
                'button to show up correctly
                With SpreadSheet.Columns(1)
                    ' Adds 30 to the column width each time mode 3 is applied, so repeated calls
                    ' keep widening it.
                    .Width = .Width + 30
                End With
                EditListButton.Visible = True
                ListLabel.Text = StringTable2.GetText(316014)
                _optSymbol_0.Visible = True
                _optSymbol_1.Visible = True
                _chkVList_0.Visible = False
                cmdPasteFrom.Visible = True
            Case 4
                ' Mode 4 changes the panel height, form width and OK position relative to their
                ' current values, so it should be applied once per form.
                NamedListPanel.Height += DpiScaler.ScaleHeight(15)
                FileBrowseButton.Visible = False

                EditListButton.Visible = False

                Me.Width = Me.Width - DpiScaler.ScaleByDpi(30)

                ' OK takes Cancel's position, and Cancel is then hidden, leaving one button.
                OkButton.Left = CancelButton.Left
                OkButton.Text = "OK"

                CancelButton.Visible = False
                HeadingUnderline3.LabelText = "Exporting Edited Value Label List for " & FormatHelpers.GeneralUnTic(ReportSettings.ReportLayout.Name(4), False)
                InfoLabel2.Text = "List Label"
                If ListNamesBox.SelectedIndex >= 0 Then
                    ListLabel.Text = "Current List : " & FormatHelpers.GeneralUnTic(CStr(ListNamesBox.SelectedItem), False) & " (Read-Only, Press Allow Edit to Change)"
                Else
                    ListLabel.Text = "No List Selected, Press New to Create a Value Label List."
                End If

                _optSymbol_0.Visible = False
                _optSymbol_1.Visible = False
                _chkVList_0.Visible = False
                cmdPasteFrom.Visible = False
                SetSpreadInputState(1)
                ImportListButton.Visible = False
                ListPanel.Visible = True
                NamedListPanel.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Both modes reset the active cell to the top-left and scroll it into view. Mode 0 allows
    ''' every selection kind, uses white columns and the main grid's skin, and joins the tab order.
    ''' Mode 1 blocks selection, greys the columns, shows a no-entry cursor and leaves the tab
    ''' order.
    ''' </summary>
    Public Sub SetSpreadInputState(ByVal Type As Integer)

        Select Case Type
            Case 0 'editable spreadsheet
                SpreadControl.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Cells Or FarPoint.Win.Spread.SelectionBlockOptions.Rows Or FarPoint.Win.Spread.SelectionBlockOptions.Columns Or FarPoint.Win.Spread.SelectionBlockOptions.Sheet
                SpreadSheet.Columns(0).BackColor = Color.White
                SpreadSheet.Columns(1).BackColor = Color.White
                SpreadControl.Skin = AppContext.ChartFormFactory.GetMainForm().ActiveSpread().Skin
                SpreadControl.SetCursor(CursorType.Normal, Nothing)
                SpreadSheet.ActiveColumnIndex = 0
                SpreadSheet.ActiveRowIndex = 0
                SpreadControl.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)
                SpreadControl.TabStop = True
            Case 1 'non-editable spreadsheet
                SpreadControl.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None
                SpreadSheet.Columns(0).BackColor = Color.WhiteSmoke
                SpreadSheet.Columns(1).BackColor = Color.WhiteSmoke
                SpreadControl.InterfaceRenderer = Nothing
                SpreadSheet.GrayAreaBackColor = Color.LightGray
                SpreadControl.SetCursor(CursorType.Normal, Cursors.No)
                SpreadSheet.ActiveColumnIndex = 0
                SpreadSheet.ActiveRowIndex = 0
                SpreadControl.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

                SpreadControl.TabStop = False
        End Select
    End Sub

    ''' <summary>
    ''' Edit, Rename, Delete and Duplicate need at least one stored list and a selected index of at
    ''' least 1 - _arrayBase. With _arrayBase 1 any selection (index 0 or more) qualifies. With
    ''' _arrayBase 0 the first entry (index 0) does not.
    ''' </summary>
    Private Sub UpdateButtonsEnabled()
        If AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelCount >= 1 And ListNamesBox.SelectedIndex >= 1 - _arrayBase Then
            EditListButton.Enabled = True
            RenameListButton.Enabled = True
            DeleteListButton.Enabled = True
            DuplicateListButton.Enabled = True
        Else
            EditListButton.Enabled = False
            RenameListButton.Enabled = False
            DeleteListButton.Enabled = False
            DuplicateListButton.Enabled = False
        End If
    End Sub
End Class
End Namespace
