Namespace Charting

    Partial Friend NotInheritable Class BoxCoxAnalyzer

        ''' <summary>
        ''' The λ search that GetBoxCoxTable reads. SortNonMissing sorts and shifts the values read
        ''' (the positive ones go to VarXSorted); BoxCoxVal(1..JBC) then hold the grid of StepNum steps
        ''' from LambdaLow to LambdaHigh, JBC + 1 the golden-section optimum and JBC + 2 and JBC + 3
        ''' its lower and upper limits at DeltaPercent.
        ''' </summary>
        Private Sub ComputeLambdaTable()

            ' The table needs 4 values, as GetBoxCoxTable does.
            If (MeanN_all.N < 4) Then
                Exit Sub
            End If

            TotalGroups = JIndex(1)
            SortNonMissing(TotalGroups, predictedSums, VarXSorted, FreqByGroup, BoxCoxVal(0))
            JIndex(1) = TotalGroups
            BoxCoxVal(0).SampleCount = CInt(BoxCoxVal(0).GeoCnt)
            BoxCoxVal(0).NumGroups = TotalGroups

            JBC = StepNum + 1
            ReDim Preserve BoxCoxVal(JBC + 3)
            ReDim lambda(JBC)

            For CurrentStep = 1 To JBC
                lambda(CurrentStep) = LambdaLow + (CurrentStep - 1) * (LambdaHigh - LambdaLow) / StepNum
                BoxCoxVal(CurrentStep) = CType(BoxCoxVal(0).Clone(), StatisticalTypes.BoxCoxType)
                BoxCoxVal(CurrentStep).Lambda = lambda(CurrentStep)
                ComputeGroupMeanSD(VarXSorted, FreqByGroup, BoxCoxVal(CurrentStep))
            Next

            BoxCoxVal(JBC + 1) = FindOptimalLambda(BoxCoxVal(0), NumIterations, ToleranceBC, LambdaLow, LambdaHigh, CurrentStep)
            BoxCoxVal(JBC + 2) = FindLambdaBound(0, NumIterations, ToleranceBC, DeltaPercent, BoxCoxVal(JBC + 1))
            BoxCoxVal(JBC + 3) = FindLambdaBound(1, NumIterations, ToleranceBC, DeltaPercent, BoxCoxVal(JBC + 1))

        End Sub

    End Class

End Namespace
