' Computes five z statistics for observing Cnt successes out of N under null P0, one per
' enumerated test, using a shifted PHat at counts 0 and N plus optional continuity and N-1
' corrections. Example: N=10, P0=0.5, Cnt=0 gives PHat=0.05, S0=0.1581, Z1=-3.16, and
' Z2=(0.05-0.5+0.05)/0.1581=-2.53.
Imports System.Math

Partial Module PowerCalculator2

    Public Sub ComputeZStatistics(ByRef Cnt As Integer, ByRef P0 As Double, ByRef N As Double, ByRef Z1 As Double, ByRef Z2 As Double, ByRef Z3 As Double, ByRef Z4 As Double, ByRef Z5 As Double)
        If N <= 0 Or P0 <= 0 Or P0 >= 1 Then
            Z1 = 0
            Z2 = 0
            Z3 = 0
            Z4 = 0
            Z5 = 0
            Return
        End If
        Dim Cc As Double, PHat As Double
        Dim PRaw As Double = Cnt / N
        If Cnt = 0 Then
            PHat = 0.5 / N
        ElseIf Cnt = CInt(N) Then
            PHat = 1 - 0.5 / N
        Else
            PHat = PRaw
        End If
        Dim PVar As Double
        Dim S0 As Double = Sqrt(P0 * (1 - P0) / N)
        Dim S1 As Double, S2 As Double
        If N >= 1 Then
            PVar = PHat * (1 - PHat)
            S1 = Sqrt(PVar / N)
            If N > 1 Then
                S2 = Sqrt(PVar / (N - 1))
            Else
                S2 = S1
            End If
        Else
            S1 = S0
            S2 = S0
        End If
        If PHat <= P0 Then
            Cc = 0.5 / N
        Else
            Cc = -0.5 / N
        End If
        If Abs(PHat - P0) < Abs(Cc) Then Cc = 0
        Z1 = (PRaw - P0) / S0
        Z2 = (PHat - P0 + Cc) / S0
        Z3 = (PHat - P0) / S1
        Z4 = (PHat - P0 + Cc) / S1
        Z5 = (PHat - P0) / S2
    End Sub

End Module
