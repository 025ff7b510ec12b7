' Runs one damped least-squares update on the AR, seasonal AR, MA and seasonal MA coefficient
' arrays. All three routines share state through class fields. AccumulateJacobian moves each
' parameter listed in RecordIds by ConvergenceStep, reruns ForwardBackwardPass, and builds a
' finite-difference table, its cross-product matrix and a right-hand vector. SolveNormalEquations
' scales that system, adds Gamma to the diagonal, inverts it and adds the step Rates to the
' coefficients. RemoveContribution subtracts the same Rates, so it relies on Rates and RecordIds
' being unchanged since the last solve.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport
#Region "Variables"
    '   used to store error messages

#End Region

#Region "Variable Initialization"

    ''' <summary>
    ''' Consumes CorrelationMatrix and Vector as left by AccumulateJacobian; all loops start at 1,
    ''' so slot 0 of each array is not used.
    ''' </summary>
    Private Sub SolveNormalEquations()
#Region "Variable Initializations"

        ReDim Grid(MatrixSize, MatrixSize)
        ReDim Coefficients(MatrixSize)
        ReDim Multipliers(MatrixSize)
        For Bucket = 1 To MatrixSize
            ' Dividing by the square root of each diagonal entry puts the system in correlation
            ' form, e.g. a diagonal of 4 gives a multiplier of 2, and a Vector entry of 6 then
            ' gives a coefficient of 3.
            Multipliers(Bucket) = Math.Sqrt(CorrelationMatrix(Bucket, Bucket))
            Coefficients(Bucket) = Vector(Bucket) / Multipliers(Bucket)
        Next Bucket
        For Bucket = 1 To MatrixSize
            ' The scaled diagonal is exactly 1, so Gamma adds the same damping to every parameter
            ' whatever its scale.
            Grid(Bucket, Bucket) = 1.0 + Gamma
            For InnerIndex = 1 To Bucket - 1
                CorrelationMatrix(Bucket, InnerIndex) = CorrelationMatrix(InnerIndex, Bucket)
                ' Off-diagonal terms are scaled by both multipliers, e.g. an entry of 3 with
                ' multipliers 2 and 3 becomes 0.5; the lower triangle is mirrored from the upper
                ' one.
                Grid(InnerIndex, Bucket) = CorrelationMatrix(InnerIndex, Bucket) / (Multipliers(Bucket) * Multipliers(InnerIndex))
                Grid(Bucket, InnerIndex) = Grid(InnerIndex, Bucket)
            Next InnerIndex
        Next Bucket


#End Region

#Region "Check whether correlation matrix of prediction errors is singular"

        Call MatrixPrinter.InvertGaussJordan(Grid, MatrixSize, Determinant, ReportSettings.Tolerance)
        ' When Determinant comes back below the tolerance, the scaled matrix is treated as singular
        ' and no parameter is changed.
        If Determinant < ReportSettings.Tolerance Then
            ErrorMessage = StringTable2.GetText(807746)
            Exit Sub
        End If
#End Region

#Region "Update states"
#Region "Initialization"
        ' ReDim clears Rates, so the sum below starts from zero.
        ReDim Rates(MatrixSize)
#End Region

        Call AppHelpers.Tick()

        For Bucket = 1 To MatrixSize
            For InnerIndex = 1 To MatrixSize
                Rates(Bucket) = Rates(Bucket) + Grid(Bucket, InnerIndex) * Coefficients(InnerIndex)
            Next InnerIndex
            ' Undoes the scaling: the step equals D⁻¹·Grid·D⁻¹·Vector, where D holds the
            ' multipliers; the first D⁻¹ was applied to Coefficients above.
            Rates(Bucket) = Rates(Bucket) / Multipliers(Bucket)
            ' Each RecordIds entry encodes an array and an index as rank*1000+index, e.g. 2005
            ' gives Rank 2 (SeasonalArCoefficients) and index 5. Any rank other than 1 to 3 goes to
            ' SeasonalMaCoefficients.
            Rank = Int(RecordIds(Bucket) / 1000)
            LastIndex = RecordIds(Bucket) - Rank * 1000

            ' Adds the step to the coefficient that this parameter's RecordIds entry points to.
            Select Case Rank
                Case 1
                    ArCoefficients(LastIndex) = ArCoefficients(LastIndex) + Rates(Bucket)
                Case 2
                    SeasonalArCoefficients(LastIndex) = SeasonalArCoefficients(LastIndex) + Rates(Bucket)
                Case 3
                    MaCoefficients(LastIndex) = MaCoefficients(LastIndex) + Rates(Bucket)
                Case Else
                    SeasonalMaCoefficients(LastIndex) = SeasonalMaCoefficients(LastIndex) + Rates(Bucket)
            End Select
        Next Bucket
#End Region


    End Sub

#End Region

#Region "Determine derivatives of states and call integration routine"
    Private Sub AccumulateJacobian()

