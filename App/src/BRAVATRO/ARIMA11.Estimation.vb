' Fits the AR, seasonal AR, MA and seasonal MA coefficients by a damped least-squares loop and
' then derives their standard errors and correlations. EstimateModel seeds the coefficients,
' copies the series into a padded work array and gives each coefficient a packed code and a label.
' Each round it calls BuildNormalEquations, then ComputeScoreMatrix, which solves the damped,
' scaled system in CovarianceMatrix and ScaleVector and adds the step to the coefficient arrays.
' ArimaModule.ForwardBackwardPass then rescores the fit. All state is shared through class fields,
' and a non-empty ErrorMessage or a residual sum of -100 ends the fit early.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11

    ''' <summary>
    ''' Fits the coefficients by damped least squares: a rejected step raises the damping and
    ''' retries, an accepted one lowers it. Stops on relative convergence or after MaxSolves solves.
    ''' </summary>
    Private Sub EstimateModel()
        ' Each array runs 0..order but only slots 1..order are used, so slot 0 keeps its default
        ' of 0.
        ReDim ArCoefficients2(ArOrder2)
        ReDim MaCoefficients2(MaOrder2)
        ReDim SeasonalArCoefficients(SeasonalArOrder2)
        ReDim SeasonalMaCoefficients(SeasonalMaOrder2)
        For ColumnIndex = 1 To ArOrder2
            ArCoefficients2(ColumnIndex) = 0.1 : Next ColumnIndex
        For ColumnIndex = 1 To SeasonalArOrder2
            SeasonalArCoefficients(ColumnIndex) = 0.1 : Next ColumnIndex
        For ColumnIndex = 1 To MaOrder2
            MaCoefficients2(ColumnIndex) = 0.1 : Next ColumnIndex
        For ColumnIndex = 1 To SeasonalMaOrder2
            SeasonalMaCoefficients(ColumnIndex) = 0.1 : Next ColumnIndex
        SeriesLength = ObservationCount
        '       compute number of parameters
        If (SeasonalArOrder2 + SeasonalMaOrder2) = 0 Then
            ' The margin grows with the lags the passes reach. For example, AR 1 and MA 1 give 4*2
            ' = 8, while adding one seasonal AR term with SeasonLength 12 gives 2*2 + 12 + 0 + 1 =
            ' 17.
            EdgePadding = 4 * (ArOrder2 + MaOrder2)
        Else
            EdgePadding = 2 * (ArOrder2 + MaOrder2) + (SeasonalArOrder2 * SeasonLength + SeasonalMaOrder2 * SeasonLength) + 1
        End If
        ' The working series has EdgePadding + 1 slots of padding on each side. With 5
        ' parameters and 100 observations it is 113 long, and the data fills 7..106.
        WorkLength = EdgePadding + 1 + SeriesLength + EdgePadding + 2
        ReDim WorkingSeries(WorkLength), PassResiduals(WorkLength), BackwardResiduals(WorkLength)
        ' With EdgePadding 8 and 100 observations, WorkLength is 8+1+100+8+2 = 119, SeriesOffset
        ' is 9, and the data fills 10..109.
        SeriesOffset = EdgePadding + 1
        For TimeIndex = 1 To SeriesLength
            ColumnIndex = TimeIndex + SeriesOffset
            WorkingSeries(ColumnIndex) = CopiedSeries(TimeIndex)
        Next TimeIndex
        AppHelpers.Tick()
        CoefficientCount = ArOrder2 + SeasonalArOrder2 + MaOrder2 + SeasonalMaOrder2
        ReDim CoefficientCodes(CoefficientCount), HeaderLabels(CoefficientCount)
        CoefficientPosition = 0
        For ColumnIndex = 1 To ArOrder2
            CoefficientPosition = CoefficientPosition + 1
            ' The code packs block and position as block*1000 + index, which ComputeScoreMatrix
            ' decodes back; 2003 means SeasonalArCoefficients(3). This holds only while every order stays below
            ' 1000.
            CoefficientCodes(CoefficientPosition) = 1000 + ColumnIndex
            HeaderLabels(CoefficientPosition) = StringTable2.GetText(807618) & CStr(ColumnIndex) & StringTable2.GetText(36886)
        Next ColumnIndex
        AppHelpers.Tick()
        For ColumnIndex = 1 To SeasonalArOrder2
            CoefficientPosition = CoefficientPosition + 1
            CoefficientCodes(CoefficientPosition) = 2000 + ColumnIndex
            HeaderLabels(CoefficientPosition) = StringTable2.GetText(807625) & CStr(ColumnIndex) & StringTable2.GetText(36886)
        Next ColumnIndex
        AppHelpers.Tick()
        For ColumnIndex = 1 To MaOrder2
            CoefficientPosition = CoefficientPosition + 1
            CoefficientCodes(CoefficientPosition) = 3000 + ColumnIndex
            HeaderLabels(CoefficientPosition) = StringTable2.GetText(807634) & CStr(ColumnIndex) & StringTable2.GetText(36886)
        Next ColumnIndex
        AppHelpers.Tick()
        For ColumnIndex = 1 To SeasonalMaOrder2
            CoefficientPosition = CoefficientPosition + 1
            CoefficientCodes(CoefficientPosition) = 4000 + ColumnIndex
            HeaderLabels(CoefficientPosition) = StringTable2.GetText(807641) & CStr(ColumnIndex) & StringTable2.GetText(36886)
        Next ColumnIndex
        AppHelpers.Tick()
        'now iterate to get best parameters
        SolveCount = 0
        PerturbationStep = 0.01
        ' Caps the tracked column count at 4, however many coefficients are fitted.
        If CoefficientCount < 4 Then
            ColumnCount = CoefficientCount
        Else
            ColumnCount = 4
        End If
        ReDim DataTable(ColumnCount + 1, MaxSolves + 1)
        'get set here to start
        ArimaModule.ForwardBackwardPass(PassResiduals, WorkingSeries, BackwardResiduals, ArCoefficients2, SeasonalArCoefficients, MaCoefficients2, SeasonalMaCoefficients, SeasonLength, SeriesOffset, SeriesLength, WorkLength, EdgePadding, ArOrder2, MaOrder2, SeasonalArOrder2, SeasonalMaOrder2, ResidualSumOfSquares)
        ' ForwardBackwardPass reports a failed pass by returning -100 as the residual sum, not by
        ' raising an exception.
        If ResidualSumOfSquares = -100 Then 'messed it up somehow
            Call HandleFitFailure()
            Exit Sub
        End If
        Call FillValueMatrix()
        ' ResidualSum always holds the residual sum of the last accepted coefficients, against
        ' which each new step is judged.
        ResidualSum = ResidualSumOfSquares
        ReDim PerturbedResiduals(WorkLength)
        ColumnTitle = ""
