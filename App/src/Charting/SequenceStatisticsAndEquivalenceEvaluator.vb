' Computes per-group eigenvalue and log-determinant summaries of covariance or correlation inputs,
' then turns them into a Box's M test of equal covariance matrices with F and chi-square
' approximations. It also runs normal-theory equivalence tests that fill p-values, confidence
' bounds and a decision string on a test record. ComputeSequenceStatistics must run first: it
' produces the weighted log-determinant sum and the 1/df and 1/df² sums that ComputeUpperBound
' takes as inputs. A singular matrix is marked by the log-determinant value -999999999, which
' ComputeUpperBound checks for on its pooled input.
Option Strict Off
Option Explicit On
Namespace Charting
Module SequenceStatistics
    ''' <summary>
    ''' Returns by error code: 0 means success, 1 means no groups past index 0, 3 means some
    ''' covariance eigenvalue fell below tolerance, and 2 means a later group had a singular matrix
    ''' or df &lt;= 0. Code 2 returns at once, so groups after it keep zeroed outputs.
    ''' </summary>
    Public Sub ComputeSequenceStatistics(ByRef variableCount As Integer, ByRef lastGroup As Integer, ByRef groupSizes() As Integer, ByRef matrices(,,) As Double, ByRef matrixType As Integer, ByRef covarianceEigenvalues(,) As Double, ByRef correlationEigenvalues(,) As Double, ByRef logDeterminants() As Double, ByRef correlationLogDeterminants() As Double, ByRef weightedLogDetSum As Double, ByRef sumInverseDfSquared As Double, ByRef sumInverseDf As Double, ByRef errorCode As Integer)
        '      Changed array so it is not dimensioned larger than necessary.
        '      The purpose of the array is to exist so there can be an attempt
        '      to dimension larger.
        Dim determinant As Double
        Dim eigenvalues() As Double
        Dim eigenvectors(,) As Double
        Dim groupIndex, mappedCol, mappedRow As Integer
        Dim logDet, df As Double
        Dim dimension As Integer
        Dim scale As Double
        Dim work(0, 0) As Double
        Dim row, col As Integer
        Dim covarianceFlag, correlationFlag As Integer
        '  Calculates the ICLR and ICGR

        errorCode = 0 'check code

        ' The sums are cleared before the lastGroup check, so an error-1 return still leaves them
        ' at zero.
        sumInverseDfSquared = 0
        sumInverseDf = 0
        weightedLogDetSum = 0
        If lastGroup <= 0 Then
            errorCode = 1
            Return
        End If
        ' Rows and columns run from 1 to variableCount, so index 0 of each dimension stays unused.
        ReDim eigenvectors(variableCount, variableCount)
        ReDim eigenvalues(variableCount)
        ReDim correlationLogDeterminants(lastGroup)
        ReDim logDeterminants(lastGroup)

        dimension = variableCount
        ReDim covarianceEigenvalues(lastGroup, dimension)
        ReDim correlationEigenvalues(lastGroup, dimension)

        For groupIndex = 0 To lastGroup
            AppHelpers.Tick()
            df = groupSizes(groupIndex) - 1

            ' The ReDim zeroes work for every group, so no values carry over from the previous
            ' group.
            ReDim work(variableCount, variableCount)
            If matrixType = 0 Then
                '            CORRELATION
                For row = 1 To variableCount
                    For col = row To variableCount
                        ' Only the upper triangle is read, through the index mapping, and
                        ' mirrored, so the input needs just one triangle filled.
                        MatrixPrinter.ComputeBlockPosition(row, col, mappedRow, mappedCol)
                        work(row, col) = matrices(groupIndex, mappedRow, mappedCol)
                        work(col, row) = work(row, col)
                    Next
                Next
            Else
                '            SSCP
                For row = 1 To variableCount
                    For col = 1 To variableCount
                        work(row, col) = matrices(groupIndex, row, col)
                    Next
                Next
            End If
            MatrixPrinter.EigenDecompose(variableCount, 1, work, eigenvalues, eigenvectors)
            'check for negative eigenvalues
            logDet = 0
            covarianceFlag = 0
            For row = 1 To variableCount
                ' An eigenvalue below tolerance is set to zero and left out of the log sum, so one
                ' of them marks the whole matrix as singular.
                If eigenvalues(row) >= ReportSettings.Tolerance Then
                    logDet = logDet + Math.Log(eigenvalues(row))
                Else
                    covarianceFlag = -1
                    eigenvalues(row) = 0
                    errorCode = 3 'checking for negative eigen values and giving warning
                End If
                covarianceEigenvalues(groupIndex, row) = eigenvalues(row)
            Next
            ' A singular group gets the sentinel log-determinant and a determinant of zero, which
            ' later sends groups past 0 to the error-2 return.
            If covarianceFlag <> 0 Then
                'for ICLR
                logDeterminants(groupIndex) = -999999999
                determinant = 0

            Else
                logDeterminants(groupIndex) = logDet
                determinant = Math.Exp(logDet)
            End If

            ' Group 0 gets its eigenvalues and determinants but adds nothing to the three sums.
            If groupIndex > 0 Then
                '        check for zero eigenvalues
                If determinant = 0 Or df <= 0 Then
                    errorCode = 2
                    Return
                End If
                ' Math.Log(determinant) equals logDet here, so this adds df times the
                ' log-determinant, e.g. df 9 and logDet 2 add 18.
                weightedLogDetSum = weightedLogDetSum + df * Math.Log(determinant)
                sumInverseDf = sumInverseDf + 1 / df
                sumInverseDfSquared = sumInverseDfSquared + 1 / (df * df)
            End If

            For row = 1 To variableCount
                For col = row + 1 To variableCount

                    ' Rescales work into a correlation matrix: with diagonal 4 and 9 and
                    ' off-diagonal 3, scale is 2*3=6, so the entry becomes 0.5. A near-zero
                    ' diagonal gives 0 instead of dividing.
                    scale = Math.Sqrt(Math.Abs(work(row, row))) * Math.Sqrt(Math.Abs(work(col, col)))
                    If scale > ReportSettings.Tolerance Then
                        scale = work(row, col) / scale
                    Else
                        scale = 0
                    End If
                    work(row, col) = scale
                    work(col, row) = scale
                Next
                ' The diagonal is set to 1 only after its row is finished, and later columns still
                ' hold their raw diagonals, so every division uses the original variances.
                work(row, row) = 1
            Next

            MatrixPrinter.EigenDecompose(variableCount, 1, work, eigenvalues, eigenvectors)

            correlationFlag = 0
            For row = 1 To variableCount
                '            if any eigs are less than zero (test if near 0)
                If eigenvalues(row) < ReportSettings.Tolerance Then
                    '   equivalent to zero (approximately, since the test uses a tolerance, not 0)
                    eigenvalues(row) = 0
                    correlationFlag = -1
                Else
                    ' The log sum starts at zero because of the ReDim before the loop, and it only
                    ' adds eigenvalues at or above tolerance.
                    correlationLogDeterminants(groupIndex) = correlationLogDeterminants(groupIndex) + Math.Log(eigenvalues(row))
                End If
                correlationEigenvalues(groupIndex, row) = eigenvalues(row)
            Next

            If correlationFlag <> 0 Then
                '            negative eigvalue
                correlationLogDeterminants(groupIndex) = -999999999
            End If
        Next
        ' Shrinks work back to one element once all groups are done.
        ReDim work(0, 0)
    End Sub
    ''' <summary>
    ''' Box's M with an F approximation: boxM is (totalCount - groupCount) times the pooled
    ''' log-determinant minus the weighted per-group sum. All outputs come back by reference.
    ''' </summary>
    Public Sub ComputeUpperBound(ByRef pooledLogDet As Double, ByRef totalCount As Integer, ByRef groupCount As Integer, ByRef variableCount As Integer, ByRef logDetSum As Double, ByRef sumInverseDfSquared As Double, ByRef sumInverseDf As Double, ByRef fRatio As Double, ByRef chiSquare As Double, ByRef exactNumeratorDf As Double, ByRef exactDenominatorDf As Double, ByRef numeratorDf As Integer, ByRef denominatorDf As Integer, ByRef fProbability As Double, ByRef chiSquareProbability As Double, ByRef boxM As Double)
        Dim correction, correctionNumerator, inverseDfSquared As Double
        Dim secondTerm, divisor, probNumeratorDf, probDenominatorDf, correctionDiff, fValue As Double
        Dim pooledTerm, df1, df2 As Double
        boxM = 0
        AppHelpers.Tick()
        ' The pooled sentinel or a single group skips the test and returns neutral values.
        If pooledLogDet <> -999999999 And groupCount > 1 Then
            'NOTES:     MODIFIED FROM SECOND EDITION
            '     NOTE -- THIS IS MLE OF VC. UMVU IS DIFFERENT
            pooledTerm = (totalCount - groupCount) * pooledLogDet
            boxM = pooledTerm - logDetSum
            ' Example with 2 variables and 3 groups: 0.5*2*2*3 gives 6 numerator degrees of
            ' freedom.
            df1 = 0.5 * (groupCount - 1.0) * variableCount * (variableCount + 1.0)
            ' First correction factor: the sum of 1/df minus 1/(N-g), times (2p²+3p-1), divided by
            ' 6(g-1)(p+1).
            correctionNumerator = (sumInverseDf - 1 / (totalCount - groupCount)) * (2 * (CDbl(variableCount) * variableCount) + 3.0 * variableCount - 1)
            correction = correctionNumerator / (6 * (groupCount - 1.0) * (variableCount + 1.0))
            inverseDfSquared = 1 / (CDbl(totalCount - groupCount) * (totalCount - groupCount))
            secondTerm = (sumInverseDfSquared - inverseDfSquared) * ((variableCount - 1.0) * (variableCount + 2.0)) / (6 * (groupCount - 1.0))
            ' The sign of the second correction minus the first one squared picks which F
            ' approximation is used, and its absolute value sets df2.
            correctionDiff = secondTerm - correction * correction
            df2 = Math.Abs((df1 + 2) / correctionDiff)
            If correctionDiff <= 0 Then
                divisor = df2 / (1 - correction + 2 / df2)
                fRatio = df2 * boxM / (df1 * (divisor - boxM))
            Else
                divisor = df1 / (1 - correction - df1 / df2)
                fRatio = boxM / divisor
            End If
            ' A negative F clears the statistic and both df, so the results that follow go to zero
            ' or a probability of 1.
            If fRatio < 0 Then
                'should be zero
                fRatio = 0
                boxM = 0
                df1 = 0
                df2 = 0
            End If
            ' Integer df are capped at 32000, while the exact Double df are kept separately.
            If df1 < 32000 Then
                numeratorDf = CInt(df1)
            Else
                numeratorDf = 32000
            End If
            If df2 < 32000 Then
                denominatorDf = CInt(df2)
            Else
                denominatorDf = 32000
            End If
            exactNumeratorDf = df1
            exactDenominatorDf = df2
            ' The chi-square form scales M by (1 - correction), is clamped at zero, and uses the
            ' exact numerator df.
            chiSquare = boxM * (1 - correction)
            If chiSquare < 0 Then
                chiSquare = 0
            End If
            chiSquareProbability = 1 - MathHelper2.Evaluate(chiSquare, exactNumeratorDf)
            fValue = fRatio
            probNumeratorDf = numeratorDf
            probDenominatorDf = denominatorDf
            If probDenominatorDf > 32000 Then
                probDenominatorDf = 32000
            End If
            ' A zero F skips the probability call and reports a probability of 1.
            If (fValue > 0) Then
                fProbability = 1 - MathHelper2.FProbability(fValue, probNumeratorDf, probDenominatorDf)
            Else
                fValue = 0
                fProbability = 1
            End If

        Else
            ' chiSquare is not assigned on this path, so it keeps whatever value the caller passed
            ' in.
            fRatio = 0
            numeratorDf = 0
            denominatorDf = 0
            exactNumeratorDf = 0
            exactDenominatorDf = 0
            fProbability = 1
            chiSquareProbability = 1
        End If
    End Sub
End Module
''' <summary>
''' Each routine reads Value, SE, the bounds and ZScore from the test record and writes p-values,
''' confidence limits and Decision back into it. If SE is not positive, every output gets -1.7E+308
''' and the decision is empty.
''' </summary>
Module EquivalenceEvaluator
    ''' <summary>
    ''' Two one-sided tests against LowBound and UpBound; the larger of the two p-values decides,
    ''' and a rejection appends UpBound to rejectText.
    ''' </summary>
    Public Sub EvaluateTwoSidedWithText(ByRef test As EquivalenceTests.EquivTestType, ByRef alpha As Double, ByRef rejectText As String)
        '**********************************************************************
        '     PLOW
        'Purpose:  To calculate the p-value

        Dim se As Double
        Dim lowerZ, upperZ As Double
        se = test.ConfidenceLimit.SE
        If se > 0 Then
            ' Example: Value 0.1, bounds ±0.5 and se 0.2 give lowerZ 3 and upperZ 2. With a normal
            ' CDF the upper side has the larger p-value and decides the result.
            lowerZ = (test.ConfidenceLimit.Value - test.LowBound) / se
            upperZ = (-test.ConfidenceLimit.Value + test.UpBound) / se
            test.ConfidenceLimit.Lower = test.ConfidenceLimit.Value - test.ZScore * se
            test.ConfidenceLimit.Upper = test.ConfidenceLimit.Value + test.ZScore * se
            test.PValue1 = 1 - MathHelper2.NormalCdf(lowerZ)
            '1 - SNORM(z) is the one-sided p-value
            test.PValue2 = 1 - MathHelper2.NormalCdf(upperZ)
            ' Taking the larger p-value means rejection requires both one-sided tests to be below
            ' alpha.
            test.PValue = MathHelper.Larger(test.PValue1, test.PValue2)
            If test.PValue < alpha Then
                test.Decision = rejectText & CStr(test.UpBound)
            Else
                test.Decision = StringTable2.GetText(907683)
            End If
        Else
            test.ConfidenceLimit.Lower = -1.7E+308
            test.ConfidenceLimit.Upper = -1.7E+308
            test.PValue1 = -1.7E+308
            test.PValue2 = -1.7E+308
            test.PValue = -1.7E+308
            test.Decision = ""
        End If
    End Sub
    ''' <summary>
    ''' Same computation as the text variant, but the decision comes from fixed string-table entries
    ''' and rejectText is not used.
    ''' </summary>
    Public Sub EvaluateTwoSidedWithCodes(ByRef test As EquivalenceTests.EquivTestType, ByRef alpha As Double, ByRef rejectText As String)
        '**********************************************************************
        '     PHIUP
        'Purpose:  To calculate the p-value

        Dim se As Double
        Dim lowerZ, upperZ As Double
        se = test.ConfidenceLimit.SE
        If se > 0 Then
            lowerZ = (test.ConfidenceLimit.Value - test.LowBound) / se
            upperZ = (-test.ConfidenceLimit.Value + test.UpBound) / se
            test.ConfidenceLimit.Lower = test.ConfidenceLimit.Value - test.ZScore * se
            test.ConfidenceLimit.Upper = test.ConfidenceLimit.Value + test.ZScore * se
            test.PValue1 = 1 - MathHelper2.NormalCdf(lowerZ)
            test.PValue2 = 1 - MathHelper2.NormalCdf(upperZ)
            test.PValue = MathHelper.Larger(test.PValue1, test.PValue2)
            If test.PValue < alpha Then
                test.Decision = StringTable2.GetText(710204)
            Else
                test.Decision = StringTable2.GetText(956971)
            End If
        Else
            test.ConfidenceLimit.Lower = -1.7E+308
            test.ConfidenceLimit.Upper = -1.7E+308
            test.PValue1 = -1.7E+308
            test.PValue2 = -1.7E+308
            test.PValue = -1.7E+308
            test.Decision = ""
        End If
    End Sub
    ''' <summary>
    ''' Tests only against LowBound. Upper and PValue2 are written only on the non-positive SE path,
    ''' so here they keep their earlier values.
    ''' </summary>
    Public Sub EvaluateOneSidedWithText(ByRef test As EquivalenceTests.EquivTestType, ByRef alpha As Double, ByRef rejectText As String)
        '**********************************************************************
        '     Purpose:  To calculate the p-value

        Dim se As Double
        Dim lowerZ As Double

        se = test.ConfidenceLimit.SE
        If se > 0 Then
            lowerZ = (test.ConfidenceLimit.Value - test.LowBound) / se
            test.ConfidenceLimit.Lower = test.ConfidenceLimit.Value - test.ZScore * se
            test.PValue1 = 1 - MathHelper2.NormalCdf(lowerZ)
            ' With a single side, the overall p-value is just the lower-side p-value, e.g. z 3
            ' gives the same value for both.
            test.PValue = test.PValue1
            If test.PValue < alpha Then
                test.Decision = rejectText & CStr(test.LowBound)
            Else
                test.Decision = StringTable2.GetText(907683)
            End If
        Else
            test.ConfidenceLimit.Lower = -1.7E+308
            test.ConfidenceLimit.Upper = -1.7E+308
            test.PValue1 = -1.7E+308
            test.PValue2 = -1.7E+308
            test.PValue = -1.7E+308
            test.Decision = ""
        End If
    End Sub
    ''' <summary>
    ''' One-sided counterpart of the codes variant: same lower-bound test, decisions from the string
    ''' table, rejectText ignored.
    ''' </summary>
    Public Sub EvaluateOneSidedWithCodes(ByRef test As EquivalenceTests.EquivTestType, ByRef alpha As Double, ByRef rejectText As String)
        '**********************************************************************
        '     Purpose:  To calculate the p-value
        Dim se As Double
        Dim lowerZ As Double

        se = test.ConfidenceLimit.SE
        If se > 0 Then
            lowerZ = (test.ConfidenceLimit.Value - test.LowBound) / se
            test.ConfidenceLimit.Lower = test.ConfidenceLimit.Value - test.ZScore * se
            test.PValue1 = 1 - MathHelper2.NormalCdf(lowerZ)
            test.PValue = test.PValue1
            If test.PValue < alpha Then
                test.Decision = StringTable2.GetText(710204)
            Else
                test.Decision = StringTable2.GetText(956971)
            End If
        Else
            test.ConfidenceLimit.Lower = -1.7E+308
            test.ConfidenceLimit.Upper = -1.7E+308
            test.PValue1 = -1.7E+308
            test.PValue2 = -1.7E+308
            test.PValue = -1.7E+308
            test.Decision = ""
        End If
    End Sub
End Module
End Namespace
