Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>Matrix factorizations and small numeric routines for the model and score code.</summary>
    Module TensorBuilder

        ''' <summary>The real cube root of x, negative for negative x.</summary>
        Public Function CubeRoot(ByVal x As Double) As Double
            If x < 0 Then Return -Math.Pow(-x, 1.0 / 3.0)
            Return Math.Pow(x, 1.0 / 3.0)
        End Function

        ''' <summary>
        ''' Cholesky factor of the symmetric n x n matrix a (1-based): chol is upper triangular with
        ''' a = cholᵀ · chol. A pivot not above tol times its diagonal element marks a dependent
        ''' column: its row of chol is left zero and it does not count in rank. det is the
        ''' determinant of a (0 when a column is dependent); work is not used.
        ''' </summary>
        Public Sub CholeskyFactor(ByVal n As Integer, ByRef a(,) As Double, ByRef chol(,) As Double, ByVal tol As Double, ByRef work As Double, ByRef det As Double, ByRef rank As Integer)
            ReDim chol(n, n)
            det = 1.0
            rank = 0
            For r As Integer = 1 To n
                Dim d As Double = a(r, r)
                For k As Integer = 1 To r - 1
                    d -= chol(k, r) * chol(k, r)
                Next
                If d <= tol * Math.Abs(a(r, r)) OrElse d <= 0 Then
                    det = 0
                    Continue For
                End If
                Dim pivot As Double = Math.Sqrt(d)
                chol(r, r) = pivot
                det *= d
                rank += 1
                For c As Integer = r + 1 To n
                    Dim s As Double = a(r, c)
                    For k As Integer = 1 To r - 1
                        s -= chol(k, r) * chol(k, c)
                    Next
                    chol(r, c) = s / pivot
                Next
            Next
        End Sub

    End Module
End Namespace
