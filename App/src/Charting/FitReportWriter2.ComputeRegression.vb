' Fits a least-squares regression of transformed Y on basis functions of transformed X, writes the
' fitted equation as text, and clamps parameters into their bounds. ComputeRegression accumulates
' centered sums of squares and cross-products in packed triangular storage. It then solves them by
' elimination and back substitution, and leaves the coefficients in FIT.FPT.Beta shifted to start
' at index 1, with the intercept at index 1. BuildModelString reads that layout to build FIT.Mdl.
' ApplyParameterBounds reads Beta, LowerBound, UpperBound and FixedBound, which ComputeRegression
' initialises, and copies the results into FBeta.
Option Strict Off
Option Explicit On
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2

    ''' <summary>
    ''' Rows are skipped where X, Y or any basis value equals the sentinel -1.7E+308. A
    ''' zero-variance column or too few rows sets FormError and returns early, with Beta left zeroed
    ''' by its ReDim.
    ''' </summary>
    Private Sub ComputeRegression(ByRef FIT As CurveFit.CFitType)

        Dim IConst As Integer
        Dim Xf As Double
        Dim Yf As Double
        Dim designRow() As Double
        Dim NTrans As Double
        Dim D1 As Double
        Dim Delta As Double
        Dim Weight As Double
        Dim k As Integer
        Dim kj As Integer
        Dim M As Integer
        Dim j As Integer
        Dim J1 As Integer
        Dim J2 As Integer
        Dim kk As Integer
        Dim LLL As Integer
        Dim kjNum As Integer
        Dim NumElems As Integer

        ' numXys counts the NumXs basis columns plus the response, which is stored last; kjNum is
        ' the size of a packed lower triangle with its diagonal, e.g. 3 basis terms give numXys 4
        ' and kjNum 6 + 4 = 10.
        FIT.numXys = FIT.NumXs + 1
        kjNum = CInt(FIT.numXys * (FIT.numXys - 1) / 2 + FIT.numXys)
        ReDim FIT.SSCP(kjNum)
        ' Jacobian holds the running mean of each design column here, starting at zero from the
        ' ReDim.
        ReDim FIT.Jacobian(FIT.numXys)
        FIT.N = 0
        NTrans = 0
        ReDim designRow(FIT.numXys)
        For M = 1 To FIT.FPT.NumObs
            If M Mod 100 = 0 Then
                AppHelpers.Tick()
            End If
            Yf = FIT.YTran(M)
            Xf = FIT.XTran(M)
            ' -1.7E+308 marks a missing or invalid value; putting it in the last column excludes
            ' the whole row below.
            If Xf <> -1.7E+308 And Yf <> -1.7E+308 Then
                IConst = 0
                Select Case FIT.FPT.ModelClass
                    Case 0
                        For j = 1 To FIT.NumXs
                            J1 = FIT.FPT.Model1(j)
                            designRow(j) = BootstrapModule.ComputeBasis(FIT.FPT.Inn(J1), Xf, FIT.FPT.Add(J1), FIT.FPT.Mult(J1))
                            If designRow(j) = -1.7E+308 Then IConst = 1
                        Next j
                    Case 1
                        For j = 1 To FIT.NumXs
                            J1 = FIT.FPT.Model1(j)
                            designRow(j) = BootstrapModule.ComputeBasis(FIT.FPT.Inn(J1), Xf, FIT.FPT.Add(J1), FIT.FPT.Mult(J1))
                            If designRow(j) = -1.7E+308 Then IConst = 1
                        Next j
                    ' In model class 2, basis terms indexed past InnNumerLimit are multiplied by
                    ' Y, so the fit stays linear in its coefficients; their signs are reversed at
                    ' the end.
                    Case 2
                        For j = 1 To FIT.NumXs
                            J1 = FIT.FPT.Model1(j)
                            D1 = BootstrapModule.ComputeBasis(FIT.FPT.Inn(J1), Xf, FIT.FPT.Add(J1), FIT.FPT.Mult(J1))
                            If D1 <> -1.7E+308 Then
                                If J1 <= FIT.FPT.InnNumerLimit Then
                                    designRow(j) = D1
                                Else
                                    designRow(j) = Yf * D1
                                End If
                            Else
                                IConst = 1
                            End If
                        Next j
                End Select
                If IConst = 0 Then
                    designRow(FIT.numXys) = Yf
                Else
                    designRow(FIT.numXys) = -1.7E+308
                End If
            Else
                designRow(FIT.numXys) = -1.7E+308
            End If

            ' Single-pass update: with n rows, each pair gains (n-1)/n times the product of
            ' deviations from the previous means. Jacobian(kk) for kk >= k is still the old mean
            ' when used, because column k's mean changes only after its inner loop. Example with
            ' values 2 then 4: after row 2, Delta = 1 and Weight = 1, the sum of squares becomes 2
            ' and the mean 3.
            If designRow(FIT.numXys) <> -1.7E+308 Then
                FIT.N = FIT.N + 1
                NTrans = NTrans + 1
                For k = 1 To FIT.numXys
                    D1 = designRow(k)
                    If FIT.N > 1 Then
                        Delta = (D1 - FIT.Jacobian(k)) / NTrans
                        Weight = (NTrans - 1) * Delta
                        For kk = k To FIT.numXys
                            J1 = CurveFitMath.VLoc(kk, k)
                            FIT.SSCP(J1) = FIT.SSCP(J1) + Weight * (designRow(kk) - FIT.Jacobian(kk))
                        Next kk
                    Else
                        ' On the first row the mean becomes the value itself, since the starting
                        ' mean is zero and NTrans is 1.
                        Delta = (D1 - FIT.Jacobian(k)) / NTrans
                    End If
                    FIT.Jacobian(k) = FIT.Jacobian(k) + Delta
                Next k
            End If

        Next M
        FIT.NumObs = FIT.N
        AppHelpers.Tick()
        FIT.numXys = FIT.NumXs + 1
        ReDim FIT.FPT.Beta(FIT.numXys)
        ReDim FIT.FPT.Gradient(kjNum)
        For k = 1 To FIT.numXys
            ' A diagonal below Azero means a column, the response included, has no spread among
            ' the rows used, so the system is rejected before solving.
            If FIT.SSCP(CurveFitMath.VLoc(k, k)) < FIT.FPT.Azero Then
                FIT.FormError = StringTable2.GetText(523289) & CStr(k) & StringTable2.GetText(823849)
                Exit Sub
            End If
        Next k
        ' Gradient gets a working copy of the packed matrix, so elimination can overwrite it while
        ' SSCP stays intact.
        NumElems = CurveFitMath.VLoc(FIT.numXys, FIT.numXys)
        For k = 0 To NumElems
            FIT.FPT.Gradient(k) = FIT.SSCP(k)
        Next k
        ' This count check runs after the variance check, so data failing both reports the
        ' variance error.
        If FIT.N < FIT.NumXs + 1 Then
            FIT.FormError = StringTable2.GetText(727663)
            Exit Sub
        End If

        ' Forward elimination in packed storage: column k is reduced by each earlier pivot column
        ' j, with the multiplier G(k,j)/G(j,j) taken from column j's already reduced entries. The
        ' response is the last column, so it is reduced alongside and ends as the right-hand side.
        ' Pivots at or below Azero are zeroed and contribute nothing.
        For k = 2 To FIT.numXys
            kj = k - 1
            For j = 1 To kj
                M = CurveFitMath.VLoc(j, j)
                If FIT.FPT.Gradient(M) <= FIT.FPT.Azero Then
                    FIT.FPT.Gradient(M) = 0
                    D1 = 0
                Else
                    J1 = CurveFitMath.VLoc(k, j)
                    D1 = FIT.FPT.Gradient(J1) / FIT.FPT.Gradient(M)
                End If

                For LLL = k To FIT.numXys
                    J1 = CurveFitMath.VLoc(LLL, k)
                    J2 = CurveFitMath.VLoc(LLL, j)
                    FIT.FPT.Gradient(J1) = FIT.FPT.Gradient(J1) - FIT.FPT.Gradient(J2) * D1
                Next LLL

            Next j
        Next k

        ' Back substitution runs from the last basis term down, since Beta(k) needs every Beta(j)
        ' with j > k; a zeroed pivot gives that term a coefficient of zero.
        For k = FIT.NumXs To 1 Step -1
            M = CurveFitMath.VLoc(k, k)
            FIT.FPT.Beta(k) = 0
            If FIT.FPT.Gradient(M) <= FIT.FPT.Azero Then
                FIT.FPT.Gradient(M) = 0
            Else
                FIT.FPT.Beta(k) = FIT.FPT.Gradient(CurveFitMath.VLoc(FIT.numXys, k)) / FIT.FPT.Gradient(M)
                If Not k = FIT.NumXs Then
                    kj = k + 1
                    For j = kj To FIT.NumXs
                        FIT.FPT.Beta(k) = FIT.FPT.Beta(k) - FIT.FPT.Beta(j) * FIT.FPT.Gradient(CurveFitMath.VLoc(j, k)) / FIT.FPT.Gradient(M)
                    Next j
                End If
            End If
        Next k
        ' The slopes were fitted on deviations from the means, so the intercept is mean Y minus
        ' each column mean times its slope, after slopes below Azero are set to zero.
        FIT.FPT.Beta(0) = FIT.Jacobian(FIT.numXys)
        For j = 1 To FIT.NumXs
            If Abs(FIT.FPT.Beta(j)) < FIT.FPT.Azero Then
                FIT.FPT.Beta(j) = 0
            End If
            FIT.FPT.Beta(0) = FIT.FPT.Beta(0) - FIT.Jacobian(j) * FIT.FPT.Beta(j)
        Next j
        AppHelpers.Tick()
        If Abs(FIT.FPT.Beta(0)) < FIT.FPT.Azero Then
            FIT.FPT.Beta(0) = 0
        End If
        ReDim FIT.SSCP(0)
        ReDim FIT.Jacobian(0)
        ReDim FIT.FPT.Gradient(0)
        ' Each parameter, intercept included, starts with wide bounds and FixedBound 1.
        FIT.FPT.NumParms = FIT.NumXs + 1
        For k = 1 To FIT.FPT.NumParms
            FIT.LowerBound(k) = -1.0E+119
            FIT.UpperBound(k) = 1.0E+119
            FIT.FPT.FixedBound(k) = 1
        Next k
        ' Shifts coefficients up one slot, walking downward so nothing is overwritten before it is
        ' copied; the intercept ends in Beta(1) and design column j in Beta(j + 1). Terms fitted
        ' as Y times a basis have their sign reversed, because moving such a term to the other
        ' side of the equation negates it.
        For k = FIT.FPT.NumParms To 1 Step -1
            FIT.FPT.Beta(k) = FIT.FPT.Beta(k - 1)
            If FIT.FPT.Model1(k - 1) > FIT.FPT.InnNumerLimit Then FIT.FPT.Beta(k) = -FIT.FPT.Beta(k)
        Next k
        FIT.FPT.Beta(0) = 0
    End Sub

    ''' <summary>
    ''' Builds FIT.Mdl from the layout left by ComputeRegression: Beta(1) is the constant and each
    ''' active Inn entry, in InnLimit order, takes the next Beta index. Terms up to InnNumerLimit
    ''' join ConstValue and later ones join NewVar; the two parts are combined only when NewVar
    ''' gained a term.
    ''' </summary>
    Private Sub BuildModelString(ByRef FIT As CurveFit.CFitType)
        Dim ConstValue As String
        Dim iNum1 As Integer
        Dim X1 As String
        Dim T1 As String
        Dim k As Integer
        Dim LLL As Integer
        Dim NewVar As String

        ' Dbl = 2 writes coefficients in single precision, with the intercept as the constant
        ' term. Otherwise the intercept is written in full precision.
        If FIT.Dbl = 2 Then
            ConstValue = CStr(CSng(FIT.FPT.Beta(1)))
        Else
            ConstValue = CStr(FIT.FPT.Beta(1))
        End If

        NewVar = StringTable2.GetText(28068)
        ' iNum1 starts at the intercept's index and advances once per active term, pairing the
        ' n-th active basis with Beta(n + 1).
        iNum1 = 1

        For k = 1 To FIT.FPT.InnLimit

            If FIT.FPT.Inn(k) > 0 Then
                iNum1 = iNum1 + 1
                X1 = FIT.FPT.LabTranX
                ' The axis label gets a scale only if Mult is not 1 and an offset only if Add is
                ' not 0, and it is wrapped only when one of those changed it.
                If FIT.FPT.Mult(k) <> 1 Then X1 = CStr(FIT.FPT.Mult(k)) & StringTable2.GetText(181313) & FIT.FPT.LabTranX
                If FIT.FPT.Add(k) <> 0 Then X1 = X1 & StringTable2.GetText(181242) & CStr(FIT.FPT.Add(k))
                If X1 <> FIT.FPT.LabTranX Then X1 = StringTable2.GetText(37187) & X1 & StringTable2.GetText(36886)

                LLL = 0
                ' T1 is the basis function's symbol with its placeholder text replaced by that
                ' label.
                T1 = FormatHelpers.ReplaceAllOccurrences(LLL, FIT.FuncSym(FIT.FPT.Inn(k)), StringTable2.GetText(3920), X1)

                If k <= FIT.FPT.InnNumerLimit Then
                    ' The sign picks the joining text and the absolute value is printed, so a
                    ' negative coefficient does not show two signs.
                    If FIT.FPT.Beta(iNum1) < 0 Then
                        If FIT.Dbl = 2 Then
                            ConstValue = ConstValue & StringTable2.GetText(823844) & Trim(CStr(Abs(CSng(FIT.FPT.Beta(iNum1))))) & StringTable2.GetText(823807) & T1
                        Else
                            ConstValue = ConstValue & StringTable2.GetText(823844) & Trim(CStr(Abs(FIT.FPT.Beta(iNum1)))) & StringTable2.GetText(823807) & T1
                        End If
                    Else
                        If FIT.Dbl = 2 Then
                            ConstValue = ConstValue & StringTable2.GetText(823802) & Trim(CStr(Abs(CSng(FIT.FPT.Beta(iNum1))))) & StringTable2.GetText(823807) & T1
                        Else
                            ConstValue = ConstValue & StringTable2.GetText(823802) & Trim(CStr(Abs(FIT.FPT.Beta(iNum1)))) & StringTable2.GetText(823807) & T1
                        End If
                    End If
                Else
                    If FIT.FPT.Beta(iNum1) < 0 Then
                        If FIT.Dbl = 2 Then
                            NewVar = NewVar & StringTable2.GetText(823844) & Trim(CStr(Abs(CSng(FIT.FPT.Beta(iNum1))))) & StringTable2.GetText(823807) & T1
                        Else
                            NewVar = NewVar & StringTable2.GetText(823844) & Trim(CStr(Abs(FIT.FPT.Beta(iNum1)))) & StringTable2.GetText(823807) & T1
                        End If
                    Else
                        If FIT.Dbl = 2 Then
                            NewVar = NewVar & StringTable2.GetText(823802) & Trim(CStr(Abs(CSng(FIT.FPT.Beta(iNum1))))) & StringTable2.GetText(823807) & T1
                        Else
                            NewVar = NewVar & StringTable2.GetText(823802) & Trim(CStr(Abs(FIT.FPT.Beta(iNum1)))) & StringTable2.GetText(823807) & T1
                        End If
                    End If
                End If
            End If

        Next k

        ' NewVar still equal to its starting text means no term passed InnNumerLimit, so
        ' ConstValue is used alone.
        If NewVar <> StringTable2.GetText(28068) Then ConstValue = StringTable2.GetText(37187) & ConstValue & StringTable2.GetText(825442) & NewVar & StringTable2.GetText(36886)
        FIT.Mdl = StringTable2.GetText(37187) & ConstValue & StringTable2.GetText(36886)

        FormatHelpers.INSERTMULT(FIT.Mdl, StringTable2.GetText(50052))
        ConstValue = ""
    End Sub

    ''' <summary>
    ''' Clamps each masked parameter (FixedBound nonzero) into its bounds, records which bound it
    ''' hit, and counts the parameters left free in NumParmsNotMasked. Unmasked parameters keep
    ''' their values, and every Beta is then copied to FBeta.
    ''' </summary>
    Private Sub ApplyParameterBounds(ByRef FIT As CurveFit.CFitType)
        Dim k As Integer

        FIT.StepSize = 0
        FIT.FPT.NumParmsNotMasked = FIT.FPT.NumParms

        For k = 1 To FIT.FPT.NumParms
            ' A masked parameter is counted out first; the count is restored only in the
            ' crossed-bounds case below.
            If FIT.FPT.FixedBound(k) <> 0 Then
                FIT.FPT.FixedBound(k) = 1
                FIT.FPT.NumParmsNotMasked = FIT.FPT.NumParmsNotMasked - 1
                If FIT.FPT.Beta(k) <= FIT.LowerBound(k) Then
                    If FIT.ShowIters = 1 Then
                        AddIterationLine(FIT)
                        ' The entry at NumIterLines is filled right after AddIterationLine, only
                        ' when ShowIters is 1.
                        FIT.Iter(FIT.NumIterLines).Just = 1
                        FIT.Iter(FIT.NumIterLines).IterData = FIT.BetaName(k) & StringTable2.GetText(824062) & CStr(CSng(FIT.FPT.Beta(k))) & StringTable2.GetText(819697) & CStr(CSng(FIT.LowerBound(k)))
                    End If

                    ' -2 records a clamp at the lower bound and -1 a clamp at the upper bound.
                    FIT.FPT.Beta(k) = FIT.LowerBound(k)
                    FIT.FPT.FixedBound(k) = -2
                End If

                If FIT.FPT.Beta(k) >= FIT.UpperBound(k) Then
                    If FIT.ShowIters = 1 Then
                        AddIterationLine(FIT)
                        FIT.Iter(FIT.NumIterLines).Just = 1
                        FIT.Iter(FIT.NumIterLines).IterData = FIT.BetaName(k) & StringTable2.GetText(824062) & CStr(CSng(FIT.FPT.Beta(k))) & StringTable2.GetText(819697) & CStr(CSng(FIT.UpperBound(k)))
                    End If
                    ' FixedBound -2 here means the lower bound is at least the upper. For example,
                    ' with lower 5, upper 3 and Beta 1, Beta is clamped to 5; then 5 >= 3, so the
                    ' parameter is unmasked at 5 and counted as free again.
                    If FIT.FPT.FixedBound(k) > -2 Then
                        FIT.FPT.Beta(k) = FIT.UpperBound(k)
                        FIT.FPT.FixedBound(k) = -1
                    Else
                        FIT.FPT.FixedBound(k) = 0
                        FIT.FPT.NumParmsNotMasked = FIT.FPT.NumParmsNotMasked + 1
                        If FIT.ShowIters = 1 Then
                            AddIterationLine(FIT)
                            FIT.Iter(FIT.NumIterLines).Just = 1
                            FIT.Iter(FIT.NumIterLines).IterData = StringTable2.GetText(824087) & FIT.BetaName(k) & StringTable2.GetText(824120) & CStr(CSng(FIT.UpperBound(k)))
                        End If
                    End If
                End If
            End If

            ' FBeta receives every parameter, clamped or not.
            FIT.FBeta(k) = FIT.FPT.Beta(k)
        Next k
    End Sub
End Class
End Namespace
