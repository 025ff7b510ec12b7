' Computes sphericity diagnostics for repeated-measures terms and writes the ANOVA report sections
' that use them. AnalyzeRepeatedTerms reduces each subject's data to cell means per repeated term
' and builds per-group and pooled covariance matrices of those means. It passes them through
' BuildTransformMatrix, MatrixRoutines, ComputeMauchlyTest, ComputeSphericityEpsilons and the
' SequenceStatistics routines, filling one SampleStats entry per term. The WriteReportSection
' routines then read those entries, together with sums of squares, degrees of freedom and
' error-term links, to print tables through ReportPrinter. The value -1.7E+308 marks a missing
' result throughout, so it is tested by exact comparison or by sign rather than used in
' arithmetic.
Namespace Charting
Module Statistics2
    ''' <summary>
    ''' Reads only slice 0 of matrix (the pooled covariance filled by AnalyzeRepeatedTerms) at
    ''' indices 1..size, and writes lowerBound, ggEpsilon and hfEpsilon. When factorCount is 1, the
    ''' matrix is treated as the raw k-by-k covariance of cell means and the double-centred epsilon
    ''' formula is used. For any other factorCount, epsilon is the squared trace divided by size
    ''' times the sum of all squared entries. hfEpsilon is derived from ggEpsilon and is left at its
    ''' incoming value when it cannot be computed.
    ''' </summary>
    Public Sub ComputeSphericityEpsilons(ByRef factorCount As Integer, ByRef size As Integer, ByRef sampleCount As Double, ByRef groupCount As Integer, _
          ByRef matrix As Double(,,), ByRef lowerBound As Double, ByRef ggEpsilon As Double, ByRef hfEpsilon As Double)
Dim denominator, numerator As Double
Dim diagRow, diagCol, col, row As Integer
Dim grandMean, diagMean, offDiagMean, k, kMinus1, kSquared, traceSum, sumSquares As Double

