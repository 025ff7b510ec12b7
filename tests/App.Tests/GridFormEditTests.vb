Imports System.Windows.Forms
Imports Charting
Imports FarPoint.Win.Spread.UndoRedo

Public Class GridFormEditTests
    <Fact>
    Public Sub AValueTypedIntoColumnJIsInTheDataSheet()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        ' A new workbook (its extra info row hidden) in each of the two views the start restores.
        grid.ResetFileInfo()
        grid.ResetWorkbook()
        grid.SwitchSheet(ImportSettings.ViewMode2.Hidden)
        grid.SwitchSheet(ImportSettings.ViewMode2.Primary)
        Assert.Same(grid.VarInfoSheet, grid.FpSpread2.ActiveSheet)
        Assert.True(grid.DataSheet.Columns(9).Visible)
        ' What typing 7 and Enter in cell J1 of the data grid commits.
        grid.DataSheet.SetActiveCell(0, 9)
        grid.FpSpread1.UndoManager.PerformUndoAction(New CellEditUndoAction(grid.FpSpread1.ActiveSheet, 0, 9, "7"))
        Assert.Equal(7.0, CDbl(grid.DataSheet.GetValue(0, 9)))
    End Sub

    <Fact>
    Public Sub ZoomTypedPastTheIntegerRangeIsHeldAt40Percent()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        Dim apply = GetType(BRAVATRO.GridForm).GetMethod("ApplyZoomFromText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Try
            grid.ZoomComboBox.Text = "-99999999999"
            apply.Invoke(grid, Nothing)
            Assert.Equal(0.4F, grid.FpSpread1.ZoomFactor)
        Finally
            grid.ZoomComboBox.Text = "100"
            apply.Invoke(grid, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ViewSplitterCollapsesThePanelBesideTheSheetsAndRestoresIt()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        ' The panel opened by dragging the splitter.
        grid.SplitContainer1.SplitterDistance = grid.SplitContainer1.Panel1MinSize + 100
        Dim before = grid.SplitContainer1.SplitterDistance
        grid.Menu_View_Splitter.PerformClick()
        Assert.Equal(grid.SplitContainer1.Panel1MinSize, grid.SplitContainer1.SplitterDistance)
        grid.Menu_View_Splitter.PerformClick()
        Assert.Equal(before, grid.SplitContainer1.SplitterDistance)
    End Sub

    <Fact>
    Public Sub AnEditedSheetAsksToSaveOnNew()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetFileInfo()
        grid.ResetWorkbook()
        Dim asked As String = Nothing
        ' Answers the save question with Cancel.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = StringTable2.GetText(271882))
                               If box Is Nothing Then Return
                               t.Stop()
                               asked = box.Text
                               box.DialogResult = DialogResult.Cancel
                           End Sub
        ' The window as it is once loaded.
        grid.GrdFrmLoadedFlag = True
        Try
            grid.FpSpread1.UndoManager.PerformUndoAction(New CellEditUndoAction(grid.DataSheet, 0, 0, "5"))
            t.Start()
            grid.FileSubs(0)
        Finally
            t.Dispose()
            grid.GrdFrmLoadedFlag = False
            ReportSettings.DataEntryMode = 0
        End Try
        Assert.Equal(StringTable2.GetText(271882), asked)
        Assert.Equal(5.0, CDbl(grid.DataSheet.GetValue(0, 0)))
    End Sub

    <Fact>
    Public Sub APressOnTheVariableSheetMakesItsRowTheActiveVariable()
        Dim grid = DataDialogJobsTests.NewWorkbookNamed("Height", "Weight")
        grid.SwitchSheet(ImportSettings.ViewMode2.Hidden)
        Dim press = grid.GetType().GetMethod("spr_PreviewMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        ' A1 active in the data sheet; a click on Weight's row of the variable sheet.
        grid.DataSheet.SetActiveCell(0, 0)
        press.Invoke(grid, {grid.FpSpread2, click})
        grid.VarInfoSheetVertical.SetActiveCell(1, 0)
        Assert.Equal("Weight", ExportHelpers.GetFieldValue(ImportSettings.VariableField.Column2, ExportHelpers.GetActiveIndex()))
        ' A click back on column A of the data sheet.
        press.Invoke(grid, {grid.FpSpread1, click})
        Assert.Equal("Height", ExportHelpers.GetFieldValue(ImportSettings.VariableField.Column2, ExportHelpers.GetActiveIndex()))
        grid.SwitchSheet(ImportSettings.ViewMode2.Primary)
    End Sub

    <Fact>
    Public Sub UndoOfAColumnWidthChangeKeepsTheColumnAndItsData()
        ' Column F (index 5) was widened from 55; undo gives it 55 back and deletes no column.
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        Dim state As New ValueModule.ColumnWidthState With {.NewWidth = 120, .RangeCount = 1}
        ReDim state.Entries(1)
        state.Entries(1).FirstColumn = 5 : state.Entries(1).LastColumn = 5
        state.Entries(1).Widths = New Integer() {55}
        grid.DataSheet.SetValue(0, 5, 7.5)
        Try
            grid.DataSheet.SetColumnWidth(5, 120)
            Dim action As New ColumnWidthUndoAction(grid.DataSheet, state)
            action.Undo(Nothing)
            Assert.Equal(7.5, CDbl(grid.DataSheet.GetValue(0, 5)))
            Assert.Equal(55, grid.DataSheet.GetColumnWidth(5))
        Finally
            grid.DataSheet.SetValue(0, 5, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AfterAnEditTheToolbarUndoButtonIsEnabled()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetFileInfo()
        grid.ResetWorkbook()
        ' Typing 4 in cell A1 of the data grid and leaving the editor: an undo entry, no redo entry.
        grid.FpSpread1.UndoManager.PerformUndoAction(New CellEditUndoAction(grid.DataSheet, 0, 0, "4"))
        Dim editEnd = GetType(BRAVATRO.GridForm).GetMethod("HandleEditEndPrimary", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        editEnd.Invoke(grid, {grid.FpSpread1, EventArgs.Empty})
        Try
            Assert.Equal(0, grid.FpSpread1.UndoManager.RedoList.Count)
            Assert.True(grid.Toolbar_Undo.Enabled)
        Finally
            grid.DataSheet.SetValue(0, 0, Nothing)
            ReportSettings.DataEntryMode = 0
        End Try
    End Sub

    <Fact>
    Public Sub AClickOnTheDatasetNameDoesNotThrow()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        Dim click = GetType(BRAVATRO.GridForm).GetMethod("OnMenuButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        click.Invoke(grid, {grid.TXT_DatasetName, EventArgs.Empty})
    End Sub
End Class
