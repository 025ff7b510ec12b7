' Finds the binomial rejection cutoffs for a one-sample proportion test under the null proportion
' P0, and the actual alpha those cutoffs give. The sided-ness comes from Parms1a.AltHypo, and
' Parms1a.PopN is passed to every binomial call. ComputeCriticalValues also stores the normal and
' t cutoffs that the per-test loops in ComputeTrialPower and ComputeApproxPower compare each
' test's statistic against. It must therefore run before those power routines, which read R0, R01,
' R02 and T(x).ZCrit.
Imports System.Math
Imports BRAVATRO.Enums

Partial Module PowerCalculator2

#Region "***** Calc Con Bounds *****"
    ''' <summary>
    ''' Works on plain ByRef values rather than the Parms structures, writing only the cutoffs that
    ''' apply to the chosen side: R0 for one-sided tests, R01 and R02 for two-sided.
    ''' </summary>
    Public Sub ComputeSampleBounds(ByRef Alpha As Double, ByRef ActAlpha As Double, ByRef N As Double, ByRef P0 As Double, ByRef R0 As Double, ByRef R01 As Double, ByRef R02 As Double, ByRef Parms1a As PassTypes.PassProp1Type)
        ' With P0 = 0 every output is left exactly as the caller passed it.
        If P0 = 0 Then Return
        Dim G As Double
        Select Case Parms1a.AltHypo
            Case _AltHypo.OneSidedRight
                G = 1 - Alpha
                R0 = BinomCDFi(G, N, P0, Parms1a.PopN)
                ActAlpha = 1 - BinomCDF(R0, N, P0, Parms1a.PopN)
            Case _AltHypo.OneSidedLeft
                G = Alpha
                R0 = BinomCDFi(G, N, P0, Parms1a.PopN)
                ' Stepping one count below what BinomCDFi returns makes the rejection region
                ' counts 0..R0, so ActAlpha is the lower-tail CDF at R0 and stays near Alpha
                ' rather than exceeding it.
                R0 = R0 - 1
                If R0 < 0 Then R0 = 0# 'must be greater than or equal to 0
                ActAlpha = BinomCDF(R0, N, P0, Parms1a.PopN)
            Case _AltHypo.TwoSided
                G = Alpha / 2
                R01 = BinomCDFi(G, N, P0, Parms1a.PopN)
                R01 = R01 - 1
                If R01 < 0 Then R01 = 0# 'must be greater than or equal to 0
                Dim Q As Double = 1 - G
                R02 = BinomCDFi(Q, N, P0, Parms1a.PopN)
                ' With very small N the lower cutoff can end up above the upper one; ordering them
                ' keeps the acceptance mass CDF(R02) - CDF(R01) non-negative.
                If R01 > R02 Then SwapValues(R01, R02)
                ActAlpha = 1 - (BinomCDF(R02, N, P0, Parms1a.PopN) - BinomCDF(R01, N, P0, Parms1a.PopN))
        End Select
    End Sub

    ''' <summary>
    ''' Same cutoff logic as ComputeSampleBounds but written into Parms1, plus T(0).ActAlpha and a
    ''' per-test ZCrit.
    ''' </summary>
    Public Sub ComputeCriticalValues(ByRef Parms1 As PassTypes.PASSProp1aType, ByRef Parms1a As PassTypes.PassProp1Type)
        Dim G As Double, Q As Double
        Dim ZCrit As Double
        If Parms1.P0 > 0 Then
            Select Case Parms1a.AltHypo
                Case _AltHypo.OneSidedRight
                    G = 1 - Parms1.Alpha
                    Parms1.R0 = BinomCDFi(G, Parms1.N, Parms1.P0, Parms1a.PopN)
                    Parms1.ActAlpha = 1 - BinomCDF(Parms1.R0, Parms1.N, Parms1.P0, Parms1a.PopN)
                    Parms1.T(0).ActAlpha = Parms1.ActAlpha
                    ' Q keeps the normal cutoff and ZCrit the t cutoff with N-1 degrees of
                    ' freedom; N below 2 falls back to 1 degree of freedom so the t call never
                    ' gets zero.
                    Q = ucNormalQtl1(G)
                    If Parms1.N >= 2 Then
                        ZCrit = ucTCDFi(G, (Parms1.N - 1))
                    Else
                        ZCrit = ucTCDFi(G, 1)
                    End If
                Case _AltHypo.OneSidedLeft
                    G = Parms1.Alpha
                    Parms1.R0 = BinomCDFi(G, Parms1.N, Parms1.P0, Parms1a.PopN)
                    Parms1.R0 = Parms1.R0 - 1
                    If Parms1.R0 < 0 Then Parms1.R0 = 0# 'must be greater than or equal to 0
                    Parms1.ActAlpha = BinomCDF(Parms1.R0, Parms1.N, Parms1.P0, Parms1a.PopN)
                    Parms1.T(0).ActAlpha = Parms1.ActAlpha
                    Q = ucNormalQtl1(G)
                    If Parms1.N >= 2 Then
                        ZCrit = ucTCDFi(G, (Parms1.N - 1))
                    Else
                        ZCrit = ucTCDFi(G, 1)
                    End If
                Case _AltHypo.TwoSided
                    G = Parms1.Alpha / 2
                    Parms1.R01 = BinomCDFi(G, Parms1.N, Parms1.P0, Parms1a.PopN)
                    Parms1.R01 = Parms1.R01 - 1
                    If Parms1.R01 < 0 Then Parms1.R01 = 0#  'Must be greater than or equal to 0
                    Q = 1 - G
                    Parms1.R02 = BinomCDFi(Q, Parms1.N, Parms1.P0, Parms1a.PopN)
                    If Parms1.R01 > Parms1.R02 Then SwapD(Parms1.R01, Parms1.R02)
                    Parms1.ActAlpha = 1 - (BinomCDF(Parms1.R02, Parms1.N, Parms1.P0, Parms1a.PopN) - BinomCDF(Parms1.R01, Parms1.N, Parms1.P0, Parms1a.PopN))
                    Parms1.T(0).ActAlpha = Parms1.ActAlpha
                    ' Q was just reused for 1 - G; it is now overwritten with the absolute normal
                    ' cutoff, because the two-sided acceptance test checks -ZCrit..ZCrit.
                    Q = Abs(ucNormalQtl1(G))
                    If Parms1.N >= 2 Then
                        ZCrit = Abs(ucTCDFi(G, (Parms1.N - 1)))
                    Else
                        ZCrit = Abs(ucTCDFi(G, 1))
                    End If
            End Select
        End If
        ' If P0 <= 0 the Select above is skipped, so Q and ZCrit are 0 and every test gets a zero
        ' cutoff.
        Dim X As Integer
        For X = 1 To Parms1.NumTests
            Select Case X
                Case 1, 2, 3, 4
                    Parms1.T(X).ZCrit = Q
                ' Test 5 alone uses the t cutoff, matching Z5 from ComputeZStatistics, which
                ' divides by the N-1 standard error.
                Case 5
                    Parms1.T(X).ZCrit = ZCrit
                Case Else
                    Parms1.T(X).ZCrit = Q
            End Select
        Next
	End Sub
#End Region
End Module
