Imports FarPoint.Win.Spread

Namespace BRAVATRO

''' <summary>
''' Ctrl+Shift+arrow on the grid: selects from the active cell to the last cell with data in that
''' direction (the first row or column going up or left).
''' </summary>
Friend MustInherit Class MyExtendSelectionAction
    Inherits FarPoint.Win.Spread.Action

    Protected MustOverride Sub Target(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByRef toRow As Integer, ByRef toColumn As Integer)

    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As SpreadView = TryCast(sender, SpreadView)
        If view Is Nothing Then Return
        Dim sheet As SheetView = view.GetSheetView()
        Dim row As Integer = sheet.ActiveRowIndex, column As Integer = sheet.ActiveColumnIndex
        Dim toRow As Integer = row, toColumn As Integer = column
        Target(sheet, row, column, toRow, toColumn)
        sheet.Models.Selection.SetSelection(Math.Min(row, toRow), Math.Min(column, toColumn), Math.Abs(toRow - row) + 1, Math.Abs(toColumn - column) + 1)
    End Sub

    Private Shared Function HasData(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer) As Boolean
        Dim value As Object = sheet.GetValue(row, column)
        Return value IsNot Nothing AndAlso CStr(value) <> ""
    End Function

    ' The last row of column that holds data, or row when there is none below it.
    Protected Shared Function LastRowWithData(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer) As Integer
        For r As Integer = sheet.NonEmptyRowCount - 1 To row + 1 Step -1
            If HasData(sheet, r, column) Then Return r
        Next r
        Return row
    End Function

    ' The last column of row that holds data, or column when there is none right of it.
    Protected Shared Function LastColumnWithData(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer) As Integer
        For c As Integer = sheet.NonEmptyColumnCount - 1 To column + 1 Step -1
            If HasData(sheet, row, c) Then Return c
        Next c
        Return column
    End Function
End Class

Friend NotInheritable Class MyExtendSelectionDown
    Inherits MyExtendSelectionAction
    Protected Overrides Sub Target(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByRef toRow As Integer, ByRef toColumn As Integer)
        toRow = LastRowWithData(sheet, row, column)
    End Sub
End Class

Friend NotInheritable Class MyExtendSelectionUp
    Inherits MyExtendSelectionAction
    Protected Overrides Sub Target(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByRef toRow As Integer, ByRef toColumn As Integer)
        toRow = 0
    End Sub
End Class

Friend NotInheritable Class MyExtendSelectionRight
    Inherits MyExtendSelectionAction
    Protected Overrides Sub Target(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByRef toRow As Integer, ByRef toColumn As Integer)
        toColumn = LastColumnWithData(sheet, row, column)
    End Sub
End Class

Friend NotInheritable Class MyExtendSelectionLeft
    Inherits MyExtendSelectionAction
    Protected Overrides Sub Target(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByRef toRow As Integer, ByRef toColumn As Integer)
        toColumn = 0
    End Sub
End Class

End Namespace