' Only accepted steps come back here, so the normal equations are rebuilt from the new
' coefficients. Rejected steps jump to zap and reuse the current equations with more damping.
TIMEIT:
        AppHelpers.Tick()
        Call BuildNormalEquations()
        If Len(ErrorMessage) > 0 Then Exit Sub
zap:
        ' This counts rejected retries too, so MaxSolves limits the total number of solves.
        SolveCount = SolveCount + 1
        If SolveCount > MaxSolves Then
            ' The count was already advanced past the limit, so it is stepped back. The residual
            ' sum is restored to the last accepted value, because the current one may belong to a
            ' rejected step.
            SolveCount = SolveCount - 1 : ResidualSumOfSquares = ResidualSum
            StopMessage = StringTable2.GetText(807650)
            GoTo 1
        End If
        Call ComputeScoreMatrix()
        If Len(ErrorMessage) > 0 Then Exit Sub
        ArimaModule.ForwardBackwardPass(PassResiduals, WorkingSeries, BackwardResiduals, ArCoefficients2, SeasonalArCoefficients, MaCoefficients2, SeasonalMaCoefficients, SeasonLength, SeriesOffset, SeriesLength, WorkLength, EdgePadding, ArOrder2, MaOrder2, SeasonalArOrder2, SeasonalMaOrder2, ResidualSumOfSquares)
        If ResidualSumOfSquares = -100 Then 'messed it up somehow
            Call HandleFitFailure()
            Exit Sub
        End If
        Call FillValueMatrix()
        ' Only a strictly larger residual sum rejects the step, so an equal sum is accepted.
        If ResidualSum < ResidualSumOfSquares Then
            ' The 1e-20 term lets damping grow from zero. Without it, 0*10 would stay 0 and every
            ' retry would repeat the same step.
            DampingFactor = DampingFactor * 10 + 1.0E-20
            ' SubtractOffsets runs before the retry so the next solve starts from the coefficients
            ' that gave ResidualSum.
            Call SubtractOffsets()
            GoTo zap
        End If
        DampingFactor = DampingFactor * 0.4
        ' This is the relative change against the new sum. For example, 100 falling to 99.99 gives
        ' 0.01/99.99, about 1e-4, which stops the loop if that is below RelativeTolerance.
        If System.Math.Abs(ResidualSum - ResidualSumOfSquares) / ResidualSumOfSquares < RelativeTolerance Then
            StopMessage = StringTable2.GetText(807707)
            GoTo 1
        End If
        ResidualSum = ResidualSumOfSquares
        GoTo TIMEIT
