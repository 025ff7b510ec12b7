' Builds a matrix of correlations between a group of predictor columns and a group of observation
' columns, then adjusts a Basis matrix in place. The first pass over rows counts the usable rows
' and sums each column to get its mean. The second pass, using those means, sums the squared
' deviations and the cross-products of deviations. The cross-products are then divided by the
' square root of the two columns' sums of squares, and the predictor sums become sample standard
' deviations. Both routines share their working state through class fields.
Namespace Charting
Friend NotInheritable Partial Class ReportBuilder3

    ''' <summary>
    ''' Holds the current row's values, filled by ApplyRowValues and read through each ColumnSpecs
    ''' entry's VarNo.
    ''' </summary>
    Private DataRows As Object()

    Private Sub ComputeCorrelationMatrix()

        Call RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(10))
        ' Holds one row as Double, with predictors at positions 1 to PredictorCount and the
        ' observation columns after them.
        ReDim Coefficients(CandidateCount)
        ' The means, sums of squares and cross-products below add to these, so each starts at zero.
        ReDim MeanRow(PredictorCount), ScaleVector(PredictorCount), MeanCol(ObservationCount), SumSquaresCol(ObservationCount)
        ' Indexed as (observation column, predictor), and the correlations end up here.
        ReDim CrossProducts(ObservationCount, PredictorCount)
        For ModelIndex = 1 To ModelCount
            ' Progress is reported once every 1000 rows.
            If ModelIndex Mod 1000 = 0 Then
                Call AppHelpers.Tick()
                Call RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, StringTable2.GetText(268331) & ModelIndex)
            End If
            '
            ' If value is not missing then continue on
            '
            If ConditionChecker.TryAdvance(ModelIndex) Then
                Call ExportHelpers.ApplyRowValues(ModelIndex, CandidateCount, ColumnSpecs, DataRows, ReadStatus)
                ' Rows with a nonzero status are left out of the counts and sums, and the second
                ' pass skips them in the same way.
                If ReadStatus = 0 Then
                    ' Counts the rows used; it divides the sums to give means and later gives the
                    ' n-1 divisor.
                    CriterionLimit = CriterionLimit + 1
                    For ColumnIndex2 = 1 To PredictorCount
                        MeanRow(ColumnIndex2) += DataRows(ColumnSpecs(ColumnIndex2).VarNo)
                    Next ColumnIndex2
                    For ColumnIndex = 1 To ObservationCount
                        ' Observation columns follow the predictors in ColumnSpecs, so with 3
                        ' predictors observation 1 is entry 4.
                        ShiftedIndex = ColumnIndex + PredictorCount
                        MeanCol(ColumnIndex) += DataRows(ColumnSpecs(ShiftedIndex).VarNo)
                    Next ColumnIndex
                End If
            End If
        Next ModelIndex
        ' With fewer than two rows there is no usable n-1, so an error is set and no correlations
        ' are built.
        If CriterionLimit < 2 Then
            ErrorMessage = Messages(12)
            Exit Sub
        Else
            For ColumnIndex2 = 1 To PredictorCount
                MeanRow(ColumnIndex2) = MeanRow(ColumnIndex2) / CriterionLimit
            Next ColumnIndex2
            For ColumnIndex = 1 To ObservationCount
                MeanCol(ColumnIndex) = MeanCol(ColumnIndex) / CriterionLimit
            Next ColumnIndex
        End If
        Call AppHelpers.Tick()
        Call RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(11))
        '
        ' Do the sum of cross-products here.
        '
        For ModelIndex = 1 To ModelCount
            If ModelIndex Mod 1000 = 0 Then
                Call AppHelpers.Tick()
                Call RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, StringTable2.GetText(819517) & ModelIndex)
            End If
            '
            ' If value is not missing then continue on
            '
            If ConditionChecker.TryAdvance(ModelIndex) Then
                Call ExportHelpers.ApplyRowValues(ModelIndex, CandidateCount, ColumnSpecs, DataRows, ReadStatus)
                If ReadStatus = 0 Then
                    For Index = 1 To CandidateCount
                        Coefficients(Index) = CDbl(DataRows(ColumnSpecs(Index).VarNo))
                    Next Index
                    For ColumnIndex2 = 1 To PredictorCount
                        ' Deviations are taken from the first pass's means, which is why the means
                        ' must be complete before this loop.
                        Amount = Coefficients(ColumnIndex2) - MeanRow(ColumnIndex2)
                        ScaleVector(ColumnIndex2) = ScaleVector(ColumnIndex2) + Amount * Amount
                    Next ColumnIndex2
                    For ColumnIndex = 1 To ObservationCount
                        ColumnDifference = Coefficients(ColumnIndex + PredictorCount) - MeanCol(ColumnIndex)
                        SumSquaresCol(ColumnIndex) = SumSquaresCol(ColumnIndex) + ColumnDifference * ColumnDifference
                    Next ColumnIndex
                    For ColumnIndex2 = 1 To PredictorCount
                        For ColumnIndex = 1 To ObservationCount
                            Amount = Coefficients(ColumnIndex2) - MeanRow(ColumnIndex2)
                            ColumnDifference = Coefficients(ColumnIndex + PredictorCount) - MeanCol(ColumnIndex)
                            CrossProducts(ColumnIndex, ColumnIndex2) = CrossProducts(ColumnIndex, ColumnIndex2) + Amount * ColumnDifference
                        Next ColumnIndex
                    Next ColumnIndex2
                End If
            End If
        Next ModelIndex

        '
        ' Get simple standard deviations:
        '
        ReDim MeanCol(0)
        For ColumnIndex2 = 1 To PredictorCount
            For ColumnIndex = 1 To ObservationCount
                ValueI = ScaleVector(ColumnIndex2)
                ValueJ = SumSquaresCol(ColumnIndex)
                ' If either column has almost no spread, the correlation is set to 0 instead of
                ' dividing by near zero. For example, sums of squares 4 and 9 with a cross-product
                ' of 3 give 3/6 = 0.5.
                If (ValueI * ValueJ) > Epsilon Then
                    CrossProducts(ColumnIndex, ColumnIndex2) = CrossProducts(ColumnIndex, ColumnIndex2) / Math.Sqrt(ValueI * ValueJ)
                Else
                    CrossProducts(ColumnIndex, ColumnIndex2) = 0.0
                End If
            Next ColumnIndex
            ' Turns the sum of squares into a sample standard deviation: a sum of 8 over 5 rows
            ' gives sqrt(8/4) ≈ 1.414.
            ScaleVector(ColumnIndex2) = Math.Sqrt(ScaleVector(ColumnIndex2) / (CriterionLimit - 1))
        Next ColumnIndex2
        Call AppHelpers.Tick()
    End Sub

    Private Sub OrthogonalizeBasis()
        ' Works through the blocks from MaxBlock down to 1, taking row ModelIndex+BlockColStart
        ' and column ModelIndex+BlockRowStart as the pivot.
        For ModelIndex = MaxBlock To 1 Step -1
            Call AppHelpers.Tick()
            BlockRowEnd = BlockRowStart + ModelIndex - 1
            BlockColEnd = BlockColStart + ModelIndex - 1
            For ColumnIndex2 = 1 To BlockRowEnd
                For ColumnIndex = 1 To BlockColEnd
                    EntryX = Basis(ColumnIndex, ModelIndex + BlockRowStart)
                    MatrixEntryA = Basis(ColumnIndex, ColumnIndex2)
                    EntryY = Basis(ModelIndex + BlockColStart, ColumnIndex2)
                    ' Applies (a - x*y) / sqrt((1-x²)(1-y²)), the partial-correlation formula.
                    ' With a=0.5, x=0.5 and y=0.5 this gives 0.25/0.75 ≈ 0.333.
                    UpdatedEntry = MatrixEntryA - EntryX * EntryY
                    OneMinusEntryXSquared = 1.0 - EntryX * EntryX
                    WeightedDenominator = 1.0 - EntryY * EntryY
                    WeightedDenominator = OneMinusEntryXSquared * WeightedDenominator
                    ' When either pivot entry is near ±1 the denominator is almost zero, so the
                    ' entry is set to 0.
                    If WeightedDenominator > Epsilon Then
                        UpdatedEntry /= Math.Sqrt(WeightedDenominator)
                    Else
                        UpdatedEntry = 0.0
                    End If
                    Basis(ColumnIndex, ColumnIndex2) = UpdatedEntry
                Next ColumnIndex
            Next ColumnIndex2
        Next ModelIndex
    End Sub

End Class
End Namespace
