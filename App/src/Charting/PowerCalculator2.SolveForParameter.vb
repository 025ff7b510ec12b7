' Converts between the two proportions P0 and P1 and the effect parameter that links them, with
' WhichParm choosing how they are linked: 0 means Parm is P1 itself, 1 a difference P1 - P0, 2 a
' ratio P1/P0, and any other value an odds ratio. The direction solved comes from Unknown, and a
' -1.7E+308 input passes straight through as the no-value marker. Results are kept strictly inside
' (0, 1) by clamping to 0.00000001 or 0.99999999. Solving for P1 with a difference or ratio also
' rewrites Parm so it stays consistent with the clamped value. Example, difference: P0=0.3,
' Parm=0.8 gives P1=1.1, clamped to 0.99999999, Parm becomes 0.69999999 and BoundFlag becomes 2.
' Example, odds ratio: P0=0.5, Parm=2 gives odds 2 and P1=2/3. When solving for P0, clamping does
' not change Parm. When solving for Parm, a ratio with P0 = 0 or an odds ratio outside the valid
' range yields the marker.
Partial Module PowerCalculator2

	''' <summary>
	''' Unknown 0 derives P1 from P0 and Parm. Unknown 1 derives P0 from P1 and Parm. Any other Unknown derives
	''' Parm from P0 and P1. BoundFlag 1 or 2 reports clamping at the low or high end.
	''' </summary>
	Public Sub SolveForParameter(ByRef Unknown As Integer, ByRef WhichParm As Integer, ByRef Parm As Double, ByRef P0 As Double, ByRef P1 As Double, ByRef BoundFlag As Integer)
        BoundFlag = 0
        If Unknown = 0 Then
            If Parm = -1.7E+308 Then
                P1 = -1.7E+308
                Return
            End If
            Select Case WhichParm
                Case 0
                    P1 = Parm
                Case 1
                    P1 = Parm + P0
                    If P1 <= 0 Then
                        P1 = 0.00000001
                        Parm = P1 - P0
                        BoundFlag = 1
                    End If
                    If P1 >= 1 Then
                        P1 = 0.99999999
                        Parm = P1 - P0
                        BoundFlag = 2
                    End If
                Case 2
                    P1 = Parm * P0
                    If P1 <= 0 Then
                        P1 = 0.00000001
                        Parm = P1 / P0
                        BoundFlag = 1
                    End If
                    If P1 >= 1 Then
                        P1 = 0.99999999
                        Parm = P1 / P0
                        BoundFlag = 2
                    End If
                Case Else
                    P1 = Parm * P0 / (1 - P0)
                    P1 = P1 / (1 + P1)
            End Select
        ElseIf Unknown = 1 Then
            If Parm = -1.7E+308 Then
                P0 = -1.7E+308
                Return
            End If
            Select Case WhichParm
                Case 0
                    P0 = Parm
                Case 1
                    P0 = P1 - Parm
                Case 2
                    If Parm <> 0 Then
                        P0 = P1 / Parm
                    Else
                        P0 = 1
                    End If
                Case Else
                    P0 = 1 / Parm * P1 / (1 - P1)
                    P0 = P0 / (1 + P0)
            End Select
            If P0 <= 0 Then
                P0 = 0.00000001
                BoundFlag = 1
            End If
            If P0 >= 1 Then
                P0 = 0.99999999
                BoundFlag = 2
            End If
        Else
            If P0 = -1.7E+308 Or P1 = -1.7E+308 Then
                Parm = -1.7E+308
                Return
            End If
            Select Case WhichParm
                Case 0
                    Parm = P1
                Case 1
                    Parm = P1 - P0
                Case 2
                    If P0 <> 0 Then
                        Parm = P1 / P0
                    Else
                        Parm = -1.7E+308
                    End If
                Case Else
                    If P1 < 1 And P0 < 1 And P0 > 0 Then
                        Parm = P1 / (1 - P1)
                        Parm = Parm / (P0 / (1 - P0))
                    Else
                        Parm = -1.7E+308
                    End If
            End Select
        End If
	End Sub

End Module
