' Snapshots sheet cell contents as CSV text before an edit and writes them back on undo, either
' for one selection block or for several numbered column ranges on the active chart form's data
' sheet. Each class overrides the Spread UndoAction hooks. SaveUndoState exports each range
' through SheetExportHelpers.ExportRangeToCsv, and Undo rebuilds the selection, replays the text
' through ImportRangeFromCsv, then asks ConditionChecker.TryCommitRow to commit the affected rows.
' Returning False from SaveUndoState keeps the action out of the Undo/Redo list. During a restore,
' the active form's IsUndoing flag is True, and Undo clears it before each of its returns.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model


Namespace Charting
''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' 単一範囲操作のUndo用クラス
''' </summary>
''' ----------------------------------------------------------------------------------------------------
Friend NotInheritable Class SingleRangeUndoAction
    Inherits FarPoint.Win.Spread.UndoRedo.UndoAction

    ''' <summary>変更前のデータ</summary>
    Private saOldT As String

    ''' <summary>データの取得をスキップした場合にTrueとする</summary>
    Private bStateSave As Boolean


    ''' <summary>Undo対象SheetView</summary>
    Private o_SpdData As SheetView

    ''' <summary>Undo対象Selectionインデックス</summary>
    Private IdxSpdDataSelections As Integer

    ''' <summary>選択範囲一覧</summary>
    Friend _ranges() As CellRange

    ''' <summary>変更前のアクティブセル</summary>
    Private OldActiveCell As FarPoint.Win.Spread.Cell

    ''' <summary>
    ''' Passed to SpreadHelpers.ExcludeLockedColumns while saving, and read in Undo to decide
    ''' whether the restored block's rows are committed again.
    ''' </summary>
    Private bRecal As Boolean


    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Undo用の変数を保存する
    ''' </summary>
    ''' <returns>処理が正常の場合にTrueを返す、それ以外の場合はFalseを返す</returns>
    ''' ------------------------------------------------------------------------------------------------------------
    Protected Overrides Function SaveUndoState() As Boolean

        ' When the flag is True, the save succeeds without exporting a new snapshot.
        If bStateSave Then Return True

        ' Only one selection block can be snapshotted. With two or more, the cursor is reset to
        ' the default, the user is told, and the action is dropped.
        If o_SpdData.SelectionCount > 1 Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            System.Windows.Forms.MessageBox.Show(StringTable2.GetText(1233908), StringTable2.GetText(1234060), MessageBoxButtons.OK)

            'Undo操作取り消し指示（これがないとUndo/Redoリストから削除されない）
            Return False
        End If


        If o_SpdData IsNot Nothing Then
            ' Only selection 0 is used. The helper turns it into a CellRange stored in slot 0,
            ' which Undo later reads.
            IdxSpdDataSelections = 0
            _ranges(0) = SpreadHelpers.TransformWholeRowColumnRange(o_SpdData, 0)

            'IdxSpdDataSelections、_ranges更新
            SpreadHelpers.ExcludeLockedColumns(IdxSpdDataSelections, _ranges, bRecal)

            ' ExcludeLockedColumns may change the index. -1 and any value above 0 each cancel the
            ' save with their own message, so only an index still at 0 reaches the snapshot.
            If IdxSpdDataSelections = -1 Then
                System.Windows.Forms.MessageBox.Show(StringTable2.GetText(1234087), StringTable2.GetText(1234060), MessageBoxButtons.OK)

                'Undo操作取り消し指示（これがないとUndo/Redoリストから削除されない）
                Return False
            ElseIf IdxSpdDataSelections > 0 Then
                System.Windows.Forms.MessageBox.Show(StringTable2.GetText(1234359), StringTable2.GetText(1234060), MessageBoxButtons.OK)

                'Undo操作取り消し指示（これがないとUndo/Redoリストから削除されない）
                Return False
            End If

            ' The range is normalised before the active cell and contents are captured, so the
            ' snapshot and the later restore use the same block.
            ExportHelpers.NormalizeRange(o_SpdData, _ranges(0))

            ' Kept so Undo can put the active cell back on this cell's row and column index.
            OldActiveCell = o_SpdData.ActiveCell


            If _ranges(0) IsNot Nothing Then
                If _ranges(0).IsValidRange(o_SpdData, False) Then
                    ' An empty export is treated as failure and cancels the action. A Nothing or
                    ' invalid range exports nothing, but the save still returns True, and Undo
                    ' then skips writing values.
                    saOldT = SheetExportHelpers.ExportRangeToCsv(o_SpdData, _ranges(0), StringTable2.GetText(1234911))
                    If saOldT = "" Then
                        'Undo操作取り消し指示（これがないとUndo/Redoリストから削除されない）
                        Return False
                    End If
                End If

            End If
        End If

        Return True

    End Function

    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 操作を元に戻す(暗黙的なインターフェースの実装)
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------------------
    Public Overrides Function Undo(ByVal sender As Object) As Boolean

        Dim o_Rng As CellRange
        ' Undo works on the same slot-0 range that SaveUndoState captured and normalised.
        o_Rng = _ranges(0)

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True
        'カレントセルの設定
        o_SpdData.SetActiveCell(OldActiveCell.Row.Index, OldActiveCell.Column.Index)

        'セル選択をクリアして、複数ブロックに適用できるようにする
        o_SpdData.Models.Selection.ClearSelection()
        ' The selection is reset to exactly the saved block before values are written back.
        o_SpdData.Models.Selection.AddSelection(o_Rng.Row, o_Rng.Column, o_Rng.RowCount, o_Rng.ColumnCount)

        ' For an invalid range, the undo flag is cleared and False is returned before any cell is
        ' touched.
        If o_Rng.IsValidRange(o_SpdData, False) Then
            If saOldT <> "" Then
                'セルの値を設定
                Call SheetExportHelpers.ImportRangeFromCsv(o_SpdData, _ranges(0), saOldT, False)
            End If
        Else
            AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
            Return False
        End If


        If bRecal Then
            ' The zero-based range start is shifted by one and the end is start plus count. For
            ' example, Row 4 with RowCount 3 gives rows 5 to 7, and Column 2 with ColumnCount 1
            ' gives columns 3 to 3.
            Call ConditionChecker.TryCommitRow(o_Rng.Row + 1, o_Rng.Row + o_Rng.RowCount, o_Rng.Column + 1, o_Rng.Column + o_Rng.ColumnCount, False, True)
        End If


        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True

    End Function

End Class


''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' 複数範囲操作のUndo用クラス
''' </summary>
''' ----------------------------------------------------------------------------------------------------
Friend NotInheritable Class MultiRangeUndoAction
    Inherits FarPoint.Win.Spread.UndoRedo.UndoAction

    ''' <summary>変更前のデータ</summary>
    Private saOldT() As String

    ''' <summary>選択範囲一覧</summary>
    Private _ranges() As CellRange

    ''' <summary>データの取得をスキップした場合にTrueとする</summary>
    Private bStateSave As Boolean

    ''' <summary>範囲ごとの列番号</summary>
    Private ColumnIndices() As Integer

    ''' <summary>Undo対象Selection数</summary>
    Friend _rangeCount As Integer

    Private bRecal As Boolean

    ''' <summary>選択されたインデックスの数</summary>
    Private SelectedCount As Integer

    ''' <summary>選択されたインデックス一覧</summary>
    Private SelectedIndices() As Integer

    ''' <summary>Recalculates the count variables of columns (1-based, from 1); recalc marks a recalculation of every formula variable.</summary>
    Friend Sub New(ByVal columns() As Integer, ByVal count As Integer, ByVal recalc As Boolean)
        ' Slots are read from 1 to count, so columns(0) is never used. Each entry is a 1-based
        ' column number that SaveUndoState converts to a zero-based column.
        ColumnIndices = columns
        _rangeCount = count
        bRecal = recalc
    End Sub


    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Undo用の変数を保存する
    ''' </summary>
    ''' <returns>処理が正常の場合にTrueを返す、それ以外の場合はFalseを返す</returns>
    ''' ------------------------------------------------------------------------------------------------------------
    Protected Overrides Function SaveUndoState() As Boolean

        If bStateSave Then Return True

        ' Records the current selection indices so Undo can reselect them through
        ' FormulaHelpers.SelectByIndices before restoring values.
        Call FormulaHelpers.CollectSelectedIndices(SelectedCount, SelectedIndices)

        Dim i As Integer
        For i = 1 To _rangeCount
            If _ranges(i) Is Nothing Then
                ' An empty slot becomes a one-column range from row 0 covering NonEmptyRowCount
                ' rows. For example, ColumnIndices(2) = 5 with 40 non-empty rows gives row 0,
                ' column 4, 40 rows, 1 column.
                _ranges(i) = New FarPoint.Win.Spread.Model.CellRange(0, ColumnIndices(i) - 1, AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyRowCount, 1)
            End If

            If _ranges(i) IsNot Nothing Then
                If _ranges(i).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet(), False) Then
                    ' Each range is exported separately. Its label is a string-table text with the
                    ' slot number i appended, so every slot gets its own label.
                    saOldT(i) = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet(), _ranges(i), StringTable2.GetText(1234918) & i)
                    If saOldT(i) = "" Then
                        'Undo操作取り消し指示（これがないとUndo/Redoリストから削除されない）
                        Return False
                    End If
                End If
            End If
        Next

        Return True

    End Function

    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 操作を元に戻す(暗黙的なインターフェースの実装)
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------------------
    Public Overrides Function Undo(ByVal sender As Object) As Boolean

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True

        ' Reselects the indices recorded in SaveUndoState before the sheet selection is rebuilt.
        Call FormulaHelpers.SelectByIndices(SelectedCount, SelectedIndices)

        'カレントセルの設定
        AppContext.ChartFormFactory.ActiveForm().DataSheet().SetActiveCell(_ranges(1).Row, _ranges(1).Column)
        ' The active cell was just moved to the top-left of range 1, and this call brings its row
        ' into view.
        ConditionChecker.EnsureActiveRowVisible()

        'セル選択をクリアして、複数ブロックに適用できるようにする
        AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.ClearSelection()
        Dim i As Integer
        For i = 1 To _rangeCount
            Dim o_Rng As CellRange = _ranges(i)

            ' A range with zero rows or columns is left out of the selection. For example, this
            ' happens when NonEmptyRowCount was 0 at save time. Such a range still goes through
            ' the restore and commit loops below.
            If o_Rng.RowCount > 0 And o_Rng.ColumnCount > 0 Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.AddSelection(o_Rng.Row, o_Rng.Column, o_Rng.RowCount, o_Rng.ColumnCount)
            End If
            o_Rng = Nothing
        Next

        'セルの再設定
        For i = 1 To _rangeCount
            ' An invalid range ends the undo with False. Slots before it have already been written
            ' back, and later slots are not.
            If _ranges(i).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet(), False) Then
                'セルの値を設定
                If saOldT(i) <> "" Then
                    Call SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet(), _ranges(i), saOldT(i), True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If
        Next

        For i = 1 To _rangeCount
            Dim o_Rng As CellRange = _ranges(i)
            ' Commits range by range and stops at the first range for which TryCommitRow returns
            ' True, so ranges after it are not committed. Bounds follow the same shift as in the
            ' single-range class: Row 0 with RowCount 40 gives rows 1 to 40.
            If ConditionChecker.TryCommitRow(o_Rng.Row + 1, o_Rng.Row + o_Rng.RowCount, o_Rng.Column + 1, o_Rng.Column + o_Rng.ColumnCount, True, True) Then
                Exit For
            End If
            o_Rng = Nothing
        Next

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True

    End Function
