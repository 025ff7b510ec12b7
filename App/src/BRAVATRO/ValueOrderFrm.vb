' Lets the user set the value order for the active grid column and saves it on OK. On first
' activation, ShowControlValues loads the column's variable info into VarInfo and VarC, then calls
' SetListBox. SetListBox merges the current list, the saved order and, optionally, the column's
' distinct sorted cell values into a 1-based array, then refills the list from it. The up, down
' and delete handlers edit the list in place and keep the buttons in step with the selection.
' SetValueOrder joins the list and, only when the result differs from the saved order, applies it
' through the grid's undo manager.
Imports Charting

Namespace BRAVATRO
Public NotInheritable Class ValueOrderFrm
    ''' <summary>
    ''' Becomes True after the first activation, so later activations only re-center the form and do
    ''' not rescale it or reload the list over the user's edits.
    ''' </summary>
    Private CameFromGrdFrm As Boolean = False
    ''' <summary>
    ''' Index of the active variable, which is also its grid column, read in ShowControlValues and
    ''' used by SetListBox and SetValueOrder.
    ''' </summary>
    Private VarC As Integer
    ''' <summary>
    ''' Saved info for the variable, read in ShowControlValues; SetValueOrder compares the new order
    ''' against its ValueOrder to decide whether anything changed.
    ''' </summary>
    Private VarInfo As ImportSettings.VarInfoType

    Private Sub ValueOrderFrm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim NewFrm As Form
        If CameFromGrdFrm = False Then
            NewFrm = Me
            DpiScaler.ScaleForm(NewFrm, True)

            ' The insert button and the delete button are placed against the list box after
            ' scaling, so the layout follows the scaled list size.
            Btn_InsertValues.Left = ListBox_ValueOrder.Left - 1
            Btn_InsertValues.Width = ListBox_ValueOrder.Width + 2
            Btn_Delete.Top = ListBox_ValueOrder.Bottom - Btn_Delete.Height + 1
            ShowControlValues()
        End If

        AppHelpers.PositionForm(AppHelpers.FormPosition.CenterOnParent, GridForm, Me)
        CameFromGrdFrm = True
    End Sub

    Private Sub Btn_ValUp_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ValUp.Click
        Dim L1 As Integer
        Dim LI As Integer
        Dim SelectedIndx As Integer
        Dim R1 As Integer
        Dim DV As Boolean

        With ListBox_ValueOrder

            DV = AppHelpers.CanMoveSelection(Enums._UpDown.Up, ListBox_ValueOrder)

            If DV = True Then
                ' Works from the first selected index downward through the list, moving each
                ' selected item up one row.
                For R1 = 1 To .SelectedItems.Count
                    'Add the Item After the item selected
                    SelectedIndx = .SelectedIndices(R1 - 1)
                    LI = SelectedIndx - 1
                    ' The item above is copied to just below the selected one, and the original is
                    ' removed. With items i0..i5 and i4 selected, inserting i3 at 5 and removing
                    ' index 3 gives i0 i1 i2 i4 i3 i5, so i4 ends up at 3.
                    .Items.Insert(SelectedIndx + 1, .Items.Item(LI))

                    'Remove the Original Item 
                    .Items.RemoveAt(LI)
                Next R1

                Btn_ValUp.Enabled = AppHelpers.CanMoveSelection(Enums._UpDown.Up, ListBox_ValueOrder)
                Btn_ValDown.Enabled = True

                L1 = AppHelpers.LastVisibleIndex(ListBox_ValueOrder)
                ' If the moved item is at or above the top row, or past the last visible row, the
                ' list is scrolled so the row above the first selected item is at the top; 0 is
                ' passed as the limit for the start of the list.
                If .SelectedIndices(0) <= .TopIndex Then
                    .TopIndex = MathHelper.MaxValue(.SelectedIndices(0) - 1, 0)
                ElseIf .SelectedIndices(0) > L1 Then
                    .TopIndex = MathHelper.MaxValue(.SelectedIndices(0) - 1, 0)
                End If

            End If
        End With
    End Sub

    Private Sub Btn_ValDown_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ValDown.Click
        Dim DV As Boolean
        Dim I As Integer
        Dim L1 As Integer
        Dim LI As Integer
        Dim SelectedIndx As Integer
        Dim R1 As Integer

        With ListBox_ValueOrder

            DV = AppHelpers.CanMoveSelection(Enums._UpDown.Down, ListBox_ValueOrder)

            If DV = True Then
                ' Works from the last selected index back to the first, so lower items move before
                ' those above them.
                For R1 = .SelectedItems.Count To 1 Step -1
                    SelectedIndx = .SelectedIndices(R1 - 1)
                    'Add the Item Before the Selected Item
                    LI = SelectedIndx + 1
                    ' The item below is copied in front of the selected one, and the original, now
                    ' two rows down, is removed. With i0..i4 and i2 selected, inserting i3 at 2
                    ' and removing index 4 gives i0 i1 i3 i2 i4.
                    .Items.Insert(SelectedIndx, .Items.Item(LI))

                    'Remove the Original Item 
                    .Items.RemoveAt(LI + 1)
                Next R1

                Btn_ValUp.Enabled = True
                Btn_ValDown.Enabled = AppHelpers.CanMoveSelection(Enums._UpDown.Down, ListBox_ValueOrder)

                L1 = AppHelpers.LastVisibleIndex(ListBox_ValueOrder)
                I = .SelectedIndices(.SelectedItems.Count - 1)
                If I >= L1 Then
                    ' Keeps the same window height but scrolls so one row shows beneath the last
                    ' selected item. With TopIndex 5, last visible row 14 and I = 14, the new
                    ' TopIndex is 14 - 9 + 1 = 6.
                    .TopIndex = I - (L1 - .TopIndex) + 1
                ElseIf I < .TopIndex Then
                    .TopIndex = MathHelper.MaxValue(.SelectedIndices(0) - 1, 0)
                End If

            End If
        End With
    End Sub

    Private Sub Btn_Delete_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Delete.Click

        Dim SelectedIndx As Integer

        With ListBox_ValueOrder
            ' The first selected position is remembered so the selection can stay in the same
            ' place after deletion; with nothing selected it stays 0.
            If .SelectedItems.Count > 0 Then SelectedIndx = .SelectedIndices(0)
            While .SelectedItems.Count > 0
                ' Removing SelectedItems(0) until none are left avoids indexing into a collection
                ' that shrinks on each removal.
                .Items.Remove(.SelectedItems.Item(0))
            End While

            If .Items.Count = 0 Then
                Btn_Delete.Enabled = False
                Btn_ValUp.Enabled = False
                Btn_ValDown.Enabled = False
            Else
                ' With 5 items and indices 3 and 4 deleted, 3 items remain, and index 3 is past
                ' the end, so the last item (index 2) is selected instead.
                If SelectedIndx <= (.Items.Count - 1) Then
                    .SelectedIndex = SelectedIndx
                Else
                    .SelectedIndex = .Items.Count - 1
                End If

                Btn_Delete.Enabled = True

            End If

        End With
    End Sub

    Private Sub ListBox_ValueOrder_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox_ValueOrder.SelectedIndexChanged
        Btn_ValUp.Enabled = AppHelpers.CanMoveSelection(Enums._UpDown.Up, ListBox_ValueOrder)
        Btn_ValDown.Enabled = AppHelpers.CanMoveSelection(Enums._UpDown.Down, ListBox_ValueOrder)
        Btn_Delete.Enabled = ListBox_ValueOrder.SelectedItems.Count > 0
    End Sub

    Private Sub ShowControlValues()
        VarC = ExportHelpers.GetActiveIndex()
        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, VarC, VarInfo)

        HeadingUnderline_VarName.LabelText = "Value Order for Var #" & VarC & " - " & FormatHelpers.FormatName(AppHelpers.TruncateName(VarInfo.Name, 15), False) & StringTable2.GetText(36886)
        Btn_InsertValues.Text = "Insert Values From Column " & VarC & " - " & FormatHelpers.FormatName(AppHelpers.TruncateName(VarInfo.Name, 15), False) & StringTable2.GetText(323305)

        ' An empty saved order means alphabetical order, so the list is filled from the column's
        ' values; otherwise only the saved custom order is shown.
        If VarInfo.ValueOrder = "" Then
            RB_Alphabet.Checked = True
        Else
            RB_Custom.Checked = True
        End If

        ListBox_ValueOrder.Items.Clear()
        SetListBox(VarInfo.DataType, VarInfo.ValueOrder, RB_Alphabet.Checked, True)

        Btn_Delete.Enabled = False
        Btn_ValUp.Enabled = False
        Btn_ValDown.Enabled = False

    End Sub

    ''' <summary>
    ''' MyInput is a saved order to split and append, Alphabet adds the column's distinct sorted
    ''' values, and SortBlanks marks the initial load: it caps the added values at 1000, suppresses
    ''' the messages and always rebuilds the list.
    ''' </summary>
    Private Sub SetListBox(ByVal DataType As ValueModule.DataKind, ByVal MyInput As String, ByVal Alphabet As Boolean, ByVal SortBlanks As Boolean)
        Dim SameItem As Boolean
        Dim Condition(0) As String
        Dim PropertiesLostBecauseOfWidth(0) As Object
        Dim InsertData(0) As Object
        Dim Variables(0) As Object

        Dim Cnt As Integer
        Dim TotalN As Integer
        Dim F As Integer
        Dim X As Integer
        Dim TotalW As Integer
        Dim Index As Integer
        Dim J As Integer
        Dim Wasted As Integer
        Dim Result As Object

        FrameNavigator.HourglassOn()

        With ListBox_ValueOrder

            If MyInput.Length > 0 Then
                ParserHelpers.SplitNestedList(MyInput, Cnt, Condition)
            End If

            ' Built 1-based: slots 1..Items.Count hold the current list, then non-empty parts of
            ' MyInput follow with ". " removed; the Preserve below trims slots left by empty
            ' parts.
            ReDim PropertiesLostBecauseOfWidth(.Items.Count + Cnt)
            If .Items.Count > 0 Then
                TotalW = .Items.Count
                For X = 1 To .Items.Count
                    PropertiesLostBecauseOfWidth(X) = .Items.Item(X - 1)
                Next X
            End If


            For X = 1 To Cnt
                If Condition(X) <> "" Then
                    TotalW = TotalW + 1
                    PropertiesLostBecauseOfWidth(TotalW) = Replace(Condition(X), ". ", "")
                End If
            Next X

            ReDim Preserve PropertiesLostBecauseOfWidth(TotalW)
            If Alphabet = True Then
                TotalN = GridForm.DataSheet.NonEmptyRowCount
                F = ExportHelpers.FindLastFilledRow(VarC, TotalN)
                ReDim Variables((F))

                For X = 1 To F
                    Result = ExportHelpers.GetCellValue(GridForm.DataSheet, X, VarC)
                    If Result IsNot Nothing Then Variables(X) = Result
                Next

                'Sort the Items in the Set
                RankUtilities.SortArray(DataType, F, Variables)

                If F > 0 Then
                    ReDim InsertData(F)
                    For Cnt = 1 To F
                        ' Since the values are sorted, equal values sit next to each other, so
                        ' comparing with the previous slot keeps one of each. For example, a, a,
                        ' b, b gives InsertData a, b and Index 2; Nothing values are skipped.
                        If StatisticsFunctions.AreVariantsEqual(DataType, Variables(Cnt), Variables(Cnt - 1)) = False Then
                            If Variables(Cnt) IsNot Nothing Then
                                Index = Index + 1
                                InsertData(Index) = Variables(Cnt)
                            End If
                        End If
                    Next

                    'Total Items to be added
                    If Index > 0 Then
                        If SortBlanks = True Then Index = MathHelper.MinValue(Index, 1000)
                        ReDim Preserve PropertiesLostBecauseOfWidth(TotalW + Index)

                        For Cnt = 1 To Index
                            SameItem = True
                            For X = 1 To TotalW
                                ' The flag is True while the value is not yet in the list; a match
                                ' clears it, so only new values are appended.
                                If StatisticsFunctions.AreVariantsEqual(DataType, PropertiesLostBecauseOfWidth(X), InsertData(Cnt)) = True Then
                                    SameItem = False
                                    Exit For
                                End If
                            Next X

                            If SameItem = True Then
                                Wasted = Wasted + 1
                                PropertiesLostBecauseOfWidth(TotalW + Wasted) = InsertData(Cnt)
                            End If

                        Next Cnt
                        TotalW = TotalW + Wasted
                        ' A message is shown only for the insert button, when every column value
                        ' is already listed.
                        If Wasted = 0 And SortBlanks = False Then 'No Transactions Done
                            MsgBox(" - all values currently have a value order designated", MsgBoxStyle.OkOnly, StringTable2.GetText(323459))
                        End If
                    End If
                ElseIf SortBlanks = False Then
                    MsgBox(AppHelpers.TruncateName(ReportSettings.VarNames(VarC), 20) & " - no values found to be inserted", MsgBoxStyle.OkOnly, StringTable2.GetText(323459))
                End If
            End If

            ' The list is rebuilt only on initial load or when something was appended, so a no-op
            ' insert leaves it untouched.
            If SortBlanks = True Or Wasted > 0 Then
                .Items.Clear()
                .SuspendLayout()
                For J = 1 To TotalW
                    .Items.Add(PropertiesLostBecauseOfWidth(J))
                Next
                .ResumeLayout()
            End If

            ' Shrinking the arrays to one slot releases the copied cell values.
            ReDim PropertiesLostBecauseOfWidth(0), InsertData(0), Variables(0), Condition(0)
        End With
        FrameNavigator.HourglassOff()

    End Sub

    Private Sub SetValueOrder()
        Dim NewVarInfo As ImportSettings.VarInfoType
        NewVarInfo.ValueOrder = ""
        Dim Msg As Boolean
        Dim X As Integer
        Dim UndoStarted As CellRangeUndoAction

        ' With alphabetical order chosen, the stored order stays empty; a custom order joins the
        ' list items with ValueModule.DefaultCode between them.
        If RB_Custom.Checked = True Then
            If ListBox_ValueOrder.Items.Count > 0 Then
                For X = 1 To ListBox_ValueOrder.Items.Count
                    NewVarInfo.ValueOrder &= ListBox_ValueOrder.Items.Item(X - 1)
                    If X <> ListBox_ValueOrder.Items.Count Then NewVarInfo.ValueOrder &= ValueModule.DefaultCode
                Next
            End If
        End If

        If NewVarInfo.ValueOrder <> VarInfo.ValueOrder Then Msg = True

        If Msg = True Then
            ' The change is applied as an undo action through the grid's UndoManager, so it can be
            ' undone with the grid's other edits.
            UndoStarted = New CellRangeUndoAction(ImportSettings.VariableField.Footer, VarC, NewVarInfo)
            GridForm.FpSpread1.UndoManager.PerformUndoAction(UndoStarted)
        End If

    End Sub

    ''' <summary>
    ''' Calls SetListBox with the alphabetical path and SortBlanks False, so there is no 1000-value
    ''' cap and the user is told when nothing is added.
    ''' </summary>
    Private Sub Btn_InsertValues_Click(sender As System.Object, e As System.EventArgs) Handles Btn_InsertValues.Click
        ' The list already holds the saved order, so only the column's values not yet listed are
        ' added.
        SetListBox(VarInfo.DataType, "", True, False)
    End Sub

    Private Sub RB_Changed_Click(sender As System.Object, e As System.EventArgs) Handles RB_Alphabet.Click, RB_Custom.Click

        ' The reordering controls are usable only while the custom order is chosen.
        Panel_Custom.Enabled = RB_Custom.Checked

    End Sub

    Private Sub Btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles Btn_OK.Click
        ' The list is written back only on OK; closing any other way leaves the saved order as it
        ' was.
        SetValueOrder()
    End Sub

End Class
End Namespace
