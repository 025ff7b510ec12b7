' Prepares Parms1 for a solve by reading one Column of Array: row 1 holds P0, row 2 holds P1 or
' the effect parameter, and rows 3 to 5 hold N, alpha and beta. When solving for P0 (SolveFor =
' 1), it seeds P0 at half of P1 or midway between P1 and 1 depending on Search. Otherwise it
' derives P1 through SolveForParameter, which can rewrite Array(2, Column) in place when P1 gets
' clamped. It ends by computing the critical values so that the power routines can run next.
Partial Module PowerCalculator2

#Region "***** Parameters *****"
	Public Sub InitializeSolveFor(ByRef Column As Integer, ByRef Array(,) As Double, ByRef Parms1 As PassTypes.PASSProp1aType, ByRef Parms1a As PassTypes.PassProp1Type)
		Parms1.Finish = 0
		Parms1.Iter = 0
        Dim FlipSearch As Integer
		If Parms1a.SolveFor = 1 Then
			Parms1.P1 = Array(2, Column)
			If Parms1a.Search = 0 Then
				Parms1.P0 = Parms1.P1 / 2
			Else
				Parms1.P0 = (1 + Parms1.P1) / 2
			End If
			Array(1, Column) = Parms1.P1
		Else
			Parms1.P0 = Array(1, Column)
			Dim X As Integer = 0
            SolveForParameter(X, Parms1a.ParmType, Array(2, Column), Parms1.P0, Parms1.P1, FlipSearch)
		End If
		Parms1.N = Array(3, Column)
		If Parms1.N < 1 Then Parms1.N = 1
		Parms1.Alpha = Array(4, Column)
		Parms1.Beta = Array(5, Column)
		Parms1.Power = 1 - Parms1.Beta
		Parms1.Old1 = -1.7E+308
		Parms1.Old2 = -1.7E+308
		ComputeCriticalValues(Parms1, Parms1a)
	End Sub
#End Region
End Module
