' Computes power and beta for a one-sample proportion test from the cutoffs and ZCrit values that
' ComputeCriticalValues stored in Parms1. Entry T(0) is always the exact binomial test from R0 or
' R01/R02. Tests 1 to NumTests are scored by enumerating every count 0..N, computing its z
' statistics with ComputeZStatistics, and adding the binomial weight of each count whose statistic
' falls inside the acceptance region. ComputeApproxPower swaps this for closed-form normal
' approximations when asked to or when N is too large. Each routine ends by copying the entry
' chosen by WhichTest into the BetaTrial, PowerTrial and ActAlpha trial fields.
Imports System.Math
Imports BRAVATRO.Enums

Partial Module PowerCalculator2

#Region "***** Power1 *****"
	''' <summary>
	''' Exact power for T(0), plus enumerated power for tests 1..NumTests when ComputeAllTests is
	''' set or a test other than 0 is selected; otherwise only T(0) is refreshed.
	''' </summary>
	Public Sub ComputeTrialPower(ByRef Parms1 As PassTypes.PASSProp1aType, ByRef Parms1a As PassTypes.PassProp1Type)
		Dim N As Integer, Cnt As Integer
		Dim X As Integer
		Dim LL As Integer
		Dim Sp As Double, A As Double, B As Double
		Dim SP0 As Double
        Select Case Parms1a.AltHypo
            Case _AltHypo.OneSidedRight
                ' Right-sided rejects above R0, so beta is the alternative CDF at R0; left-sided
                ' rejects at or below R0, so that CDF is the power itself.
                Parms1.BetaTrial = BinomCDF(Parms1.R0, Parms1.N, Parms1.P1, Parms1a.PopN)
                Parms1.PowerTrial = 1 - Parms1.BetaTrial
                Parms1.T(0).Beta = Parms1.BetaTrial
                Parms1.T(0).Power = 1 - Parms1.T(0).Beta
            Case _AltHypo.OneSidedLeft
                Parms1.PowerTrial = BinomCDF(Parms1.R0, Parms1.N, Parms1.P1, Parms1a.PopN)
                Parms1.BetaTrial = 1 - Parms1.PowerTrial
                Parms1.T(0).Beta = Parms1.BetaTrial
                Parms1.T(0).Power = Parms1.PowerTrial
            Case Else
                ' Two-sided (and any other AltHypo value) accepts counts R01+1..R02, so beta is
                ' the CDF difference under P1.
                A = BinomCDF(Parms1.R01, Parms1.N, Parms1.P1, Parms1a.PopN)
                B = BinomCDF(Parms1.R02, Parms1.N, Parms1.P1, Parms1a.PopN)
                Parms1.BetaTrial = B - A
                Parms1.PowerTrial = 1 - Parms1.BetaTrial
                Parms1.T(0).Beta = Parms1.BetaTrial
                Parms1.T(0).Power = Parms1.PowerTrial
        End Select
        N = CInt(Parms1.N)
        ' Beta and ActAlpha are zeroed first because the count loop only adds to them.
        If Parms1a.ComputeAllTests Or Not Parms1a.WhichTest = 0 Then
            For X = 1 To Parms1.NumTests
                Parms1.T(X).Beta = 0
                Parms1.T(X).ActAlpha = 0
            Next
            For Cnt = 0 To N
                ' A single call fills all five test statistics for this count, which is why the
                ' per-test loop below only reads .ZCalc.
                Call ComputeZStatistics(Cnt, Parms1.P0, Parms1.N, Parms1.T(1).ZCalc, Parms1.T(2).ZCalc, Parms1.T(3).ZCalc, Parms1.T(4).ZCalc, Parms1.T(5).ZCalc)
                Dim DoneBeta As Boolean = False
                Dim DoneAlpha As Boolean = False
                For X = 1 To Parms1.NumTests
                    With Parms1.T(X)
                        ' _True = 1 means this test accepts the null at this count, so the count's
                        ' probability feeds beta and the null acceptance mass.
                        Dim _True As Integer = 0
                        Select Case Parms1a.AltHypo
                            Case _AltHypo.OneSidedRight
                                If .ZCalc <= .ZCrit Then _True = 1
                            Case _AltHypo.OneSidedLeft
                                If .ZCalc >= .ZCrit Then _True = 1
                            Case Else
                                If .ZCalc >= -.ZCrit And .ZCalc <= .ZCrit Then _True = 1
                        End Select
                        If _True = 1 Then
                            ' The two binomial weights depend only on Cnt, so they are computed at
                            ' most once per count and shared by every accepting test.
                            If Not DoneBeta Then
                                DoneBeta = True
                                LL = 0
                                Sp = BinomPDF(LL, Cnt, N, Parms1.P1)
                            End If
                            If Not DoneAlpha Then
                                DoneAlpha = True
                                LL = 0
                                SP0 = BinomPDF(LL, Cnt, N, Parms1.P0)
                            End If
                            .Beta += Sp
                            .ActAlpha += SP0
                        End If
                    End With
                Next
            Next
            ' Clamping at 1 absorbs rounding in the summed weights. ActAlpha held the null
            ' acceptance mass, so 1 minus it is the realized alpha.
            For X = 1 To Parms1.NumTests
                With Parms1.T(X)
                    If .Beta > 1 Then .Beta = 1
                    .Power = 1 - .Beta
                    If .ActAlpha > 1 Then .ActAlpha = 1
                    .ActAlpha = 1 - .ActAlpha
                End With
            Next
        End If
        ' WhichTest 0 picks up the exact values set above, including the T(0).ActAlpha stored by
        ' ComputeCriticalValues.
        With Parms1.T(Parms1a.WhichTest)
            Parms1.BetaTrial = .Beta
            Parms1.PowerTrial = .Power
            Parms1.ActAlpha = .ActAlpha
        End With
	End Sub
	
	''' <summary>
	''' Uses normal approximations for T(0) and tests 1-4 when CalcApproxPower = 1 or N exceeds
	''' MaxNExactPower, the latter also setting ApproxUsedForExact. Otherwise it repeats the exact
	''' and enumerated logic of ComputeTrialPower.
	''' </summary>
	Public Sub ComputeApproxPower(ByRef Parms1 As PassTypes.PASSProp1aType, ByRef Parms1a As PassTypes.PassProp1Type)
		Dim X As Integer
		Dim LL As Integer
		Dim _Z As Double, _X As Double
		Dim A As Double, B As Double
		Dim Sp As Double, Sp0 As Double
		Dim I As Double, N As Double
		Dim Cnt As Integer, NInt As Integer
        If Parms1a.CalcApproxPower = 1 Or Parms1.N > Parms1a.MaxNExactPower Then
            If Parms1.N > Parms1a.MaxNExactPower Then Parms1a.ApproxUsedForExact = 1
            Select Case Parms1a.AltHypo
                Case _AltHypo.OneSidedRight
                    _Z = Parms1.Alpha
                Case _AltHypo.OneSidedLeft
                    _Z = 1 - Parms1.Alpha
                Case _AltHypo.TwoSided
                    _Z = Parms1.Alpha / 2
            End Select
            ' Taking the absolute value gives one positive critical magnitude, so the sign is
            ' handled by how each side's formula adds or subtracts _Z * A.
            _Z = ucNormalQtl1(_Z)
            _Z = Abs(_Z)
            ' Sp is the continuity term 0.5/sqrt(N); it is dropped when P0 and P1 are closer than
            ' half a count apart, since the correction would swamp the difference.
            Sp = 0.5 / Sqrt(Parms1.N)
            If Abs(Parms1.P1 - Parms1.P0) < 0.5 / Parms1.N Then Sp = 0
            For X = 0 To Parms1.NumTests
                ' For each test, _X is P0 - P1, A the null standard deviation and B the
                ' alternative one. SP0 switches continuity correction on for tests 2 and 4, and
                ' tests 3 and 4 use the alternative SD for both.
                With Parms1.T(X)
                    .Beta = 0
                    ' -1.7E+308 is the no-value marker used throughout; the approximation gives no
                    ' actual alpha.
                    .ActAlpha = -1.7E+308
                    N = Parms1.N
                    Select Case X
                        Case 0
                            _X = Parms1.P0 - Parms1.P1
                            A = Sqrt(Parms1.P0 * (1 - Parms1.P0))
                            B = Sqrt(Parms1.P1 * (1 - Parms1.P1))
                            SP0 = 0
                            ' Only T(0) applies the finite-population factor
                            ' sqrt((PopN-N)/(PopN-1)) when a population size is given.
                            If Parms1a.PopN > 0 Then
                                A = A * Sqrt((Parms1a.PopN - Parms1.N) / (Parms1a.PopN - 1))
                                B = B * Sqrt((Parms1a.PopN - Parms1.N) / (Parms1a.PopN - 1))
                            End If
                        Case 1
                            _X = Parms1.P0 - Parms1.P1
                            A = Sqrt(Parms1.P0 * (1 - Parms1.P0))
                            B = Sqrt(Parms1.P1 * (1 - Parms1.P1))
                            SP0 = 0
                        Case 2
                            _X = Parms1.P0 - Parms1.P1
                            A = Sqrt(Parms1.P0 * (1 - Parms1.P0))
                            B = Sqrt(Parms1.P1 * (1 - Parms1.P1))
                            SP0 = 1
                        Case 3
                            _X = Parms1.P0 - Parms1.P1
                            B = Sqrt(Parms1.P1 * (1 - Parms1.P1))
                            A = B
                            SP0 = 0
                        Case 4
                            _X = Parms1.P0 - Parms1.P1
                            B = Sqrt(Parms1.P1 * (1 - Parms1.P1))
                            A = B
                            SP0 = 1
                    End Select
                    Select Case Parms1a.AltHypo
                        Case _AltHypo.OneSidedRight
                            With Parms1.T(X)
                                ' Example, test 1 with P0=0.5, P1=0.6, N=100, Alpha=0.05: _X=-0.1,
                                ' A=0.5, B=0.4899, _Z=1.645, so I=(-1+0.8225)/0.4899=-0.362, beta
                                ' about 0.359 and power about 0.641.
                                I = Sqrt(N) * _X + SP0 * Sp + _Z * A
                                I = I / B
                                .Beta = ucNormalCDF(I)
                                If Parms1.T(X).Beta < 0 Then Parms1.T(X).Beta = 0
                                If Parms1.T(X).Beta > 1 Then Parms1.T(X).Beta = 1
                                .Power = 1 - .Beta
                            End With
                        Case _AltHypo.OneSidedLeft
                            With Parms1.T(X)
                                I = Sqrt(N) * _X - SP0 * Sp - _Z * A
                                I = I / B
                                .Power = ucNormalCDF(I)
                                If Parms1.T(X).Power < 0 Then Parms1.T(X).Power = 0
                                If Parms1.T(X).Power > 1 Then Parms1.T(X).Power = 1
                                .Beta = 1 - .Power
                            End With
                        Case _AltHypo.TwoSided
                            With Parms1.T(X)
                                I = Sqrt(N) * _X - SP0 * Sp - _Z * A
                                I = I / B
                                Dim D As Double = ucNormalCDF(I) + 1
                                Dim E As Double = Sqrt(Parms1.N) * _X + SP0 * Sp + _Z * A
                                E = E / B
                                .Power = D - ucNormalCDF(E)
                                If Parms1.T(X).Power < 0 Then Parms1.T(X).Power = 0
                                If Parms1.T(X).Power > 1 Then Parms1.T(X).Power = 1
                                .Beta = 1 - .Power
                            End With
                    End Select
                End With
            Next
            With Parms1.T(Parms1a.WhichTest)
                Parms1.BetaTrial = .Beta
                Parms1.PowerTrial = .Power
                ' The approximate branch always reports the no-value marker for ActAlpha,
                ' whichever test is selected.
                Parms1.ActAlpha = -1.7E+308
            End With
        Else
            Select Case Parms1a.AltHypo
                Case _AltHypo.OneSidedRight
                    Parms1.BetaTrial = BinomCDF(Parms1.R0, Parms1.N, Parms1.P1, Parms1a.PopN)
                    Parms1.PowerTrial = 1 - Parms1.BetaTrial
                    Parms1.T(0).Beta = Parms1.BetaTrial
                    Parms1.T(0).Power = 1 - Parms1.T(0).Beta
                Case _AltHypo.OneSidedLeft
                    Parms1.PowerTrial = BinomCDF(Parms1.R0, Parms1.N, Parms1.P1, Parms1a.PopN)
                    Parms1.BetaTrial = 1 - Parms1.PowerTrial
                    Parms1.T(0).Beta = Parms1.BetaTrial
                    Parms1.T(0).Power = Parms1.PowerTrial
                Case _AltHypo.TwoSided
                    A = BinomCDF(Parms1.R01, Parms1.N, Parms1.P1, Parms1a.PopN)
                    B = BinomCDF(Parms1.R02, Parms1.N, Parms1.P1, Parms1a.PopN)
                    Parms1.BetaTrial = B - A
                    Parms1.PowerTrial = 1 - Parms1.BetaTrial
                    Parms1.T(0).Beta = Parms1.BetaTrial
                    Parms1.T(0).Power = Parms1.PowerTrial
            End Select
            ' N is a Double here, so the count loop needs the integer copy NInt.
            NInt = CInt(Parms1.N)
            If Parms1a.ComputeAllTests Or Not Parms1a.WhichTest = 0 Then
                For X = 1 To Parms1.NumTests
                    Parms1.T(X).Beta = 0
                    Parms1.T(X).ActAlpha = 0
                Next
                For Cnt = 0 To NInt
                    ' A literal 0 is passed for Z5, so T(5).ZCalc is not refreshed by this branch.
                    Call ComputeZStatistics(Cnt, Parms1.P0, Parms1.N, Parms1.T(1).ZCalc, Parms1.T(2).ZCalc, Parms1.T(3).ZCalc, Parms1.T(4).ZCalc, 0)
                    Dim DoneBeta As Boolean = False
                    Dim DoneAlpha As Boolean = False
                    For X = 1 To Parms1.NumTests
                        With Parms1.T(X)
                            Dim _True As Integer = 0
                            Select Case Parms1a.AltHypo
                                Case _AltHypo.OneSidedRight
                                    If .ZCalc <= .ZCrit Then _True = 1
                                Case _AltHypo.OneSidedLeft
                                    If .ZCalc >= .ZCrit Then _True = 1
                                Case _AltHypo.TwoSided
                                    If .ZCalc >= -.ZCrit And .ZCalc <= .ZCrit Then _True = 1
                            End Select
                            If _True = 1 Then
                                If Not DoneBeta Then
                                    DoneBeta = True
                                    LL = 0
                                    Sp = BinomPDF(LL, Cnt, NInt, Parms1.P1)
                                End If
                                If Not DoneAlpha Then
                                    DoneAlpha = True
                                    LL = 0
                                    SP0 = BinomPDF(LL, Cnt, NInt, Parms1.P0)
                                End If
                                .Beta += Sp
                                .ActAlpha += SP0
                            End If
                        End With
                    Next
                Next
                For X = 1 To Parms1.NumTests
                    With Parms1.T(X)
                        If .Beta > 1 Then .Beta = 1
                        .Power = 1 - .Beta
                        If .ActAlpha > 1 Then .ActAlpha = 1
                        .ActAlpha = 1 - .ActAlpha
                    End With
                Next
            End If
            With Parms1.T(Parms1a.WhichTest)
                Parms1.BetaTrial = .Beta
                Parms1.PowerTrial = .Power
                Parms1.ActAlpha = .ActAlpha
            End With
        End If
	End Sub
	
	''' <summary>
	''' Standalone form of the T(0) exact calculation, for callers that hold bare values instead of
	''' the Parms structures. Only the cutoffs for the chosen side are read.
	''' </summary>
	Public Sub ComputeBetaPower(ByRef P0 As Double, ByRef P1 As Double, ByRef N As Double, ByRef R0 As Double, ByRef R01 As Double, ByRef R02 As Double, ByRef Cbeta As Double, ByRef Cpow As Double, ByRef Parms1a As PassTypes.PassProp1Type)
		Dim A As Double, B As Double
        Select Case Parms1a.AltHypo
            Case _AltHypo.OneSidedRight
                Cbeta = BinomCDF(R0, N, P1, Parms1a.PopN)
                Cpow = 1 - Cbeta
            Case _AltHypo.OneSidedLeft
                Cpow = BinomCDF(R0, N, P1, Parms1a.PopN)
                Cbeta = 1 - Cpow
            Case _AltHypo.TwoSided
                A = BinomCDF(R01, N, P1, Parms1a.PopN)
                B = BinomCDF(R02, N, P1, Parms1a.PopN)
                Cbeta = B - A
                Cpow = 1 - Cbeta
        End Select
	End Sub
#End Region
End Module
