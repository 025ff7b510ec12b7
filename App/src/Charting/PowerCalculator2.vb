Partial Public Module PowerCalculator2

    ''' <summary>
    ''' Turns the entered value Val into the proportion P, using Parm as directed by WhichParm. 0
    ''' uses Val as is, 1 adds Parm, 2 multiplies by Parm, and any other value treats Val as an odds
    ''' ratio relative to Parm. Only Mode 0 does anything; any other Mode leaves P unchanged.
    ''' </summary>
    Public Sub ComputeOutcomeProbability(ByRef Mode As Integer, ByRef WhichParm As Integer, ByRef Parm As Double, ByRef Val As Double, ByRef P As Double)
        Select Case Mode
            Case 0
                ' A value of -1.7E+308 in either input is passed straight through to P, so callers
                ' can test for it.
                If Val = -1.7E+308 Or Parm = -1.7E+308 Then
                    P = -1.7E+308
                    Return
                End If
                Select Case WhichParm
                    Case 0
                        P = Val
                    Case 1
                        P = Val + Parm
                    Case 2
                        P = Val * Parm
                    Case Else
                        ' Example: Val 2 and Parm 0.2 give odds 2 * 0.25 = 0.5, so P = 0.5 / 1.5 ≈
                        ' 0.333.
                        P = Val * Parm / (1 - Parm)
                        P = P / (1 + P)             'from odds to proportion
                End Select
                ' P is clamped strictly inside (0,1) because later steps take Sqrt(P*(1-P)) and
                ' binomial probabilities at P.
                If P <= 0 Then P = 0.00000001
                If P >= 1 Then P = 0.99999999
        End Select
    End Sub
    ''' <summary>
    ''' Builds a lower/upper pair P &lt;= Q around Parm, with Val as the margin. Example for
    ''' WhichParm 1: Parm 0.5 and Val 0.1 give 0.4 and 0.6.
    ''' </summary>
    Public Sub ComputeBoundsPair(ByRef Mode As Integer, ByRef WhichParm As Integer, ByRef Parm As Double, ByRef Val As Double, ByRef P As Double, ByRef Q As Double)
        Select Case Mode
            Case 0
                If Val = -1.7E+308 Or Parm = -1.7E+308 Then
                    P = -1.7E+308
                    Q = -1.7E+308
                    Return
                End If
                Select Case WhichParm
                    Case 0
                        Q = Val
                        P = Parm
                    Case 1
                        P = Parm - Val
                        Q = Parm + Val
                    Case 2
                        P = Parm / Val
                        Q = Parm * Val
                    Case Else
                        P = Val * Parm / (1 - Parm)
                        P = P / (1 + P)
                        Q = 1 / Val * Parm / (1 - Parm)
                        Q = Q / (1 + Q)
                End Select
                ' The swap happens before clamping because with a ratio Val below 1 the formulas
                ' produce Q < P.
                If P > Q Then SwapD(P, Q)
                If P <= 0 Then P = 0.000001
                If Q <= 0 Then Q = 0.000001
                If P >= 1 Then P = 0.999999
                If Q >= 1 Then Q = 0.999999
        End Select
    End Sub
    ''' <summary>
    ''' Loads the given Column of Array into Parms1. Row 1 and row 2 give P0 and P1, both using row 6 as
    ''' the shared parameter. Rows 3, 4 and 5 give N, alpha and beta.
    ''' </summary>
    Public Sub LoadTrialParameters(ByRef Column As Integer, ByRef Array(,) As Double, ByRef Parms1 As PassTypes.PASSProp1aType, ByRef Parms1a As PassTypes.PassProp1Type)
        Parms1.Finish = 0
        Parms1.Iter = 0
        Dim X As Integer = 0
        ComputeOutcomeProbability(X, Parms1a.MarginType, Array(6, Column), Array(1, Column), Parms1.P0)
        X = 0
        ComputeOutcomeProbability(X, Parms1a.ParmType, Array(6, Column), Array(2, Column), Parms1.P1)
        Parms1.N = Array(3, Column)
        If Parms1.N < 1 Then Parms1.N = 1
        Parms1.Alpha = Array(4, Column)
        Parms1.Beta = Array(5, Column)
        Parms1.Power = 1 - Parms1.Beta
        Parms1.Old1 = -1.7E+308
        Parms1.Old2 = -1.7E+308
        ' This must run last because the bounds depend on P0, N and Alpha set above.
        ComputeCriticalValues(Parms1, Parms1a)
    End Sub

End Module
