' Fits the autoregressive and moving-average coefficient sets, plain and seasonal, by iterative
' least squares, then derives standard errors and a correlation matrix. Initialize seeds every
' coefficient at 0.1, copies the series into a padded working array and builds an id and label for
' each parameter. It then alternates AccumulateJacobian, SolveNormalEquations and
' ArimaModule.ForwardBackwardPass until the sum of squares stops changing or the iteration cap
' Axis is reached. A pass returning -100 routes to ReportFitFailure, and a non-empty ErrorMessage
' after a helper ends the routine early.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

#Region "Class-level scalar variables"
#End Region

#Region "Dimensioned class-level variables"
#End Region

    Private Sub Initialize()

        'Initialization

        ArCoefficients = New Double(ArOrder) {} 'the [base orders+1] elements in the array are not used
        MaCoefficients = New Double(MaOrder) {} 'the [base orders+1] elements in the array are not used
        SeasonalArCoefficients = New Double(SeasonalArOrder) {} 'the [base orders+1] elements in the array are not used
        SeasonalMaCoefficients = New Double(SeasonalMaOrder) {} 'the [base orders+1] elements in the array are not used
        ' Only indices 1 to the order are seeded, so an order of zero leaves the array with just
        ' its unused slot 0.
        For Bucket = 1 To ArOrder
            ArCoefficients(Bucket) = 0.1
        Next Bucket
        For Bucket = 1 To SeasonalArOrder
            SeasonalArCoefficients(Bucket) = 0.1
        Next Bucket
        For Bucket = 1 To MaOrder
            MaCoefficients(Bucket) = 0.1
        Next Bucket
        For Bucket = 1 To SeasonalMaOrder
            SeasonalMaCoefficients(Bucket) = 0.1
        Next Bucket
        Cell = ObservationCount
        ' BandWidth sizes the padding on both sides of the data. With ArOrder=1, MaOrder=0,
        ' SeasonalArOrder=1 and SeasonalPeriod=12 it is 2*1+12+1=15. Without seasonal terms the
        ' nonseasonal total is quadrupled instead.
        If SeasonalArOrder + SeasonalMaOrder = 0 Then
            BandWidth = 4 * (ArOrder + MaOrder)
        Else
            BandWidth = 2 * (ArOrder + MaOrder) + _
            (SeasonalArOrder * SeasonalPeriod + SeasonalMaOrder * SeasonalPeriod) + 1
        End If
        ' Total working length is BandWidth+1 leading slots, Cell data slots and BandWidth+2
        ' trailing slots. With ArOrder=1, MaOrder=1, SeasonalArOrder=SeasonalMaOrder=0 and Cell=100, BandWidth=8 and
        ' Flag=119. The data then sit at 10..109.
        Flag = BandWidth + 1 + Cell + BandWidth + 2

        Predictions = New Double(Flag) {}
        ScratchA = New Double(Flag) {}
        Lower = New Double(Flag) {}
        ' Offset2 shifts InitialValues(1..Cell) past the leading padding, so Count=1 lands at
        ' BandWidth+2. ForwardBackwardPass receives the same offset.
        Offset2 = BandWidth + 1
        For Count = 1 To Cell
            Bucket = Count + Offset2
            Predictions(Bucket) = InitialValues(Count)
        Next Count
        Call AppHelpers.Tick()

        MatrixSize = ArOrder + SeasonalArOrder + MaOrder + SeasonalMaOrder
        RecordIds = New Double(MatrixSize) {}
        Categories = New String(MatrixSize) {}
        ' Pass runs across all four loops, so parameters fill consecutive slots 1..MatrixSize in
        ' the order AR, seasonal AR, MA, seasonal MA. The thousands digit of each id marks the
        ' group and the rest the lag: with ArOrder=2 and MaOrder=1 the ids are 1001, 1002, 3001.
        Pass = 0
        For Bucket = 1 To ArOrder
            Pass = Pass + 1
            RecordIds(Pass) = 1000 + Bucket
            Categories(Pass) = StringTable2.GetText(807618) + CStr(Bucket) + StringTable2.GetText(36886)
        Next Bucket
        Call AppHelpers.Tick()
        For Bucket = 1 To SeasonalArOrder
            Pass = Pass + 1
            RecordIds(Pass) = 2000 + Bucket
            Categories(Pass) = StringTable2.GetText(807625) + CStr(Bucket) + StringTable2.GetText(36886)
        Next Bucket
        Call AppHelpers.Tick()
        For Bucket = 1 To MaOrder
            Pass = Pass + 1
            RecordIds(Pass) = 3000 + Bucket
            Categories(Pass) = StringTable2.GetText(807634) + CStr(Bucket) + StringTable2.GetText(36886)
        Next Bucket
        Call AppHelpers.Tick()
        For Bucket = 1 To SeasonalMaOrder
            Pass = Pass + 1
            RecordIds(Pass) = 4000 + Bucket
            Categories(Pass) = StringTable2.GetText(807641) + CStr(Bucket) + StringTable2.GetText(36886)
        Next Bucket
        Call AppHelpers.Tick()

        IterationIndex = 0
        ConvergenceStep = 0.01

        ' ReducedSize is MatrixSize capped at 4, and together with Axis it bounds Covariance.
        If MatrixSize < 4 Then
            ReducedSize = MatrixSize
        Else
            ReducedSize = 4
        End If

        Covariance = New Double(ReducedSize + 1, Axis + 1) {}

        ' This first pass with the seed coefficients gives the starting sum of squares in
        ' ResultValue.
        Call ArimaModule.ForwardBackwardPass(ScratchA, Predictions, Lower, ArCoefficients, SeasonalArCoefficients, MaCoefficients, SeasonalMaCoefficients, SeasonalPeriod, Offset2, Cell, Flag, BandWidth, ArOrder, MaOrder, SeasonalArOrder, SeasonalMaOrder, ResultValue)
        If ResultValue = -100 Then
            Call ReportFitFailure()
            Exit Sub
        End If
        Call FillGroupTable()
        ' PreviousSumOfSquares always holds the sum of squares of the last accepted estimates.
        PreviousSumOfSquares = ResultValue 'recording ss for previous estimates

        'set up for iteration loop
        CurrentVector = New Double(Flag) {}
        Code = ""

        Do

            Call AppHelpers.Tick()
            Call AccumulateJacobian()
            If Len(ErrorMessage) > 0 Then
                Exit Sub
            End If

            ' Each try counts against the Axis cap. If the new sum of squares exceeds the previous
            ' one, Gamma grows tenfold, and the tiny addend lets it grow from zero.
            ' RemoveContribution then runs before solving again, while an equal or lower sum
            ' accepts the step.
            Do
                IterationIndex = IterationIndex + 1
                ' At the cap the counter is rolled back and the last accepted sum of squares is
                ' reported, not the rejected one.
                If IterationIndex > Axis Then
                    IterationIndex = IterationIndex - 1
                    ResultValue = PreviousSumOfSquares
                    ConvergenceNote = StringTable2.GetText(807650)
                    GoTo IterationsDone
                End If
                Call SolveNormalEquations()
                If Len(ErrorMessage) > 0 Then
                    Exit Sub
                End If
                Call ArimaModule.ForwardBackwardPass(ScratchA, Predictions, Lower, ArCoefficients, SeasonalArCoefficients, MaCoefficients, SeasonalMaCoefficients, SeasonalPeriod, Offset2, Cell, Flag, BandWidth, ArOrder, MaOrder, SeasonalArOrder, SeasonalMaOrder, ResultValue)
                If ResultValue = -100 Then
                    Call ReportFitFailure()
                    Exit Sub
                End If
                Call FillGroupTable()
                If Not (PreviousSumOfSquares < ResultValue) Then
                    Exit Do
                End If
                Gamma = Gamma * 10.0 + 1.0E-20
                Call RemoveContribution()
            Loop
            ' After an accepted step Gamma shrinks to 40 percent. The fit ends when the relative
            ' change falls below Alpha, e.g. |100-99.95|/99.95 is about 0.0005.
            Gamma = Gamma * 0.4
            If Math.Abs(PreviousSumOfSquares - ResultValue) / ResultValue < Alpha Then
                ConvergenceNote = StringTable2.GetText(807707)
                Exit Do
            End If
            PreviousSumOfSquares = ResultValue
        Loop

