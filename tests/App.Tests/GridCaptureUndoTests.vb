Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Public Class GridCaptureUndoTests
    Private Class KeyedSpread
        Inherits FpSpread
        Public Sub Press(ByVal keys As Keys)
            OnKeyDown(New KeyEventArgs(keys))
        End Sub
    End Class

    <Fact>
    Public Sub CtrlZUndoesACutCellAndCtrlYCutsItAgain()
        Dim spread As New KeyedSpread()
        Dim sheet As New SheetView()
        spread.Sheets.Add(sheet)
        spread.GetActionMap().Put("cut", New BRAVATRO.MyCutCaptureAction())
        spread.GetActionMap().Put("undo", New BRAVATRO.MyUndoCaptureAction())
        spread.GetActionMap().Put("redo", New BRAVATRO.MyRedoCaptureAction())
        Dim keys = spread.GetInputMap(InputMapMode.WhenFocused)
        keys.Put(New Keystroke(Windows.Forms.Keys.X, Windows.Forms.Keys.Control), "cut")
        keys.Put(New Keystroke(Windows.Forms.Keys.Z, Windows.Forms.Keys.Control), "undo")
        keys.Put(New Keystroke(Windows.Forms.Keys.Y, Windows.Forms.Keys.Control), "redo")
        sheet.Cells(1, 2).Value = 4.5
        sheet.SetActiveCell(1, 2)

        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.X)
        Assert.Null(sheet.GetValue(1, 2))
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.Z)
        Assert.Equal(4.5, CDbl(sheet.GetValue(1, 2)))
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.Y)
        Assert.Null(sheet.GetValue(1, 2))
    End Sub

    <Fact>
    Public Sub CtrlXCutsTheBlockMarkedWithShiftArrows()
        Dim spread As New KeyedSpread()
        Dim sheet As New SheetView()
        spread.Sheets.Add(sheet)
        spread.GetActionMap().Put("cut", New BRAVATRO.MyCutCaptureAction())
        spread.GetInputMap(InputMapMode.WhenFocused).Put(New Keystroke(Windows.Forms.Keys.X, Windows.Forms.Keys.Control), "cut")
        For r As Integer = 0 To 3 : For c As Integer = 0 To 4 : sheet.SetValue(r, c, r * 10.0 + c) : Next : Next
        sheet.SetActiveCell(2, 0)

        ' From A3: Shift+Right three times, then Shift+Up marks A2:D3.
        For Each k In {Windows.Forms.Keys.Right, Windows.Forms.Keys.Right, Windows.Forms.Keys.Right, Windows.Forms.Keys.Up}
            spread.Press(Windows.Forms.Keys.Shift Or k)
        Next
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.X)
        Dim kept As String = ""
        For r As Integer = 0 To 3 : For c As Integer = 0 To 4 : kept &= If(sheet.GetValue(r, c) Is Nothing, ".", "x") : Next : Next
        Assert.Equal("xxxxx....x....xxxxxx", kept)
    End Sub

    <Fact>
    Public Sub DeleteInTheVariableSheetClearsItsCellAndLeavesTheDataSheet()
        Dim grid As BRAVATRO.GridForm = Charting.AppContext.ChartFormFactory.GetMainForm()
        Charting.ReportSettings.SessionFolder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName & IO.Path.DirectorySeparatorChar
        ' Delete bound on both grids as the window's load binds it, while the data grid is the active pane.
        grid.ActivePane = Charting.ImportSettings.EditTarget.Grid
        Charting.ExportHelpers.ConfigureKeyBindings(grid.FpSpread1, True)
        Charting.ExportHelpers.ConfigureKeyBindings(grid.FpSpread2, True)
        Dim data = grid.FpSpread1.ActiveSheet, names = grid.FpSpread2.ActiveSheet
        data.SetValue(0, 0, 5.0) : data.SetActiveCell(0, 0) : data.AddSelection(0, 0, 1, 1)
        names.SetValue(0, 1, "Height") : names.SetActiveCell(0, 1) : names.AddSelection(0, 1, 1, 1)
        ' A press on the variable sheet, then Delete there.
        grid.ActivePane = Charting.ImportSettings.EditTarget.VarInfo
        Try
            GetType(FpSpread).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid.FpSpread2, {New KeyEventArgs(Keys.Delete)})
        Finally
            grid.ActivePane = Charting.ImportSettings.EditTarget.Grid
        End Try
        Assert.Null(names.GetValue(0, 1))
        Assert.Equal(5.0, CDbl(data.GetValue(0, 0)))
    End Sub
End Class
