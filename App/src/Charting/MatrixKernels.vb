' Transforms matrix using the decomposition of work, then decomposes the result again, leaving the
' second decomposition's values and unit-length column vectors in vectors. The first
' decomposition's values become inverse square-root factors on its vectors' columns, forming W.
' Matrix is replaced by W-transpose times matrix times W, and the second decomposition's vectors
' are mapped back through W before normalizing. errorFlag becomes 1, with an early return, when a
' value or column norm is at or below tolerance.
Namespace Charting
Module MatrixKernels
    Sub ApplyScaledTransform(ByRef matrix(,) As Double, ByRef size As Integer, ByRef work(,) As Double, ByRef vectors(,) As Double, ByRef values() As Double, ByRef mode As Integer, ByRef tolerance As Double, ByRef errorFlag As Integer)
        Dim norm, scale As Double
        Dim row, col, k As Integer, sumSquares As Double

        ' Everything below is built from the values and vectors this call produces, so work must
        ' hold the matrix that defines the scaling on entry.
        MatrixPrinter.EigenDecompose(size, 1, work, values, vectors)

        For row = 1 To size
            scale = Math.Sqrt(Math.Abs(values(row)))
            For col = 1 To size
                work(col, row) = vectors(col, row) * scale
            Next
        Next

        AppHelpers.Tick()

        ' Each value becomes 1/sqrt(|value|), so 4 becomes 0.5; a value at or under tolerance
        ' returns before matrix is changed.
        For row = 1 To size
            If Math.Abs(values(row)) > tolerance Then
                values(row) = 1.0# / Math.Sqrt(Math.Abs(values(row)))
            Else
                errorFlag = 1
                Return
            End If
        Next

        For row = 1 To size
            For col = 1 To size
                ' Column col of vectors is multiplied by values(col), giving W in work.
                work(row, col) = vectors(row, col) * values(col)
            Next
        Next

        AppHelpers.Tick()
        For row = 1 To size
            If row Mod 4 = 0 Then
                AppHelpers.Tick()
            End If
            For col = 1 To size
                vectors(row, col) = 0.0#
                For k = 1 To size
                    ' Indexing work(k, row) reads W transposed, giving W-transpose times matrix.
                    vectors(row, col) = vectors(row, col) + work(k, row) * matrix(k, col)
                Next
            Next
        Next

        AppHelpers.Tick()
        For row = 1 To size
            For col = 1 To size
                matrix(row, col) = 0.0#
                For k = 1 To size
                    matrix(row, col) = matrix(row, col) + vectors(row, k) * work(k, col)
                Next
            Next
        Next

        MatrixPrinter.EigenDecompose(size, 1, matrix, values, vectors)

        For row = 1 To size
            For col = 1 To size
                matrix(row, col) = 0.0#
                For k = 1 To size
                    ' Mapping the second decomposition's vectors back through W gives the columns
                    ' normalized below.
                    matrix(row, col) = matrix(row, col) + work(row, k) * vectors(k, col)
                Next
            Next
        Next

        AppHelpers.Tick()
        For row = 1 To size
            sumSquares = 0.0#
            For col = 1 To size
                sumSquares = sumSquares + matrix(col, row) * matrix(col, row)
            Next
            norm = Math.Sqrt(sumSquares)
            ' Columns are scaled to unit Euclidean length; an early return leaves earlier columns
            ' already written.
            If norm > tolerance Then
                For col = 1 To size
                    vectors(col, row) = matrix(col, row) / norm
                Next
            Else
                errorFlag = 1
                Return
            End If
        Next

    End Sub
End Module
End Namespace
