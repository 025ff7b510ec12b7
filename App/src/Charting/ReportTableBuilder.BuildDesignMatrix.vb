Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder

    ''' <summary>
    ''' The sign columns of the blocks: 2^baseCount blocks (rows 1 to 2^baseCount) get the full
    ''' factorial of baseCount base block factors. Column j is the effect whose letters are the bits
    ''' of j (1 = A, 2 = B, 3 = AB, 4 = C ...), the order ComputeCodes labels effects in; its sign is
    ''' the product of the signs of those factors, and a factor is -1 in block b when its bit of
    ''' b - 1 is 0. For example 2 blocks give one column: -1, 1.
    ''' </summary>
    Private Sub BuildDesignMatrix(ByVal baseCount As Integer, ByRef design(,) As Integer)
        Dim blocks As Integer = CInt(2 ^ baseCount)
        Dim block, column, bit, sign As Integer
        ReDim design(blocks, blocks - 1)
        For block = 1 To blocks
            For column = 1 To blocks - 1
                sign = 1
                For bit = 0 To baseCount - 1
                    If ((column >> bit) And 1) = 1 AndAlso (((block - 1) >> bit) And 1) = 0 Then sign = -sign
                Next bit
                design(block, column) = sign
            Next column
        Next block
    End Sub

End Class
End Namespace
