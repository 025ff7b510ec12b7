Imports System.Math
Partial Module ColumnStateLoader
    ''' <summary>
    ''' Zeroes both counts, sets both lows to a near-minimum sentinel and reads rows 1 to 4 of the
    ''' given column into the four parameters by reference; states must have those rows and that
    ''' column.
    ''' </summary>
    Public Sub LoadState4RowsInverted (ByRef count1 As Integer, ByRef count2 As Integer, ByRef columnIndex As Integer, ByRef low1 As Double, ByRef low2 As Double, ByRef param1 As Double, ByRef param2 As Double, ByRef param3 As Double, ByRef param4 As Double, ByRef states(,) As Double)

        Const lowestValue As Double = -1.7e+308

        count1 = 0
        count2 = 0
        ' Stores the complement of row 1, so a stored 0.05 becomes 0.95; the other rows are copied
        ' unchanged.
        param1 = 1 - states(1, columnIndex)
        param2 = states(2, columnIndex)
        param3 = states(3, columnIndex)
        param4 = states(4, columnIndex)
        ' Keeps param3 at least 1, so a stored 0.4 becomes 1 while 3 stays 3.
        If (param3 < 1) Then
            param3 = 1
        End If
        ' -1.7e+308 is near the most negative Double, so nearly any value exceeds it.
        low1 = lowestValue
        low2 = lowestValue
    End Sub
End Module
