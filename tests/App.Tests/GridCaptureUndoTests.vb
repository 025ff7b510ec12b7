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
End Class
