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
    Public Sub CtrlYPutsTheUndonePasteBackWhereItWas()
        Dim spread As New KeyedSpread()
        Dim sheet As New SheetView()
        spread.Sheets.Add(sheet)
        Dim keys = spread.GetInputMap(InputMapMode.WhenFocused)
        For Each a In {New Object() {"copy", New BRAVATRO.MyCopyCaptureAction(), Windows.Forms.Keys.C}, New Object() {"paste", New BRAVATRO.MyPasteCaptureAction(), Windows.Forms.Keys.V},
                       New Object() {"undo", New BRAVATRO.MyUndoCaptureAction(), Windows.Forms.Keys.Z}, New Object() {"redo", New BRAVATRO.MyRedoCaptureAction(), Windows.Forms.Keys.Y}}
            spread.GetActionMap().Put(a(0), a(1))
            keys.Put(New Keystroke(a(2), Windows.Forms.Keys.Control), a(0))
        Next
        sheet.SetValue(0, 0, "a") : sheet.SetValue(0, 1, "b") : sheet.SetValue(5, 5, "z")
        sheet.SetActiveCell(0, 0)
        spread.Press(Windows.Forms.Keys.Shift Or Windows.Forms.Keys.Right)
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.C)
        sheet.SetActiveCell(3, 2)
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.V)
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.Z)
        Assert.Null(sheet.GetValue(3, 2))
        ' Another cell copied and another cell active before the redo.
        sheet.SetActiveCell(5, 5)
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.C)
        sheet.SetActiveCell(7, 0)
        spread.Press(Windows.Forms.Keys.Control Or Windows.Forms.Keys.Y)
        Assert.Equal({"a", "b"}, {sheet.GetValue(3, 2), sheet.GetValue(3, 3)})
        Assert.Null(sheet.GetValue(7, 0))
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
        ' Delete pressed in the variable sheet.
        GetType(FpSpread).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid.FpSpread2, {New KeyEventArgs(Keys.Delete)})
        Assert.Null(names.GetValue(0, 1))
        Assert.Equal(5.0, CDbl(data.GetValue(0, 0)))
    End Sub
End Class