' One pass over the matrix gathers the diagonal sum, the grand sum, the row means and the sum of
' every squared entry. The double-centred formula below needs all of these.
If factorCount = 1 Then
    grandMean = 0.0#
    diagMean = 0.0#
    offDiagMean = 0.0#
    Dim sumSquaresAll, rowMean As Double
    Dim rowMeanSquares As Double = 0.0#
    sumSquaresAll = 0.0#
    For row = 1 To size
        diagMean = diagMean + matrix(0, row, row)
        rowMean = 0.0#
        For col = 1 To size
            If col <> row Then offDiagMean = offDiagMean + matrix(0, row, col)
            rowMean = rowMean + matrix(0, row, col)
            grandMean = grandMean + matrix(0, row, col)
            sumSquaresAll = sumSquaresAll + matrix(0, row, col) * matrix(0, row, col)
        Next col
        ' Each row mean is squared and summed here, which gives the sum over rows of squared row
        ' means used in the denominator.
        rowMean = rowMean / size
        rowMeanSquares = rowMeanSquares + rowMean * rowMean
    Next row
    k = size
    kSquared = k * k
    kMinus1 = k - 1.0#
    grandMean = grandMean / kSquared
    offDiagMean = offDiagMean / (kSquared - k)
    diagMean = diagMean / k
    ' Worked example with k = 2 and matrix [[2,1],[1,2]]: diagMean = 2, grandMean = 6/4 = 1.5,
    ' both row means are 1.5 so rowMeanSquares = 4.5, and sumSquaresAll = 10. The numerator is
    ' 4*(0.5)^2 = 1 and the denominator is 1*(10 - 18 + 9) = 1, so epsilon = 1.
    numerator = kSquared * ((diagMean - grandMean) ^ 2.0#)
    denominator = kMinus1 * (sumSquaresAll - 2.0# * k * rowMeanSquares + kSquared * grandMean * grandMean)
    ' A zero denominator, for example a matrix whose entries are all equal, sets the missing
    ' marker. Both the Huynh–Feldt step below and the report sections test for that marker.
    If denominator <> 0.0# Then
        ggEpsilon = numerator / denominator
    Else
        ggEpsilon = -1.7E+308
    End If
Else

    ' In this branch the matrix is used as it stands. Epsilon = trace^2 / (size * sum of squares),
    ' evaluated left to right. Example with size 2 and diagonal (3,1): ((4/2)*4)/10 = 0.8.
    traceSum = 0.0#
    sumSquares = 0.0#

    For diagRow = 1 To size
        traceSum = traceSum + matrix(0, diagRow, diagRow)
        For diagCol = 1 To size
            sumSquares = sumSquares + matrix(0, diagRow, diagCol) * matrix(0, diagRow, diagCol)
        Next diagCol
    Next diagRow
    ' kMinus1 holds size itself in this branch, not size minus one. The lower bound below
    ' therefore becomes 1/size, and the Huynh–Feldt step uses size as its multiplier.
    kMinus1 = size

    If sumSquares <> 0.0# Then
        ggEpsilon = traceSum / size * traceSum / sumSquares
    Else
        ggEpsilon = -1.7E+308
    End If
End If
' A non-positive kMinus1 gives a lower bound of 0. This happens in the single-factor branch when
' size is 1, which prevents a division by zero.
If kMinus1 > 0.0# Then
    lowerBound = 1.0# / kMinus1
Else

    lowerBound = 0.0#
End If
' Huynh–Feldt needs a positive sample count and a valid ggEpsilon. Example: sampleCount 12,
' groupCount 1, kMinus1 2, ggEpsilon 0.8 gives a numerator of 19.2-2 = 17.2 and a denominator of
' 12-1-1.6 = 9.4, so hfEpsilon = 17.2/(2*9.4) ≈ 0.915.
If sampleCount > 0.0# And Not (ggEpsilon = -1.7E+308) Then
    numerator = sampleCount * kMinus1 * ggEpsilon - 2.0#
    denominator = sampleCount - groupCount - kMinus1 * ggEpsilon
    If denominator <> 0.0# Then
        hfEpsilon = numerator / (kMinus1 * denominator)
    End If
    ' Results above 1 are capped at 1. Smaller values are kept as computed, including values below
    ' the lower bound.
    If hfEpsilon > 1.0# Then hfEpsilon = 1.0#

End If
End Sub
    ''' <summary>
    ''' Builds the contrast matrix for one, two or three factors into the outputs rows, cols and
    ''' matrix. All indices start at 1, and row 0 and column 0 of the arrays are unused.
    ''' levels(1..factorCount) holds each factor's level count. A factorCount outside 1..3 leaves
    ''' every output untouched.
    ''' </summary>
    Public Sub BuildTransformMatrix(ByRef factorCount As Integer, ByRef levels() As Integer, ByRef rows As Integer, ByRef cols As Integer, ByRef matrix(,) As Double)
Dim norm As Double
Dim matrixA(,), matrixB(,), matrixC(,), matrixAB(,) As Double
Dim row, countdown, position, col As Integer
' oneLevel is sized by factorCount so that index 1 exists for the recursive single-factor calls.
' Its other slots are ignored.
Dim oneLevel(factorCount) As Integer
Dim colsA, colsB, colsC, colsAB, rowsA, rowsB, rowsC, rowsAB As Integer

Select Case factorCount
    Case 1
        cols = levels(1)
        rows = cols - 1
        ReDim matrix(rows, cols)
        ' For c levels there are c-1 rows. Row r has zeros before column r, the value -countdown
        ' at column r, and +1 in each later column, with countdown = c-r. Each row therefore sums
        ' to zero. Worked example for c = 3: row 1 is (-2, 1, 1)/sqrt(6) and row 2 is (0, -1,
        ' 1)/sqrt(2), which are orthogonal and of unit length.
        countdown = cols
        position = 0
        For row = 1 To cols - 1
            countdown = countdown - 1
            position = position + 1
            ' The row has cols-row entries equal to 1, which equals countdown, plus one entry of
            ' -countdown. Its squared length is therefore countdown + countdown^2, and dividing by
            ' the square root of that makes the row unit length.
            norm = Math.Sqrt(cols - row + countdown * countdown)
            For col = 1 To cols
                If position > col Then
                    matrix(row, col) = 0.0#
                ElseIf position = col Then
                    matrix(row, col) = -countdown / norm
                Else
                    matrix(row, col) = 1.0# / norm
                End If
            Next col
        Next row
    Case 2
        ' Each factor gets its own single-factor matrix through a recursive call that reuses
        ' oneLevel, so only slot 1 is ever read.
        oneLevel(1) = levels(1)
        BuildTransformMatrix(1, oneLevel, rowsA, colsA, matrixA)
        oneLevel(1) = levels(2)
        BuildTransformMatrix(1, oneLevel, rowsB, colsB, matrixB)
        ' The second factor's matrix is passed first and the first factor's matrix second.
        ' Swapping them would change how output rows and columns map onto the combined cells.
        MatrixPrinter.KroneckerProduct(rowsB, colsB, matrixB, rowsA, colsA, matrixA, rows, cols, matrix)
    Case 3
        oneLevel(1) = levels(1)
        BuildTransformMatrix(1, oneLevel, rowsA, colsA, matrixA)
        oneLevel(1) = levels(2)
        BuildTransformMatrix(1, oneLevel, rowsB, colsB, matrixB)
        oneLevel(1) = levels(3)
        BuildTransformMatrix(1, oneLevel, rowsC, colsC, matrixC)
        ' Three factors are combined in two steps: B with A into the intermediate matrixAB, then C
        ' with matrixAB into the outputs. This keeps the same argument order as the two-factor
        ' case.
        MatrixPrinter.KroneckerProduct(rowsB, colsB, matrixB, rowsA, colsA, matrixA, rowsAB, colsAB, matrixAB)
        MatrixPrinter.KroneckerProduct(rowsC, colsC, matrixC, rowsAB, colsAB, matrixAB, rows, cols, matrix)
End Select
End Sub
''' <summary>
''' Computes W from slice 0 of matrix over indices 1..dimension, then a corrected chi-square, its
''' degrees of freedom and a probability. sampleCount minus groupCount serves as the within-group
''' count throughout. Outputs are wRatio, chiSquare, df and prob.
''' </summary>
Public Sub ComputeMauchlyTest(ByRef sampleCount As Double, ByRef groupCount As Integer, ByRef dimension As Integer, ByRef columnCount As Integer, _
    ByRef matrix As Double(,,), ByRef wRatio As Double, ByRef chiSquare As Double, ByRef df As Double, ByRef prob As Double)
Dim determinant As Double
Dim row As Integer
Dim col As Integer
Dim correction As Double
Dim copy(,) As Double
Dim traceTerm As Double = 0.0#
' copy receives slice 0, so the inversion call gets its own array and matrix itself is passed on
' to no other routine. The trace is accumulated in the same loop.
ReDim copy(dimension, dimension)
For row = 1 To dimension
    traceTerm = traceTerm + matrix(0, row, row)
    For col = 1 To dimension
        copy(row, col) = matrix(0, row, col)
    Next col
Next row
' The determinant comes back through this call, and ReportSettings.Tolerance is passed along with
' it. Only the determinant is used afterwards; the inverted copy is discarded.
MatrixPrinter.InvertGaussJordan(copy, dimension, determinant, ReportSettings.Tolerance)
' W = determinant / (mean diagonal)^dimension. Example: diagonal (3,1) gives a determinant of 3
' and (4/2)^2 = 4, so W = 0.75. An equal diagonal such as (2,2) gives W = 1.
traceTerm = Math.Abs(traceTerm / dimension) ^ dimension
' A zero trace would make the ratio undefined, so W falls back to 1. That value then yields a
' chi-square of 0.
If traceTerm > 0.0# Then
    wRatio = determinant / traceTerm
Else
    wRatio = 1.0#
End If
' The small-sample correction is 1 - (2p^2+p+2)/(6p(N-g)). Example with p = 3 and N-g = 20: 1 -
' 23/360 ≈ 0.936. Without positive within-group df the correction is 0, which zeroes the
' chi-square.
If sampleCount - groupCount > 0.0# Then
    correction = 1.0# - (2.0# * dimension * dimension + dimension + 2.0#) / (6.0# * dimension * (sampleCount - groupCount))
Else

    correction = 0.0#
End If
' The degrees of freedom are (p-1)(p+2)/2, which equals p(p+1)/2 - 1. For example, p = 2 gives 2
' and p = 3 gives 5, while p = 1 gives 0 and forces prob to 1 below.
df = (dimension - 1) * (dimension + 2) / 2.0#
' The logarithm is taken only for a positive W. A zero or negative determinant leaves chiSquare at
' 0 instead of raising an error.
If wRatio > 0.0# Then
    chiSquare = -(sampleCount - groupCount) * correction * Math.Log(wRatio)
Else

    chiSquare = 0.0#
End If
If df > 0.0# Then
    ' The probability is 1 minus the value MathHelper2.Evaluate returns for this chi-square and
    ' df.
    prob = 1.0# - MathHelper2.Evaluate(chiSquare, df)
Else

    prob = 1.0#
End If

End Sub
    ''' <summary>
    ''' For each term whose name contains the marker text, except the first such term, this routine
    ''' builds per-subject cell means and their per-group and pooled covariances. It then runs the
    ''' sphericity and sequence statistics and stores everything in stats(term). samples are indexed
    ''' 1..options.SubjectCount, and levelCounts is indexed by absolute factor number.
    ''' </summary>
    Public Sub AnalyzeRepeatedTerms(ByRef options As StatisticalTypes.Options, ByRef samples() As StatisticalTypes.Sample, ByRef termNames(,) As String, ByRef levelCounts() As Integer, ByRef stats() As StatisticalTypes.SampleStats, ByRef panel As BRAVATRO.PanelFrm)
' ReDim discards any earlier contents. Terms not processed below keep IsRepeated = 0, which is how
' WriteReportSectionD and WriteReportSectionE decide which terms to list.
ReDim stats(options.TermCount + 1)
Dim failFlag As Integer
Dim counts() As Double
Dim transform(,), seqB(,), seqA(,) As Double
Dim transformed(,,) As Double
Dim termValues() As Double
Dim seqValue3 As Double
Dim matchCount, groupIndex As Integer
Dim seqValue2 As Double
Dim groupCounts() As Integer
Dim seqValue1, totalCount As Double
Dim pos, slot, markerPos, cell, col, row As Integer
Dim seqVector2(), seqVector1() As Double
Dim weight As Double
Dim transformCols, boundFlag1, boundFlag2, termFactorCount, transformRows, cellCount, subject As Integer
Dim colSums(,,), extraSums(,,), rowSums(,,) As Double
Dim term As Integer
Dim termCode As String
Dim crossProducts(,,), pairCounts(,,) As Double
Dim level1, level2, level3 As Integer
Dim factorIds(3) As Integer
Dim termFactors() As Integer
Dim levelIndex(3) As Integer
Dim means() As Double
Dim levels() As Integer
Dim remaining() As Integer
' factorIds holds the absolute factor numbers of the repeated factors. Example: with FactorOffset
' 1 and two repeated factors, they are 2 and 3.
For pos = 1 To 3
    If pos <= options.RepeatedFactorCount Then
        factorIds(pos) = pos + options.FactorOffset
    End If
Next pos
ReDim termValues(options.TermCount)
matchCount = 0
' Which marker text is searched for depends on TermLabelMode. markerPos is its position in the
' term name, and 0 means the term has no marker.
For term = 1 To options.TermCount
    If options.TermLabelMode >= 1 Then
        markerPos = InStr(termNames(term, 0), StringTable2.GetText(37187))
    Else
        markerPos = InStr(termNames(term, 0), StringTable2.GetText(2624))
    End If
    If markerPos > 0 Then
        matchCount = matchCount + 1

        ' The first matching term is counted but not analysed; processing starts with the second
        ' match. Each analysed term adds a note to the panel and calls AppHelpers.Tick.
        If matchCount > 1 Then
            With panel
                RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(806676) & termNames(term, 0))
            End With
            AppHelpers.Tick()
            stats(term).IsRepeated = 1
            With stats(term)
                .TermName = termNames(term, 0)
            End With

            ' With TermLabelMode >= 1, the factor letters are the characters from position 2 up to
            ' just before the marker. Example: a marker at position 4 yields characters 2 and 3.
            ' Otherwise every character after the first is taken.
            If options.TermLabelMode >= 1 Then
                termCode = Mid(termNames(term, 0), 2, markerPos - 2)
            Else
                termCode = Right(termNames(term, 0), Len(termNames(term, 0)) - 1)
            End If
            termFactorCount = Len(termCode)
            ReDim termFactors(3)
            ReDim remaining(3)
            For pos = 1 To options.RepeatedFactorCount
                remaining(pos) = factorIds(pos)
            Next pos
            cellCount = 1
            ' Each letter maps to an absolute factor number through Asc - 64, so 'A' gives 1 and
            ' 'B' gives 2. That factor is struck from remaining, and the term's cell count is the
            ' product of its factors' level counts. Example: letters with 3 and 4 levels give 12
            ' cells.
            For pos = 1 To termFactorCount
                termFactors(pos) = Asc(Mid(termCode, pos, 1)) - 64
                For slot = 1 To options.RepeatedFactorCount
                    If termFactors(pos) = remaining(slot) Then
                        remaining(slot) = 0
                        Exit For
                    End If
                Next slot
                cellCount = cellCount * levelCounts(termFactors(pos))
            Next pos
            ' The repeated factors not in the term are appended after the term's own factors, in
            ' their original order. Example: repeated factors 2 and 3 with term letter 'C' give
            ' termFactors = (3, 2). The collapsing loops below need these trailing slots filled.
            For pos = termFactorCount + 1 To options.RepeatedFactorCount
                For slot = 1 To options.RepeatedFactorCount
                    If remaining(slot) > 0 Then
                        termFactors(pos) = remaining(slot)
                        remaining(slot) = 0
                        Exit For
                    End If
                Next slot
            Next pos
            ' Every accumulator has a group slot 0..GroupCount and a cellCount-by-cellCount
            ' matrix. Slot 0 receives the pooled results. The subject loop adds only to the
            ' subject's own GroupIndex slot.
            ReDim groupCounts(options.GroupCount)
            ReDim crossProducts(options.GroupCount, cellCount, cellCount)
            ReDim pairCounts(options.GroupCount, cellCount, cellCount)
            ReDim rowSums(options.GroupCount, cellCount, cellCount)
            ReDim colSums(options.GroupCount, cellCount, cellCount)
            ReDim extraSums(options.GroupCount, cellCount, cellCount)
            For subject = 1 To options.SubjectCount
                ' means and counts are recreated for each subject, so one subject's cell sums
                ' never leak into the next.
                ReDim means(cellCount)
                ReDim counts(cellCount)
                With samples(subject)
                    groupIndex = .GroupIndex
                    ' groupCounts(0) counts every subject, and it becomes totalCount, the sample
                    ' size used by the tests.
                    groupCounts(groupIndex) = groupCounts(groupIndex) + 1
                    groupCounts(0) = groupCounts(0) + 1
                    ' Each of the term's cells sums ValueSum and validObsCount over every level of
                    ' the repeated factors outside the term, which collapses those factors. Where
                    ' levelIndex is used, it places each level at its factor's own axis (absolute
                    ' number minus FactorOffset). The sample arrays are therefore read in factor
                    ' order, whatever order the term lists its letters in.
                    Select Case termFactorCount
                        Case 1
                            If options.RepeatedFactorCount = 1 Then
                                cell = 0
                                For level1 = 1 To levelCounts(termFactors(1))
                                    cell = cell + 1
                                    ' With a single repeated factor, the level indexes the first
                                    ' axis directly and the other two axes stay at 1.
                                    If .validObsCount(level1, 1, 1) > 0 Then
                                        means(cell) = means(cell) + .ValueSum(level1, 1, 1)
                                        counts(cell) = counts(cell) + .validObsCount(level1, 1, 1)
                                    End If
                                Next level1
                            ElseIf options.RepeatedFactorCount = 2 Then
                                cell = 0
                                For level1 = 1 To levelCounts(termFactors(1))
                                    cell = cell + 1
                                    For level2 = 1 To levelCounts(termFactors(2))
                                        levelIndex(termFactors(1) - options.FactorOffset) = level1
                                        levelIndex(termFactors(2) - options.FactorOffset) = level2
                                        weight = .validObsCount(levelIndex(1), levelIndex(2), 1)
                                        If weight > 0.0# Then
                                            means(cell) = means(cell) + .ValueSum(levelIndex(1), levelIndex(2), 1)
                                            counts(cell) = counts(cell) + weight
                                        End If
                                    Next level2
                                Next level1
                            Else
                                cell = 0
                                For level1 = 1 To levelCounts(termFactors(1))
                                    cell = cell + 1
                                    For level2 = 1 To levelCounts(termFactors(2))
                                        For level3 = 1 To levelCounts(termFactors(3))
                                            levelIndex(termFactors(1) - options.FactorOffset) = level1
                                            levelIndex(termFactors(2) - options.FactorOffset) = level2
                                            levelIndex(termFactors(3) - options.FactorOffset) = level3
                                            weight = .validObsCount(levelIndex(1), levelIndex(2), levelIndex(3))
                                            If weight > 0.0# Then
                                                means(cell) = means(cell) + .ValueSum(levelIndex(1), levelIndex(2), levelIndex(3))
                                                counts(cell) = counts(cell) + weight
                                            End If
                                        Next level3
                                    Next level2
                                Next level1
                            End If
                        ' When the term has as many factors as there are repeated factors, the
                        ' levels index the sample arrays in the term's letter order, without the
                        ' levelIndex remapping.
                        Case 2
                            If options.RepeatedFactorCount = 2 Then
                                cell = 0
                                For level1 = 1 To levelCounts(termFactors(1))
                                    For level2 = 1 To levelCounts(termFactors(2))
                                        cell = cell + 1
                                        If .validObsCount(level1, level2, 1) > 0 Then
                                            means(cell) = means(cell) + .ValueSum(level1, level2, 1)
                                            counts(cell) = counts(cell) + .validObsCount(level1, level2, 1)
                                        End If
                                    Next level2
                                Next level1
                            Else
                                cell = 0
                                For level1 = 1 To levelCounts(termFactors(1))
                                    For level2 = 1 To levelCounts(termFactors(2))
                                        cell = cell + 1
                                        For level3 = 1 To levelCounts(termFactors(3))
                                            levelIndex(termFactors(1) - options.FactorOffset) = level1
                                            levelIndex(termFactors(2) - options.FactorOffset) = level2
                                            levelIndex(termFactors(3) - options.FactorOffset) = level3
                                            weight = .validObsCount(levelIndex(1), levelIndex(2), levelIndex(3))
                                            If weight > 0.0# Then
                                                means(cell) = means(cell) + .ValueSum(levelIndex(1), levelIndex(2), levelIndex(3))
                                                counts(cell) = counts(cell) + weight
                                            End If
                                        Next level3
                                    Next level2
                                Next level1
                            End If
                        Case Else
                            cell = 0
                            For level1 = 1 To levelCounts(termFactors(1))
                                For level2 = 1 To levelCounts(termFactors(2))
                                    For level3 = 1 To levelCounts(termFactors(3))
                                        cell = cell + 1
                                        If .validObsCount(level1, level2, level3) > 0 Then
                                            means(cell) = means(cell) + .ValueSum(level1, level2, level3)
                                            counts(cell) = counts(cell) + .validObsCount(level1, level2, level3)
                                        End If
                                    Next level3
                                Next level2
                            Next level1
                    End Select
                End With

                ' A cell with no valid observations gets the missing marker instead of a mean, so
                ' the pairwise step below can leave it out.
                For cell = 1 To cellCount
                    If counts(cell) > 0.0# Then
                        means(cell) = means(cell) / counts(cell)
                    Else
                        means(cell) = -1.7E+308
                    End If
                Next cell

                ' Sums are gathered for the upper triangle only (col >= row), and only for pairs
                ' where both cell means exist. This pairwise deletion means each pair of cells can
                ' have its own subject count in pairCounts.
                For row = 1 To cellCount
                    If means(row) <> -1.7E+308 Then
                        For col = row To cellCount
                            If means(col) <> -1.7E+308 Then
                                rowSums(groupIndex, row, col) = rowSums(groupIndex, row, col) + means(row)
                                colSums(groupIndex, row, col) = colSums(groupIndex, row, col) + means(col)
                                crossProducts(groupIndex, row, col) = crossProducts(groupIndex, row, col) + means(row) * means(col)
                                pairCounts(groupIndex, row, col) = pairCounts(groupIndex, row, col) + 1.0#
                            End If
                        Next col
                    End If
                Next row
            Next subject

            ' Each group's raw cross-products become corrected sums Σxy - ΣxΣy/n. The corrected
            ' sum is added to the pooled slot before it is divided by n-1, and the pooled df grows
            ' by n-1. Reordering these lines would pool covariances instead of sums. Pairs with n
            ' <= 1 contribute nothing.
            For groupIndex = 1 To options.GroupCount
                For row = 1 To cellCount
                    For col = row To cellCount
                        If pairCounts(groupIndex, row, col) > 1.0# Then
                            ' Worked example: pairs (1,2), (2,4) and (3,6) give Σx = 6, Σy = 12,
                            ' Σxy = 28 and n = 3. The corrected sum is 28 - 72/3 = 4, and the
                            ' covariance is 4/2 = 2.
                            crossProducts(groupIndex, row, col) = crossProducts(groupIndex, row, col) - rowSums(groupIndex, row, col) * colSums(groupIndex, row, col) / pairCounts(groupIndex, row, col)
                            pairCounts(0, row, col) = pairCounts(0, row, col) + pairCounts(groupIndex, row, col) - 1.0#
                            crossProducts(0, row, col) = crossProducts(0, row, col) + crossProducts(groupIndex, row, col)
                            crossProducts(groupIndex, row, col) = crossProducts(groupIndex, row, col) / (pairCounts(groupIndex, row, col) - 1.0#)
                            ' The finished upper-triangle value is mirrored into the lower
                            ' triangle for both the group slot and the pooled slot, so later
                            ' routines can read the full symmetric matrix.
                            crossProducts(groupIndex, col, row) = crossProducts(groupIndex, row, col)
                            pairCounts(groupIndex, col, row) = pairCounts(groupIndex, row, col)
                            crossProducts(0, col, row) = crossProducts(0, row, col)
                            pairCounts(0, col, row) = pairCounts(0, row, col)
                        End If
                    Next col
                Next row
            Next groupIndex
            ' The pooled slot is divided by the summed within-group df, which gives the pooled
            ' within-group covariance that the tests read from slice 0.
            For row = 1 To cellCount
                For col = row To cellCount
                    If pairCounts(0, row, col) > 1.0# Then
                        crossProducts(0, row, col) = crossProducts(0, row, col) / pairCounts(0, row, col)
                        crossProducts(0, col, row) = crossProducts(0, row, col)
                    End If
                Next col
            Next row

            ' The tests use the total subject count, not the pairwise counts, as their sample
            ' size.
            totalCount = groupCounts(0)
            Select Case termFactorCount
                Case 1
                    ReDim levels(1)
                    levels(1) = levelCounts(termFactors(1))
                    ' Single-factor terms get a (levels-1)-by-levels contrast matrix. The
                    ' contraction result in transformed goes to the Mauchly test, while the
                    ' epsilons are computed from the untransformed pooled covariance of size
                    ' cellCount.
                    BuildTransformMatrix(1, levels, transformRows, transformCols, transform)
                    MatrixRoutines.ComputeTensorContraction(0, 0, options.GroupCount, transformRows, transformCols, transform, crossProducts, transformed)
                    ComputeMauchlyTest(totalCount, options.GroupCount, transformRows, transformCols, transformed, stats(term).MauchlyW, stats(term).MauchlyChiSquare, stats(term).MauchlyDF, stats(term).MauchlyProb)
                    ComputeSphericityEpsilons(termFactorCount, cellCount, totalCount, options.GroupCount, crossProducts, stats(term).LowerBoundEpsilon, stats(term).GeisserGreenhouseEpsilon, stats(term).HuynhFeldtEpsilon)
                    ' failFlag = 0 is required before ComputeUpperBound runs. Otherwise FRatio,
                    ' ChiSquare, their dfs, probabilities and TestValue keep their defaults, and
                    ' section D then reports the term without a test value.
                    SequenceStatistics.ComputeSequenceStatistics(cellCount, options.GroupCount, groupCounts, crossProducts, 1, seqA, seqB, seqVector1, seqVector2, seqValue1, seqValue2, seqValue3, failFlag)
                    If failFlag = 0 Then
                        ' seqVector1(0) and groupCounts(0) give the overall values.
                        ' ComputeUpperBound writes the F and chi-square results and TestValue into
                        ' stats(term), and ReportedDF copies the numerator df.
                        SequenceStatistics.ComputeUpperBound(seqVector1(0), groupCounts(0), options.GroupCount, cellCount, seqValue1, seqValue2, seqValue3, stats(term).FRatio, stats(term).ChiSquare, stats(term).NumeratorDF, stats(term).DenominatorDF, boundFlag1, boundFlag2, stats(term).FProb, stats(term).ChiSquareProb, stats(term).TestValue)
                        stats(term).ReportedDF = stats(term).NumeratorDF
                    End If
                Case 2
                    ReDim levels(2)
                    levels(1) = levelCounts(termFactors(1))
                    levels(2) = levelCounts(termFactors(2))
                    BuildTransformMatrix(2, levels, transformRows, transformCols, transform)
                    MatrixRoutines.ComputeTensorContraction(1, 0, options.GroupCount, transformRows, transformCols, transform, crossProducts, transformed)
                    ' For two- and three-factor terms, cellCount is replaced by the contrast row
                    ' count. The Mauchly, epsilon and sequence calls that follow read
                    ' crossProducts at that size, and the contraction call here is given 1 as its
                    ' first argument.
                    cellCount = transformRows
                    ComputeMauchlyTest(totalCount, options.GroupCount, transformRows, transformCols, crossProducts, stats(term).MauchlyW, stats(term).MauchlyChiSquare, stats(term).MauchlyDF, stats(term).MauchlyProb)
                    ComputeSphericityEpsilons(termFactorCount, cellCount, totalCount, options.GroupCount, crossProducts, stats(term).LowerBoundEpsilon, stats(term).GeisserGreenhouseEpsilon, stats(term).HuynhFeldtEpsilon)
                    SequenceStatistics.ComputeSequenceStatistics(cellCount, options.GroupCount, groupCounts, crossProducts, 1, seqA, seqB, seqVector1, seqVector2, seqValue1, seqValue2, seqValue3, failFlag)
                    If failFlag = 0 Then
                        SequenceStatistics.ComputeUpperBound(seqVector1(0), groupCounts(0), options.GroupCount, cellCount, seqValue1, seqValue2, seqValue3, stats(term).FRatio, stats(term).ChiSquare, stats(term).NumeratorDF, stats(term).DenominatorDF, boundFlag1, boundFlag2, stats(term).FProb, stats(term).ChiSquareProb, stats(term).TestValue)
                        stats(term).ReportedDF = stats(term).NumeratorDF
                    End If
                Case 3
                    ReDim levels(3)
                    levels(1) = levelCounts(termFactors(1))
                    levels(2) = levelCounts(termFactors(2))
                    levels(3) = levelCounts(termFactors(3))
                    BuildTransformMatrix(3, levels, transformRows, transformCols, transform)
                    MatrixRoutines.ComputeTensorContraction(1, 0, options.GroupCount, transformRows, transformCols, transform, crossProducts, transformed)
                    cellCount = transformRows
                    ComputeMauchlyTest(totalCount, options.GroupCount, transformRows, transformCols, crossProducts, stats(term).MauchlyW, stats(term).MauchlyChiSquare, stats(term).MauchlyDF, stats(term).MauchlyProb)
                    ComputeSphericityEpsilons(termFactorCount, cellCount, totalCount, options.GroupCount, crossProducts, stats(term).LowerBoundEpsilon, stats(term).GeisserGreenhouseEpsilon, stats(term).HuynhFeldtEpsilon)
                    SequenceStatistics.ComputeSequenceStatistics(cellCount, options.GroupCount, groupCounts, crossProducts, 1, seqA, seqB, seqVector1, seqVector2, seqValue1, seqValue2, seqValue3, failFlag)
                    If failFlag = 0 Then
                        SequenceStatistics.ComputeUpperBound(seqVector1(0), groupCounts(0), options.GroupCount, cellCount, seqValue1, seqValue2, seqValue3, stats(term).FRatio, stats(term).ChiSquare, stats(term).NumeratorDF, stats(term).DenominatorDF, boundFlag1, boundFlag2, stats(term).FProb, stats(term).ChiSquareProb, stats(term).TestValue)
                        stats(term).ReportedDF = stats(term).NumeratorDF
                    End If
            End Select
        End If
    End If
Next term
End Sub
''' <summary>
''' Writes the main ANOVA table for terms with selected(term) = 1. Each row holds the label, df, sum
''' of squares, mean square, F, probability and optional power, followed by error, total and count
''' rows. The F denominator comes from the term's error term, looked up through errorTerms.
''' </summary>
Public Sub WriteReportSectionA(ByRef options As StatisticalTypes.Options, _
      ByRef runOptions As StatisticalTypes.RunOptions, ByRef stats() As StatisticalTypes.SampleStats, ByRef errorTerms() As Integer, _
      ByRef termDF() As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef selected() As Integer, ByRef powerSkipped() As Integer, _
      ByRef termNames(,) As String, ByRef sumSquares() As Double, _
      ByRef labels() As String, ByRef report As PlotData.HeType, ByRef rulers() As PlotData.RulerType, _
      ByRef sections() As PlotData.SectionListType)

' The layout style depends on which term is the shared error term. The same assignment opens
' sections B, C and D.
ReportSettings.LayoutSettings.ReportStyle = 7 + options.ErrorTermIndex
Dim df As Integer
Dim dfNum, dfDen, errorMeanSquare, prob, fRatio As Double
Dim term As Integer
Dim rowCount As Integer = 0
Dim meanSquare As Double
Dim cells() As Object
Dim label As String

report.FirstSectionTitle = 1
For term = 1 To options.TermCount
    If selected(term) = 1 Then
        rowCount = rowCount + 1
        ' The section title, its section-list entry and the two header lines are written only
        ' before the first selected row. If no term is selected, no header appears, but the
        ' closing rows are still written.
        If rowCount = 1 Then
            report.TitleRuler = rulers(1)
            ReportPrinter.PrintReport(report)
            ReportPrinter.ApplyTabsToSelection(rulers(6), report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteLabel(labels(12), labels(12), 0, report)
            ReportPrinter.AddSection(89, 12, runOptions.SectionNumber, sections)
            ReportPrinter.SetPosition(report, 1, 0)
            ReportPrinter.WriteRecord(labels(20), 0, "", 0, labels(78), 0, labels(80), 0, "", 0, labels(28), 0, labels(39), 0, report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteRecord(labels(30), 0, labels(21), 0, labels(79), 0, labels(90), 0, labels(27), 0, labels(81), 0, labels(44) & runOptions.SubjectCountText & StringTable2.GetText(36886), 0, report)
            ReportPrinter.ApplyTabsToSelection(rulers(6), report)
            ReportPrinter.SetPosition(report, 0, 0)
        End If

        ReDim cells(7)
        label = termNames(term, 0)
        df = termDF(term)
        ' Single-factor term names, either with the marker at position 2 or one character long,
        ' are extended with a separator and the factor's display name. The factor is found from
        ' the first letter through Asc - 64.
        If InStr(label, StringTable2.GetText(37187)) = 2 Then
            label = label & StringTable2.GetText(279486) & StorageHelper.GetVariableDisplayName(factors(Asc(label) - 64), runOptions.LabelMode, 0)
        ElseIf Len(label) = 1 Then
            label = label & StringTable2.GetText(279486) & StorageHelper.GetVariableDisplayName(factors(Asc(label) - 64), runOptions.LabelMode, 0)
        End If
        cells(1) = label
        cells(2) = df
        ' A term with zero df shows only its label and df. The sum of squares, mean square, F and
        ' probability cells stay empty.
        If df > 0 Then
            cells(3) = sumSquares(term)
            meanSquare = sumSquares(term) / df
            cells(4) = meanSquare
            If errorTerms(term) > 0 Then

                ' The shared error term uses the error mean square and df held in runOptions and
                ' options, and zero error df cancels the test. Any other error term uses its own
                ' sum of squares divided by its df from these arrays.
                If errorTerms(term) = options.ErrorTermIndex Then
                    errorMeanSquare = runOptions.ErrorMeanSquare
                    dfDen = options.ErrorDF
                    If dfDen = 0.0# Then errorMeanSquare = 0.0#
                Else
                    dfDen = termDF(errorTerms(term))
                    If dfDen > 0.0# Then
                        errorMeanSquare = sumSquares(errorTerms(term)) / termDF(errorTerms(term))
                    Else
                        errorMeanSquare = 0.0#
                    End If
                End If
                ' Example: SS 30 on 2 df gives a mean square of 15, and an error mean square of 5
                ' gives F = 3. The probability is 1 minus MathHelper2.FProb, or exactly 1 when F
                ' is not positive.
                If errorMeanSquare > 0.0# Then
                    fRatio = meanSquare / errorMeanSquare
                    dfNum = df
                    prob = MathHelper2.FProb(fRatio, dfNum, dfDen)
                    If fRatio > 0.0# Then
                        prob = 1.0# - prob
                    Else
                        prob = 1.0#
                    End If
                    cells(5) = FormatHelpers.FormatNumber(fRatio, StringTable2.GetText(804256))
                    cells(6) = FormatHelpers.FormatNumber(prob, StringTable2.GetText(802553))
                    ' A probability below runOptions.Alpha gets a suffix appended to its formatted
                    ' text.
                    If prob < runOptions.Alpha Then cells(6) = cells(6) & StringTable2.GetText(181313)
                    ' Power is shown only when the term is not listed in powerSkipped and
                    ' ReportSettings.PowerOption is non-zero.
                    If powerSkipped(term) = 0 And Not (ReportSettings.PowerOption = 0) Then
                        cells(7) = FormatHelpers.FormatNumber(MathHelper2.FPower(fRatio, dfNum, dfDen, options.TotalCount, runOptions.Alpha), StringTable2.GetText(802534))
                    End If
                End If
            End If
        End If
        ReportPrinter.WriteRecord(cells(1), 0, cells(2), 0, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, _
cells(5), runOptions.DecimalFormat, _
cells(6), runOptions.DecimalFormat, _
cells(7), runOptions.DecimalFormat, report)
    End If
Next term
' Closing rows: the error row shows df always and its sum of squares and mean square only with
' positive df. The total row shows TotalCount-1 df and the total sum of squares. Two further lines
' show the count and the subject-count text.
ReDim cells(4)
cells(1) = labels(40)
cells(2) = options.ErrorDF
If options.ErrorDF > 0 Then
    cells(3) = runOptions.ErrorSumSquares
    cells(4) = runOptions.ErrorMeanSquare
End If
ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, report)
ReDim cells(3)
cells(1) = labels(32)
cells(2) = options.TotalCount - 1
cells(3) = runOptions.TotalSumSquares
ReportPrinter.WriteCell(cells(1), 0, cells(2), runOptions.DecimalFormat, cells(3), runOptions.DecimalFormat, report)
ReportPrinter.WriteCell(labels(43), 0, options.TotalCount, runOptions.DecimalFormat, report)
ReportPrinter.WriteCell(labels(42) & StringTable2.GetText(50052) & runOptions.SubjectCountText, 0, report)
ReportPrinter.Commit(report)
End Sub
''' <summary>
''' Writes epsilon-adjusted probabilities for each selected term: F, the unadjusted probability,
''' then lower-bound, Greenhouse–Geisser and Huynh–Feldt probabilities. The adjustments use the
''' epsilons stored by AnalyzeRepeatedTerms for the term's error term.
''' </summary>
Public Sub WriteReportSectionB(ByRef options As StatisticalTypes.Options, _
      ByRef runOptions As StatisticalTypes.RunOptions, ByRef stats() As StatisticalTypes.SampleStats, ByRef errorTerms() As Integer, _
      ByRef termDF() As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef selected() As Integer, ByRef powerSkipped() As Integer, _
      ByRef termNames(,) As String, ByRef sumSquares() As Double, _
      ByRef labels() As String, ByRef report As PlotData.HeType, ByRef rulers() As PlotData.RulerType, _
      ByRef sections() As PlotData.SectionListType)

ReportSettings.LayoutSettings.ReportStyle = 7 + options.ErrorTermIndex
Dim df As Integer
Dim dfNum, dfDen, errorMeanSquare, prob, probGG, probLower, probHF, fRatio, epsGG, epsLower, epsHF As Double
Dim term As Integer
Dim rowCount As Integer = 0
Dim meanSquare As Double
Dim cells() As Object
Dim label As String
Dim adjA, adjB As Double

report.FirstSectionTitle = 1
For term = 1 To options.TermCount
    If selected(term) = 1 Then
        rowCount = rowCount + 1
        If rowCount = 1 Then
            report.TitleRuler = rulers(1)
            ReportPrinter.PrintReport(report)
            ReportPrinter.ApplyTabsToSelection(rulers(8), report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteLabel(labels(74), labels(74), 0, report)
            ReportPrinter.AddSection(74, 74, runOptions.SectionNumber, sections)
            ReportPrinter.SetPosition(report, 1, 0)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(806723), 0, StringTable2.GetText(806738), 0, report)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(806749), 0, StringTable2.GetText(806760), 0, StringTable2.GetText(806781), 0, report)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, StringTable2.GetText(527644), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(806792), 0, report)
            ReportPrinter.WriteRecord(labels(20), 0, "", 0, "", 0, labels(28), 0, labels(28), 0, labels(28), 0, labels(28), 0, report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteRecord(labels(30), 0, labels(21), 0, labels(27), 0, labels(81), 0, labels(81), 0, labels(81), 0, labels(81), 0, report)
            ReportPrinter.ApplyTabsToSelection(rulers(8), report)
            ReportPrinter.SetPosition(report, 0, 0)
        End If

        ' cells is recreated for each row, so cells left unset print as empty rather than carrying
        ' the previous term's values.
        ReDim cells(7)
        label = termNames(term, 0)
        df = termDF(term)
        If InStr(label, StringTable2.GetText(37187)) = 2 Then
            label = label & StringTable2.GetText(279486) & StorageHelper.GetVariableDisplayName(factors(Asc(label) - 64), runOptions.LabelMode, 0)
        ElseIf Len(label) = 1 Then
            label = label & StringTable2.GetText(279486) & StorageHelper.GetVariableDisplayName(factors(Asc(label) - 64), runOptions.LabelMode, 0)
        End If
        cells(1) = label
        cells(2) = df
        If df > 0 Then
            meanSquare = sumSquares(term) / df
            If errorTerms(term) > 0 Then
                If errorTerms(term) = options.ErrorTermIndex Then
                    errorMeanSquare = runOptions.ErrorMeanSquare
                    dfDen = options.ErrorDF
                    If dfDen = 0.0# Then errorMeanSquare = 0.0#
                Else
                    dfDen = termDF(errorTerms(term))
                    If dfDen > 0.0# Then
                        errorMeanSquare = sumSquares(errorTerms(term)) / termDF(errorTerms(term))
                    Else
                        errorMeanSquare = 0.0#
                    End If
                End If
                If errorMeanSquare > 0.0# Then
                    fRatio = meanSquare / errorMeanSquare
                    dfNum = df
                    prob = MathHelper2.FProb(fRatio, dfNum, dfDen)
                    If fRatio > 0.0# Then
                        prob = 1.0# - prob
                    Else
                        prob = 1.0#
                    End If
                    cells(3) = FormatHelpers.FormatNumber(fRatio, StringTable2.GetText(804256))
                    cells(4) = FormatHelpers.FormatNumber(prob, StringTable2.GetText(802553))
                    If prob < runOptions.Alpha Then cells(4) = cells(4) & StringTable2.GetText(181313)
                    ' Adjusted probabilities are computed only when the error term was analysed as
                    ' a repeated term. Otherwise cells 5 to 7 stay empty.
                    If stats(errorTerms(term)).IsRepeated = 1 Then
                        epsGG = stats(errorTerms(term)).GeisserGreenhouseEpsilon
                        epsLower = stats(errorTerms(term)).LowerBoundEpsilon
                        epsHF = stats(errorTerms(term)).HuynhFeldtEpsilon
                        ' Both dfs are multiplied by the same epsilon. Example: dfNum 2, dfDen 20
                        ' and epsilon 0.6 give an F test on 1.2 and 12 df. The lower-bound version
                        ' is always computed, even when that epsilon is 0.
                        adjA = dfNum * epsLower
                        adjB = dfDen * epsLower
                        probLower = MathHelper2.FProb(fRatio, adjA, adjB)
                        ' A non-positive epsilon gives the missing marker instead of a
                        ' probability. The sign tests below keep that marker from being turned
                        ' into 1 minus the marker.
                        If epsGG > 0.0# Then
                            adjB = dfNum * epsGG
                            adjA = dfDen * epsGG
                            probGG = MathHelper2.FProb(fRatio, adjB, adjA)
                        Else
                            probGG = -1.7E+308
                        End If
                        If epsHF > 0.0# Then
                            adjB = dfNum * epsHF
                            adjA = dfDen * epsHF
                            probHF = MathHelper2.FProb(fRatio, adjB, adjA)
                        Else
                            probHF = -1.7E+308
                        End If
                        ' When F is not positive, all three probabilities become 1, including any
                        ' marked missing, so all three cells are filled.
                        If fRatio > 0.0# Then
                            probLower = 1.0# - probLower
                            If probGG >= 0.0# Then
                                probGG = 1.0# - probGG
                            End If
                            If probHF >= 0.0# Then
                                probHF = 1.0# - probHF
                            End If
                        Else
                            probLower = 1.0#
                            probGG = 1.0#
                            probHF = 1.0#
                        End If
                        ' Missing Greenhouse–Geisser or Huynh–Feldt probabilities leave their
                        ' cells blank. Each probability below runOptions.Alpha gets the same
                        ' suffix as in section A.
                        cells(5) = FormatHelpers.FormatNumber(probLower, StringTable2.GetText(802553))
                        If probGG >= 0.0# Then cells(6) = FormatHelpers.FormatNumber(probGG, StringTable2.GetText(802553))
                        If probHF >= 0.0# Then cells(7) = FormatHelpers.FormatNumber(probHF, StringTable2.GetText(802553))
                        If probLower < runOptions.Alpha Then cells(5) = cells(5) & StringTable2.GetText(181313)
                        If probGG >= 0.0# And probGG < runOptions.Alpha Then cells(6) = cells(6) & StringTable2.GetText(181313)
                        If probHF >= 0.0# And probHF < runOptions.Alpha Then cells(7) = cells(7) & StringTable2.GetText(181313)

                    End If


                End If
            End If
        End If
        ReportPrinter.WriteRecord(cells(1), 0, cells(2), 0, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, _
cells(5), runOptions.DecimalFormat, _
cells(6), runOptions.DecimalFormat, _
cells(7), runOptions.DecimalFormat, report)
    End If
Next term
' The closing error row shows only the label and ErrorDF. cells 3 and 4 are empty after the ReDim.
ReDim cells(4)
cells(1) = labels(40)
cells(2) = options.ErrorDF
ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, report)
ReportPrinter.Commit(report)
End Sub
''' <summary>
''' Writes power values for each selected term: F, power at the unadjusted dfs, then power with both
''' dfs scaled by the lower-bound, Greenhouse–Geisser and Huynh–Feldt epsilons of the term's error
''' term.
''' </summary>
Public Sub WriteReportSectionC(ByRef options As StatisticalTypes.Options, _
      ByRef runOptions As StatisticalTypes.RunOptions, ByRef stats() As StatisticalTypes.SampleStats, ByRef errorTerms() As Integer, _
      ByRef termDF() As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef selected() As Integer, ByRef powerSkipped() As Integer, _
      ByRef termNames(,) As String, ByRef sumSquares() As Double, _
      ByRef labels() As String, ByRef report As PlotData.HeType, ByRef rulers() As PlotData.RulerType, _
      ByRef sections() As PlotData.SectionListType)

ReportSettings.LayoutSettings.ReportStyle = 7 + options.ErrorTermIndex
Dim df As Integer
Dim dfNum, dfDen, errorMeanSquare, fRatio, epsGG, epsLower, epsHF As Double
Dim term As Integer
Dim rowCount As Integer = 0
Dim meanSquare As Double
Dim cells() As Object
Dim header, label As String

report.FirstSectionTitle = 1
For term = 1 To options.TermCount
    If selected(term) = 1 Then
        rowCount = rowCount + 1
        If rowCount = 1 Then
            report.TitleRuler = rulers(1)
            ReportPrinter.PrintReport(report)
            ' The sample-size header text is built once and repeated over the four power columns.
            header = labels(44) & runOptions.SubjectCountText & StringTable2.GetText(36886)
            ReportPrinter.ApplyTabsToSelection(rulers(8), report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteLabel(labels(114), labels(114), 0, report)
            ReportPrinter.AddSection(114, 114, runOptions.SectionNumber, sections)
            ReportPrinter.SetPosition(report, 1, 0)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(806723), 0, StringTable2.GetText(806738), 0, report)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(806749), 0, StringTable2.GetText(806760), 0, StringTable2.GetText(806781), 0, report)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, StringTable2.GetText(527644), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(806792), 0, report)
            ReportPrinter.WriteRecord(labels(20), 0, "", 0, "", 0, labels(39), 0, labels(39), 0, labels(39), 0, labels(39), 0, report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteRecord(labels(30), 0, labels(21), 0, labels(27), 0, header, 0, header, 0, header, 0, header, 0, report)
            ReportPrinter.ApplyTabsToSelection(rulers(8), report)
            ReportPrinter.SetPosition(report, 0, 0)
        End If

        ReDim cells(7)
        label = termNames(term, 0)
        df = termDF(term)
        If InStr(label, StringTable2.GetText(37187)) = 2 Then
            label = label & StringTable2.GetText(279486) & StorageHelper.GetVariableDisplayName(factors(Asc(label) - 64), runOptions.LabelMode, 0)
        ElseIf Len(label) = 1 Then
            label = label & StringTable2.GetText(279486) & StorageHelper.GetVariableDisplayName(factors(Asc(label) - 64), runOptions.LabelMode, 0)
        End If
        cells(1) = label
        cells(2) = df
        If df > 0 Then
            meanSquare = sumSquares(term) / df
            If errorTerms(term) > 0 Then
                If errorTerms(term) = options.ErrorTermIndex Then
                    errorMeanSquare = runOptions.ErrorMeanSquare
                    dfDen = options.ErrorDF
                    If dfDen = 0.0# Then errorMeanSquare = 0.0#
                Else
                    dfDen = termDF(errorTerms(term))
                    If dfDen > 0.0# Then
                        errorMeanSquare = sumSquares(errorTerms(term)) / termDF(errorTerms(term))
                    Else
                        errorMeanSquare = 0.0#
                    End If
                End If
                If errorMeanSquare > 0.0# Then
                    fRatio = meanSquare / errorMeanSquare
                    dfNum = df
                    cells(3) = FormatHelpers.FormatNumber(fRatio, StringTable2.GetText(804256))
                    ' Unadjusted power is shown for every term with a positive error mean square,
                    ' without the powerSkipped or PowerOption checks used in section A.
                    cells(4) = FormatHelpers.FormatNumber(MathHelper2.FPower(fRatio, dfNum, dfDen, options.TotalCount, runOptions.Alpha), StringTable2.GetText(802534))
                    If stats(errorTerms(term)).IsRepeated = 1 Then
                        epsGG = stats(errorTerms(term)).GeisserGreenhouseEpsilon
                        epsLower = stats(errorTerms(term)).LowerBoundEpsilon
                        epsHF = stats(errorTerms(term)).HuynhFeldtEpsilon
                        ' Each scaled power is computed only for a positive epsilon, so a zero or
                        ' missing epsilon leaves its cell blank. Example: epsilon 0.5 with dfs 2
                        ' and 20 evaluates power at 1 and 10.
                        If epsLower > 0.0# Then
                            cells(5) = FormatHelpers.FormatNumber(MathHelper2.FPower(fRatio, dfNum * epsLower, dfDen * epsLower, options.TotalCount, runOptions.Alpha), StringTable2.GetText(802534))
                        End If
                        If epsGG > 0.0# Then
                            cells(6) = FormatHelpers.FormatNumber(MathHelper2.FPower(fRatio, dfNum * epsGG, dfDen * epsGG, options.TotalCount, runOptions.Alpha), StringTable2.GetText(802534))
                        End If
                        If epsHF > 0.0# Then
                            cells(7) = FormatHelpers.FormatNumber(MathHelper2.FPower(fRatio, dfNum * epsHF, dfDen * epsHF, options.TotalCount, runOptions.Alpha), StringTable2.GetText(802534))
                        End If

                    End If


                End If
            End If
        End If
        ReportPrinter.WriteRecord(cells(1), 0, cells(2), 0, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, _
cells(5), runOptions.DecimalFormat, _
cells(6), runOptions.DecimalFormat, _
cells(7), runOptions.DecimalFormat, report)
    End If
Next term
' The closing error row shows only the label and ErrorDF, as in section B.
ReDim cells(4)
cells(1) = labels(40)
cells(2) = options.ErrorDF
ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, report)
ReportPrinter.Commit(report)

End Sub
''' <summary>
''' Lists, for every term with IsRepeated = 1, the values ComputeUpperBound stored: TestValue, both
''' dfs, F with its probability, chi-square with its probability, and a text conclusion. The
''' selected array is not consulted.
''' </summary>
Public Sub WriteReportSectionD(ByRef options As StatisticalTypes.Options, _
      ByRef runOptions As StatisticalTypes.RunOptions, ByRef stats() As StatisticalTypes.SampleStats, ByRef errorTerms() As Integer, _
      ByRef termDF() As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef selected() As Integer, ByRef powerSkipped() As Integer, _
      ByRef termNames(,) As String, ByRef sumSquares() As Double, _
      ByRef labels() As String, ByRef report As PlotData.HeType, ByRef rulers() As PlotData.RulerType, _
      ByRef sections() As PlotData.SectionListType)

ReportSettings.LayoutSettings.ReportStyle = 7 + options.ErrorTermIndex
Dim term As Integer
Dim rowCount As Integer = 0
Dim cells() As Object

report.FirstSectionTitle = 1
For term = 1 To options.TermCount
    ' Only terms analysed by AnalyzeRepeatedTerms have IsRepeated = 1, so the header is written
    ' only when at least one such term exists.
    If stats(term).IsRepeated = 1 Then
        rowCount = rowCount + 1
        If rowCount = 1 Then
            report.TitleRuler = rulers(1)
            ReportPrinter.PrintReport(report)
            ReportPrinter.ApplyTabsToSelection(rulers(12), report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteLabel(labels(115), labels(115), 0, report)
            ReportPrinter.AddSection(115, 115, runOptions.SectionNumber, sections)
            ReportPrinter.SetPosition(report, 1, 0)
            ReportPrinter.WriteRecord("", 0, "", 0, "", 0, "", 0, "", 0, "", 0, "", 0, "", 0, StringTable2.GetText(730982), 0, report)
            ReportPrinter.WriteRecord(labels(20), 0, "", 0, "", 0, "", 0, StringTable2.GetText(171800), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(745375), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(806807), 0, report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteRecord(labels(30), 0, StringTable2.GetText(745495), 0, StringTable2.GetText(718392), 0, StringTable2.GetText(718399), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(806824), 0, report)
            ReportPrinter.ApplyTabsToSelection(rulers(12), report)
            ReportPrinter.SetPosition(report, 0, 0)
        End If

        ReDim cells(9)

        cells(1) = termNames(term, 0)
        ' A non-positive TestValue, including the default left when failFlag was non-zero, leaves
        ' all numeric cells empty and shows only the conclusion text for that case.
        If stats(term).TestValue > 0.0# Then
            cells(2) = FormatHelpers.FormatNumber(stats(term).TestValue, StringTable2.GetText(804256))
            cells(3) = FormatHelpers.FormatNumber(stats(term).NumeratorDF, StringTable2.GetText(806837))
            cells(4) = FormatHelpers.FormatNumber(stats(term).DenominatorDF, StringTable2.GetText(806837))
            cells(5) = FormatHelpers.FormatNumber(stats(term).FRatio, StringTable2.GetText(804256))
            cells(6) = FormatHelpers.FormatNumber(stats(term).FProb, StringTable2.GetText(802534))
            cells(7) = FormatHelpers.FormatNumber(stats(term).ChiSquare, StringTable2.GetText(804256))
            cells(8) = FormatHelpers.FormatNumber(stats(term).ChiSquareProb, StringTable2.GetText(802534))
            If stats(term).TestValue > 0.0# Then
                ' The first conclusion text is chosen if either the F probability or the
                ' chi-square probability falls below runOptions.TestAlpha. Otherwise the second
                ' text is used.
                If stats(term).FProb < runOptions.TestAlpha Or stats(term).ChiSquareProb < runOptions.TestAlpha Then
                    cells(9) = StringTable2.GetText(806866)
                Else
                    cells(9) = StringTable2.GetText(806883)
                End If
            Else
                cells(9) = StringTable2.GetText(806892)
            End If
        Else
            cells(9) = StringTable2.GetText(806892)
        End If
        ReportPrinter.WriteRecord(cells(1), 0, cells(2), runOptions.DecimalFormat, cells(3), runOptions.DecimalFormat, cells(4), runOptions.DecimalFormat, _
cells(5), runOptions.DecimalFormat, _
cells(6), runOptions.DecimalFormat, _
cells(7), runOptions.DecimalFormat, _
cells(8), runOptions.DecimalFormat, _
cells(9), runOptions.DecimalFormat, report)
    End If
Next term
' The section is committed even when no repeated term exists and no rows were written.
ReportPrinter.Commit(report)
End Sub
''' <summary>
''' Lists the three epsilons and the Mauchly results for every term with IsRepeated = 1, then
''' commits the table and writes two text lines after it.
''' </summary>
Public Sub WriteReportSectionE(ByRef options As StatisticalTypes.Options, _
      ByRef runOptions As StatisticalTypes.RunOptions, ByRef stats() As StatisticalTypes.SampleStats, ByRef errorTerms() As Integer, _
      ByRef termDF() As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef selected() As Integer, ByRef powerSkipped() As Integer, _
      ByRef termNames(,) As String, ByRef sumSquares() As Double, _
      ByRef labels() As String, ByRef report As PlotData.HeType, ByRef rulers() As PlotData.RulerType, _
      ByRef sections() As PlotData.SectionListType)

' The layout style is fixed here instead of depending on ErrorTermIndex as in the other sections.
ReportSettings.LayoutSettings.ReportStyle = 14
Dim term As Integer
Dim rowCount As Integer = 0
Dim cells() As Object

report.FirstSectionTitle = 1
For term = 1 To options.TermCount
    If stats(term).IsRepeated = 1 Then
        rowCount = rowCount + 1
        If rowCount = 1 Then
            report.TitleRuler = rulers(1)
            ReportPrinter.PrintReport(report)
            ReportPrinter.ApplyTabsToSelection(rulers(13), report)
            ReportPrinter.SetPosition(report, 1, 1)
            ReportPrinter.WriteLabel(labels(116), labels(116), 0, report)
            ReportPrinter.AddSection(116, 116, runOptions.SectionNumber, sections)
            ReportPrinter.WriteRecord("", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(806723), 0, StringTable2.GetText(806738), 0, StringTable2.GetText(806907), 0, "", 0, "", 0, "", 0, StringTable2.GetText(730982), 0, report)
            ReportPrinter.WriteRecord(labels(20), 0, StringTable2.GetText(806749), 0, StringTable2.GetText(806760), 0, StringTable2.GetText(806781), 0, StringTable2.GetText(256984), 0, StringTable2.GetText(745375), 0, "", 0, StringTable2.GetText(529533), 0, StringTable2.GetText(731003), 0, report)
            ReportPrinter.WriteRecord(labels(30), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(806792), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(806922), 0, report)
            ReportPrinter.ApplyTabsToSelection(rulers(13), report)
            ReportPrinter.SetPosition(report, 0, 0)
        End If

        ReDim cells(9)
        cells(1) = termNames(term, 0)
        ' The epsilons are formatted as stored, so a missing Greenhouse–Geisser value appears as
        ' the marker's formatted number instead of a blank.
        cells(2) = FormatHelpers.FormatNumber(stats(term).LowerBoundEpsilon, StringTable2.GetText(802534))
        cells(3) = FormatHelpers.FormatNumber(stats(term).GeisserGreenhouseEpsilon, StringTable2.GetText(802534))
        cells(4) = FormatHelpers.FormatNumber(stats(term).HuynhFeldtEpsilon, StringTable2.GetText(802534))
        ' A MauchlyW equal to the missing marker suppresses all Mauchly cells and shows the
        ' conclusion text for that case.
        If stats(term).MauchlyW <> -1.7E+308 Then
            cells(5) = FormatHelpers.FormatNumber(stats(term).MauchlyW, StringTable2.GetText(802534))
            cells(6) = FormatHelpers.FormatNumber(stats(term).MauchlyChiSquare, StringTable2.GetText(806837))
            cells(7) = FormatHelpers.FormatNumber(stats(term).MauchlyDF, StringTable2.GetText(806837))
            cells(8) = FormatHelpers.FormatNumber(stats(term).MauchlyProb, StringTable2.GetText(802534))
            ' The conclusion depends only on the Mauchly probability compared with
            ' runOptions.TestAlpha. The conclusion cell is written with format 0, unlike the
            ' numeric cells.
            If stats(term).MauchlyProb < runOptions.TestAlpha Then
                cells(9) = StringTable2.GetText(806866)
            Else
                cells(9) = StringTable2.GetText(806883)
            End If
        Else
            cells(9) = StringTable2.GetText(806892)
        End If
        ReportPrinter.WriteRecord(cells(1), 0, cells(2), runOptions.DecimalFormat, cells(3), runOptions.DecimalFormat, _
cells(4), runOptions.DecimalFormat, _
cells(5), runOptions.DecimalFormat, _
cells(6), runOptions.DecimalFormat, _
cells(7), runOptions.DecimalFormat, _
cells(8), runOptions.DecimalFormat, _
cells(9), 0, report)
    End If
Next term
' The table is committed before the two trailing lines are written, and they are committed
' separately after it.
ReportPrinter.Commit(report)
ReportPrinter.WriteCell(StringTable2.GetText(806947), 0, report)
ReportPrinter.WriteCell(StringTable2.GetText(807163), 0, report)
ReportPrinter.Commit(report)
End Sub
End Module
End Namespace
