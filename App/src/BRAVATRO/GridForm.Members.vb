Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

    ''' <summary>True while a data file is being read into the grid.</summary>
    Friend IsLoadingFile As Boolean
    ''' <summary>True while recorded commands are being run.</summary>
    Friend IsRunningScript As Boolean
    ''' <summary>True while an undo or redo puts cells back, so the edit handlers leave them alone.</summary>
    Friend IsUndoing As Boolean

    ''' <summary>True when the window's data came from a file (it is not untitled).</summary>
    Friend ReadOnly Property HasDataFile As Boolean
        Get
            Return CurrentFile.Type <> ValueModule._FileList.Untitled
        End Get
    End Property

    ''' <summary>The window takes input again (True) or refuses it (False).</summary>
    Private Sub SetDialogActive(ByVal Active As Boolean)
        Me.Enabled = Active
    End Sub

    ''' <summary>The label above the grid names the workbook's file.</summary>
    Private Sub SetWorkBook_SerialNumLabel()
        If CurrentFile.Name Is Nothing OrElse CurrentFile.Name.Length = 0 Then
            TXT_DatasetName.Text = ""
        Else
            TXT_DatasetName.Text = System.IO.Path.GetFileName(CurrentFile.Name(0))
        End If
    End Sub

    ''' <summary>After the rows shown change (a filter), the rows get their height back and the active column fits its values.</summary>
    Private Sub FormatRowsAndSingleCol()
        If DataSheet.RowCount > 0 Then DataSheet.Rows(0, DataSheet.RowCount - 1).ResetHeight()
        Dim Col As Integer = DataSheet.ActiveColumnIndex
        DataSheet.Columns(Col).Width = ExportHelpers.AutoFitColumnWidth(DataSheet, Col + 1, False, True, 0)
        If Col < VarInfoSheet.ColumnCount Then VarInfoSheet.Columns(Col).Width = DataSheet.Columns(Col).Width
    End Sub

    ''' <summary>Deletes the variables selected in the sheet of Target (every sheet's columns or rows are the variables).</summary>
    Friend Sub DeleteSelectedColumns(ByVal Target As ImportSettings.FocusTarget)
        Dim Sheet As FarPoint.Win.Spread.SheetView = DataSheet
        If Target = ImportSettings.FocusTarget.SecondarySheet Then Sheet = VarInfoSheet
        Dim Sel As FarPoint.Win.Spread.Model.CellRange = Sheet.GetSelection(0)
        If Sel Is Nothing Then
            DeleteSpreadColumns(Sheet.ActiveColumnIndex + 1, 1)
        Else
            DeleteSpreadColumns(Sel.Column + 1, MathHelper.Max(Sel.ColumnCount, 1))
        End If
    End Sub

    ''' <summary>The data sheet gets at least Rows rows, grown in blocks of BlockSize.</summary>
    Friend Sub EnsureRowCount(ByVal Rows As Integer, ByVal BlockSize As Integer)
        If DataSheet.RowCount < Rows Then
            Dim Needed As Integer = ((Rows - DataSheet.RowCount + BlockSize - 1) \ BlockSize) * BlockSize
            AddSpreadRows(DataSheet.RowCount + 1, Needed)
        End If
    End Sub

    ''' <summary>The data sheet gets at least Cols columns, grown in blocks of BlockSize.</summary>
    Friend Sub EnsureColumnCount(ByVal Cols As Integer, ByVal BlockSize As Integer)
        If DataSheet.ColumnCount < Cols Then
            Dim Needed As Integer = ((Cols - DataSheet.ColumnCount + BlockSize - 1) \ BlockSize) * BlockSize
            AddSpreadColumns(DataSheet.ColumnCount + 1, Needed)
        End If
    End Sub

    ''' <summary>An advanced filter was written (True) or removed: the filter controls follow.</summary>
    Friend Sub SetFilterActive(ByVal Active As Boolean)
        FilterIndicator.Visible = Active
        EditFilterButton.Enabled = Active
        ClearFilterMenuItem.Enabled = Active
    End Sub

    Private Sub OnFilterEditClick(ByVal sender As Object, ByVal e As EventArgs) Handles FilterButton.Click, EditFilterButton.Click, FilterMenuItem.Click
        FilterSubs(3)
    End Sub

    Private Sub OnFilterClearClick(ByVal sender As Object, ByVal e As EventArgs) Handles ClearFilterMenuItem.Click
        FilterSubs(2)
    End Sub

    ''' <summary>Window > Output shows the main output window.</summary>
    Private Sub OnWindowOutputClick(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Window_Output.Click
        ReportSettings.EditorHost.ShowOutputFrm()
    End Sub

End Class
End Namespace