End Class


''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' 複数範囲の変換操作のUndo用クラス
''' </summary>
''' ----------------------------------------------------------------------------------------------------
Friend NotInheritable Class MultiRangeTransformUndoAction
    Inherits FarPoint.Win.Spread.UndoRedo.UndoAction

    ''' <summary>変更前のデータ</summary>
    Private saOldT() As String

    ''' <summary>選択範囲一覧</summary>
    Private _ranges() As CellRange

    ''' <summary>データの取得をスキップした場合にTrueとする</summary>
    Private bStateSave As Boolean

    ''' <summary>範囲ごとの列番号</summary>
    Private ColumnIndices() As Integer

    ''' <summary>Undo対象Selection数</summary>
    Friend _rangeCount As Integer

    ''' <summary>Transforms the count variables of columns (1-based, from 1).</summary>
    Friend Sub New(ByVal columns() As Integer, ByVal count As Integer)
        ' Slots are read from 1 to count, so columns(0) is never used here either.
        ColumnIndices = columns
        _rangeCount = count
    End Sub


    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 操作を実行する
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------------------
    Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True

        'カレントセルの設定
        AppContext.ChartFormFactory.ActiveForm().DataSheet().SetActiveCell(_ranges(1).Row, _ranges(1).Column)
        ' The active cell was moved to the top-left of range 1, and this call brings its row into
        ' view before the selection is rebuilt.
        ConditionChecker.EnsureActiveRowVisible()

        'セル選択をクリアして、複数ブロックに適用できるようにする
        AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.ClearSelection()
        Dim i As Integer
        Dim iCol As Integer
        For i = 1 To _rangeCount
            Dim o_Rng As CellRange = _ranges(i)

            ' Zero-size ranges are not selected, so only non-empty saved ranges are in the
            ' selection that AutoTransformColumns sees.
            If o_Rng.RowCount > 0 And o_Rng.ColumnCount > 0 Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.AddSelection(o_Rng.Row, o_Rng.Column, o_Rng.RowCount, o_Rng.ColumnCount)
            End If
            o_Rng = Nothing
        Next

        iCol = 0
        ' iCol is reset to 0 right before the call, and AutoTransformColumns receives it after the
        ' selection has been rebuilt from the saved ranges.
        AppContext.ChartFormFactory.ActiveForm().AutoTransformColumns(iCol)

        ' Unlike Undo, this step commits the rows only when automatic recalculation (CalcAtOpening) is on.
        If AppContext.ChartFormFactory.ActiveForm().TransformTable.CalcAtOpening Then
            ' Stops at the first range for which TryCommitRow returns True, as in Undo.
            For i = 1 To _rangeCount
                Dim o_Rng As CellRange = _ranges(i)
                If ConditionChecker.TryCommitRow(o_Rng.Row + 1, o_Rng.Row + o_Rng.RowCount, o_Rng.Column + 1, o_Rng.Column + o_Rng.ColumnCount, True, True) Then
                    Exit For
                End If
                o_Rng = Nothing
            Next
        End If

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True

    End Function

    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Undo用の変数を保存する
    ''' </summary>
    ''' <returns>処理が正常の場合にTrueを返す、それ以外の場合はFalseを返す</returns>
    ''' ------------------------------------------------------------------------------------------------------------
    Protected Overrides Function SaveUndoState() As Boolean

        ' Once a snapshot is taken, later calls keep it instead of exporting again, because the
        ' flag is set at the end of a successful save.
        If bStateSave Then Return True

        Dim i As Integer
        For i = 1 To _rangeCount
            ' A Nothing slot is skipped here rather than filled with a default column range. Undo
            ' still reads every slot from 1 to _rangeCount.
            If _ranges(i) IsNot Nothing Then
                If _ranges(i).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet(), False) Then
                    ' Each slot is exported under a string-table text with its slot number
                    ' appended. An empty result cancels the action.
                    saOldT(i) = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet(), _ranges(i), StringTable2.GetText(1235047) & i)
                    If saOldT(i) = "" Then
                        'Undo操作取り消し指示（これがないとUndo/Redoリストから削除されない）
                        Return False
                    End If
                End If
            End If
        Next

        ' Set only after every slot has been exported without an empty result. A cancelled save
        ' leaves the flag False, so the next call exports again.
        bStateSave = True
        Return True

    End Function

    ''' ------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 操作を元に戻す(暗黙的なインターフェースの実装)
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------------------
    Public Overrides Function Undo(ByVal sender As Object) As Boolean

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True

        'カレントセルの設定
        AppContext.ChartFormFactory.ActiveForm().DataSheet().SetActiveCell(_ranges(1).Row, _ranges(1).Column)
        ConditionChecker.EnsureActiveRowVisible()

        'セル選択をクリアして、複数ブロックに適用できるようにする
        AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.ClearSelection()
        Dim i As Integer
        For i = 1 To _rangeCount
            Dim o_Rng As CellRange = _ranges(i)

            ' Ranges with zero rows or columns are kept out of the selection but still restored
            ' and committed below.
            If o_Rng.RowCount > 0 And o_Rng.ColumnCount > 0 Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.AddSelection(o_Rng.Row, o_Rng.Column, o_Rng.RowCount, o_Rng.ColumnCount)
            End If
            o_Rng = Nothing
        Next

        'セルの再設定
        For i = 1 To _rangeCount
            ' Any invalid range ends the undo with False, leaving earlier slots already restored
            ' and later ones untouched.
            If _ranges(i).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet(), False) Then
                'セルの値を設定
                If saOldT(i) <> "" Then
                    Call SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet(), _ranges(i), saOldT(i), True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If
        Next

        For i = 1 To _rangeCount
            Dim o_Rng As CellRange = _ranges(i)
            ' Unlike PerformUndoAction, this commit runs without checking CalcAtOpening. It stops
            ' at the first range for which TryCommitRow returns True.
            If ConditionChecker.TryCommitRow(o_Rng.Row + 1, o_Rng.Row + o_Rng.RowCount, o_Rng.Column + 1, o_Rng.Column + o_Rng.ColumnCount, True, True) Then
                Exit For
            End If
            o_Rng = Nothing
        Next

        'Undo中
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True

    End Function
End Class
End Namespace
