Namespace Charting
Partial Module MatrixIo

    ''' <summary>
    ''' Lists every combination of the levels of numCols class variables, levels(c) levels each:
    ''' numRows is the product of the level counts and mu(c, row) the level of variable c in that
    ''' row. The last variable varies fastest: levels (2, 3) give the rows 1 1, 1 2, 1 3, 2 1,
    ''' 2 2, 2 3. With no variables there is the one empty combination.
    ''' </summary>
    Sub ExpandLevelCombinations(ByVal numCols As Integer, ByRef levels() As Integer, ByRef numRows As Integer, ByRef mu(,) As Integer)
        Dim c, row, blockSize As Integer
        numRows = 1
        For c = 1 To numCols
            numRows = numRows * levels(c)
        Next c
        ReDim mu(numCols, numRows)
        blockSize = 1
        For c = numCols To 1 Step -1
            For row = 1 To numRows
                mu(c, row) = ((row - 1) \ blockSize) Mod levels(c) + 1
            Next row
            blockSize = blockSize * levels(c)
        Next c
    End Sub

End Module
End Namespace
