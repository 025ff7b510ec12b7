' Finds where a jump through one column or row stops, for the selection-extending actions. Each
' function checks the starting cell and its neighbour in the direction of travel. A filled cell
' with a filled neighbour runs to the last filled cell before a gap, while a filled cell with an
' empty neighbour, or an empty cell, skips to the next filled cell. Positions use the caller's
' one-based numbering: downward and rightward searches stop at a given last position, and upward
' and leftward searches stop at zero.
Imports FarPoint.Win.Spread

Namespace Charting
Module SelectionNavigation

    ''' <summary>
    ''' If a filled run continues to lastRow without a gap, lastRow is returned, and if no filled
    ''' cell is found, the sheet's RowCount is returned. Example: starting at row 3, with rows 3 to
    ''' 6 filled, row 7 empty and lastRow 10, the result is 6.
    ''' </summary>
    Public Function FindRowBoundaryDown(ByVal sheet As SheetView, ByRef column As Integer, ByVal row As Integer, ByRef lastRow As Integer) As Integer
        Dim i As Integer
        Dim result As Integer = sheet.RowCount
        If Not SpreadHelpers.IsCellEmpty(sheet, row, column) Then
            If Not SpreadHelpers.IsCellEmpty(sheet, row + 1, column) Then
                ' This covers the case where the loop never runs because row + 1 is already past
                ' lastRow - 1, so the jump still moves at least one row.
                result = row + 1
                For i = row + 1 To lastRow - 1
                    If SpreadHelpers.IsCellEmpty(sheet, i + 1, column) Then
                        result = i
                        Exit For
                    End If
                    result = i + 1
                Next
            Else
                ' From a filled cell whose next cell is empty, the search skips the gap: row 3
                ' filled, rows 4 to 7 empty and row 8 filled gives 8.
                For i = row + 1 To lastRow - 1
                    If Not SpreadHelpers.IsCellEmpty(sheet, i + 1, column) Then
                        result = i + 1
                        Exit For
                    End If
                Next
            End If
        Else
            For i = row To lastRow - 1
                If Not SpreadHelpers.IsCellEmpty(sheet, i + 1, column) Then
                    result = i + 1
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns 0 when nothing is found. The loops start at row - 3 and test i + 1, so the first
    ''' cell examined is row - 2, because the neighbour row - 1 has already been tested. Example:
    ''' starting at row 8, with rows 5 to 8 filled and row 4 empty, the first empty cell is found at
    ''' i = 3, which gives 5, the top of the run.
    ''' </summary>
    Public Function FindRowBoundaryUp(ByVal sheet As SheetView, ByRef column As Integer, ByVal row As Integer) As Integer
        Dim i As Integer
        Dim result As Integer = 0
        If Not SpreadHelpers.IsCellEmpty(sheet, row, column) Then
            If Not SpreadHelpers.IsCellEmpty(sheet, row - 1, column) Then
                For i = row - 3 To 0 Step -1
                    If SpreadHelpers.IsCellEmpty(sheet, i + 1, column) Then
                        result = i + 2
                        Exit For
                    End If
                Next
            Else
                For i = row - 3 To 0 Step -1
                    If Not SpreadHelpers.IsCellEmpty(sheet, i + 1, column) Then
                        result = i + 1
                        Exit For
                    End If
                Next
            End If
        Else
            ' From an empty cell the scan begins with row - 1.
            For i = row - 2 To 0 Step -1
                If Not SpreadHelpers.IsCellEmpty(sheet, i + 1, column) Then
                    result = i + 1
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Follows the same rules as FindRowBoundaryUp, applied along a row toward column 0.
    ''' </summary>
    Public Function FindColumnBoundaryLeft(ByVal sheet As SheetView, ByRef row As Integer, ByVal column As Integer) As Integer
        Dim i As Integer
        Dim result As Integer = 0
        If Not SpreadHelpers.IsCellEmpty(sheet, row, column) Then
            If Not SpreadHelpers.IsCellEmpty(sheet, row, column - 1) Then
                For i = column - 3 To 0 Step -1
                    If SpreadHelpers.IsCellEmpty(sheet, row, i + 1) Then
                        result = i + 2
                        Exit For
                    End If
                Next
            Else
                For i = column - 3 To 0 Step -1
                    If Not SpreadHelpers.IsCellEmpty(sheet, row, i + 1) Then
                        result = i + 1
                        Exit For
                    End If
                Next
            End If
        Else
            For i = column - 2 To 0 Step -1
                If Not SpreadHelpers.IsCellEmpty(sheet, row, i + 1) Then
                    result = i + 1
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Follows the same rules as FindRowBoundaryDown along a row, and returns ColumnCount when no
    ''' filled cell lies ahead.
    ''' </summary>
    Public Function FindColumnBoundaryRight(ByVal sheet As SheetView, ByRef row As Integer, ByVal column As Integer, ByRef lastColumn As Integer) As Integer
        Dim i As Integer
        Dim result As Integer = sheet.ColumnCount
        If Not SpreadHelpers.IsCellEmpty(sheet, row, column) Then
            If Not SpreadHelpers.IsCellEmpty(sheet, row, column + 1) Then
                result = column + 1
                For i = column + 1 To lastColumn - 1
                    If SpreadHelpers.IsCellEmpty(sheet, row, i + 1) Then
                        result = i
                        Exit For
                    End If
                    result = i + 1
                Next
            Else
                For i = column + 1 To lastColumn - 1
                    If Not SpreadHelpers.IsCellEmpty(sheet, row, i + 1) Then
                        result = i + 1
                        Exit For
                    End If
                Next
            End If
        Else
            For i = column To lastColumn - 1
                If Not SpreadHelpers.IsCellEmpty(sheet, row, i + 1) Then
                    result = i + 1
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

End Module
End Namespace
