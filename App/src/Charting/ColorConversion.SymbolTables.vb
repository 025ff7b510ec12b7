' Fills the shared symbol tables held on Tolerances. InitializeGlyphCodes writes fixed lists of
' integer key codes. BuildSymbolTables sizes the layout and button row arrays, then passes the
' filling to InitializeColorTable, ReadSymbol and ApplySymbolShapes. Code that reads these tables
' needs both routines to have run first.
Imports System.Math

Namespace Charting
Partial Module ColorConversion

    Public Sub InitializeGlyphCodes()

        Dim i As Integer
        Dim p As Integer
        With Tolerances.SymbolValues
            .KeyCount = 72
            ' ReDim without Preserve discards earlier contents and gives indices 0 to 72. Because
            ' p is incremented before each write, the table is 1-based and slot 0 stays unused.
            ReDim .KeyCodes(.KeyCount)
            p = 0
            p = p + 1
            .KeyCodes(p) = -1
            p = p + 1
            .KeyCodes(p) = -3
            p = p + 1
            .KeyCodes(p) = -4
            p = p + 1
            .KeyCodes(p) = -5
            p = p + 1
            .KeyCodes(p) = -6
            p = p + 1
            .KeyCodes(p) = -12
            p = p + 1
            .KeyCodes(p) = -13
            p = p + 1
            .KeyCodes(p) = -15
            p = p + 1
            .KeyCodes(p) = -17
            p = p + 1
            .KeyCodes(p) = -2
            ' After the ten fixed codes p is 10, and this loop adds -18 through -25, leaving p at
            ' 18.
            For i = 18 To 25
                p = p + 1
                .KeyCodes(p) = -i
            Next i
            ' Eighteen fixed codes follow, taking p to 36.
            p = p + 1
            .KeyCodes(p) = 10016
            p = p + 1
            .KeyCodes(p) = 10019
            p = p + 1
            .KeyCodes(p) = 10020
            p = p + 1
            .KeyCodes(p) = 10028
            p = p + 1
            .KeyCodes(p) = 10033
            p = p + 1
            .KeyCodes(p) = 10045
            p = p + 1
            .KeyCodes(p) = 10047
            p = p + 1
            .KeyCodes(p) = 10059
            p = p + 1
            .KeyCodes(p) = 10056
            p = p + 1
            .KeyCodes(p) = 9728
            p = p + 1
            .KeyCodes(p) = 9737
            p = p + 1
            .KeyCodes(p) = 9762
            p = p + 1
            .KeyCodes(p) = 9786
            p = p + 1
            .KeyCodes(p) = 9792
            p = p + 1
            .KeyCodes(p) = 9794
            p = p + 1
            .KeyCodes(p) = 9829
            p = p + 1
            .KeyCodes(p) = 9992
            p = p + 1
            .KeyCodes(p) = 9764
            ' The two ranges add 26 and 10 codes, so p ends at 72, which must equal KeyCount or
            ' the writes overrun the array.
            For i = 65 To 90
                p = p + 1
                .KeyCodes(p) = i
            Next i
            For i = 48 To 57
                p = p + 1
                .KeyCodes(p) = i
            Next i
        End With
        With Tolerances.SymbolTable2
            .KeyCount = 4
            ReDim .KeyCodes(.KeyCount)
            ' p is shared with the block above, so it must be reset here; four writes fill indices
            ' 1 to 4.
            p = 0
            p = p + 1
            .KeyCodes(p) = -3
            p = p + 1
            .KeyCodes(p) = -4
            p = p + 1
            .KeyCodes(p) = -6
            p = p + 1
            .KeyCodes(p) = -8
        End With
    End Sub
    Public Sub BuildSymbolTables()
        Dim i As Integer

        Dim s As String
        Dim t As String
        With Tolerances.LayoutConstants
            .Row1Count = 70
            .Row2Count = 20
            .Row3Count = 20
            ' Every row array is sized before InitializeColorTable runs, and the loops below index
            ' them from 1 to their count.
            ReDim .Row1(.Row1Count)
            ReDim .Row2(.Row2Count)
            ReDim .Row3(.Row3Count)
            InitializeColorTable()
            For i = 1 To .Row2Count
                s = ResourceStrings.GetString(532617)
                ' The key is a resource prefix followed by the index, so i = 7 appends "7".
                t = ResourceStrings.GetString(262569) & Trim$(CStr(i))
                ReadSymbol(s, t, .Row2(i))
            Next
            For i = 1 To .Row3Count
                ' Row3 reads with the same first resource as Row2 but uses a different key prefix.
                t = ResourceStrings.GetString(532617)
                s = ResourceStrings.GetString(532636) & Trim$(CStr(i))
                ReadSymbol(t, s, .Row3(i))
            Next i
        End With
        With Tolerances.ButtonTable
            .Row1Count = 120
            ' Row2 and Row3 get a count of 0, so ReDim leaves each with a single element at index
            ' 0.
            .Row2Count = 0
            .Row3Count = 0
            ReDim .Row1(.Row1Count)
            ReDim .Row2(.Row2Count)
            ReDim .Row3(.Row3Count)
            ApplySymbolShapes()
        End With
    End Sub

End Module
End Namespace