#Region "Memory Allocation for the Dynamic arrays"

        ' One row per parameter and one column per value from 1 to Flag.
        ReDim Table(MatrixSize, Flag)

#End Region
        For Bucket = 1 To MatrixSize
            ' store the value in SavedCoefficient which is 
            '   about to be updated
            Rank = Int(RecordIds(Bucket) / 1000)
            LastIndex = RecordIds(Bucket) - Rank * 1000
            Select Case Rank
                Case 1
                    SavedCoefficient = ArCoefficients(LastIndex)

                    ' Only this one coefficient is moved, so the pass below shows its effect
                    ' alone.
                    ArCoefficients(LastIndex) = ArCoefficients(LastIndex) + ConvergenceStep

                Case 2
                    SavedCoefficient = SeasonalArCoefficients(LastIndex)
                    SeasonalArCoefficients(LastIndex) = SeasonalArCoefficients(LastIndex) + ConvergenceStep
                Case 3
                    SavedCoefficient = MaCoefficients(LastIndex)
                    MaCoefficients(LastIndex) = MaCoefficients(LastIndex) + ConvergenceStep
                Case Else
                    SavedCoefficient = SeasonalMaCoefficients(LastIndex)
                    SeasonalMaCoefficients(LastIndex) = SeasonalMaCoefficients(LastIndex) + ConvergenceStep

            End Select


            Call ArimaModule.ForwardBackwardPass(CurrentVector, Predictions, Lower, ArCoefficients, SeasonalArCoefficients, MaCoefficients,
                                                 SeasonalMaCoefficients, SeasonalPeriod, Offset2, Cell,
                                                Flag, BandWidth, ArOrder, MaOrder, SeasonalArOrder, SeasonalMaOrder, ResultValue)

            Call AppHelpers.Tick()

            ' A result of -100 from the pass ends the whole accumulation through HandleFailure.
            If (ResultValue = -100) Then
                Call HandleFailure()
                Exit Sub
            End If

            ' restore the value which has already been updated
            Select Case Rank
                Case 1
                    ArCoefficients(LastIndex) = SavedCoefficient
                Case 2
                    SeasonalArCoefficients(LastIndex) = SavedCoefficient
                Case 3
                    MaCoefficients(LastIndex) = SavedCoefficient
                Case Else
                    SeasonalMaCoefficients(LastIndex) = SavedCoefficient
            End Select

            For InnerIndex = 1 To Flag
                ' Forward difference against ScratchA, e.g. 5.0 and 4.9 with a step of 0.01 give
                ' 10.
                Table(Bucket, InnerIndex) = (ScratchA(InnerIndex) - CurrentVector(InnerIndex)) / ConvergenceStep
            Next InnerIndex
        Next Bucket


#Region " Variable Initialization"

        ' ReDim clears both accumulators before the sums below.
        ReDim CorrelationMatrix(MatrixSize, MatrixSize)
        ReDim Vector(MatrixSize)
#End Region
        For LastIndex = 1 To Flag
            For Bucket = 1 To MatrixSize
                Vector(Bucket) = Vector(Bucket) + Table(Bucket, LastIndex) * ScratchA(LastIndex)
                For InnerIndex = Bucket To MatrixSize
                    ' Only the upper triangle is summed; the loop after this one copies it to the
                    ' lower triangle.
                    CorrelationMatrix(Bucket, InnerIndex) = CorrelationMatrix(Bucket, InnerIndex) + Table(Bucket, LastIndex) * Table(InnerIndex, LastIndex)
                Next InnerIndex
            Next Bucket
        Next LastIndex
        For Bucket = 1 To MatrixSize
            For InnerIndex = 1 To Bucket - 1
                CorrelationMatrix(Bucket, InnerIndex) = CorrelationMatrix(InnerIndex, Bucket)
            Next InnerIndex
        Next Bucket
    End Sub
    ''' <summary>
    ''' Takes back the step that SolveNormalEquations added, parameter by parameter, using the same
    ''' rank/index decoding.
    ''' </summary>
    Private Sub RemoveContribution()
        For Bucket = 1 To MatrixSize
            Rank = Int(RecordIds(Bucket) / 1000)
            LastIndex = RecordIds(Bucket) - Rank * 1000
            Select Case Rank
                Case 1
                    ArCoefficients(LastIndex) = ArCoefficients(LastIndex) - Rates(Bucket)
                Case 2
                    SeasonalArCoefficients(LastIndex) = SeasonalArCoefficients(LastIndex) - Rates(Bucket)
                Case 3
                    MaCoefficients(LastIndex) = MaCoefficients(LastIndex) - Rates(Bucket)
                Case Else
                    SeasonalMaCoefficients(LastIndex) = SeasonalMaCoefficients(LastIndex) - Rates(Bucket)
            End Select
        Next
    End Sub

#End Region

End Class
End Namespace
