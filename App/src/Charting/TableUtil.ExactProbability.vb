Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module TableUtil

        ''' <summary>
        ''' The exact tail probability of a 2 x 2 table with fixed margins: the sum of the
        ''' hypergeometric probabilities of first cells at or below (Tail 0) or at or above (Tail 1)
        ''' CellValue, the observed table's own term times Weight. Rows 5, 5 and column 5 with
        ''' CellValue 4 give an upper tail of 26/252.
        ''' </summary>
        Public Sub ExactProbability(ByRef point As TestResultTypes.EvalPoint)
            Dim n1 As Double = point.RowTotal1
            Dim n2 As Double = point.RowTotal2
            Dim m As Double = point.ColumnTotal1
            Dim low As Double = Math.Max(0, m - n2)
            Dim high As Double = Math.Min(n1, m)
            Dim logTotal As Double = LogChoose(n1 + n2, m)
            Dim sum As Double = 0
            Dim x As Double
            For x = low To high
                If (point.Tail = 0 And x <= point.CellValue) Or (point.Tail <> 0 And x >= point.CellValue) Then
                    Dim p As Double = Math.Exp(LogChoose(n1, x) + LogChoose(n2, m - x) - logTotal)
                    If x = point.CellValue Then p = p * point.Weight
                    sum = sum + p
                End If
            Next x
            point.Probability = Math.Min(sum, 1)
        End Sub

    End Module
End Namespace
