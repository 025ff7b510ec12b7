Option Strict Off
Option Explicit On

Namespace Charting
Partial Module MatrixPrinter

    ''' <summary>The stored position of element (row, col) of a symmetric matrix kept in its upper triangle (same as EqualSS).</summary>
    Public Sub MapIndex(ByVal row As Integer, ByVal col As Integer, ByRef i As Integer, ByRef j As Integer)
        EqualSS(row, col, i, j)
    End Sub

    ''' <summary>The stored position of element (row, col) of a symmetric matrix kept in its upper triangle (same as EqualSS).</summary>
    Public Sub MapIndexPair(ByVal row As Integer, ByVal col As Integer, ByRef i As Integer, ByRef j As Integer)
        EqualSS(row, col, i, j)
    End Sub

    ''' <summary>Copies rows 1..rows and columns 1..cols of source into target, sizing target when it is too small.</summary>
    Public Sub CopyMatrix(ByVal rows As Integer, ByVal cols As Integer, ByRef source(,) As Double, ByRef target(,) As Double)
        If target Is Nothing OrElse target.GetUpperBound(0) < rows OrElse target.GetUpperBound(1) < cols Then ReDim target(rows, cols)
        For r As Integer = 1 To rows
            For c As Integer = 1 To cols
                target(r, c) = source(r, c)
            Next
        Next
    End Sub

    ''' <summary>result = Σ a(i) b(i) for i = 1..n.</summary>
    Public Sub DotProduct(ByVal n As Integer, ByRef a() As Double, ByRef b() As Double, ByRef result As Double)
        result = 0
        For i As Integer = 1 To n
            result += a(i) * b(i)
        Next
    End Sub

    ''' <summary>The trace Σ m(i, i), i = 1..n.</summary>
    Public Function Trace(ByVal n As Integer, ByRef m(,) As Double) As Double
        Dim sum As Double = 0
        For i As Integer = 1 To n
            sum += m(i, i)
        Next
        Return sum
    End Function

End Module
End Namespace