IterationsDone:
        ' Residual variance is the sum of squares over ObservationCount minus the parameter count.
        ResidualVariance = ResultValue / (ObservationCount - ArOrder - MaOrder - SeasonalArOrder - SeasonalMaOrder)

        ' The parentheses pass a copy of ScaleFactor, so the inversion cannot change the field.
        Call MatrixPrinter.InvertGaussJordan(CorrelationMatrix, MatrixSize, Determinant, (ScaleFactor))

        Call AppHelpers.Tick()

        DiagonalRoots = New Double(MatrixSize) {}
        ' Each standard error uses the diagonal before it is overwritten with 1, and each
        ' off-diagonal uses later rows' diagonals that are still raw. Diagonals 4 and 9 with
        ' off-diagonal 3 give 3/6=0.5. Entries with a diagonal at or below the tolerance become 0,
        ' and the lower triangle mirrors the upper.
        For Bucket = 1 To MatrixSize
            DiagonalRoots(Bucket) = Math.Sqrt(ResidualVariance * CorrelationMatrix(Bucket, Bucket))
            For InnerIndex = Bucket + 1 To MatrixSize
                If CorrelationMatrix(Bucket, Bucket) > ReportSettings.Tolerance And CorrelationMatrix(InnerIndex, InnerIndex) > ReportSettings.Tolerance Then
                    CorrelationMatrix(Bucket, InnerIndex) = CorrelationMatrix(Bucket, InnerIndex) / Math.Sqrt(CorrelationMatrix(Bucket, Bucket) * CorrelationMatrix(InnerIndex, InnerIndex))
                Else
                    CorrelationMatrix(Bucket, InnerIndex) = 0.0
                End If
                CorrelationMatrix(InnerIndex, Bucket) = CorrelationMatrix(Bucket, InnerIndex)
            Next InnerIndex
            CorrelationMatrix(Bucket, Bucket) = 1.0
        Next Bucket
        Group = 1
    End Sub
End Class
End Namespace
