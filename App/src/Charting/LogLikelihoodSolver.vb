' Fits a log-link count model, with fitted mean exp(design row · Beta) × exposure, by iteratively
' reweighted least squares, and supplies the design matrix and dispersion statistics around that
' fit. BuildDesignMatrix has to run first so that each observation's DesignRow holds the
' active-term columns that FitModel reads through subModel.IXD. FitModel then loops: each pass
' recomputes fitted values, residuals, deviance, Pearson chi-square and the score vector, tests
' for convergence, and passes the scaled design and working response to SolveWeightedSystem for
' the next Beta. EstimateScaleFactor and EstimateDispersion work on observations or residuals that
' have already been fitted.
Namespace Charting
Module LogLikelihoodSolver
#Region "  Public methods:"
    Sub FitModel(ByRef model As ModelData, ByRef subModel As BRAVATRO.PRSubModelType, ByRef obs() As ObservationRecord, ByRef panel As BRAVATRO.PanelFrm)
        Dim weights() As Double
        Dim gradient() As Double
        Dim devianceTerm As Double
        Dim k, row, used As Integer
        Dim previousBeta() As Double
        Dim sumYLogMu, sumMu, numParams, dispersion, sqrtMu, sumWeights, linearPredictor As Double
        Dim weightedX(,) As Double
        Dim workingResponse() As Double
        Dim xValue As Double
        Dim maxIterations As Integer
        ' These work arrays are sized to the full row count, but only slots 1 to used are filled,
        ' packed from rows that are neither missing nor dropped, so their index is not the obs
        ' index.
        ReDim workingResponse(model.RowCounts.Total)
        ReDim subModel.Beta(subModel.NumActiveXs)
        ReDim previousBeta(subModel.NumActiveXs)
        ReDim weightedX(subModel.NumActiveXs, model.RowCounts.Total)
        ReDim weights(model.RowCounts.Total)
        ReDim gradient(subModel.NumActiveXs)
        maxIterations = CInt(model.MaxIterations)
        subModel.Iterations = 0
        ' Beta starts at zero from the ReDim, but pass 0 ignores it and seeds Predicted from the
        ' data instead.
        Do While subModel.Iterations <= maxIterations
            AppHelpers.Tick()
            used = 0
            For k = 1 To subModel.NumActiveXs
                previousBeta(k) = subModel.Beta(k)
                gradient(k) = 0
            Next k
            sumWeights = 0
            sumYLogMu = 0
            sumMu = 0
            model.Deviance = 0
            model.PearsonChiSquare = 0
            For row = 1 To model.RowCounts.Total
                linearPredictor = 0
                With obs(row)
                    If subModel.Iterations = 0 Then
                        If .Missing = 0 And .Dropped = 0 Then
                            ' Seed from the data rather than the model, e.g. Y=3 and Exposure=2
                            ' give Predicted=8; the +1 keeps zero counts from giving a zero mean.
                            .Predicted = (.Y + 1) * .Exposure
                        Else
                            ' Missing or dropped rows still need a defined mean because sqrtMu is
                            ' taken for every row.
                            .Predicted = 1.0
                        End If
                    Else
                        For k = 1 To subModel.NumActiveXs
                            linearPredictor += subModel.Beta(k) * .DesignRow(subModel.IXD(k))
                        Next k
                        ' exp(700) is about 1e304, near the Double limit, so larger predictors are
                        ' clamped to 1e300 to avoid an overflow to infinity.
                        If linearPredictor < 700.0 Then
                            .Predicted = System.Math.Exp(linearPredictor) * .Exposure
                        Else
                            .Predicted = 1E+300
                        End If
                    End If
                    sqrtMu = System.Math.Sqrt(System.Math.Abs(.Predicted))
                    If .Missing = 0 And .Dropped = 0 Then
                        used += 1
                        If subModel.Iterations = 0 Then
                            ' Weights are copied only on pass 0; later passes reuse them because
                            ' rows pack into the same slots each time.
                            weights(used) = .Weight
                        End If
                        .RawResidual = .Y - .Predicted
                        For k = 1 To subModel.NumActiveXs
                            xValue = .DesignRow(subModel.IXD(k))
                            ' Rows are scaled by sqrt(mu) here, and SolveWeightedSystem multiplies
                            ' two such columns, so the normal equations carry the mu weighting of
                            ' IRLS.
                            weightedX(k, used) = sqrtMu * xValue
                            ' Accumulates the weighted score, sum of Weight×(Y−mu)×x, which
                            ' reaches zero at the maximum-likelihood Beta.
                            gradient(k) = gradient(k) + .RawResidual * xValue * .Weight
                        Next k
                        ' Rows whose mean is not positive are kept in the packed arrays but add
                        ' nothing to the fit statistics and get a zero response.
                        If .Predicted > 0.0 Then
                            .PearsonResidual = .RawResidual / sqrtMu
                            model.PearsonChiSquare = model.PearsonChiSquare + .Weight * .RawResidual * .RawResidual / .Predicted
                            sumWeights = sumWeights + .Weight
                            sumYLogMu = sumYLogMu + .Weight * .Y * System.Math.Log(.Predicted)
                            sumMu = sumMu + .Weight * .Predicted
                            ' Example: Y=2, mu=1 gives raw residual 1, term 2·ln2−1≈0.386,
                            ' deviance residual sqrt(0.772)≈0.879, signed like the raw residual.
                            If .Y = 0.0 Then
                                devianceTerm = -.RawResidual
                            Else
                                devianceTerm = .Y * System.Math.Log(.Y / .Predicted) - .RawResidual
                            End If
                            model.Deviance = model.Deviance + .Weight * devianceTerm
                            .DevianceResidual = System.Math.Sqrt(System.Math.Abs(devianceTerm + devianceTerm))
                            If .RawResidual < 0.0 Then
                                .DevianceResidual = -.DevianceResidual
                            End If
                            If subModel.Iterations > 0 Then
                                ' IRLS working response (Y−mu)/mu + eta, scaled by sqrt(mu) to
                                ' match the scaled design column.
                                workingResponse(used) = sqrtMu * (.RawResidual / .Predicted + linearPredictor)
                            Else
                                ' On pass 0 there is no eta yet, so the log of the seeded rate
                                ' stands in for it.
                                workingResponse(used) = sqrtMu * System.Math.Log((.Y + 1) / .Exposure)
                            End If
                        Else
                            workingResponse(used) = 0.0
                        End If
                    Else
                        ' Unused rows get a huge negative sentinel so later code can tell them
                        ' from real residuals.
                        .DevianceResidual = -1.7E+308
                        .PearsonResidual = -1.7E+308
                        .RawResidual = -1.7E+308
                    End If
                End With
            Next row
            ' Weighted log-likelihood, sum of w·Y·ln(mu) minus sum of w·mu, less the constant the
            ' model holds for the terms that do not depend on Beta.
            subModel.LogLike = sumYLogMu - sumMu - model.LogLikeConstant
            RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(884118) & subModel.Iterations & StringTable2.GetText(960674) & subModel.LogLike)
            '  Show iteration/log like on the panel so you can
            '  see what's going on.
            model.MaxGradient = 0.0
            ' Convergence is judged on the largest absolute score component.
            For k = 1 To subModel.NumActiveXs
                If System.Math.Abs(gradient(k)) > model.MaxGradient Then
                    model.MaxGradient = System.Math.Abs(gradient(k))
                End If
            Next k
            ' Stops once the score is small and at least three passes have run, or on reaching
            ' MaxIterations, which is compared as a Double.
            If (model.MaxGradient < model.ConvergenceCriterion And subModel.Iterations > 2) Or System.Math.Abs(subModel.Iterations - model.MaxIterations) < 0.5 Then
                Exit Do
            End If
            ' Beta and XXI are replaced by this call, so the next pass computes its fitted values
            ' from the new Beta.
            SolveWeightedSystem(used, subModel.NumActiveXs, workingResponse, weightedX, weights, subModel.Beta, subModel.XXI, subModel.ier)
            subModel.Iterations = subModel.Iterations + 1
        Loop
        ' Example: PearsonChiSquare=12, sumWeights=10 and 4 parameters give dispersion 12/6=2, and
        ' with ScaleOption 1 a ScaleFactor of 1/sqrt(2)≈0.707.
        numParams = subModel.NumActiveXs
        If numParams < sumWeights Then
            dispersion = model.PearsonChiSquare / (sumWeights - numParams)
        Else
            dispersion = 1.0
        End If
        model.Dispersion = dispersion
        If model.ScaleOption = 1 Then
            If model.Dispersion <= 0 Then
                model.ScaleFactor = 1.0
            Else
                model.ScaleFactor = 1.0 / System.Math.Sqrt(model.Dispersion)
            End If
        Else
            model.ScaleFactor = 1.0
        End If

    End Sub
    ''' <summary>
    ''' Builds the weighted cross-product matrix and right-hand side from the packed rows, inverts
    ''' the matrix in place in inverse, and derives beta from the inverse and the cross-product
    ''' vector; beta is re-created, so earlier values are lost.
    ''' </summary>
    Sub SolveWeightedSystem(ByRef numRows As Integer, ByRef numParams As Integer, ByRef response() As Double, ByRef design(,) As Double, ByRef weights() As Double, ByRef beta() As Double, ByRef inverse(,) As Double, ByRef errorCode As Integer)
        Dim det As Double
        Dim crossProduct() As Double
        Dim row, p, q As Integer
        errorCode = 0
        ReDim inverse(numParams, numParams)
        ReDim crossProduct(numParams)
        ReDim beta(numParams)
        For row = 1 To numRows
            For p = 1 To numParams
                For q = 1 To p
                    ' Only the lower triangle is accumulated, since the matrix is symmetric, which
                    ' halves the work.
                    inverse(p, q) = inverse(p, q) + weights(row) * design(p, row) * design(q, row)
                Next q
                crossProduct(p) = crossProduct(p) + weights(row) * design(p, row) * response(row)
            Next p
        Next row
        ' Mirror the lower triangle into the upper one before inversion.
        For p = 1 To numParams
            For q = 1 To p
                inverse(q, p) = inverse(p, q)
            Next q
        Next p
        ' inverse is inverted in place, so after this call it holds the inverse (used as XXI by
        ' the caller), not the cross-product matrix.
        MatrixPrinter.InvertGaussJordan(inverse, numParams, det, ReportSettings.Tolerance)
        '  Setup for solving the equations.
        MatrixRoutines.MultiplyByMode(0, numParams, numParams, inverse, crossProduct, beta)
    End Sub
    ''' <summary>
    ''' With scaleOption 1, returns Pearson chi-square per residual degree of freedom over usable
    ''' rows, or 0 when weight does not exceed the parameter count; any other option gives 1.
    ''' </summary>
    Function EstimateScaleFactor(ByRef scaleOption As Integer, ByRef count As Integer, ByRef numParams As Integer, ByRef obs() As ObservationRecord) As Double
        Dim k As Integer
        Dim df, chiSquare As Double
        If scaleOption = 1 Then
            chiSquare = 0.0
            Dim totalWeight As Double = 0.0
            For k = 1 To count
                With obs(k)
                    If .Missing = 0 And .Dropped = 0 AndAlso .Predicted > 0.0 Then
                        chiSquare += .Weight * (.Y - .Predicted) * (.Y - .Predicted) / .Predicted
                        totalWeight += .Weight
                    End If
                End With
            Next k
            df = numParams
            If df < totalWeight Then
                chiSquare /= totalWeight - df
            Else
                chiSquare = 0.0
            End If
            EstimateScaleFactor = chiSquare
        Else
            EstimateScaleFactor = 1.0
        End If
    End Function
    ''' <summary>
    ''' Fills each observation's DesignRow with one column per active term, where a term is the
    ''' product of its variables' values.
    ''' </summary>
    Sub BuildDesignMatrix(ByRef model As ModelData, ByRef obs() As ObservationRecord)
        If model.ModelSpec.NumXs = 0 Then
            Exit Sub
        End If
        Dim col, term, factor, row, varIndex As Integer
        Dim product As Double
        Dim contrast As Double
        For row = 1 To model.RowCounts.Total
            With obs(row)
                ReDim .DesignRow(model.ModelSpec.NumXs)
                ' RowsUsed and SumWeights are added to, never reset, so the caller must zero them;
                ' every row counts, missing or not.
                model.RowsUsed = model.RowsUsed + 1
                model.SumWeights = model.SumWeights + .Weight
                col = 0
                For term = 1 To model.ModelSpec.NumXs
                    With model.ModelSpec.df(term)
                        If .Active = 1 Then
                            col = col + 1
                            ' A term with no variables is the intercept column.
                            If .NumVars = 0 Then
                                obs(row).DesignRow(col) = 1.0
                            Else
                                For factor = 1 To .NumVars
                                    varIndex = .VarId(factor)
                                    ' A variable with at most one level enters by its raw value;
                                    ' otherwise the term's level selects an entry of the
                                    ' variable's contrast table for this row's level.
                                    If model.ModelSpec.Vars(varIndex).NumLevels <= 1 Then
                                        If factor = 1 Then
                                            product = obs(row).XValues(varIndex + model.ModelSpec.Intercept)
                                        Else
                                            product *= obs(row).XValues(varIndex + model.ModelSpec.Intercept)
                                        End If
                                    Else
                                        contrast = model.ModelSpec.Vars(varIndex).Contrast(.Lvl(factor), obs(row).LevelIndex(varIndex - model.CategoricalOffset))
                                        If factor = 1 Then
                                            product = contrast
                                        Else
                                            product *= contrast
                                        End If
                                    End If
                                Next factor
                                ' Example: a continuous value 2.5 times a contrast entry of 1
                                ' stores 2.5 in this column.
                                obs(row).DesignRow(col) = product
                            End If
                        End If
                    End With
                Next term
            End With
        Next row
    End Sub
    ''' <summary>
    ''' Tests residuals for grouping: each group's squared sum over its count, divided by the
    ''' overall mean square, gives the statistic, and probability comes from MathHelper2.Evaluate
    ''' with numGroups−1; groupSums and groupCounts are added to, so the caller must zero them.
    ''' </summary>
    Sub EstimateDispersion(ByRef residuals() As Double, ByRef count As Integer, ByRef members() As RpmRobustTypes.GroupMember, ByRef numGroups As Integer, ByRef groupSums() As Double, ByRef groupCounts() As Integer, ByRef statistic As Double, ByRef probability As Double)
        Dim grp, k As Integer
        Dim meanSquare, betweenSum As Double
        Dim totalSquares As Double = 0.0
        For k = 1 To count
            If k Mod 100 = 0 Then
                AppHelpers.Tick()
            End If
            totalSquares += residuals(k) * residuals(k)
            groupSums(members(k).GroupIndex) = groupSums(members(k).GroupIndex) + residuals(k)
            groupCounts(members(k).GroupIndex) = groupCounts(members(k).GroupIndex) + 1
        Next k
        ' The mean square divides by count−1, so count must exceed 1.
        meanSquare = totalSquares / (count - 1)
        betweenSum = 0.0
        For grp = 1 To numGroups
            If groupCounts(grp) > 0 Then
                ' Example: residuals 1, −1 in group 1 and 2 in group 2 give total 6, mean square
                ' 3, between sum 0+4=4, statistic 4/3.
                betweenSum += groupSums(grp) * groupSums(grp) / groupCounts(grp)
            End If
        Next grp
        ' A zero mean square means all residuals are zero, so no grouping effect is reported.
        If meanSquare > 0.0 Then
            statistic = betweenSum / meanSquare
            probability = 1.0 - MathHelper2.Evaluate(statistic, numGroups - 1)
        Else
            statistic = 0.0
            probability = 1.0
        End If
    End Sub
#End Region

End Module
End Namespace
