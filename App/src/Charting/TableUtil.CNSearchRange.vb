Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module TableUtil

        ''' <summary>
        ''' Brackets a root of BoundEvaluator's selector statistic: steps from low to high by
        ''' stepValue (at most maxIter steps) and returns in lower and upper the first step over
        ''' which the statistic changes sign. Without a sign change both are high.
        ''' </summary>
        Public Sub CNSearchRange(ByVal selector As Integer, ByVal low As Double, ByVal high As Double, ByVal stepValue As Double, ByRef lower As Double, ByRef upper As Double, ByVal args() As Double, ByVal maxIter As Integer)
            lower = high
            upper = high
            Dim a As Double = low
            Dim fa As Double = BoundEvaluator.Discrepancy(selector, a, args)
            Dim i As Integer
            For i = 1 To maxIter
                If a >= high Then Exit For
                Dim b As Double = Math.Min(a + stepValue, high)
                Dim fb As Double = BoundEvaluator.Discrepancy(selector, b, args)
                If Not Double.IsNaN(fa) AndAlso Not Double.IsNaN(fb) AndAlso (fa = 0 OrElse Math.Sign(fa) <> Math.Sign(fb)) Then
                    lower = a
                    upper = b
                    Exit Sub
                End If
                a = b
                fa = fb
            Next i
        End Sub

    End Module
End Namespace