1:
        ' The variance divides by the observations left after one degree of freedom per fitted
        ' coefficient. For example, 100 observations and 3 coefficients give RSS/97.
        ResidualVariance = ResidualSumOfSquares / (ObservationCount - ArOrder2 - MaOrder2 - SeasonalArOrder2 - SeasonalMaOrder2)
        MatrixPrinter.InvertGaussJordan(CovarianceMatrix, CoefficientCount, Determinant, MeanValue)
        AppHelpers.Tick()
        ReDim CoefficientStandardErrors(CoefficientCount)
        For ColumnIndex = 1 To CoefficientCount
            ' Standard errors must be taken here, before the loop below overwrites the matrix's
            ' off-diagonal entries with correlations.
            CoefficientStandardErrors(ColumnIndex) = System.Math.Sqrt(ResidualVariance * CovarianceMatrix(ColumnIndex, ColumnIndex))
        Next ColumnIndex
        'sets sd, need to convert to corr
        For ColumnIndex = 1 To CoefficientCount
            For ColIndex = ColumnIndex + 1 To CoefficientCount
                ' A variance at or below tolerance has no meaningful correlation, so both mirrored
                ' entries are set to 0.
                If CovarianceMatrix(ColumnIndex, ColumnIndex) > ReportSettings.Tolerance And CovarianceMatrix(ColIndex, ColIndex) > ReportSettings.Tolerance Then
                    CovarianceMatrix(ColumnIndex, ColIndex) = CovarianceMatrix(ColumnIndex, ColIndex) / System.Math.Sqrt(CovarianceMatrix(ColumnIndex, ColumnIndex) * CovarianceMatrix(ColIndex, ColIndex))
                Else : CovarianceMatrix(ColumnIndex, ColIndex) = 0 : End If
                CovarianceMatrix(ColIndex, ColumnIndex) = CovarianceMatrix(ColumnIndex, ColIndex) 'copy
            Next ColIndex
            ' After this loop CovarianceMatrix holds correlations with a unit diagonal, not
            ' covariances.
            CovarianceMatrix(ColumnIndex, ColumnIndex) = 1
        Next ColumnIndex
        ErrorCount = 1
    End Sub

    Private Sub ComputeScoreMatrix()
        ' All three arrays are reallocated on every call, so DeltaVector and HessianMatrix start
        ' from zero each round.
        ReDim HessianMatrix(CoefficientCount, CoefficientCount), ResultVector(CoefficientCount), ParameterVector(CoefficientCount)
        For ColumnIndex = 1 To CoefficientCount
            ' Scaling by the square root of each diagonal turns the system into a correlation-like
            ' form, so the damping acts on every coefficient in proportion to its own scale.
            ParameterVector(ColumnIndex) = System.Math.Sqrt(CovarianceMatrix(ColumnIndex, ColumnIndex))
            ResultVector(ColumnIndex) = ScaleVector(ColumnIndex) / ParameterVector(ColumnIndex)
        Next ColumnIndex
        For ColumnIndex = 1 To CoefficientCount
            ' The damping is added to the scaled diagonal of 1, so a large DampingFactor gives a
            ' short step along the gradient and a small one gives close to a plain least-squares
            ' step.
            HessianMatrix(ColumnIndex, ColumnIndex) = 1 + DampingFactor
            For ColIndex = 1 To ColumnIndex - 1
                ' Mirrors the upper triangle into the lower one, so only the upper half has to be
                ' correct on entry.
                CovarianceMatrix(ColumnIndex, ColIndex) = CovarianceMatrix(ColIndex, ColumnIndex)
                HessianMatrix(ColIndex, ColumnIndex) = CovarianceMatrix(ColIndex, ColumnIndex) / (ParameterVector(ColumnIndex) * ParameterVector(ColIndex))
                HessianMatrix(ColumnIndex, ColIndex) = HessianMatrix(ColIndex, ColumnIndex)
            Next ColIndex
        Next ColumnIndex
        MatrixPrinter.InvertGaussJordan(HessianMatrix, CoefficientCount, Determinant, ReportSettings.Tolerance)
        ' A determinant below tolerance means the damped system is treated as singular, so no step
        ' is applied and EstimateModel exits when it sees ErrorMessage.
        If Determinant < ReportSettings.Tolerance Then
            ErrorMessage = StringTable2.GetText(807746)
            Exit Sub
        End If
        ReDim DeltaVector(CoefficientCount)
        AppHelpers.Tick()
        For ColumnIndex = 1 To CoefficientCount
            For ColIndex = 1 To CoefficientCount
                DeltaVector(ColumnIndex) = DeltaVector(ColumnIndex) + HessianMatrix(ColumnIndex, ColIndex) * ResultVector(ColIndex)
            Next ColIndex
            ' Dividing by the same scale again maps the step from scaled units back to coefficient
            ' units.
            DeltaVector(ColumnIndex) = DeltaVector(ColumnIndex) / ParameterVector(ColumnIndex)
            ' Decodes the packed code. For example, 3002 gives Int(3.002) = 3 and 3002 - 3000 = 2,
            ' which is MaCoefficients2(2).
            BlockIndex = CInt(Int(CoefficientCodes(ColumnIndex) / 1000))
            ColumnIndex2 = CInt(CoefficientCodes(ColumnIndex) - BlockIndex * 1000)
            Select Case BlockIndex
                Case 1
                    ArCoefficients2(ColumnIndex2) = ArCoefficients2(ColumnIndex2) + DeltaVector(ColumnIndex)
                Case 2
                    SeasonalArCoefficients(ColumnIndex2) = SeasonalArCoefficients(ColumnIndex2) + DeltaVector(ColumnIndex)
                Case 3
                    MaCoefficients2(ColumnIndex2) = MaCoefficients2(ColumnIndex2) + DeltaVector(ColumnIndex)
                ' Only code 4000-range entries reach this branch, since blocks 1 to 3 are matched
                ' above.
                Case Else
                    SeasonalMaCoefficients(ColumnIndex2) = SeasonalMaCoefficients(ColumnIndex2) + DeltaVector(ColumnIndex)
            End Select
        Next ColumnIndex
    End Sub
End Class
End Namespace
