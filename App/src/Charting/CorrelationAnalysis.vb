' Computes correlation matrices over a panel's variables and prints them as report sections: a
' Pearson matrix with Cronbach's alpha, a tie-corrected Spearman rank matrix, and optionally their
' difference. When there are control variables, both matrices are turned into partial
' correlations. Run fills the shared fields, then calls ComputePearson, ComputeSpearman and
' WriteReport in that order, and WriteReport calls PrintMatrixReport once for each requested
' matrix. All state lives in class fields: the matrices, the per-cell counts in validCount2 and
' even the loop counters are read and rewritten by several methods, so the methods only work in
' this sequence. A value of -1.7E+308 marks a missing entry throughout.
Namespace Charting
Friend NotInheritable Class CorrelationAnalysis
    Private tValue As Double
    Private pValue As Double
    Private degreesFreedom As Double
    Private basisMatrix As Double
    Private titleIndex As Integer
    Private denom As Double, term1 As Double
    Private partialR As Double
    Private rB As Double, rA As Double, rAB As Double
    Private colZI As Integer, rowZI As Integer
    Private colJZ As Integer, rowJZ As Integer
    Private colJK As Integer, rowJK As Integer
    Private colIK As Integer, rowIK As Integer
    Private lastIndex As Integer
    Private cronbachAlpha As Double
    Private standardizedAlpha As Double
    Private kVars As Double
    Private rValue As Double
    Private sumCross As Double
    Private sumProduct As Double
    Private ssY As Double
    Private ssX As Double
    Private sumCovOff As Double
    Private sumVarDiag As Double
    Private sumR As Double
    Private obsRaw As Double
    ''' <summary>
    ''' In ComputePearson, 0 means the current row counts toward the current variable pair, and any
    ''' other value leaves the row out.
    ''' </summary>
    Private skipFlag As Integer
    Private rowCounter As Integer
    Private rankY As Double
    Private rankPos As Integer
    Private rankX As Double
    Private tieIndex As Integer
    Private tieCount As Integer
    Private rankSum As Integer
    Private sortedIndex As Integer
    Private meanRank As Double
    Private sumXY As Double
    Private sumYY As Double
    Private sumXX As Double
    Private varIndex As Integer
    Private obsIndex As Integer
    ''' <summary>
    ''' 1 makes ComputePartialCorrelations read and overwrite pearsonMatrix, and 2 makes it use
    ''' spearmanMatrix instead.
    ''' </summary>
    Private matrixSource As Integer
    Private colLoop As Integer
    Private rankCorrelation As Double
    Private rowProductsB As Double
    Private obsValues As Double
    Private cellCol As Integer
    Private cellRow As Integer
    Private validRowsCount As Integer
    Private varB As Integer
    Private diagCol As Integer
    Private diagRow As Integer
    Private varA As Integer
    Private recordCount As Integer
    Private innerLoop As Integer
    Private sectionCount As Integer
    Private needsExtra As Integer
    ''' <summary>
    ''' Picks what PrintMatrixReport prints: 0 the Pearson matrix, 1 the Spearman matrix, any other
    ''' value Pearson minus Spearman.
    ''' </summary>
    Private reportType As Integer
    Private matrixCols As Integer
    Private matrixRows As Integer
    Private printMode As Integer
    Private lastRow As Integer
    Private firstRow As Integer
    Private optionIndex As Integer
    Private optionCount As Integer
    Private columnCount As Integer
    Private paramIndex As Integer
    Private maxObsIndex As Integer
    Private groupCount As Integer
    Private partialCount As Integer
    Private displayCount As Integer
    Private reportWriter As PlotData.HeType
    Private sectionList() As PlotData.SectionListType
    Private valueRecords() As ValueModule.ValueType
    Private pairRecords() As ValueModule.ValueType
    Private matWriter As MatrixPrinter.MatPrintType
    Private tableSettings As PlotData.AnalysisRow
    Private rulers() As PlotData.RulerType
    Private messages() As String
    Private groupIndex() As Integer
    Private groupSizes() As Integer
    Private groupStarts() As Integer
    Private rawValues() As Object
    Private rowWeights() As Double
    Private reportMatrix(,) As Double
    Private pearsonMatrix(,) As Double
    Private spearmanMatrix(,) As Double
    Private labelValues() As Object
    Private varLabels() As String
    Private varNames() As String
    Private labelsExtra() As String
    Private dataRecords() As PlotData.VariableInfo
    Private panel As BRAVATRO.PanelFrm
    Private printCounts() As Integer
    Private printIndex(,) As Integer
    Private stateObject As Object
    ''' <summary>
    ''' Number of rows each variable-pair cell was computed from. It gates the partial-correlation
    ''' update and sets the degrees of freedom for p-values. Both compute methods ReDim it, so the
    ''' later one's counts are the ones kept.
    ''' </summary>
    Private validCount2(,) As Integer
    ''' <summary>
    ''' Listwise mode only: 0 for a row that read complete, -1 for a row with a missing value or one
    ''' that TryAdvance rejected.
    ''' </summary>
    Private deltaValue() As Integer
    ''' <summary>
    ''' The current pair's first and second values for each kept row, packed from index 1 up to
    ''' validRowsCount; ComputeRankCorrelation ranks them.
    ''' </summary>
    Private predictedSums() As Double
    Private yValues() As Double
    Private partialBlock(,) As Double
    Private crossBlock(,) As Double
    ''' <summary>
    ''' Row indices in sorted order of each series. rankOfY maps a row index back to its position in
    ''' orderY, which lets the Y ranks be found without a second search.
    ''' </summary>
    Private orderX() As Integer
    Private orderY() As Integer
    Private rankOfY() As Integer
    ''' <summary>
    ''' Per pair cell, these first hold sums and then means of the two variables over exactly the
    ''' rows that pair used. In pairwise mode the same variable can therefore have different means
    ''' in different cells.
    ''' </summary>
    Private meanX(,) As Double
    Private meanY(,) As Double
    Private ssXMatrix(,) As Double
    Private ssYMatrix(,) As Double
    Private selectedVars() As Integer
    ''' <summary>
    ''' Set to 1 for each variable whose value in the current row is the missing marker; cleared
    ''' again for every row.
    ''' </summary>
    Private missingFlags() As Integer
    Private rowLabels() As String
    Private varOrder() As Integer
    ''' <summary>
    ''' Maps a variable number from 1 to maxObsIndex to its slot in rawValues.
    ''' </summary>
    Private indexA() As Integer
    Private progressStep As Integer

    Private Sub WriteReport()
        reportWriter.PageTitle.Title = messages(1)
        If partialCount > 0 Then
            reportWriter.PageTitle.Line1a = messages(4)
            ' Control variables are numbered after the displayed ones, from displayCount+1 to
            ' displayCount+partialCount, and their labels are joined into the second title line.
            For paramIndex = 1 To partialCount
                reportWriter.PageTitle.Line1b = reportWriter.PageTitle.Line1b + varLabels(paramIndex + displayCount)
            Next paramIndex
        End If
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, messages(10))
        ReportSettings.LayoutSettings.PageIndex = 0
        ' The first option value chooses the report: 0 gives Pearson only, 1 Spearman only, and
        ' anything else both, plus their difference when the flag in record 8 is set.
        Select Case dataRecords(3).Value(0)
            Case 0
                reportType = 0
                PrintMatrixReport()
            Case 1
                reportType = 1
                PrintMatrixReport()
            Case Else
                reportType = 0
                PrintMatrixReport()
                reportType = 1
                PrintMatrixReport()
                ' The difference report runs last because PrintMatrixReport writes Pearson minus
                ' Spearman into pearsonMatrix itself, which would corrupt a Pearson table printed
                ' after it.
                If dataRecords(8).Value(0) <> 0 Then
                    reportType = 2
                    PrintMatrixReport()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds spearmanMatrix one variable pair at a time. It gathers each pair's usable rows, ranks
    ''' them in ComputeRankCorrelation and stores the coefficient and row count per cell. It then
    ''' optionally converts the matrix to partial correlations and exports the leading square.
    ''' </summary>
    Private Sub ComputeSpearman()
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, messages(11))
        ReDim validCount2(matrixRows, matrixCols), spearmanMatrix(matrixRows, matrixCols)
        ReDim rawValues(columnCount)
        ' Option 0 in record 4 is listwise: a pre-pass marks each row that has any missing value
        ' among all variables, so that every pair later skips the same rows.
        If dataRecords(4).Value(0) = 0 Then
            ReDim deltaValue(lastRow)
            For innerLoop = firstRow To lastRow
                If ConditionChecker.TryAdvance(innerLoop) Then
                    ExportHelpers.ApplyRowValues(innerLoop, maxObsIndex, valueRecords, rawValues, recordCount)
                    ' Any nonzero status from reading the row becomes -1, so deltaValue holds only
                    ' 0 or -1.
                    If recordCount <> 0 Then
                        recordCount = -1
                    End If
                Else
                    recordCount = -1
                End If
                deltaValue(innerLoop) = recordCount
            Next innerLoop
        End If
        For varA = 1 To maxObsIndex
            pairRecords(1).VarNo = indexA(varA)
            MatrixPrinter.ComputeBlockPosition(varA, varA, diagRow, diagCol)
            ' The diagonal is set to 1 up front; the pair loop below starts at varB = varA but
            ' never overwrites this cell.
            spearmanMatrix(diagRow, diagCol) = 1
            RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(853914) + CStr(varA) + StringTable2.GetText(268544) + CStr(maxObsIndex))
            For varB = varA To maxObsIndex
                pairRecords(2).VarNo = indexA(varB)
                validRowsCount = 0
                MatrixPrinter.ComputeBlockPosition(varA, varB, cellRow, cellCol)
                ' Sized for the case where every row is kept; the ReDim also clears the previous
                ' pair's values.
                ReDim predictedSums(lastRow), yValues(lastRow)
                For innerLoop = firstRow To lastRow
                    If ConditionChecker.TryAdvance(innerLoop) Then
                        ExportHelpers.ApplyRowValues(innerLoop, 2, pairRecords, rawValues, recordCount)
                        If recordCount = 0 Then
                            obsValues = CDbl(rawValues(indexA(varA)))
                            rowProductsB = CDbl(rawValues(indexA(varB)))
                            If dataRecords(4).Value(0) = 0 Then
                                ' In listwise mode a row flagged in the pre-pass is dropped by
                                ' forcing its first value to the missing marker, which the next
                                ' test rejects.
                                If deltaValue(innerLoop) <> 0 Then
                                    obsValues = -1.7E+308
                                End If
                            End If
                            If obsValues <> -1.7E+308 And rowProductsB <> -1.7E+308 Then
                                validRowsCount = validRowsCount + 1
                                predictedSums(validRowsCount) = obsValues
                                yValues(validRowsCount) = rowProductsB
                            End If
                        End If
                    End If
                Next innerLoop
                ' The count is stored for diagonal cells too, giving each variable's own
                ' non-missing row count.
                validCount2(cellRow, cellCol) = validRowsCount
                If varA = varB Then
                Else
                    ' A rank correlation needs at least two rows; with 0 or 1 the cell is set to
                    ' 0.
                    If validRowsCount > 1 Then
                        ComputeRankCorrelation()
                        spearmanMatrix(cellRow, cellCol) = rankCorrelation
                    Else
                        spearmanMatrix(cellRow, cellCol) = 0
                    End If
                End If
            Next varB
        Next varA
        ' With control variables, the blocks are copied out and spearmanMatrix is then rewritten
        ' in place as partial correlations.
        If partialCount > 0 Then
            ReDim partialBlock(partialCount, partialCount), crossBlock(displayCount, partialCount)
            For paramIndex = 1 To partialCount
                For colLoop = 1 To partialCount
                    MatrixPrinter.ComputeBlockPosition(paramIndex + displayCount, colLoop + displayCount, cellRow, cellCol)
                    partialBlock(paramIndex, colLoop) = spearmanMatrix(cellRow, cellCol)
                Next colLoop
            Next paramIndex
            For paramIndex = 1 To displayCount
                For colLoop = 1 To partialCount
                    MatrixPrinter.ComputeBlockPosition(paramIndex, colLoop + displayCount, cellRow, cellCol)
                    crossBlock(paramIndex, colLoop) = spearmanMatrix(cellRow, cellCol)
                Next colLoop
            Next paramIndex
            matrixSource = 2
            ComputePartialCorrelations()
        End If
        ' The export square is clamped to the displayed variables. For example, with a requested
        ' count of 8 and displayCount 5, it becomes 5×5. The needsExtra flag records that results
        ' were exported.
        If printCounts(2) > 0 Then
            needsExtra = 1
            If displayCount < printCounts(2) Then
                printCounts(2) = displayCount
            End If
            For obsIndex = 1 To printCounts(2)
                If obsIndex Mod progressStep = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854027) + CStr(obsIndex) + StringTable2.GetText(268544) + CStr(printCounts(2)))
                End If
                For varIndex = 1 To printCounts(2)
                    MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                    ExportHelpers.StoreResultValue(spearmanMatrix(cellRow, cellCol), 2, varIndex, obsIndex, printCounts, printIndex)
                Next varIndex
            Next obsIndex
        End If
    End Sub

    ''' <summary>
    ''' Spearman's coefficient computed as a Pearson correlation of tie-averaged ranks.
    ''' predictedSums is ranked by walking it in sorted order; each yValues entry is located through
    ''' rankOfY. Both rank sets are centered on (n+1)/2, their exact mean even with ties.
    ''' </summary>
    Private Sub ComputeRankCorrelation()
        ReDim orderX(validRowsCount), orderY(validRowsCount), rankOfY(validRowsCount)
        RankUtilities.SortIndices2(validRowsCount, predictedSums, orderX)
        RankUtilities.SortIndices2(validRowsCount, yValues, orderY)
        RankUtilities.SortIndices(0, validRowsCount, orderY, rankOfY)
        sumXX = 0
        sumYY = 0
        sumXY = 0
        ' For n = 4, meanRank is 2.5.
        meanRank = (validRowsCount + 1.0) / 2
        For innerLoop = 1 To validRowsCount
            sortedIndex = orderX(innerLoop)
            rowProductsB = yValues(sortedIndex)
            obsValues = predictedSums(sortedIndex)
            rankSum = innerLoop
            tieCount = 1
            ' The tie scans rely on equal values lying next to each other in sorted order. Each
            ' scan walks outward from the current position and sums the positions of equal values.
            For tieIndex = innerLoop - 1 To 1 Step -1
                If predictedSums(orderX(tieIndex)) <> obsValues Then
                    Exit For
                End If
                rankSum = rankSum + tieIndex
                tieCount = tieCount + 1
            Next tieIndex
            For tieIndex = innerLoop + 1 To validRowsCount
                If predictedSums(orderX(tieIndex)) <> obsValues Then
                    Exit For
                End If
                rankSum = rankSum + tieIndex
                tieCount = tieCount + 1
            Next tieIndex
            ' Example: sorted X values 3, 5, 5, 8. At position 2, the scan adds position 3, so
            ' rankSum is 5, tieCount is 2 and rankX is 2.5; position 3 gets the same 2.5.
            rankX = CDbl(rankSum) / CDbl(tieCount)
            ' rankOfY gives this row's position in Y order, so the same outward tie scan can be
            ' run over orderY.
            rankPos = rankOfY(sortedIndex)
            rankSum = rankPos
            tieCount = 1
            For tieIndex = rankPos - 1 To 1 Step -1
                If yValues(orderY(tieIndex)) <> rowProductsB Then
                    Exit For
                End If
                rankSum = rankSum + tieIndex
                tieCount = tieCount + 1
            Next tieIndex
            For tieIndex = rankPos + 1 To validRowsCount
                If yValues(orderY(tieIndex)) <> rowProductsB Then
                    Exit For
                End If
                rankSum = rankSum + tieIndex
                tieCount = tieCount + 1
            Next tieIndex
            rankY = CDbl(rankSum) / CDbl(tieCount)
            obsValues = rankX - meanRank
            rowProductsB = rankY - meanRank
            sumXX = sumXX + obsValues * obsValues
            sumYY = sumYY + rowProductsB * rowProductsB
            sumXY = sumXY + obsValues * rowProductsB
        Next innerLoop
        ' If either series is entirely tied, its centered ranks sum to 0; the coefficient is then
        ' reported as 0 instead of dividing by zero.
        If Math.Abs(sumYY * sumXX) >= 0.000001 Then
            rankCorrelation = sumXY / Math.Sqrt(sumXX * sumYY)
        Else
            rankCorrelation = 0
        End If
    End Sub

    ''' <summary>
    ''' Computes Pearson correlations in two passes over the rows: the first gathers per-cell means,
    ''' the second centered sums of squares and cross products. Each cell then becomes r =
    ''' Sxy/√(Sxx·Syy). The same sums also give Cronbach's alpha and its standardized form. Finally
    ''' the method optionally converts the matrix to partial correlations and exports it.
    ''' </summary>
    Private Sub ComputePearson()
        ReDim validCount2(matrixRows, matrixCols), meanX(matrixRows, matrixCols)
        ReDim meanY(matrixRows, matrixCols), ssXMatrix(matrixRows, matrixCols)
        ReDim ssYMatrix(matrixRows, matrixCols), pearsonMatrix(matrixRows, matrixCols)
        ReDim rawValues(columnCount)
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854066))
        rowCounter = 0
        ReDim selectedVars(maxObsIndex)
        For innerLoop = firstRow To lastRow
            If innerLoop Mod progressStep = 0 Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854091) + CStr(innerLoop) + StringTable2.GetText(268544) + CStr(lastRow))
            End If
            If ConditionChecker.TryAdvance(innerLoop) Then
                ExportHelpers.ApplyRowValues(innerLoop, maxObsIndex, valueRecords, rawValues, recordCount)
                ' Missing flags are reset for each row and set only when the read reports that
                ' something is missing.
                ReDim missingFlags(maxObsIndex)
                If recordCount <> 0 Then
                    For paramIndex = 1 To maxObsIndex
                        If rawValues(indexA(paramIndex)) = -1.7E+308 Then
                            missingFlags(paramIndex) = 1
                        End If
                    Next paramIndex
                End If
                For varIndex = 1 To maxObsIndex
                    For obsIndex = varIndex To maxObsIndex
                        skipFlag = 1
                        ' Option 1 in record 4 is pairwise: a row counts for a pair when neither
                        ' of its two variables is missing. Any other value is listwise, where only
                        ' rows whose read status is 0 count for any pair.
                        If dataRecords(4).Value(0) = 1 Then
                            If missingFlags(varIndex) + missingFlags(obsIndex) = 0 Then
                                skipFlag = 0
                            End If
                        Else
                            skipFlag = recordCount
                        End If
                        If skipFlag = 0 Then
                            MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                            meanX(cellRow, cellCol) = meanX(cellRow, cellCol) + rawValues(indexA(varIndex))
                            meanY(cellRow, cellCol) = meanY(cellRow, cellCol) + rawValues(indexA(obsIndex))
                            validCount2(cellRow, cellCol) = validCount2(cellRow, cellCol) + 1
                        End If
                    Next obsIndex
                Next varIndex
            End If
        Next innerLoop
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854130))
        For varIndex = 1 To maxObsIndex
            For obsIndex = varIndex To maxObsIndex
                MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                If validCount2(cellRow, cellCol) > 0 Then
                    meanX(cellRow, cellCol) = meanX(cellRow, cellCol) / validCount2(cellRow, cellCol)
                    meanY(cellRow, cellCol) = meanY(cellRow, cellCol) / validCount2(cellRow, cellCol)
                End If
            Next obsIndex
        Next varIndex
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854159))
        ' The second pass must apply exactly the same inclusion rule as the first, so that
        ' deviations are taken from means over the same rows.
        For innerLoop = firstRow To lastRow
            If innerLoop Mod progressStep = 0 Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854190) + CStr(innerLoop) + StringTable2.GetText(268544) + CStr(lastRow))
            End If
            If ConditionChecker.TryAdvance(innerLoop) Then
                ExportHelpers.ApplyRowValues(innerLoop, maxObsIndex, valueRecords, rawValues, recordCount)
                ReDim missingFlags(maxObsIndex)
                If recordCount <> 0 Then
                    For paramIndex = 1 To maxObsIndex
                        If rawValues(indexA(paramIndex)) = -1.7E+308 Then
                            missingFlags(paramIndex) = 1
                        End If
                    Next paramIndex
                End If
                For varIndex = 1 To maxObsIndex
                    For obsIndex = varIndex To maxObsIndex
                        skipFlag = 1
                        If dataRecords(4).Value(0) = 1 Then
                            If missingFlags(varIndex) + missingFlags(obsIndex) = 0 Then
                                skipFlag = 0
                            End If
                        Else
                            skipFlag = recordCount
                        End If
                        If skipFlag = 0 Then
                            MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                            ' The deviation for the lower-numbered variable uses meanX, and the
                            ' higher-numbered one uses meanY, matching how the sums were stored in
                            ' the first pass.
                            obsValues = rawValues(indexA(varIndex)) - meanX(cellRow, cellCol)
                            obsRaw = rawValues(indexA(obsIndex)) - meanY(cellRow, cellCol)
                            ssXMatrix(cellRow, cellCol) = ssXMatrix(cellRow, cellCol) + obsValues * obsValues
                            ssYMatrix(cellRow, cellCol) = ssYMatrix(cellRow, cellCol) + obsRaw * obsRaw
                            pearsonMatrix(cellRow, cellCol) = pearsonMatrix(cellRow, cellCol) + obsValues * obsRaw
                        End If
                    Next obsIndex
                Next varIndex
            End If
        Next innerLoop
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(751445))
        ' These sums are taken over the full symmetric matrix: diagonal cells count once and
        ' off-diagonal cells twice. sumVarDiag gathers the variables' sums of squares, sumCovOff
        ' the off-diagonal cross products and sumR all correlations, diagonals included.
        sumR = 0
        sumVarDiag = 0
        sumCovOff = 0
        For varIndex = 1 To maxObsIndex
            For obsIndex = varIndex To maxObsIndex
                MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                ssX = ssXMatrix(cellRow, cellCol)
                ssY = ssYMatrix(cellRow, cellCol)
                sumProduct = ssX * ssY
                sumCross = pearsonMatrix(cellRow, cellCol)
                ' A cell whose product of sums of squares is not above the tolerance, such as a
                ' constant variable, is skipped and adds nothing to the alpha sums.
                If sumProduct > ReportSettings.Tolerance Then
                    rValue = sumCross / Math.Sqrt(sumProduct)
                    If obsIndex = varIndex Then
                        sumVarDiag = sumVarDiag + sumCross
                        sumR = sumR + rValue
                    Else
                        sumCovOff = sumCovOff + sumCross + sumCross
                        sumR = sumR + rValue + rValue
                    End If
                    pearsonMatrix(cellRow, cellCol) = rValue
                End If
            Next obsIndex
        Next varIndex
        AppHelpers.Tick()
        kVars = maxObsIndex
        ' Example of the standardized form: with 3 variables and every off-diagonal r = 0.5, sumR
        ' = 3 + 6·0.5 = 6, giving 1.5·(1 − 0.5) = 0.75. When sumR is 0, both alphas keep whatever
        ' they held before.
        If sumR <> 0 Then
            standardizedAlpha = kVars / (kVars - 1) * (1 - kVars / sumR)
            cronbachAlpha = kVars / (kVars - 1) * (1 - sumVarDiag / (sumVarDiag + sumCovOff))
        End If
        If partialCount > 0 Then
            RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854303))
            ReDim partialBlock(partialCount, partialCount), crossBlock(displayCount, partialCount)
            For paramIndex = 1 To partialCount
                For colLoop = 1 To partialCount
                    MatrixPrinter.ComputeBlockPosition(paramIndex + displayCount, colLoop + displayCount, cellRow, cellCol)
                    partialBlock(paramIndex, colLoop) = pearsonMatrix(cellRow, cellCol)
                Next colLoop
            Next paramIndex
            For paramIndex = 1 To displayCount
                For colLoop = 1 To partialCount
                    MatrixPrinter.ComputeBlockPosition(paramIndex, colLoop + displayCount, cellRow, cellCol)
                    crossBlock(paramIndex, colLoop) = pearsonMatrix(cellRow, cellCol)
                Next colLoop
            Next paramIndex
            matrixSource = 1
            ComputePartialCorrelations()
        End If
        ' Exports the leading Pearson square, clamped to displayCount, the same way
        ' ComputeSpearman does for Spearman.
        If printCounts(1) > 0 Then
            RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(723087))
            needsExtra = 1
            If displayCount < printCounts(1) Then
                printCounts(1) = displayCount
            End If
            For obsIndex = 1 To printCounts(1)
                If obsIndex Mod progressStep = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(854027) + CStr(obsIndex) + StringTable2.GetText(268544) + CStr(printCounts(1)))
                End If
                For varIndex = 1 To printCounts(1)
                    MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                    ExportHelpers.StoreResultValue(pearsonMatrix(cellRow, cellCol), 1, varIndex, obsIndex, printCounts, printIndex)
                Next varIndex
            Next obsIndex
        End If
    End Sub

    ''' <summary>
    ''' Removes control variables one at a time, last first, using r_ab·z = (r_ab −
    ''' r_az·r_bz)/√((1−r_az²)(1−r_bz²)) on the matrix chosen by matrixSource, in place. Because
    ''' earlier controls are updated along with the displayed variables, each later step works on
    ''' correlations already partialled on the controls removed before it.
    ''' </summary>
    Private Sub ComputePartialCorrelations()
        For innerLoop = partialCount To 1 Step -1
            ' Example: with displayCount 3 and partialCount 2, the first step removes variable 5
            ' from pairs among variables 1 to 4. The second step removes variable 4 from pairs
            ' among 1 to 3.
            lastIndex = displayCount + innerLoop - 1
            AppHelpers.Tick()
            For varIndex = 1 To lastIndex
                MatrixPrinter.ComputeBlockPosition(varIndex, innerLoop, rowIK, colIK)
                For obsIndex = varIndex To lastIndex
                    MatrixPrinter.ComputeBlockPosition(obsIndex, varIndex, cellRow, cellCol)
                    MatrixPrinter.ComputeBlockPosition(obsIndex, innerLoop, rowJK, colJK)
                    If validCount2(cellRow, cellCol) > 0 Then
                        If validCount2(rowJK, colJK) > 0 Then
                            If validCount2(rowIK, colIK) > 0 Then
                                MatrixPrinter.ComputeBlockPosition(obsIndex, innerLoop + displayCount, rowJZ, colJZ)
                                MatrixPrinter.ComputeBlockPosition(innerLoop + displayCount, varIndex, rowZI, colZI)
                                If matrixSource = 1 Then
                                    rAB = pearsonMatrix(cellRow, cellCol)
                                    rA = pearsonMatrix(rowJZ, colJZ)
                                    rB = pearsonMatrix(rowZI, colZI)
                                Else
                                    rAB = spearmanMatrix(cellRow, cellCol)
                                    rA = spearmanMatrix(rowJZ, colJZ)
                                    rB = spearmanMatrix(rowZI, colZI)
                                End If
                                ' Example: r_ab = 0.5 and r_az = r_bz = 0.5 give (0.5 −
                                ' 0.25)/√(0.75·0.75) = 0.333. A diagonal cell with r = 1 stays 1.
                                partialR = rAB - rA * rB
                                term1 = 1 - rA * rA
                                denom = 1 - rB * rB
                                denom = term1 * denom
                                ' When either variable is almost perfectly correlated with the
                                ' control, the denominator collapses and the partial correlation
                                ' is set to 0.
                                If denom > ReportSettings.Tolerance Then
                                    denom = Math.Sqrt(denom)
                                    partialR = partialR / denom
                                Else
                                    partialR = 0
                                End If
                                If matrixSource = 1 Then
                                    pearsonMatrix(cellRow, cellCol) = partialR
                                Else
                                    spearmanMatrix(cellRow, cellCol) = partialR
                                End If
                            End If
                        End If
                    End If
                Next obsIndex
            Next varIndex
        Next innerLoop
    End Sub

    ''' <summary>
    ''' Prints one matrix section chosen by reportType. With the detail option off, or for the
    ''' difference report, it prints the plain matrix. Otherwise it prints three rows per variable:
    ''' coefficient, p-value and count. The Pearson section carries the alpha footer.
    ''' </summary>
    Private Sub PrintMatrixReport()
        MatrixPrinter.InitPrinter(matWriter)
        matWriter.Page = reportWriter.PageTitle
        ' The section title suffix depends on the missing-value mode: message 8 for listwise
        ' option 0, message 6 otherwise.
        If dataRecords(4).Value(0) = 0 Then
            titleIndex = 8
        Else
            titleIndex = 6
        End If
        Select Case reportType
            Case 0
                matWriter.SectionTitle = messages(2) + StringTable2.GetText(271949) + messages(titleIndex)
                ReportPrinter.AddSection(12, 2, sectionCount, sectionList)
            Case 1
                matWriter.SectionTitle = messages(3) + StringTable2.GetText(271949) + messages(titleIndex)
                ReportPrinter.AddSection(13, 3, sectionCount, sectionList)
            Case Else
                matWriter.SectionTitle = messages(5) + StringTable2.GetText(271949) + messages(titleIndex)
                ReportPrinter.AddSection(14, 5, sectionCount, sectionList)
        End Select
        matWriter.Dbl = printMode
        matWriter.NumHeaders = 1
        matWriter.BoldHeaders = 0
        matWriter.UnderlineHeaders = 0
        matWriter.NumColumns = displayCount
        matWriter.MaxRows = ReportSettings.LayoutSettings.MaxCount - 10
        matWriter.MaxColumns = 6
        matWriter.LabelRuler = rulers(1)
        matWriter.DataRuler = rulers(2)
        If dataRecords(6).Value(0) = 0 Or reportType > 1 Then
            ReportSettings.LayoutSettings.ReportStyle = 4 + displayCount
            For paramIndex = 1 To 6
                matWriter.ColFormat(paramIndex) = StringTable2.GetText(802553)
            Next paramIndex
            matWriter.MatFormat = 0
            matWriter.NumRows = displayCount
            Select Case reportType
                Case 0
                    matWriter.Footer1 = messages(15) + Format(cronbachAlpha, StringTable2.GetText(854344)) + messages(16) + Format(standardizedAlpha, StringTable2.GetText(854379))
                    MatrixPrinter.PrintMatrixTable(0, matWriter, pearsonMatrix, varLabels, varLabels, varLabels, reportWriter)
                    matWriter.Footer1 = ""
                Case 1
                    MatrixPrinter.PrintMatrixTable(0, matWriter, spearmanMatrix, varLabels, varLabels, varLabels, reportWriter)
                Case Else
                    ' The difference is computed over the upper triangle of displayed variables
                    ' only and overwrites pearsonMatrix.
                    For varA = 1 To displayCount
                        For varB = varA To displayCount
                            MatrixPrinter.ComputeBlockPosition(varA, varB, diagRow, diagCol)
                            pearsonMatrix(diagRow, diagCol) = pearsonMatrix(diagRow, diagCol) - spearmanMatrix(diagRow, diagCol)
                        Next varB
                    Next varA
                    MatrixPrinter.PrintMatrixTable(0, matWriter, pearsonMatrix, varLabels, varLabels, varLabels, reportWriter)
            End Select
            Exit Sub
        End If
        ' The detailed table needs three print rows per variable, so the style and row count are
        ' tripled.
        ReportSettings.LayoutSettings.ReportStyle = 4 + displayCount * 3
        For paramIndex = 1 To 6
            matWriter.ColFormat(paramIndex) = StringTable2.GetText(802553)
        Next paramIndex
        matWriter.MatFormat = 1
        matWriter.NumRows = displayCount * 3
        ReDim reportMatrix(3 * displayCount, displayCount)
        ReDim rowLabels(3 * displayCount)
        For varA = 1 To displayCount
            ' Variable varA's block starts at row 3·(varA−1)+1. For example, variable 2 occupies
            ' rows 4, 5 and 6, and only the first row carries its label.
            obsIndex = (varA - 1) * 3 + 1
            rowLabels(obsIndex) = varLabels(varA)
            For varB = 1 To displayCount
                MatrixPrinter.ComputeBlockPosition(varA, varB, diagRow, diagCol)
                If reportType = 0 Then
                    basisMatrix = pearsonMatrix(diagRow, diagCol)
                Else
                    basisMatrix = spearmanMatrix(diagRow, diagCol)
                End If
                ' Each control variable costs one degree of freedom. Example: 20 rows and 1
                ' control give df = 20 − 2 − 1 = 17.
                degreesFreedom = validCount2(diagRow, diagCol) - 2.0 - partialCount
                If degreesFreedom < 1 Then
                    pValue = 1
                ElseIf Math.Abs(basisMatrix) < 0.999999 Then
                    tValue = Math.Abs(basisMatrix * Math.Sqrt(degreesFreedom / (1 - basisMatrix * basisMatrix)))
                    pValue = (1 - MathHelper2.TDistribution(tValue, degreesFreedom)) * 2
                Else
                    pValue = 0
                End If
                reportMatrix(obsIndex, varB) = basisMatrix
                reportMatrix(obsIndex + 1, varB) = pValue
                reportMatrix(obsIndex + 2, varB) = validCount2(diagRow, diagCol)
            Next varB
        Next varA
        If reportType = 0 Then
            matWriter.Footer1 = messages(15) + Format(cronbachAlpha, StringTable2.GetText(854344)) + messages(16) + Format(standardizedAlpha, StringTable2.GetText(854379))
        End If
        MatrixPrinter.PrintMatrixTable(0, matWriter, reportMatrix, rowLabels, varLabels, varLabels, reportWriter)
        ' The footer is cleared so that later sections printed with this writer do not repeat the
        ' alpha line.
        matWriter.Footer1 = ""
    End Sub

    ''' <summary>
    ''' Both rulers share the same seven stop positions; they differ only in the trailing per-stop
    ''' values, which are all 0 for the label ruler.
    ''' </summary>
    Private Sub SetRulers()
        ReportPrinter.SetTabStops(rulers(1), 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 0, 0, 0, 0, 0, 0)
        ReportPrinter.SetTabStops(rulers(2), 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 3, 3, 3, 3, 3, 3)
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Kept in fields because every later step reads its options from these records and writes
        ' progress notes to this panel.
        dataRecords = Records
        panel = Frm
        ' Loads the message texts for this procedure code; the steps index into them for titles,
        ' notes and footers.
        LookupTables.RouteByCode(ProcIdNum, messages)
        ' SetRulers fills stops 1 and 2; nothing else sizes the array.
        ReDim rulers(2)
        SetRulers()
        ' The report prints the matrices, so they are computed first: Pearson, then Spearman,
        ' whose counts replace Pearson's (see ComputeSpearman).
        ComputePearson()
        ComputeSpearman()
        WriteReport()
    End Sub
End Class
End Namespace
