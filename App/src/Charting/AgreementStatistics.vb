' Computes test statistics for count tables: a two-group rank-score statistic with a correction
' for ties, a linear trend test across ordered levels, Yates chi-square and exact tail
' probabilities for a 2×2 table, and weighted kappa agreement for a square table. The first two
' routines read a counts array in which row 0 and column 0 hold totals, rows 1 and 2 hold the two
' groups and columns 1 to levelCount hold the levels. Each routine writes into a structure passed
' by reference. The normal-based results come from MathHelper2.NormalCdf. Kappa fields that are
' never reached keep the sentinel -1.7E+308, so callers must test for that value.
Namespace Charting
Partial Module AgreementStatistics

    ''' <summary>
    ''' Needs counts(0,0) as the grand total, counts(1,0) and counts(2,0) as the group totals, and
    ''' counts(0,j), counts(1,j) and counts(2,j) as level j's total and group counts. The routine
    ''' overwrites every field of result it touches.
    ''' </summary>
    Public Sub ComputeScoreStatistic(ByRef levelCount As Integer, ByRef counts As Double(,), ByRef result As ScoreStatistics)

        Dim lowerSum As Double
        Dim upperSum As Double = 0
        Dim total As Double
        Dim firstValue As Double
        Dim secondValue As Double
        Dim outer As Integer
        Dim inner As Integer

        lowerSum = 0

        ' For every pair of levels i<j, lowerSum gathers group-1-at-i times group-2-at-j and
        ' upperSum the reverse. Example with two levels, group 1 counts (3,1) and group 2 counts
        ' (1,3): lowerSum=3·3=9, upperSum=1·1=1, so the statistic is 8. With levelCount below 2
        ' the loop is skipped and the statistic is 0.
        For outer = 1 To levelCount - 1
            firstValue = counts(1, outer)
            secondValue = counts(2, outer)
            For inner = outer + 1 To levelCount
                lowerSum += counts(2, inner) * firstValue
                upperSum += counts(1, inner) * secondValue
            Next inner
        Next outer

        result.Statistic = lowerSum - upperSum

        '   Variance with correction for ties
        result.Variance = 0
        total = counts(0, 0)

        ' Accumulates the sum of t³/N over the level totals t. In the example each t is 4 and N is
        ' 8, so the sum is (64+64)/8=16.
        For outer = 1 To levelCount
            firstValue = counts(0, outer)
            result.Variance = result.Variance + firstValue * firstValue / total * firstValue
        Next outer

        firstValue = counts(1, 0)
        secondValue = counts(2, 0)
        ' Equals n1·n2·(N³−Σt³)/(3N(N−1)). For the example this is 4·4/7·(64−16)/3 = 256/7 ≈ 36.6,
        ' which gives a standard error of about 6.05 and Z ≈ 1.32.
        result.Variance = firstValue * secondValue / (total - 1) * (total * total - result.Variance) / 3

        ' A variance that is zero or not a number fails this test, so the standard error falls to
        ' 0, Z becomes 0 and both one-sided probabilities become NormalCdf(0).
        If result.Variance > 0 Then
            result.StandardError = Math.Sqrt(result.Variance)
        Else
            result.StandardError = 0
        End If

        If result.StandardError > 0 Then
            result.ZValue = result.Statistic / result.StandardError
        Else
            result.ZValue = 0
        End If

        result.LowerProbability = MathHelper2.NormalCdf(result.ZValue)
        result.UpperProbability = 1 - result.LowerProbability

        ' Doubles the tail on the side Z points to. This value is not capped at 1, unlike the
        ' trend routine.
        If result.ZValue >= 0 Then
            result.TwoSidedProbability = 2 * result.UpperProbability
        Else
            result.TwoSidedProbability = 2 * result.LowerProbability
        End If

    End Sub

    ''' <summary>
    ''' Scores the levels, then forms the trend statistic Σ group2_i·(s_i − mean) with variance
    ''' p(1−p)·Σ n_i·(s_i − mean)², where p is the share of group 2. Statistic and Variance are
    ''' added to rather than reset, so the caller's result must start with both at zero.
    ''' </summary>
    Public Sub ComputeTrendStatistic(ByVal levelCount As Integer, ByVal levelNames() As String, ByVal counts As Double(,), ByRef result As ScoreStatistics, ByVal continuityCorrection As Boolean)

        Dim isOrdered As Boolean
        Dim total As Double
        Dim proportion As Double
        Dim complement As Double
        Dim scores(levelCount) As Double
        Dim mean As Double
        Dim position As Integer
        Dim level As Integer
        Dim sumIndex As Integer
        Dim termIndex As Integer
        Dim gapIndex As Integer

        '   Use the level names as scores when they are numeric and increasing
        isOrdered = True

        ' Level names act as scores only when every name is numeric and each one is strictly
        ' larger than the one before. For example, "10","20","30" gives scores 10, 20 and 30,
        ' while "10","5" stops the loop early.
        For position = 1 To levelCount
            If IsNumeric(levelNames(position)) Then
                scores(position) = CDbl(levelNames(position))
                If position > 1 Then
                    If scores(position) <= scores(position - 1) Then
                        isOrdered = False
                        Exit For
                    End If
                End If
            Else
                isOrdered = False
                Exit For
            End If
        Next position

        ' Any failure falls back to scores 1..levelCount. This also overwrites scores that were
        ' filled in before the loop stopped.
        If Not isOrdered Then
            For level = 1 To levelCount
                scores(level) = level
            Next level
        End If

        total = counts(0, 0)
        proportion = counts(2, 0) / total
        complement = 1 - proportion

        ' The mean score is weighted by level totals. Example: totals 2,3,5 with scores 1,2,3 and
        ' counts(0,0)=10 give (2+6+15)/10 = 2.3.
        For sumIndex = 1 To levelCount
            mean += counts(0, sumIndex) * scores(sumIndex)
        Next sumIndex

        mean /= total

        For termIndex = 1 To levelCount
            result.Statistic = result.Statistic + counts(2, termIndex) * (scores(termIndex) - mean)
            result.Variance = result.Variance + counts(0, termIndex) * (scores(termIndex) - mean) ^ 2
        Next termIndex

        ' Multiplies by p(1−p), taken from the group-2 share of the grand total.
        result.Variance = result.Variance * (proportion * complement)

        If result.Variance > 0 Then
            result.StandardError = Math.Sqrt(result.Variance)
        Else
            result.StandardError = 0
        End If

        '   Continuity correction of half the average distance between scores
        If continuityCorrection Then
            result.Correction = 0

            ' Averages the gaps between neighbouring scores. For scores 1,2,4 the gaps 1 and 2
            ' average 1.5, so the statistic moves 0.75 toward zero. The standard error above is
            ' already fixed and is not affected.
            For gapIndex = 1 To levelCount - 1
                result.Correction = result.Correction + (scores(gapIndex + 1) - scores(gapIndex))
            Next gapIndex

            result.Correction = result.Correction / (levelCount - 1)

            ' A statistic of exactly zero is left unchanged, so the correction can never push it
            ' past zero.
            If result.Statistic > 0 Then
                result.Statistic = result.Statistic - result.Correction / 2
            ElseIf result.Statistic < 0 Then
                result.Statistic = result.Statistic + result.Correction / 2
            End If
        End If

        If result.StandardError > 0 Then
            result.ZValue = result.Statistic / result.StandardError
        Else
            result.ZValue = 0
        End If

        result.LowerProbability = MathHelper2.NormalCdf(result.ZValue)
        result.UpperProbability = 1 - result.LowerProbability

        ' The side is chosen by the corrected statistic's sign, and the doubled tail is then
        ' capped at 1.
        If result.Statistic >= 0 Then
            result.TwoSidedProbability = 2 * result.UpperProbability
        Else
            result.TwoSidedProbability = 2 * result.LowerProbability
        End If

        result.TwoSidedProbability = Math.Min(result.TwoSidedProbability, 1)

    End Sub

    ''' <summary>
    ''' Sets ErrorCode 1 and skips everything else when any row or column total is zero or negative.
    ''' Otherwise it fills the Yates chi-square, phi, and exact lower-, upper- and two-tail
    ''' probabilities summed over every table that shares the observed margins.
    ''' </summary>
    Public Sub ComputeTwoByTwoTest(ByRef table As RowData.TableAnalysis)

        Dim priorB As Double = 0
        Dim priorC As Double = 0
        Dim observedDifference As Double
        Dim logProbability As Double
        Dim minimumA As Double
        Dim maximumA As Double
        Dim expectedA As Double
        Dim expectedB As Double
        Dim expectedC As Double
        Dim expectedD As Double
        Dim cellA As Double
        Dim cellB As Double
        Dim cellC As Double
        Dim cellD As Double
        Dim row1 As Double
        Dim row2 As Double
        Dim proportion1 As Double
        Dim proportion2 As Double
        Dim probability As Double
        Dim observedProbability As Double
        Dim logBinomial1 As Double = 0
        Dim logBinomial2 As Double = 0
        Dim logBinomial3 As Double = 0
        Dim firstPass As Integer

        Dim row1Total As Double = table.Cell11 + table.Cell12
        Dim row2Total As Double = table.Cell21 + table.Cell22
        Dim column1Total As Double = table.Cell11 + table.Cell21
        Dim column2Total As Double = table.Cell12 + table.Cell22
        Dim grandTotal As Double = row1Total + row2Total

        If row1Total <= 0 Or row2Total <= 0 Or column1Total <= 0 Or column2Total <= 0 Then
            table.ErrorCode = 1
        Else

            '   Expected counts under independence
            expectedA = row1Total / grandTotal * column1Total
            expectedD = row2Total / grandTotal * column2Total
            expectedB = row1Total / grandTotal * column2Total
            expectedC = row2Total / grandTotal * column1Total

            '   Chi-square with continuity correction
            If expectedA > 0 Then
                ' Each cell adds (|O−E|−0.5)²/E, and the sum is tested against the chi-square
                ' distribution with one degree of freedom.
                table.ChiSquare = (Math.Abs(table.Cell11 - expectedA) - 0.5) ^ 2 / expectedA
            Else
                table.ChiSquare = 0
            End If

            If expectedB > 0 Then
                table.ChiSquare = table.ChiSquare + (Math.Abs(table.Cell12 - expectedB) - 0.5) ^ 2 / expectedB
            End If

            If expectedC > 0 Then
                table.ChiSquare = table.ChiSquare + (Math.Abs(table.Cell21 - expectedC) - 0.5) ^ 2 / expectedC
            End If

            If expectedD > 0 Then
                table.ChiSquare = table.ChiSquare + (Math.Abs(table.Cell22 - expectedD) - 0.5) ^ 2 / expectedD
            End If

            table.ChiSquareProbability = 1 - MathHelper2.ChiSquareCdf(table.ChiSquare, 1)
            table.ErrorCode = 0

            '   Phi coefficient
            table.Phi = Math.Sqrt(row1Total) * Math.Sqrt(row2Total) * Math.Sqrt(column1Total) * Math.Sqrt(column2Total)
            ' Divides ad−bc by the square root of the product of the four margins.
            table.Phi = (table.Cell11 * table.Cell22 - table.Cell12 * table.Cell21) / table.Phi

            '   Probability of the observed table
            LogBinomialCoefficient(table.Cell11, table.Cell21, logBinomial1)
            LogBinomialCoefficient(table.Cell12, table.Cell22, logBinomial2)
            LogBinomialCoefficient(row1Total, row2Total, logBinomial3)
            AppHelpers.Tick()

            logProbability = logBinomial1 + logBinomial2 - logBinomial3
            observedProbability = Math.Exp(logProbability)

            proportion1 = table.Cell11 / row1Total
            proportion2 = table.Cell21 / row2Total
            observedDifference = proportion1 - proportion2

            ' Cell a ranges from max(0, r1+c1−N) to min(r1, c1). Example: r1=5, c1=6, N=10 gives a
            ' from 1 to 5.
            minimumA = row1Total + column1Total - grandTotal
            If minimumA < 0 Then
                minimumA = 0
            End If

            If row1Total < column1Total Then
                maximumA = row1Total
            Else
                maximumA = column1Total
            End If

            '   Exact probabilities over all tables with the same margins
            table.LowerTailProbability = 0
            table.UpperTailProbability = 0
            table.TwoTailProbability = 0
            ' -1 marks the first table, which needs a full log computation. Every later table is
            ' derived from the one before it.
            firstPass = -1
            logProbability = 0

            For cellA = minimumA To maximumA

                ' AppHelpers.Tick is called once per 100 values of cellA, and once before the
                ' loop.
                If cellA Mod 100 = 0 Then
                    AppHelpers.Tick()
                End If

                ' Fixing a fixes the other three cells from the margins, so row1 and row2 always
                ' equal the observed row totals.
                cellB = row1Total - cellA
                cellC = column1Total - cellA
                cellD = grandTotal - cellA - cellB - cellC
                row1 = cellA + cellB
                row2 = cellC + cellD

                table.Proportion1 = cellA / row1
                table.Proportion2 = cellC / row2
                table.ProportionDifference = table.Proportion1 - table.Proportion2

                If firstPass <> 0 Then
                    firstPass = 0
                    LogBinomialCoefficient(cellA, cellC, logBinomial1)
                    LogBinomialCoefficient(cellB, cellD, logBinomial2)
                    LogBinomialCoefficient(row1, row2, logBinomial3)
                    logProbability = logBinomial1 + logBinomial2 - logBinomial3
                Else
                    ' Stepping a up by one multiplies the probability by
                    ' priorB·priorC/(cellA·cellD). Here priorB and priorC are the previous table's
                    ' b and c, and cellA and cellD are already the new values. Zero factors are
                    ' skipped so that no log of zero is taken.
                    If priorB > 0 Then
                        logProbability += Math.Log(priorB)
                    End If
                    If priorC > 0 Then
                        logProbability += Math.Log(priorC)
                    End If
                    If cellA > 0 Then
                        logProbability -= Math.Log(cellA)
                    End If
                    If cellD > 0 Then
                        logProbability -= Math.Log(cellD)
                    End If
                End If

                probability = Math.Exp(logProbability)
                priorB = cellB
                priorC = cellC

                ' Ties with the observed difference count in both one-sided tails, so the lower
                ' and upper tails can add to more than 1.
                If MathHelper.SafeAdd(table.ProportionDifference, -observedDifference) <= 0 Then
                    table.LowerTailProbability = table.LowerTailProbability + probability
                End If

                If MathHelper.SafeAdd(table.ProportionDifference, -observedDifference) >= 0 Then
                    table.UpperTailProbability = table.UpperTailProbability + probability
                End If

                ' The observed probability was computed directly, while the loop reaches the same
                ' tables through the recurrence. The 1e-11 allowance keeps tables of equal
                ' probability from being dropped because of rounding.
                If probability <= observedProbability + 0.00000000001 Then
                    table.TwoTailProbability = table.TwoTailProbability + probability
                End If

            Next cellA

            ' The loop left the last enumerated table's proportions in these fields, so they are
            ' set back to the observed table's values.
            table.Proportion1 = table.Cell11 / row1Total
            table.Proportion2 = table.Cell21 / row2Total
            table.ProportionDifference = table.Proportion1 - table.Proportion2

        End If

    End Sub

#Region "Matching Agreement"

    ''' <summary>
    ''' Holds weighted kappa, its standard errors, confidence limits, test results and maximum-kappa
    ''' figures. All of them are filled by Evaluate.
    ''' </summary>
    Friend Structure AgreementResult

        '   Pooled Coefficients
        Public Kappa As Double 'Kappa
        Public KappaAlternative As Double 'Maximum Kappa
        Public KappaRatio As Double 'Kappa / Maximum Kappa
        Public StandardError As Double 'Standard Error

        '   Confidence Limits
        Public LowerBound As Double 'Kappa Lower Confidence Limit
        Public UpperBound As Double 'Kappa Upper Confidence Limit

        '   Test of Hypothesis
        Public ConditionalStandardError As Double 'Kappa Standard Error if marginals are fixed
        Public ZScore As Double 'Kappa Z
        Public PValue As Double 'One-Sided Probability
        Public CriticalValue As Double 'Two-Sided Probability

        ''' <summary>
        ''' Returns False for tables with fewer than two categories, tables that are not square, row
        ''' and column names that differ, or a zero total. In those cases every field keeps the
        ''' sentinel -1.7E+308. Arrays are read from index 1. A True result can still leave fields
        ''' at the sentinel when a variance is not positive.
        ''' </summary>
        Public Function Evaluate(ByVal rowCount As Integer, ByVal columnCount As Integer, ByVal counts As Double(,), ByVal rowNames() As String, ByVal columnNames() As String, ByVal confidence As Double, ByVal weightType As Weighting) As Boolean

            Dim total As Integer                  'Population size
            Dim rowProportions() As Double        'row marginal proportions
            Dim columnProportions() As Double     'column marginal proportions
            Dim observedAgreement As Double       'weighted proportion of agreement observed
            Dim expectedAgreement As Double       'weighted proportion of agreement expected under independence
            Dim varianceSum As Double
            Dim squaredTerm As Double
            Dim denominator As Double
            Dim variance As Double
            Dim weightedRows() As Double
            Dim weightedColumns() As Double
            Dim weights(,) As Double
            Dim category As Integer
            Dim countRow As Integer
            Dim countColumn As Integer
            Dim proportionRow As Integer
            Dim proportionColumn As Integer
            Dim weightRow As Integer
            Dim weightColumn As Integer
            Dim marginRow As Integer
            Dim marginColumn As Integer
            Dim agreementRow As Integer
            Dim agreementColumn As Integer
            Dim varianceRow As Integer
            Dim varianceColumn As Integer
            Dim conditionalRow As Integer
            Dim conditionalColumn As Integer
            Dim chanceAgreement As Double
            Dim maximumAgreement As Double

            Dim level As Integer

            '   Initialize matching agreement statistics
            Kappa = -1.7E+308
            StandardError = -1.7E+308
            ConditionalStandardError = -1.7E+308
            LowerBound = -1.7E+308
            UpperBound = -1.7E+308
            ZScore = -1.7E+308
            PValue = -1.7E+308
            CriticalValue = -1.7E+308
            KappaAlternative = -1.7E+308
            KappaRatio = -1.7E+308

            '   Check for errors
            If rowCount < 2 Or columnCount < 2 Then
                Return False
            ElseIf rowCount <> columnCount Then
                Return False
            End If

            '   Make sure categories are defined identically
            For category = 1 To rowCount
                If rowNames(category) <> columnNames(category) Then
                    Return False
                End If
            Next category

            '   Calculate population size
            total = 0
            For countRow = 1 To rowCount
                For countColumn = 1 To columnCount
                    ' The running total is converted to an Integer after each addition, so
                    ' fractional counts are rounded step by step.
                    total = CInt(total + counts(countRow, countColumn))
                Next countColumn
            Next countRow

            If total = 0 Then
                Return False
            End If

            '   Calculate table of proportions
            ReDim rowProportions(rowCount)
            ReDim columnProportions(columnCount)
            Dim proportions(,) As Double
            ReDim proportions(rowCount, columnCount)

            For proportionRow = 1 To rowCount
                For proportionColumn = 1 To columnCount
                    proportions(proportionRow, proportionColumn) = counts(proportionRow, proportionColumn) / total
                    rowProportions(proportionRow) = rowProportions(proportionRow) + proportions(proportionRow, proportionColumn)
                    columnProportions(proportionColumn) = columnProportions(proportionColumn) + proportions(proportionRow, proportionColumn)
                Next proportionColumn
            Next proportionRow

            ReDim weights(rowCount, columnCount)

            'Weights
            For weightRow = 1 To rowCount
                For weightColumn = 1 To columnCount
                    ' A weighting outside the three listed cases leaves every weight at zero.
                    Select Case weightType

                        Case Weighting.Unweighted 'Unweighted
                            If weightRow = weightColumn Then
                                weights(weightRow, weightColumn) = 1
                            Else
                                weights(weightRow, weightColumn) = 0
                            End If

                        Case Weighting.Linear 'Linear
                            ' With 3 categories, linear weights are 1, 0.5 and 0 for distances 0,
                            ' 1 and 2.
                            weights(weightRow, weightColumn) = 1 - Math.Abs(weightRow - weightColumn) / (rowCount - 1)

                        Case Weighting.Quadratic 'Quadratic
                            ' With 3 categories, quadratic weights are 1, 0.75 and 0 for distances
                            ' 0, 1 and 2.
                            weights(weightRow, weightColumn) = 1 - ((weightRow - weightColumn) ^ 2) / (rowCount - 1) ^ 2

                    End Select
                Next weightColumn
            Next weightRow

            'New margins 
            ReDim weightedRows(rowCount)
            ReDim weightedColumns(columnCount)

            ' weightedRows(i) is the column-share-weighted mean of row i's weights, and
            ' weightedColumns(j) is the row-share-weighted mean of column j's weights. Both feed
            ' the two variance sums.
            For marginRow = 1 To rowCount
                For marginColumn = 1 To columnCount
                    weightedRows(marginRow) = weightedRows(marginRow) + columnProportions(marginColumn) * weights(marginRow, marginColumn)
                    weightedColumns(marginColumn) = weightedColumns(marginColumn) + rowProportions(marginRow) * weights(marginRow, marginColumn)
                Next marginColumn
            Next marginRow


            '   Find observed and expected agreement
            observedAgreement = 0
            expectedAgreement = 0

            ' Observed agreement weights the cell proportions. Expected agreement weights the
            ' products of the marginal proportions.
            For agreementRow = 1 To rowCount
                For agreementColumn = 1 To columnCount
                    observedAgreement = observedAgreement + weights(agreementRow, agreementColumn) * proportions(agreementRow, agreementColumn)
                    expectedAgreement = expectedAgreement + weights(agreementRow, agreementColumn) * rowProportions(agreementRow) * columnProportions(agreementColumn)
                Next agreementColumn
            Next agreementRow


            '   Compute kappa coefficient
            If expectedAgreement <> 1 Then
                ' When expected agreement equals 1, this division is skipped and Kappa keeps the
                ' sentinel.
                Kappa = (observedAgreement - expectedAgreement) / (1 - expectedAgreement)
            End If

            varianceSum = 0
            squaredTerm = 0
            denominator = 0

            ' Sums p_ij·[w_ij − (w_i. + w_.j)(1−κ)]². After subtracting [κ − Pe(1−κ)]², this is
            ' divided by N(1−Pe)² to give the large-sample variance.
            For varianceRow = 1 To rowCount
                For varianceColumn = 1 To columnCount
                    varianceSum = varianceSum + proportions(varianceRow, varianceColumn) * ((weights(varianceRow, varianceColumn) - (weightedRows(varianceRow) + weightedColumns(varianceColumn)) * (1 - Kappa)) ^ 2)
                Next varianceColumn
            Next varianceRow

            squaredTerm = (Kappa - expectedAgreement * (1 - Kappa)) ^ 2
            denominator = (total * (1 - expectedAgreement) ^ 2)
            variance = MathHelper.SafeAdd(varianceSum, -squaredTerm) / denominator


            '   Compute standard error of kappa
            If variance > 0 Then
                StandardError = Math.Sqrt(variance)
                Dim alpha As Double

                ' Confidence is given in percent, so 95 gives alpha 0.05 and the normal quantile
                ' is taken at 0.025. The absolute value keeps the multiplier positive.
                alpha = 1 - confidence / 100.0#

                '   Compute the confidence limits of kappa 
                Me.LowerBound = MathHelper.Larger(Kappa - StandardError * Math.Abs(MathHelper2.InverseNormal(alpha / 2.0#)), -1.0#)
                ' The limits are bounded by -1 and 1 through MathHelper.Larger and
                ' MathHelper.Minimum.
                Me.UpperBound = MathHelper.Minimum(Kappa + StandardError * Math.Abs(MathHelper2.InverseNormal(alpha / 2.0#)), 1.0#)


                '   Compute the standard error if marginals are fixed
                '   and the test of hypothesis (Z)
                varianceSum = 0
                denominator = total * (1 - expectedAgreement) ^ 2

                ' Repeats the variance with the marginal products p_i.·p_.j in place of the cell
                ' proportions and with κ taken as 0. The result serves as the standard error for
                ' the Z test.
                For conditionalRow = 1 To rowCount
                    For conditionalColumn = 1 To columnCount
                        varianceSum = varianceSum + rowProportions(conditionalRow) * columnProportions(conditionalColumn) * ((weights(conditionalRow, conditionalColumn) - (weightedRows(conditionalRow) + weightedColumns(conditionalColumn))) ^ 2)
                    Next conditionalColumn
                Next conditionalRow

                squaredTerm = expectedAgreement ^ 2
                denominator = total * (1 - expectedAgreement) ^ 2

                If denominator > 0 Then

                    '   variance of kappa if marginals are fixed
                    variance = (varianceSum - squaredTerm) / denominator

                    '   standard error of kappa
                    ConditionalStandardError = Math.Sqrt(variance)

                    If ConditionalStandardError > 0 Then
                        ZScore = Kappa / ConditionalStandardError
                        ' PValue is the upper tail of Z. CriticalValue doubles it and caps it at
                        ' 1.
                        PValue = 1 - MathHelper2.NormalCdf(ZScore)
                        CriticalValue = MathHelper.Minimum(1.0#, 2.0# * PValue)

                        '   Compute Maximum Kappa and its ratio to Kappa
                        Select Case weightType

                            Case Weighting.Unweighted

                                chanceAgreement = 0
                                maximumAgreement = 0

                                ' Maximum agreement sums the smaller of each row and column share.
                                ' Example: rows 0.6,0.4 and columns 0.5,0.5 give Pe=0.5 and
                                ' maximum 0.9, so maximum kappa is (0.9−0.5)/(1−0.5)=0.8.
                                For level = 1 To rowCount
                                    chanceAgreement = chanceAgreement + rowProportions(level) * columnProportions(level)
                                    maximumAgreement = maximumAgreement + MathHelper.Minimum(rowProportions(level), columnProportions(level))
                                Next level

                                KappaAlternative = (maximumAgreement - chanceAgreement) / (1 - chanceAgreement)

                                If KappaAlternative <> 0 Then

                                    KappaRatio = Kappa / KappaAlternative

                                End If

                            ' Maximum kappa is only computed without weights, so these schemes get
                            ' the sentinel.
                            Case Weighting.Linear, _
                                Weighting.Quadratic

                                'Maximum Kappa
                                KappaAlternative = -1.7E+308
                                'Kappa / Maximum Kappa
                                KappaRatio = -1.7E+308

                                Exit Select

                        End Select

                        Return True

                    End If

                End If

            End If

            ' Also reached when a variance is not positive, so True alone does not mean every
            ' field was computed.
            Return True

        End Function

    End Structure

#End Region

End Module
End Namespace
