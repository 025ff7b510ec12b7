Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

#Region " Sub - Build System Matrix "
    ''' <summary>
    ''' NormalMatrix holds the upper triangle packed column by column. For ParameterCount = 3 that is
    ''' (1,1),(1,2),(2,2),(1,3),(2,3),(3,3), so at least 6 entries are needed.
    ''' </summary>
    Private Sub BuildSystemMatrix()

        ReDim InverseNormalMatrix(ParameterCount, ParameterCount)

        PackedIndex = 0
        For CharCode = 1 To ParameterCount
            For ColumnIndex = 1 To CharCode
                PackedIndex = PackedIndex + 1
                InverseNormalMatrix(ColumnIndex, CharCode) = NormalMatrix(PackedIndex)
                InverseNormalMatrix(CharCode, ColumnIndex) = NormalMatrix(PackedIndex)
            Next ColumnIndex
        Next CharCode

        ' The parentheses pass Ceiling by value, so the call cannot change the field.
        Call MatrixPrinter.InvertGaussJordan(InverseNormalMatrix, ParameterCount, Scale, (Ceiling))

        ' Only the first PackedSize packed entries are copied, so NormalMatrix itself is never handed
        ' to the Cholesky routines.
        For CharCode = 1 To PackedSize
            WorkMatrix(CharCode) = NormalMatrix(CharCode)
        Next CharCode
        ' With too few rows for the parameters, ResidualVariance = -1 and every multiplier is set to -9999
        ' to mark it as not estimated.
        If LastIndex <= ParameterCount - FixedParameterCount Then
            '  Singular.  No estimation
            ResidualVariance = -1
            For CharCode = 1 To ParameterCount
                Multipliers(CharCode) = -9999
            Next CharCode
        Else
            ' This is a residual variance. For UsedRowCount = 20, ParameterCount = 3 and FixedParameterCount = 1 the
            ' divisor is 18. A zero or negative divisor gives 0 instead of a division error.
            If UsedRowCount - ParameterCount + FixedParameterCount > 0 Then
                ResidualVariance = PreviousResidualSS / (UsedRowCount - ParameterCount + FixedParameterCount)
            Else
                ResidualVariance = 0
            End If
            ' This must be reset before the call; a nonzero value afterwards takes the all-zero
            ' branch below.
            DecompositionFailed = 0
            Call CurveFitMath.CholeskyDecompose(ParameterCount, _
                                                DecompositionFailed, _
                                                Height, _
                                                ParameterStatus, _
                                                WorkMatrix)
            ' ReDim leaves CorrelationMatrix all zeros, which is what the failed-decomposition branch
            ' reports.
            ReDim CorrelationMatrix(ParameterCount, ParameterCount)
            If DecompositionFailed <> 0 Then
                For CharCode = 1 To ParameterCount
                    Multipliers(CharCode) = 0
                Next CharCode
            Else
                For ColumnCount = 1 To ParameterCount
                    For CharCode = 1 To ParameterCount
                        ' SolveVector carries the solution out of the previous solve, so it is cleared
                        ' before the next unit vector is set.
                        SolveVector(CharCode) = 0
                    Next CharCode
                    SolveVector(ColumnCount) = 1
                    Call CurveFitMath.CholeskySolve(ParameterCount, _
                                                    PackedSize, _
                                                    Height, _
                                                    ParameterStatus, _
                                                    WorkMatrix, _
                                                    SolveVector)
                    ' The diagonal entry of the solved column, scaled by the variance, gives this
                    ' parameter's standard error.
                    Multipliers(ColumnCount) = System.Math.Sqrt(SolveVector(ColumnCount) * System.Math.Abs(ResidualVariance))

                    ' Only the first ColumnCount entries are read here, and the result is
                    ' mirrored. This fills the symmetric matrix once the outer loop ends.
                    For CharCode = 1 To ColumnCount
                        SEProduct = Multipliers(ColumnCount) * Multipliers(CharCode)
                        ' A zero product would divide by zero, so 1 is used instead.
                        If SEProduct = 0 Then
                            SEProduct = 1
                        End If
                        CorrelationMatrix(ColumnCount, CharCode) = System.Math.Abs(ResidualVariance) * SolveVector(CharCode) / SEProduct
                        CorrelationMatrix(CharCode, ColumnCount) = CorrelationMatrix(ColumnCount, CharCode)
                    Next CharCode
                Next ColumnCount
            End If
        End If
        ' Abs keeps this defined when ResidualVariance is the -1 singular marker; in that case ResidualSD = 1.
        ResidualSD = System.Math.Sqrt(System.Math.Abs(ResidualVariance))
        ResidualDF = UsedRowCount - ParameterCount + FixedParameterCount

        ' With no degrees of freedom the margin is 0, so both limits equal the center value.
        If ResidualDF > 0 Then
            CriticalT = System.Math.Abs(MathHelper2.InverseT(Alpha / 2, ResidualDF))
        Else
            CriticalT = 0
        End If

    End Sub
#End Region


