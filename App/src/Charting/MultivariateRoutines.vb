' Estimates means and a covariance or correlation matrix from data rows, optionally over several
' passes that fill missing values by regression and reweight rows for robustness, then extracts
' and rotates factors or components from that matrix. RunMainAnalysis drives the estimation: it
' may first order usable rows by missing-value pattern, then calls ProcessIterationStep once per
' pass. Each pass imputes, weights and accumulates every row from the previous pass's means and
' cross-products. The remaining routines scale the matrix, eigen-decompose it, choose a component
' count, form and rotate loadings, and derive score coefficients and exported values. All of them
' share the AnalysisState record, whose counts, flags and mode fields carry settings and results
' between calls, so the state one routine leaves is often a precondition of the next.
Namespace Charting
    Partial Module MultivariateRoutines

        ''' <summary>
        ''' Collects usable rows into rot_series_order and numbers them by which columns are
        ''' missing, so later passes can visit rows with the same pattern together and reuse one
        ''' sweep per pattern. Each column gets a random weight, and a row's key is the sum of the
        ''' weights of its missing columns. Complete rows key 0, rows missing the same set get
        ''' identical sums, and different sets almost surely differ. Sets error_return to 1 when
        ''' fewer usable rows than variables remain.
        ''' </summary>
        Public Sub GroupRowsByMissingPattern(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef rot_order() As Integer, ByRef rot_series() As Integer, ByRef rot_series_order() As Context.DataRecord, ByRef rowOrderByLabel() As Object, ByRef rowvars() As ValueModule.ValueType, ByRef FMain As BRAVATRO.PanelFrm)
            error_return = 0
            ' Makes later passes read the stored row list instead of the data base;
            ' RunMainAnalysis sets this to 0 just before calling here.
            CA.correlation_mode = 1

            Dim series_row As Integer
            Dim xrow() As Double
            Dim col_value_prev As Double
            Dim j, i As Integer
            Dim colsum(CA.n_data_rows_use_in_order) As Double
            ReDim xrow(CA.icol_var)
            Dim col_value As Double
            Dim k As Integer

            ' Weights are drawn once, so every row uses the same ones, and equal missing sets give
            ' bit-identical sums because they are added in the same column order.
            For k = 1 To CA.icol_var
                xrow(k) = RandomSource.NextDouble()
            Next k
            ReDim rowOrderByLabel(CA.max_vars)
            CA.max_series_order_values = 0

            For j = CA.n_first_row_to_use_from_data_base To CA.n_data_rows_use_in_order
                If j Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    With FMain
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(j))
                    End With
                End If

                If ConditionChecker.TryAdvance(j) Then
                    ExportHelpers.ApplyRowValues(j, CA.icol_var, rowvars, rowOrderByLabel, CA.n_missing_skip_row)
                    ' A row is dropped when every column is missing, or when it has any missing
                    ' value while skipmiss is 0, since then nothing will fill it.
                    If (CA.n_missing_skip_row = CA.icol_var) Or ((CA.n_missing_skip_row > 0) And (CA.skipmiss = 0)) Then
                        Continue For
                    End If
                    CA.max_series_order_values += 1
                    rot_series_order(CA.max_series_order_values).obsIndex = j
                    col_value = 0.0#

                    ' Example with column weights 0.2, 0.7 and 0.4: a row missing columns 1 and 3
                    ' keys 0.6, and a complete row keys 0.
                    If CA.n_missing_skip_row = 0 Then
                        colsum(CA.max_series_order_values) = 0.0#
                    Else
                        ' sum the random values of the missing columns
                        For k = 1 To CA.icol_var
                            If rowvars(k).IsMissing Then
                                col_value += xrow(k)
                            End If
                        Next k
                        colsum(CA.max_series_order_values) = col_value
                    End If
                End If
            Next j
            ReDim xrow(1)

            ' Fewer rows than variables cannot give a full-rank covariance matrix; RunMainAnalysis
            ' returns at once on this error.
            If CA.max_series_order_values < CA.icol_var Then
                error_return = 1
                Exit Sub
            End If

            ' Trims the arrays to the rows actually kept, so the sort sees only real keys.
            ReDim Preserve rot_series_order(CA.max_series_order_values)
            ReDim Preserve colsum(CA.max_series_order_values)
            ReDim rot_order(CA.max_series_order_values)
            ' rot_order receives the indices of colsum in sorted key order, which places rows with
            ' equal keys next to each other.
            RankUtilities.SortIndices2(CA.max_series_order_values, colsum, rot_order)
            ReDim rot_series(CA.max_series_order_values)

            series_row = 0
            ' Starting below any possible key forces the first sorted row to open a new series.
            col_value_prev = -2.0#
            For i = 1 To CA.max_series_order_values
                j = rot_order(i)
                ' series_row counts the distinct keys met so far in sorted order; each change of
                ' key starts a new series.
                If col_value_prev <> colsum(j) Then
                    series_row += 1
                    col_value_prev = colsum(j)
                End If

                ' Complete rows (key 0) all get series 0 because CInt of 0 is 0, while rows with
                ' missing values get their running series number, indexed by record position j
                ' rather than by sorted position i.
                If col_value_prev > 0.0# Then
                    rot_series(j) = series_row
                Else
                    rot_series(j) = CInt(colsum(j))
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Exports either loadings (mode 2) or per-row component scores (any other mode) through
        ''' StoreResultValue, with flag 2 or 1 telling which. counts(2) limits how many variables'
        ''' loadings are sent, and counts(1) limits how many components are scored. Each limit is
        ''' capped at the number of variables or factors, and a limit of 0 exports nothing.
        ''' </summary>
        Public Sub StoreLoadingsOrScores(ByRef CA As TestResultTypes.AnalysisState, ByRef mode As Integer, ByRef loadings(,) As Double, ByRef counts() As Integer, ByRef positions(,) As Integer, ByRef records() As Context.DataRecord, ByRef means() As Double, ByRef stddevs() As Double, ByRef scoreCoefs(,) As Double, ByRef xrow() As Double, ByRef rowData() As Object, ByRef rowvars() As ValueModule.ValueType)
            Dim col, row, limit, k As Integer
            Dim score As Double
            Dim value As Double
            Dim flag As Integer

            If mode = 2 Then
                limit = counts(2)
                If limit = 0 Then
                    Exit Sub
                End If
                If limit > CA.icol_var Then
                    limit = CA.icol_var
                End If
                For row = 1 To limit
                    For col = 1 To CA.n_factors
                        value = loadings(row, col)
                        flag = 2
                        ExportHelpers.StoreResultValue(value, flag, col, row, counts, positions)
                    Next col
                Next row
            Else
                limit = counts(1)
                If limit = 0 Then
                    Exit Sub
                End If
                If limit > CA.n_factors Then
                    limit = CA.n_factors
                End If
                ' Each stored record's data row is reloaded by obsIndex, and scores are stored
                ' against that original index so they line up with the data base. Records whose
                ' own n_missing_skip_row is 1 or -1 are passed over, and rows still missing any
                ' value after loading get no score.
                For row = 1 To CA.max_series_order_values
                    If Math.Abs(records(row).n_missing_skip_row) <> 1 Then
                        ExportHelpers.ApplyRowValues(records(row).obsIndex, CA.icol_var, rowvars, rowData, CA.n_missing_skip_row)
                        If CA.n_missing_skip_row = 0 Then
                            For k = 1 To CA.icol_var
                                ' xrow must already be sized to at least icol_var by the caller.
                                xrow(k) = CDbl(rowData(rowvars(k).VarNo))
                            Next k
                            For col = 1 To limit
                                score = ComputeComponentScore(CA, col, xrow, means, stddevs, scoreCoefs)
                                value = score
                                flag = 1
                                ExportHelpers.StoreResultValue(value, flag, col, records(row).obsIndex, counts, positions)
                            Next col
                        End If
                    End If
                Next row
            End If
        End Sub

        ''' <summary>
        ''' Divides the cross-product matrix by n_count_used - 1 to get covariances, then sweeps it
        ''' on every variable the current row has observed. Afterwards the column of a missing
        ''' variable holds, in its observed rows, the regression coefficients of that variable on
        ''' the observed ones. The missing-by-missing block holds residual covariances, and the
        ''' observed-by-observed block holds the negated inverse covariance. The result depends on
        ''' which rowvars are missing, so it stays valid only for rows with the same pattern.
        ''' </summary>
        Public Sub InvertSymmetricMatrix(ByRef CA As TestResultTypes.AnalysisState, ByRef inverse(,) As Double, ByRef source(,) As Double, ByRef rowvars() As ValueModule.ValueType)
            Dim pivot As Double
            Dim m, n, o, r As Integer
            ' n_count_used is the row count of the pass that built source, which keeps this
            ' divisor matched to the matrix being swept.
            Dim divisor As Double = CA.n_count_used - 1.0#
            Dim row, col As Integer

            For row = 1 To CA.icol_var
                For col = 1 To CA.icol_var
                    inverse(row, col) = source(row, col) / divisor
                Next col
            Next row

            For o = 1 To CA.icol_var
                If Not rowvars(o).IsMissing Then
                    ' Pivots at or below the tolerance are not swept; that variable's row and
                    ' column are zeroed instead, so it adds nothing to any regression.
                    If Math.Abs(inverse(o, o)) > ReportSettings.Tolerance Then
                        pivot = inverse(o, o)
                        ' Sweep step: the pivot becomes -1/pivot, its row and column are divided
                        ' by it, and every other entry loses the product of its pivot-row and
                        ' pivot-column entries over the pivot. Example: covariance [[4,2],[2,3]]
                        ' swept on variable 1 gives (1,1) = -0.25, (2,1) = 0.5, the slope of
                        ' variable 2 on variable 1, and (2,2) = 3 - 2*2/4 = 2, the residual
                        ' variance.
                        inverse(o, o) = -1.0# / inverse(o, o)
                        For n = 1 To CA.icol_var
                            If n <> o Then
                                inverse(n, o) = inverse(n, o) / pivot
                                inverse(o, n) = inverse(n, o)
                            End If
                        Next n
                        For n = 1 To CA.icol_var
                            If n <> o Then
                                For r = 1 To CA.icol_var
                                    If r <> o Then
                                        ' Both inverse(n,o) and inverse(o,r) were already divided
                                        ' by the pivot, so multiplying by pivot once leaves the
                                        ' single division the sweep needs.
                                        inverse(n, r) = inverse(n, r) - inverse(n, o) * inverse(o, r) * pivot
                                    End If
                                Next r
                            End If
                        Next n
                    Else
                        For m = 1 To CA.icol_var
                            inverse(m, o) = 0.0#
                            inverse(o, m) = 0.0#
                        Next m
                    End If
                End If
            Next o
        End Sub

        ''' <summary>
        ''' Rotates the first n_factors columns of loadings by plane rotations of factor pairs until
        ''' the variance-of-squared-loadings criterion settles. Rows are normalised to unit length
        ''' during rotation and scaled back afterwards (Kaiser normalisation). communalities
        ''' receives each variable's sum of squared loadings, which rotation does not change.
        ''' </summary>
        Public Sub DiagonalizeByRotations(ByRef CA As TestResultTypes.AnalysisState, ByRef loadings(,) As Double, ByRef communalities() As Double)
            Dim sumU, scaled, sumV, sumW, rowScale, cosQ, cosH, ratio, sumZ, sq As Double
            Dim lastFactor As Integer = CA.n_factors - 1
            Dim nextFactor, stableCount As Integer
            Dim iteration As Integer = -1
            stableCount = 0
            Dim tolerance, sumSq, sumFourth, sinQ, rowNorm, total, criterion, previous, u, v As Double
            Dim i, j, k As Integer
            Dim a, numer, denom, magnitude, b As Double

            ' Dividing each row by its length makes every variable weigh equally in the criterion.
            For i = 1 To CA.icol_var
                total = 0.0#
                For j = 1 To CA.n_factors
                    total += loadings(i, j) * loadings(i, j)
                Next j
                communalities(i) = total
                rowNorm = Math.Sqrt(total)
                For j = 1 To CA.n_factors
                    loadings(i, j) = loadings(i, j) / rowNorm
                Next j
            Next i

            Do
                AppHelpers.Tick()
                criterion = 0.0#
                For i = 1 To CA.n_factors
                    sumSq = 0.0#
                    sumFourth = 0.0#
                    For j = 1 To CA.icol_var
                        sq = loadings(j, i) * loadings(j, i)
                        sumSq += sq
                        sumFourth += sq * sq
                    Next j
                    ' Per factor, the variance across variables of the squared loadings, (p*Σl⁴ -
                    ' (Σl²)²)/p² with p = icol_var, summed over factors.
                    criterion += (CA.icol_var * sumFourth - sumSq * sumSq) / (CA.icol_var * CA.icol_var)
                Next i

                ' The first pass only records a baseline. The loop ends once the change from the
                ' previous pass is within tolerance on five passes; stableCount is never reset, so
                ' those passes need not be consecutive, and there is no other exit.
                If iteration >= 0 Then
                    If CA.factor_method = 0 Then
                        tolerance = 0.0000001
                    Else
                        tolerance = 0.000001
                    End If
                    If Math.Abs(criterion - previous) <= tolerance Then
                        stableCount += 1
                        If stableCount >= 5 Then
                            Exit Do
                        End If
                    End If
                End If
                iteration += 1
                previous = criterion

                For i = 1 To lastFactor
                    nextFactor = i + 1
                    For j = nextFactor To CA.n_factors
                        sumU = 0.0#
                        sumV = 0.0#
                        sumW = 0.0#
                        sumZ = 0.0#
                        For k = 1 To CA.icol_var
                            a = loadings(k, i)
                            b = loadings(k, j)
                            ' For a point (a,b), u = a²-b² and v = 2ab are the cosine and sine
                            ' parts of the doubled angle; sumW and sumZ apply the same step again
                            ' for the quadrupled angle.
                            u = (a + b) * (a - b)
                            v = 2.0# * a * b
                            sumU += u
                            sumV += v
                            sumW += (u + v) * (u - v)
                            sumZ += 2.0# * u * v
                        Next k

                        ' rotation_method 1 subtracts the column-mean terms, giving the varimax
                        ' angle, while other positive methods use the raw sums; numer and denom
                        ' then satisfy tan(4θ) = numer/denom.
                        If CA.rotation_method = 1 Then
                            numer = sumZ - 2.0# * sumU * sumV / CA.icol_var
                            denom = sumW - (sumU * sumU - sumV * sumV) / CA.icol_var
                        Else
                            numer = sumZ
                            denom = sumW
                        End If

                        magnitude = Math.Sqrt(numer * numer + denom * denom)
                        ' From cos(4θ) = denom/magnitude, two half-angle steps give cos(2θ) and
                        ' then cos θ. Example: numer 1 and denom 0 give ratio 0, cosH ≈ 0.7071,
                        ' cosQ ≈ 0.9239 and sinQ ≈ 0.3827, a 22.5 degree turn. numer 0 with a
                        ' positive denom gives sinQ 0 and no rotation, and pairs whose magnitude
                        ' or sine is 0.001 or less are left unchanged.
                        If magnitude > 0.001 Then
                            ratio = denom / magnitude
                            cosH = Math.Sqrt((1.0# + ratio) / 2.0#)
                            cosQ = Math.Sqrt((1.0# + cosH) / 2.0#)
                            sinQ = Math.Sqrt(1.0# - cosQ * cosQ)
                            If sinQ > 0.001 Then
                                ' The square roots lose the sign of the angle, so it is restored
                                ' from the sign of numer.
                                If numer < 0.0# Then
                                    sinQ = -sinQ
                                End If
                                For k = 1 To CA.icol_var
                                    a = loadings(k, i)
                                    b = loadings(k, j)
                                    loadings(k, i) = a * cosQ + b * sinQ
                                    loadings(k, j) = b * cosQ - a * sinQ
                                Next k
                            End If
                        End If
                    Next j
                Next i
            Loop

            ' Undoes the normalisation by multiplying each row by the square root of its
            ' communality.
            For i = 1 To CA.icol_var
                total = 0.0#
                rowScale = Math.Sqrt(communalities(i))
                For j = 1 To CA.n_factors
                    scaled = loadings(i, j) * rowScale
                    total += scaled * scaled
                    loadings(i, j) = scaled
                Next j
            Next i
        End Sub

        ''' <summary>
        ''' Gives one row a robustness weight from its distance to the previous means. Because
        ''' inverse is swept on the row's observed variables, its observed block is the negated
        ''' inverse covariance, and the subtraction yields the squared Mahalanobis distance d. The
        ''' weight is (weight_df + q)/(weight_df + d) for q observed variables. Example: weight_df
        ''' 4, q 3 and d 7 give 7/11 ≈ 0.64, while a row at the mean gets 7/4 = 1.75. Each weight is
        ''' added to weight_sum for the rescaling in ProcessIterationStep.
        ''' </summary>
        Public Sub ComputeRelativeWeight(ByRef CA As TestResultTypes.AnalysisState, ByRef rowIndex As Integer, ByRef xrow() As Double, ByRef means() As Double, ByRef inverse(,) As Double, ByRef records() As Context.DataRecord, ByRef rowvars() As ValueModule.ValueType)
            Dim distance As Double = 0.0#
            Dim r, x As Integer
            Dim deviation As Double

            CA.n_nonmissing = 0
            For r = 1 To CA.icol_var
                If Not rowvars(r).IsMissing Then
                    CA.n_nonmissing += 1
                    deviation = xrow(r) - means(r)
                    For x = 1 To CA.icol_var
                        If Not rowvars(x).IsMissing Then
                            distance -= inverse(r, x) * (xrow(x) - means(x)) * deviation
                        End If
                    Next x
                End If
            Next r

            ' A row with nothing observed gets weight 0 and adds nothing to weight_sum.
            If CA.n_nonmissing > 0 Then
                records(rowIndex).weight = (CA.weight_df + CA.n_nonmissing) / (CA.weight_df + distance)
                CA.weight_sum = CA.weight_sum + records(rowIndex).weight
            Else
                records(rowIndex).weight = 0.0#
                distance = 0.0#
            End If
        End Sub

        ''' <summary>
        ''' Adds one row, with weight CA.weight, to running weighted means and centred
        ''' cross-products by a one-pass update, so no second pass over the data is needed. Rows
        ''' with n_missing_skip_row equal to 1 are skipped, which on pass 0 means every row with a
        ''' missing value.
        ''' </summary>
        Public Sub AccumulateWeightedStatistics(ByRef CA As TestResultTypes.AnalysisState, ByRef xrow() As Double, ByRef means() As Double, ByRef sscp(,) As Double, ByRef inverse(,) As Double, ByRef rowvars() As ValueModule.ValueType)
            Dim spread, change As Double
            Dim r, x As Integer
            Dim value As Double

            If CA.n_missing_skip_row <> 1 Then
                CA.n_count = CA.n_count + 1.0#
                CA.sum_weights = CA.sum_weights + CA.weight
                For r = 1 To CA.icol_var
                    value = xrow(r)
                    ' On imputing passes with skipmiss 2, each pair of distinct missing variables
                    ' also gets the weighted residual covariance from the swept matrix, which the
                    ' filled-in values alone lack.
                    If CA.iteration > 0 And CA.skipmiss = 2 AndAlso rowvars(r).IsMissing Then
                        For x = 1 To CA.icol_var
                            If Not (r = x) And rowvars(x).IsMissing Then
                                sscp(r, x) = sscp(r, x) + CA.weight * inverse(r, x)
                            End If
                        Next x
                    End If

                    ' W = sum_weights already includes this row: the mean moves by w*(x-mean)/W,
                    ' and the cross-product grows by (W-w)*w/W times the product of deviations
                    ' from the old means. Example with unit weights and values 2 then 4: the
                    ' second row moves the mean from 2 to 3 and adds 1*1*2 = 2, giving variance
                    ' 2/(2-1) = 2.
                    If CA.n_count > 1.0# Then
                        change = CA.weight * (value - means(r)) / CA.sum_weights
                        spread = (CA.sum_weights - CA.weight) * change
                        ' The inner loop starts at r, and means(r) changes only after it, so every
                        ' deviation here is still taken from the old means of columns r and
                        ' beyond.
                        For x = r To CA.icol_var
                            sscp(x, r) = sscp(x, r) + spread * (xrow(x) - means(x))
                            sscp(r, x) = sscp(x, r)
                        Next x
                    Else
                        change = CA.weight * (value - means(r)) / CA.sum_weights
                    End If
                    means(r) = means(r) + change
                Next r
            End If
        End Sub

        ''' <summary>
        ''' Eigen-decomposes corr, keeps a copy of the eigenvectors in vectorsCopy, and derives
        ''' eigen_sum, log_determinant and positive_definite from the eigenvalues. With
        ''' factor_method 1, the diagonal of corr is first replaced by 1 minus each communality.
        ''' error_return gives the index of the first clearly negative eigenvalue under
        ''' factor_method 0, or -1 when the eigenvalues sum to zero. SelectComponentCount relies on
        ''' the eigen_sum set here.
        ''' </summary>
        Public Sub InitializeModelMatrices(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef communalities() As Double, ByRef work() As Double, ByRef corr(,) As Double, ByRef eigenvectors(,) As Double, ByRef eigenvalues() As Double, ByRef vectorsCopy(,) As Double)
            error_return = 0
            ReDim eigenvectors(CA.icol_var, CA.icol_var)
            ReDim eigenvalues(CA.icol_var)
            ReDim work(CA.icol_var)
            ReDim vectorsCopy(CA.icol_var, CA.icol_var)
            Dim r, x As Integer

            If CA.factor_method = 1 Then
                For r = 1 To CA.icol_var
                    corr(r, r) = 1.0# - communalities(r)
                Next r
            End If

            MatrixPrinter.EigenDecompose(CA.icol_var, 1, corr, eigenvalues, eigenvectors)

            For r = 1 To CA.icol_var
                For x = 1 To CA.icol_var
                    vectorsCopy(r, x) = eigenvectors(r, x)
                Next x
            Next r

            CA.positive_definite = 1
            CA.log_determinant = 0.0#
            CA.eigen_sum = 0.0#
            AppHelpers.Tick()

            For r = 1 To CA.icol_var
                ' Under factor_method 0, an eigenvalue below the tolerance but tiny in magnitude
                ' is treated as rounding and set to 0, while one negative beyond the tolerance
                ' stops the routine with its index.
                If CA.factor_method = 0 AndAlso eigenvalues(r) < ReportSettings.Tolerance Then
                    If Math.Abs(eigenvalues(r)) < ReportSettings.Tolerance Then
                        eigenvalues(r) = 0.0#
                    Else
                        error_return = r
                        Exit Sub
                    End If
                End If
                CA.eigen_sum = CA.eigen_sum + eigenvalues(r)
                ' log_determinant sums logs of positive eigenvalues only; any eigenvalue at or
                ' below 0 clears positive_definite, and its term is then left out of the sum.
                If eigenvalues(r) > 0.0# Then
                    CA.log_determinant = CA.log_determinant + Math.Log(eigenvalues(r))
                Else
                    CA.positive_definite = 0
                End If
            Next r

            If CA.eigen_sum = 0.0# Then
                error_return = -1
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Fills one slot of xrow: with skipmiss 0 it uses the mean, and otherwise it predicts a
        ''' missing value by regression on the row's observed variables, using coefficients from the
        ''' swept matrix. The sweep is done once and reused while inverse_ready stays 1;
        ''' ProcessIterationStep clears that flag whenever the missing pattern may change.
        ''' </summary>
        Public Sub ImputeMissingValue(ByRef CA As TestResultTypes.AnalysisState, ByRef index As Integer, ByRef xrow() As Double, ByRef means() As Double, ByRef inverse(,) As Double, ByRef sscp(,) As Double, ByRef rowvars() As ValueModule.ValueType)
            Dim estimate, coef As Double
            Dim k As Integer
            Dim adjust As Double

            Select Case CA.skipmiss
                Case 0
                    xrow(index) = means(index)
                Case Else
                    If CA.inverse_ready = 0 Then
                        CA.inverse_ready = 1
                        InvertSymmetricMatrix(CA, inverse, sscp, rowvars)
                    End If
                    If rowvars(index).IsMissing Then
                        ' Prediction = mean(index) + Σ coef_k*(x_k - mean_k). Example: mean 10 and
                        ' one observed variable with coefficient 0.5, mean 4 and value 6 give 10 -
                        ' 2 + 3 = 11.
                        estimate = means(index)
                        adjust = 0.0#
                        For k = 1 To CA.icol_var
                            If Not rowvars(k).IsMissing Then
                                coef = inverse(k, index)
                                adjust += coef * xrow(k)
                                estimate -= coef * means(k)
                            End If
                        Next k
                        xrow(index) = estimate + adjust
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Scales the eigenvectors held in loadings by the square root of each eigenvalue to get
        ''' unrotated loadings, then forms the reproduced matrix L·L' and subtracts it from
        ''' residual. It then optionally rotates and fills communalities, the rotated loadings and
        ''' per-factor sums of squares. Column j of loadings is paired with eigenvalues(j).
        ''' </summary>
        Public Sub ComputeSpectralDecomposition(ByRef CA As TestResultTypes.AnalysisState, ByRef eigenvalues() As Double, ByRef communalities() As Double, ByRef stddevs() As Double, ByRef reproduced(,) As Double, ByRef loadings(,) As Double, ByRef residual(,) As Double, ByRef unrotated(,) As Double, ByRef rotated(,) As Double, ByRef factorSums() As Double)
            Dim value, sum, total As Double
            Dim i, j, k As Integer

            ' For principal components, negative eigenvalues are clipped to 0 so the square root
            ' below is defined.
            If CA.factor_method = 0 Then
                For i = 1 To CA.icol_var
                    If eigenvalues(i) < 0.0# Then
                        eigenvalues(i) = 0.0#
                    End If
                Next i
            End If
            AppHelpers.Tick()

            ReDim unrotated(CA.icol_var, CA.n_factors)
            For i = 1 To CA.icol_var
                For j = 1 To CA.n_factors
                    ' Example: eigenvalue 4 and eigenvector entry 0.5 give loading 1.0 on the
                    ' correlation scale; on the covariance scale it is also divided by that
                    ' variable's standard deviation.
                    If CA.use_correlation = 1 Then
                        loadings(i, j) *= Math.Sqrt(eigenvalues(j))
                    Else
                        loadings(i, j) *= Math.Sqrt(eigenvalues(j)) / stddevs(i)
                    End If
                    ' unrotated keeps the pre-rotation loadings for ComputeScoreCoefficients.
                    unrotated(i, j) = loadings(i, j)
                Next j
            Next i

            For i = 1 To CA.icol_var
                For j = i To CA.icol_var
                    sum = 0.0#
                    For k = 1 To CA.n_factors
                        sum += loadings(i, k) * loadings(j, k)
                    Next k
                    reproduced(i, j) = sum
                    reproduced(j, i) = sum
                Next j
            Next i
            AppHelpers.Tick()

            ' residual must hold the analysed matrix on entry and is left with the part the
            ' retained factors do not reproduce.
            For i = 1 To CA.icol_var
                For j = 1 To CA.icol_var
                    residual(i, j) -= reproduced(i, j)
                Next j
            Next i

            For i = 1 To CA.icol_var
                For j = i To CA.icol_var
                    sum = 0.0#
                    For k = 1 To CA.n_factors
                        sum += loadings(i, k) * loadings(j, k)
                    Next k
                    reproduced(i, j) = sum
                    reproduced(j, i) = sum
                Next j
            Next i

            ' With a rotation the communalities come from DiagonalizeByRotations; without one they
            ' are the row sums of squared unrotated loadings.
            ReDim communalities(CA.icol_var)
            If CA.rotation_method > 0 Then
                DiagonalizeByRotations(CA, loadings, communalities)
            Else
                For i = 1 To CA.icol_var
                    total = 0.0#
                    For j = 1 To CA.n_factors
                        total += loadings(i, j) * loadings(i, j)
                    Next j
                    communalities(i) = total
                Next i
            End If

            ReDim rotated(CA.icol_var, CA.n_factors)
            ReDim factorSums(CA.icol_var)
            ' For retained factors, factorSums(j) becomes the column sum of squared final
            ' loadings, the variance each explains; entries beyond n_factors take the eigenvalue
            ' of the unretained component.
            For i = 1 To CA.icol_var
                If i > CA.n_factors Then
                    factorSums(i) = eigenvalues(i)
                End If
                For j = 1 To CA.n_factors
                    value = loadings(i, j)
                    factorSums(j) += value * value
                    rotated(i, j) = loadings(i, j)
                Next j
            Next i
            AppHelpers.Tick()

            ' The top-left n_factors square block of residual is overwritten with the factor
            ' cross-products L'·L, whose diagonal equals factorSums, so residual holds residuals
            ' only outside that block.
            For i = 1 To CA.n_factors
                For j = i To CA.n_factors
                    sum = 0.0#
                    For k = 1 To CA.icol_var
                        sum += loadings(k, i) * loadings(k, j)
                    Next k
                    residual(i, j) = sum
                    residual(j, i) = sum
                Next j
            Next i
        End Sub

        ''' <summary>
        ''' Produces the coefficients used for factor or component scores and then leaves the
        ''' matching loadings in work. Without rotation, each coefficient is an eigenvector entry
        ''' divided by the square root of its eigenvalue, and components at or below the tolerance
        ''' get 0. With rotation, the n_factors square block already in scoreCoefs is reduced by
        ''' Gauss-Jordan elimination while work receives its inverse, and the coefficients become
        ''' loadings times that inverse.
        ''' </summary>
        Public Sub ComputeScoreCoefficients(ByRef CA As TestResultTypes.AnalysisState, ByRef eigenvalues() As Double, ByRef eigenvectors(,) As Double, ByRef work(,) As Double, ByRef loadings(,) As Double, ByRef scoreCoefs(,) As Double, ByRef unrotated(,) As Double, ByRef rotated(,) As Double)
            AppHelpers.Tick()
            Dim det, pivot, factor As Double
            Dim i, j, k As Integer

            If CA.rotation_method = 0 Then
                For i = 1 To CA.icol_var
                    For j = 1 To CA.icol_var
                        If eigenvalues(j) > ReportSettings.Tolerance Then
                            scoreCoefs(i, j) = eigenvectors(i, j) / Math.Sqrt(eigenvalues(j))
                        Else
                            scoreCoefs(i, j) = 0.0#
                        End If
                    Next j
                Next i
            Else
                For i = 1 To CA.n_factors
                    For j = 1 To CA.n_factors
                        work(i, j) = 0.0#
                    Next j
                    work(i, i) = 1.0#
                Next i

                det = 1.0#
                ' Elimination runs without row exchanges: a zero pivot is skipped rather than
                ' swapped.
                For i = 1 To CA.n_factors
                    pivot = scoreCoefs(i, i)
                    det *= pivot
                    If pivot <> 0.0# Then
                        For j = 1 To CA.n_factors
                            scoreCoefs(i, j) = scoreCoefs(i, j) / pivot
                            work(i, j) = work(i, j) / pivot
                        Next j
                    End If
                    For j = 1 To CA.n_factors
                        If i <> j Then
                            factor = scoreCoefs(j, i)
                            For k = 1 To CA.n_factors
                                scoreCoefs(j, k) = scoreCoefs(j, k) - factor * scoreCoefs(i, k)
                                work(j, k) = work(j, k) - factor * work(i, k)
                            Next k
                        End If
                    Next j
                Next i

                ' Example with one factor: a block value of 2 inverts to 0.5 in work, so a
                ' variable with loading 0.8 gets coefficient 0.4.
                For i = 1 To CA.icol_var
                    For j = 1 To CA.n_factors
                        scoreCoefs(i, j) = 0.0#
                        For k = 1 To CA.n_factors
                            scoreCoefs(i, j) = scoreCoefs(i, j) + loadings(i, k) * work(k, j)
                        Next k
                    Next j
                Next i
            End If
            AppHelpers.Tick()

            ' work is reused here, so the inverse built above is replaced by the unrotated or
            ' rotated loadings, chosen to match the rotation setting.
            For i = 1 To CA.icol_var
                For j = 1 To CA.n_factors
                    If CA.rotation_method = 0 Then
                        work(i, j) = unrotated(i, j)
                    Else
                        work(i, j) = rotated(i, j)
                    End If
                Next j
            Next i
            AppHelpers.Tick()
        End Sub

        ''' <summary>
        ''' Runs the estimation passes. With n_iterations above 0 it first groups usable rows by
        ''' missing pattern, which also makes ProcessIterationStep read the stored row list from
        ''' pass 0 on; with no iterations it turns off robust weighting and regression imputation.
        ''' Each pass rebuilds means and sscp from scratch, using the previous pass's values, copied
        ''' into prevMeans and prevSscp, for imputation and weights.
        ''' </summary>
        Public Sub RunMainAnalysis(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef sortOrder() As Integer, ByRef seriesIds() As Integer, ByRef rowData() As Object, ByRef sscp(,) As Double, ByRef inverse(,) As Double, ByRef prevSscp(,) As Double, ByRef traces() As Double, ByRef counts() As Integer, ByRef xrow() As Double, ByRef pctChange() As Double, ByRef means() As Double, ByRef prevMeans() As Double, ByRef records() As Context.DataRecord, ByRef labels() As String, ByRef rowvars() As ValueModule.ValueType, ByRef FMain As BRAVATRO.PanelFrm)
            error_return = 0
            ReDim prevSscp(CA.icol_var, CA.icol_var)
            ReDim inverse(CA.icol_var, CA.icol_var)
            ReDim prevMeans(CA.icol_var)
            CA.correlation_mode = 0
            ReDim records(CA.n_data_rows_use_in_order)

            If CA.n_iterations > 0 Then
                GroupRowsByMissingPattern(CA, error_return, sortOrder, seriesIds, records, rowData, rowvars, FMain)
                If error_return <> 0 Then
                    Exit Sub
                End If
            Else
                CA.robust_flag = 0
                CA.skipmiss = 0
            End If

            ' impute_flag -1 lets later passes visit rows in pattern order so one sweep serves a
            ' whole series; with 0 every row gets a fresh sweep.
            If CA.skipmiss = 2 Or CA.robust_flag = 1 Then
                CA.impute_flag = -1
            Else
                CA.impute_flag = 0
            End If

            ReDim traces(CA.n_iterations)
            ReDim counts(CA.n_iterations)
            ReDim pctChange(CA.n_iterations)

            Dim iteration, i, j As Integer
            For iteration = 0 To CA.n_iterations
                With FMain
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(917474) & CStr(iteration))
                End With
                AppHelpers.Tick()
                CA.iteration = iteration

                ProcessIterationStep(CA, error_return, seriesIds, sortOrder, sscp, inverse, prevSscp, means, prevMeans, xrow, rowData, records, rowvars, FMain)
                ' Only error 1 from ProcessIterationStep, too few rows or near-zero total weight,
                ' ends the run, and error_return stays 1 for the caller.
                If error_return = 1 Then
                    Exit Sub
                End If

                traces(CA.iteration) = 0.0#
                counts(CA.iteration) = CInt(CA.n_count)
                For i = 1 To CA.icol_var
                    ' Trace = sum of the variances sscp(i,i)/(n-1). Example: a trace of 10 on one
                    ' pass and 11 on the next gives pctChange (11/10 - 1)*100 = 10.
                    traces(CA.iteration) = traces(CA.iteration) + sscp(i, i) / (CA.n_count - 1.0#)
                    prevMeans(i) = means(i)
                    For j = 1 To CA.icol_var
                        prevSscp(i, j) = sscp(i, j)
                    Next j
                Next i

                If CA.n_iterations > 0 Then
                    If CA.iteration > 0 Then
                        pctChange(CA.iteration) = (traces(CA.iteration) / traces(CA.iteration - 1) - 1.0#) * 100.0#
                    Else
                        pctChange(CA.iteration) = 0.0#
                    End If
                End If
            Next iteration

            ' After the last pass prevSscp is cleared, and prevMeans is reused to hold each
            ' variable's standard deviation from the final sscp.
            ReDim prevSscp(CA.icol_var, CA.icol_var)
            ReDim prevMeans(CA.icol_var)
            For i = 1 To CA.icol_var
                prevMeans(i) = Math.Sqrt(sscp(i, i) / (CA.n_count - 1.0#))
            Next i
        End Sub

        ''' <summary>
        ''' Prepares the matrix to factor. Raw cross-products (matrix_input_type 0) are divided by
        ''' n_count - 1 to give covariances; with use_correlation 1 these are converted in place to
        ''' correlations, and otherwise they are copied unchanged. corr and corrCopy receive the
        ''' result, and rms_off_diagonal records the size of the off-diagonal entries. error_return
        ''' gives the index of a variable whose variance is at or below the tolerance, or -1 for a
        ''' non-positive product of standard deviations.
        ''' </summary>
        Public Sub BuildMatrixToFactor(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef cov(,) As Double, ByRef corr(,) As Double, ByRef corrCopy(,) As Double)
            error_return = 0
            Dim value, denom As Double
            Dim upper As Integer
            Dim divisor, sumAll, sumDiag, sumCross As Double
            Dim i, j As Integer

            If CA.matrix_input_type = 0 Then
                divisor = CA.n_count - 1.0#
                For i = 1 To CA.icol_var
                    For j = 1 To CA.icol_var
                        cov(i, j) = cov(i, j) / divisor
                    Next j
                Next i
            End If
            AppHelpers.Tick()

            If CA.use_correlation = 1 Then
                For i = 1 To CA.icol_var
                    If cov(i, i) <= ReportSettings.Tolerance Then
                        error_return = i
                        Exit Sub
                    End If
                    ' The diagonal temporarily holds standard deviations for the division below
                    ' and is set back to 1 at the end.
                    cov(i, i) = Math.Sqrt(cov(i, i))
                Next i

                For i = 1 To CA.icol_var
                    upper = i - 1
                    For j = 1 To upper
                        ' Only the lower triangle (j < i) is visited and each value is mirrored,
                        ' so every off-diagonal pair is converted once. Example: covariance 1.2
                        ' with standard deviations 2 and 1 gives correlation 0.6.
                        If Not (i = 1) Or Not (j = 1) Then
                            denom = cov(i, i) * cov(j, j)
                            If denom <= 0.0# Then
                                error_return = -1
                                Exit Sub
                            End If
                            cov(i, j) = cov(i, j) / denom
                            cov(j, i) = cov(i, j)
                            corr(j, i) = cov(j, i)
                            corr(i, j) = cov(i, j)
                        End If
                    Next j
                    corr(i, i) = 1.0#
                Next i
            Else
                For i = 1 To CA.icol_var
                    For j = 1 To i
                        corr(i, j) = cov(i, j)
                        corr(j, i) = corr(i, j)
                    Next j
                Next i
            End If
            AppHelpers.Tick()

            ReDim corrCopy(CA.icol_var, CA.icol_var)
            sumAll = 0.0#
            sumDiag = 0.0#
            sumCross = 0.0#
            For i = 1 To CA.icol_var
                For j = 1 To CA.icol_var
                    corrCopy(i, j) = corr(i, j)
                    value = corr(i, j)
                    sumAll += value * value
                    If i = j Then
                        sumDiag += value * value
                    Else
                        sumCross += corr(i, i) * corr(j, j)
                    End If
                Next j
            Next i
            AppHelpers.Tick()

            ' sumCross sums products of diagonal pairs, so the ratio is the mean squared
            ' off-diagonal entry relative to the variances. Example: two variables with
            ' correlation 0.6 give sumAll 2.72, sumDiag 2 and sumCross 2, so sqrt(0.72/2) = 0.6.
            If sumCross <> 0.0# Then
                CA.rms_off_diagonal = Math.Sqrt((sumAll - sumDiag) / sumCross)
            Else
                CA.rms_off_diagonal = 0.0#
            End If

            ' Restoring the diagonal leaves cov itself as the full correlation matrix.
            If CA.use_correlation = 1 Then
                For i = 1 To CA.icol_var
                    cov(i, i) = 1.0#
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Runs one estimation pass. For each row it loads the values and handles missing ones: the
        ''' row is excluded on pass 0 and imputed on later passes. It then optionally computes a
        ''' robustness weight and adds the row through AccumulateWeightedStatistics. In
        ''' correlation_mode 0 it reads data-base rows and builds the records list; in mode 1 it
        ''' walks that list. It ends by switching to mode 1 and saving n_count_used.
        ''' </summary>
        Public Sub ProcessIterationStep(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef seriesIds() As Integer, ByRef sortOrder() As Integer, ByRef sscp(,) As Double, ByRef inverse(,) As Double, ByRef prevSscp(,) As Double, ByRef means() As Double, ByRef prevMeans() As Double, ByRef xrow() As Double, ByRef rowData() As Object, ByRef records() As Context.DataRecord, ByRef rowvars() As ValueModule.ValueType, ByRef FMain As BRAVATRO.PanelFrm)
            error_return = 0
            ReDim sscp(CA.icol_var, CA.icol_var)
            ReDim means(CA.icol_var)
            ReDim xrow(CA.icol_var)
            CA.n_count = 0.0#
            ' -2 matches no series number, so the first row in pattern order always triggers a
            ' fresh sweep.
            CA.current_series = -2
            CA.sum_weights = 0.0#
            CA.weight_sum = 0.0#

            Dim rowStatus, firstRow, lastRow As Integer
            If CA.correlation_mode = 0 Then
                ReDim rowData(CA.max_vars)
                CA.max_series_order_values = 0
                firstRow = CA.n_first_row_to_use_from_data_base
                lastRow = CA.n_data_rows_use_in_order
            Else
                firstRow = 1
                lastRow = CA.max_series_order_values
            End If

            Dim row, rowIndex, i, k As Integer
            Dim scale As Double

            For row = firstRow To lastRow
                If row Mod 50 = 0 Then
                    AppHelpers.Tick()
                    With FMain
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(1075161) & CStr(row))
                    End With
                End If

                If CA.correlation_mode = 0 Then
                    ' A row is processed only when its status is -1; in mode 1 every stored record
                    ' is.
                    rowStatus = CInt(ConditionChecker.TryAdvance(row))
                Else
                    rowStatus = -1
                End If

                If rowStatus = -1 Then
                    ' On pass 0, or when impute_flag is 0, rows are taken in order and the sweep
                    ' is redone for each one. Otherwise rows follow the pattern order from
                    ' GroupRowsByMissingPattern, and the sweep is redone only when the series
                    ' changes.
                    If CA.iteration = 0 Or Not CA.impute_flag Then
                        rowIndex = row
                        CA.inverse_ready = 0
                    Else
                        rowIndex = sortOrder(row)
                        If CA.current_series <> seriesIds(rowIndex) Then
                            CA.inverse_ready = 0
                            CA.current_series = seriesIds(rowIndex)
                        End If
                    End If

                    If CA.correlation_mode = 1 Then
                        ' A weight computed on pass k is stored in records and only used on pass
                        ' k+1, because CA.weight is read here before ComputeRelativeWeight
                        ' overwrites the record below; passes 0 and 1 use weight 1.
                        If CA.iteration < 2 Or CA.robust_flag = 0 Then
                            CA.weight = 1.0#
                        Else
                            CA.weight = records(rowIndex).weight
                        End If
                        ExportHelpers.ApplyRowValues(records(rowIndex).obsIndex, CA.icol_var, rowvars, rowData, CA.n_missing_skip_row)
                    Else
                        ExportHelpers.ApplyRowValues(rowIndex, CA.icol_var, rowvars, rowData, CA.n_missing_skip_row)
                        ' In mode 0, every row with at least one value present is appended to
                        ' records, which the mode 1 passes then iterate.
                        If CA.n_missing_skip_row < CA.icol_var Then
                            CA.max_series_order_values += 1
                            records(CA.max_series_order_values).obsIndex = rowIndex
                            If CA.iteration < 2 Or CA.robust_flag = 0 Then
                                CA.weight = 1.0#
                            Else
                                CA.weight = records(CA.max_series_order_values).weight
                            End If
                        End If
                    End If

                    If CA.n_missing_skip_row < CA.icol_var Then
                        For i = 1 To CA.icol_var
                            If rowvars(i).IsMissing Then
                                ' Missing slots get a placeholder: on pass 0 the row is excluded
                                ' below and never accumulated, and on later passes
                                ' ImputeMissingValue replaces it.
                                xrow(i) = -1.7E+308
                            Else
                                xrow(i) = CDbl(rowData(rowvars(i).VarNo))
                            End If
                        Next i

                        ' n_missing_skip_row now serves as a flag, where 1 tells
                        ' AccumulateWeightedStatistics to skip a row with a missing value on pass
                        ' 0.
                        CA.n_missing_skip_row = 0
                        For k = 1 To CA.icol_var
                            If rowvars(k).IsMissing Then
                                If CA.iteration = 0 Then
                                    CA.n_missing_skip_row = 1
                                Else
                                    ' Imputation uses the previous pass's means and sscp, never
                                    ' the totals still being built in this pass.
                                    ImputeMissingValue(CA, k, xrow, prevMeans, inverse, prevSscp, rowvars)
                                End If
                            End If
                        Next k

                        ' A sweep already done by ImputeMissingValue for this row or series is
                        ' reused here.
                        If CA.robust_flag = 1 And CA.iteration > 0 Then
                            If CA.inverse_ready = 0 Then
                                CA.inverse_ready = 1
                                InvertSymmetricMatrix(CA, inverse, prevSscp, rowvars)
                            End If
                            ComputeRelativeWeight(CA, rowIndex, xrow, prevMeans, inverse, records, rowvars)
                        End If

                        AccumulateWeightedStatistics(CA, xrow, means, sscp, inverse, rowvars)
                    End If
                End If
            Next row

            CA.correlation_mode = 1
            CA.n_count_used = CA.n_count
            If CA.n_count < 2.0# Or CA.sum_weights < ReportSettings.Tolerance Then
                error_return = 1
                Exit Sub
            End If

            If CA.robust_flag = 1 And CA.weight_sum > 0.0# Then
                ' Rescales the weights to average 1 over the counted rows. Example: 100 rows whose
                ' weights sum to 80 give a scale of 1.25.
                scale = CA.n_count / CA.weight_sum
                For row = 1 To CA.max_series_order_values
                    records(row).weight = records(row).weight * scale
                Next row
            End If
        End Sub

        ''' <summary>
        ''' Chooses n_factors from the eigenvalues, and factor_method 1 forces method 1. Method 1
        ''' takes factor_selection_value as a count capped at the number of variables. Method 2
        ''' keeps the eigenvalues before the first one below the value. Any other method keeps the
        ''' fewest leading components whose share of eigen_sum exceeds the value read as a
        ''' percentage. Example: eigenvalues 3, 1, 0.5, 0.5 give 2 with method 2 and value 1, and 2
        ''' with value 70, since the shares run 0.6 then 0.8.
        ''' </summary>
        Public Sub SelectComponentCount(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef eigenvalues() As Double)
            error_return = 0
            CA.n_factors = 0
            If CA.factor_method = 1 Then
                CA.factor_selection_method = 1
            End If

            Dim i As Integer
            Dim target, cumulative As Double

            Select Case CA.factor_selection_method
                Case 1
                    If CA.factor_selection_value < 1.0# Then
                    ElseIf CA.factor_selection_value > CA.icol_var Then
                        CA.n_factors = CA.icol_var
                    Else
                        ' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
                        CA.n_factors = CInt(CA.factor_selection_value)
                    End If
                    If CA.n_factors <= 0 Then
                        error_return = 1
                        Exit Sub
                    End If
                Case 2
                    For i = 1 To CA.icol_var
                        If eigenvalues(i) < CA.factor_selection_value Then
                            CA.n_factors = i - 1
                            Exit For
                        End If
                    Next i
                    ' If even the last eigenvalue in stored order exceeds the threshold, every
                    ' component is kept.
                    If eigenvalues(CA.icol_var) > CA.factor_selection_value Then
                        CA.n_factors = CA.icol_var
                    End If
                    If CA.n_factors = 0 Then
                        error_return = 2
                        Exit Sub
                    End If
                Case Else
                    target = CA.factor_selection_value / 100.0#
                    cumulative = 0.0#
                    For i = 1 To CA.icol_var
                        cumulative += eigenvalues(i) / CA.eigen_sum
                        If cumulative > target Then
                            CA.n_factors = i
                            Exit For
                        End If
                    Next i
                    ' If no prefix exceeds the target, as with a target of 100 percent, all
                    ' components are kept.
                    If CA.n_factors = 0 Then
                        CA.n_factors = CA.icol_var
                    End If
            End Select

            If CA.n_factors < 1 Then
                error_return = 3
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Reads a covariance matrix supplied as data, one data-base row per variable, and mirrors
        ''' it to full symmetry. matrix_input_type 1 reads each row's lower triangle and other
        ''' values its upper triangle; entries outside that triangle are ignored even if missing.
        ''' stddevs receives the square root of each diagonal entry. error_return is 1 for a
        ''' diagonal at or below 0, 2 for a missing entry in the triangle, and 3 when the rows read
        ''' differ in number from the variables.
        ''' </summary>
        Public Sub InitializeCovarianceData(ByRef CA As TestResultTypes.AnalysisState, ByRef error_return As Integer, ByRef covMatrix(,) As Double, ByRef corrMatrix(,) As Double, ByRef workMatrix(,) As Double, ByRef means() As Double, ByRef stddevs() As Double, ByRef rowValues() As Double, ByRef rowData() As Object, ByRef rowvars() As ValueModule.ValueType)
            Dim row, col, irow As Integer
            Dim firstCol, lastCol, k As Integer

            ' covMatrix always gets at least three columns, even with fewer variables.
            If CA.icol_var > 3 Then
                irow = CA.icol_var
            Else
                irow = 3
            End If
            ReDim covMatrix(CA.icol_var, irow)
            ReDim means(CA.icol_var)
            ReDim stddevs(CA.icol_var)
            ReDim workMatrix(CA.icol_var, CA.icol_var)
            ReDim corrMatrix(CA.icol_var, CA.icol_var)
            CA.n_count = 0.0#
            ReDim rowValues(CA.icol_var)
            ReDim rowData(CA.max_vars)
            error_return = 0

            For row = 1 To CA.icol_var
                If row Mod 10 = 0 Then
                    AppHelpers.Tick()
                End If
                irow = row
                ExportHelpers.ApplyRowValues(row, CA.icol_var, rowvars, rowData, CA.n_missing_skip_row)
                ' The skip count from ApplyRowValues is discarded, so only the triangle read below
                ' decides whether the row counts as missing.
                CA.n_missing_skip_row = 0

                If CA.matrix_input_type = 1 Then
                    firstCol = 1
                    lastCol = irow
                Else
                    firstCol = irow
                    lastCol = CA.icol_var
                End If

                ' Example for 3 variables with lower-triangle input: row 2 reads columns 1 and 2
                ' and stores each value at both (col,2) and (2,col).
                For k = firstCol To lastCol
                    If rowvars(k).IsMissing Then
                        CA.n_missing_skip_row = 1
                        Exit For
                    End If
                    rowValues(k) = CDbl(rowData(rowvars(k).VarNo))
                Next k

                If CA.n_missing_skip_row <> 1 Then
                    CA.n_count = CA.n_count + 1.0#
                    For col = firstCol To lastCol
                        covMatrix(col, irow) = rowValues(col)
                        covMatrix(irow, col) = rowValues(col)
                        If col = irow Then
                            If covMatrix(col, col) > 0.0# Then
                                stddevs(col) = Math.Sqrt(covMatrix(col, col))
                            Else
                                error_return = 1
                                Exit Sub
                            End If
                        End If
                    Next col
                Else
                    error_return = 2
                    Exit Sub
                End If
            Next row

            If CA.n_count <> CA.icol_var Then
                error_return = 3
                Exit Sub
            End If
        End Sub

    End Module
End Namespace