#Region " Sub - Write Report Header "
    Private Sub WriteReportHeader()

        ' Marks the header as printed; WritePredictedValues reprints it only after this returns to 0.
        HeaderPrinted = 1
        ReportSettings.LayoutSettings.ReportStyle = 12 + LastIndex
        HeData.TitleRuler = Rulers(1)
        ReportPrinter.PrintReport(HeData)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), HeData)
        ReportPrinter.SetPosition(HeData, 1, 1)
        ReportPrinter.Commit(HeData)

        ReportPrinter.WriteTitle(Labels(15), 0, HeData)
        ReportPrinter.Commit(HeData)
        ReportPrinter.SetPosition(HeData, 0, 0)
        ReportPrinter.ApplyTabsToSelection(Rulers(2), HeData)
        ReportPrinter.SetPosition(HeData, 1, 1)
        ReportPrinter.WriteCell(Labels(27), 0, Labels(53), 0, Labels(19), 0, Labels(29), 0, Labels(35), 0, HeData)
        ReportPrinter.WriteCell(Labels(28), 0, ReportSettings.ColumnLabels(YColumn), 0, ReportSettings.ColumnLabels(YColumn), 0, Heading, 0, Heading, 0, Labels(33), 0, HeData)
        ReportPrinter.SetPosition(HeData, 0, 0)

    End Sub
#End Region


#Region " Sub - Run Iterations "
    Private Sub WritePredictedValues()


        If ShowPredictedValues = 0 Then
            Exit Sub
        End If
        HeaderPrinted = 0
        ' HeaderPrinted = 0 forces a header before the first row.
        Call ReportPrinter.AddSection(144, 15, RowCount, SectionList)

        ItemCount2 = 0
        HeData.FirstSectionTitle = 1
        For CurrentIndex = 1 To LastIndex
            ' A progress note is written every 1000 rows.
            If CurrentIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CurrentIndex)
            End If

            If HeaderPrinted = 0 Then
                Call WriteReportHeader()
            End If

            Call ComputePredictionSE()

            ' -1.7E+308 marks a missing value. It is passed on to both limits and never used in
            ' arithmetic.
            If CenterValue <> -1.7E+308 Then
                UpperLimit = CenterValue + CriticalT * PredictionSE
                LowerLimit = CenterValue - CriticalT * PredictionSE
            Else
                UpperLimit = -1.7E+308
                LowerLimit = -1.7E+308
            End If

            ReportPrinter.WriteCell(CurrentIndex, 0, ObservedValues(CurrentIndex), Alignment2, CenterValue, Alignment2, LowerLimit, Alignment2, UpperLimit, Alignment2, RowResiduals(CurrentIndex), Alignment2, HeData)
            ' When the page is full, the next row starts a new page with its header.
            If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                HeaderPrinted = 0
            End If
        Next CurrentIndex

        ReportPrinter.Commit(HeData)

    End Sub
#End Region


#Region " Sub - Summary Tables "

    Private Sub WriteSummaryTable()

        If ShowIterations <> 1 Then
            Exit Sub
        End If
        ReportSettings.LayoutSettings.ReportStyle = 20
        HeData.TitleRuler = Rulers(1)
        ReportPrinter.PrintReport(HeData)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), HeData)
        ReportPrinter.SetPosition(HeData, 1, 1)
        ReportPrinter.WriteTitle(Labels(13), 0, HeData)
        ReportPrinter.Commit(HeData)
        ' Index 0 is unused. Only the first four items are shown; slots beyond ParameterCount stay
        ' Nothing and print as empty cells.
        ReDim HeaderItems(4)
        For ColumnIndex = 1 To 4
            If ColumnIndex <= ParameterCount Then
                HeaderItems(ColumnIndex) = Items(ColumnIndex)
            End If
        Next ColumnIndex

        ReportPrinter.ApplyTabsToSelection(Rulers(4), HeData)
        ReportPrinter.WriteCell(StringTable2.GetText(807781), 0, Labels(30), 0, "", 0, HeData)
        ReportPrinter.WriteCell(Labels(28), 0, Labels(32), 0, Labels(32), 0, HeaderItems(1), 0, HeaderItems(2), 0, HeaderItems(3), 0, HeaderItems(4), 0, HeData)
        ReportPrinter.SetPosition(HeData, 0, 0)
        ReportPrinter.AddSection(144, 13, RowCount, SectionList)

    End Sub

    Private Sub WriteResultTable()

        If ShowIterations <> 1 Then
            Exit Sub
        End If

        ReDim IterationValues(4)
        For CharCode = 1 To ParameterCount
            If CharCode <= 4 Then
                IterationValues(CharCode) = ParameterValues(CharCode)
            End If
        Next CharCode

        ' The table header is reprinted before the row if the page is already full.
        If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
            WriteSummaryTable()
        End If

        ReportPrinter.WriteCell(IterationCount, Alignment2, PreviousResidualSS, Alignment2, MarquardtLambda, Alignment2, IterationValues(1), Alignment2, IterationValues(2), Alignment2, IterationValues(3), Alignment2, IterationValues(4), Alignment2, HeData)

    End Sub
#End Region


End Class
End Namespace
