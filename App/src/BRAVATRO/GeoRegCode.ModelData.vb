' Builds the per-row data for a weighted Poisson-type count regression. BuildModelData reads each
' row and drops rows with missing predictors. It stores predictors, category codes, weight,
' exposure time and count in _dataPoints, and accumulates weighted totals plus the null and
' saturated log-likelihoods. It then resolves categorical levels, builds model terms and
' contrasts, and calls ComputeDesignRows, which turns each stored row into its design vector JDX.
' Any error is put in GRSummary.FormError and ends the build early, so callers must check it
' before using GRSummary, SMInfo, VarTotals, VarMinimums, VarMaximums or _dataPoints.
Namespace BRAVATRO
Partial Public NotInheritable Class GeoRegCode
    ''' <summary>
    ''' Fills _dataPoints at rows 1..NumRows.Total, leaving index 0 unused. On any error it sets
    ''' GRSummary.FormError and returns before SMInfo is filled.
    ''' </summary>
    Private Sub BuildModelData(ByRef GRSummary As GeoRegSumType, _
                        ByRef SMInfo As GeoSubModelType)


        Dim I As Integer, J As Integer, K As Integer, N As Integer, X As Double
        'Put data into _dataPoints() for vectors of independent and dependent variables
        'Xt1,Xt2,...,Xtn,Y Missing values are not allowed.
        VarTotals = New Double(GRSummary.NumNXVars + 3) {}
        VarMinimums = New Double(GRSummary.NumNXVars + 3) {}
        VarMaximums = New Double(GRSummary.NumNXVars + 3) {}
        For I = 1 To GRSummary.NumNXVars + 3
            ' VarMinimums holds each column's running minimum and VarMaximums its running maximum, so
            ' they start at the opposite extremes. Slots 1..NumNXVars are numeric predictors,
            ' NumNXVars+1 the response, +2 the weight and +3 the time.
            VarMinimums(I) = 1.7E+308
            VarMaximums(I) = -1.7E+308
        Next
        GRSummary.SumWeights = 0
        _rawValues = New Object(_iterationLimit) {}
        ' IV(J) is the raw-value column of model variable J, so _rawValues(IV(J)) reads variable J
        ' of the current row.
        Dim IV As Integer() = New Integer(GRSummary.NumVars) {}
        For J = 1 To GRSummary.NumVars
            IV(J) = GRSummary.Mdl.Vars(J).Var.VarNo
        Next
        GRSummary.Mdl.Cat = New Charting.Statistics.MLCatType(GRSummary.NumCXVars) {}
        GRSummary.NumRows.Total = 0
        _dataPoints = New DataPoint(_rowCount) {}
        GRSummary.SumWeights = 0
        GRSummary.N = 0
        For I = 1 To _rowCount
            ' Every 20th row updates progress and writes the current row number to the notes box.
            If (I Mod 20) = 0 Then
                Charting.AppHelpers.Tick()
                Charting.RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, Charting.StringTable2.GetText(819517) & I)
            End If
            ' Rows rejected by the condition check are skipped entirely. ApplyRowValues loads the
            ' row into _rawValues and sets K, and the missing-value scan runs only when K > 0.
            If Charting.ConditionChecker.TryAdvance(I) Then
                Charting.ExportHelpers.ApplyRowValues(I, GRSummary.NumVars, _valueTypes, _rawValues, K)
                N = 0
                'Check for missing values
                If K > 0 Then
                    ' Only the first NumXVars model variables are scanned. A numeric -1.7E+308 or
                    ' an empty string sets N = 1, and that row is not stored.
                    For J = 1 To GRSummary.Mdl.NumXVars
                        If IsNumeric(_rawValues(IV(J))) Then
                            If _rawValues(IV(J)) = -1.7E+308 Then
                                N = 1
                                Exit For
                            End If
                        Else
                            If _rawValues(IV(J)) = "" Then
                                N = 1
                                Exit For
                            End If
                        End If
                    Next J
                End If
                If N = 0 Then
                    GRSummary.NumRows.Total = GRSummary.NumRows.Total + 1
                    ' Accepted rows are packed from index 1 upward, and ISeq keeps the source row
                    ' number.
                    With _dataPoints(GRSummary.NumRows.Total)
                        .ISeq = I
                        .X = New Double(GRSummary.NumNXVars + GRSummary.Mdl.Intercept) {}
                        .CIndx = New Integer(GRSummary.NumCXVars) {}
                        ' With an intercept, slot 1 holds the constant 1 and numeric predictor J
                        ' is stored at slot J + Intercept.
                        If GRSummary.Mdl.Intercept Then
                            .X(1) = 1
                        End If
                        If GRSummary.NumNXVars > 0 Then
                            For J = 1 To GRSummary.NumNXVars
                                N = J + GRSummary.Mdl.Intercept
                                .X(N) = _rawValues(IV(J))
                            Next
                        End If
                        If GRSummary.NumCXVars > 0 Then
                            For J = 1 To GRSummary.NumCXVars
                                K = J + GRSummary.NumNXVars
                                ' Categorical variables follow the numeric ones in Mdl.Vars, hence
                                ' K = J + NumNXVars. CIndx(J) gets an index into the level list
                                ' Cat(J).C, which is remapped once all rows are read.
                                Charting.ModelFitter.AddUniqueValue(_rawValues(GRSummary.Mdl.Vars(K).Var.VarNo), GRSummary.Mdl.Vars(K).Var.DataType, GRSummary.Mdl.Cat(J).NumC, GRSummary.Mdl.Cat(J).C, .CIndx(J))
                            Next
                        End If
                        'Population variable
                        .FVar = 0
                        ' A non-positive weight flags the row (FVar = 1) and sets it to 0. Without
                        ' a weight column every row weighs 1.
                        If GRSummary.FVarNo > 0 Then
                            .F = _rawValues(GRSummary.FVarNo)
                            If .F <= 0 Then
                                .FVar = 1
                                .F = 0
                            End If
                        Else
                            .F = 1
                        End If
                        'Time variable
                        .TVar = 0
                        ' A non-positive time flags the row (TVar = 1) and becomes 1, so its log
                        ' is 0. Without a time variable T is 1.
                        If GRSummary.TPos > 0 Then
                            .T = _rawValues(GRSummary.TVarNo)
                            If .T <= 0 Then
                                .TVar = 1
                                .T = 1
                            End If
                        Else
                            .T = 1
                        End If
                        If .TVar = 0 Then
                            .LnT = Math.Log(.T)
                        Else
                            .LnT = 0
                        End If
                        .D = _rawValues(GRSummary.YVarNo)

                        'Observed value
                        If .D < 0 Then
                            .YVar = 1
                            .D = -1.7E+308
                        Else
                            .YVar = 0
                            .LogGamma = Charting.MathHelper.LogGamma(.D + 1)
                        End If

                        'Sum data
                        If .FVar = 0 And .YVar = 0 Then
                            GRSummary.N = GRSummary.N + 1
                            GRSummary.SumWeights = GRSummary.SumWeights + .F
                            GRSummary.SumLogGammaY1 = GRSummary.SumLogGammaY1 + .LogGamma * .F
                            ' D = 0 is skipped because y ln y tends to 0 there, while Math.Log(0)
                            ' would give negative infinity.
                            If .D > 0 Then
                                GRSummary.SumYLnY = GRSummary.SumYLnY + .D * Math.Log(.D) * .F
                            End If
                            GRSummary.SumT = GRSummary.SumT + .T * .F
                            GRSummary.SumYLnT = GRSummary.SumYLnT + .D * Math.Log(.T) * .F
                            GRSummary.SumY = GRSummary.SumY + .D * .F
                            ' Predictor totals are weighted by F, while minimums and maximums
                            ' ignore weights. Column K's value is read through
                            ' _valueTypes(K).VarNo.
                            For K = 1 To GRSummary.NumNXVars
                                X = _rawValues(_valueTypes(K).VarNo)
                                If X < VarMinimums(K) Then
                                    VarMinimums(K) = X
                                End If
                                If X > VarMaximums(K) Then
                                    VarMaximums(K) = X
                                End If
                                VarTotals(K) += X * .F
                            Next
                            K = GRSummary.NumNXVars + 1
                            VarTotals(K) += .D * .F
                            If .D < VarMinimums(K) Then
                                VarMinimums(K) = .D
                            End If
                            If .D > VarMaximums(K) Then
                                VarMaximums(K) = .D
                            End If
                            ' The weight and time slots are filled only when the model has a
                            ' frequency or time variable. Otherwise they keep their starting
                            ' extremes and a zero total.
                            If GRSummary.NumFreqs > 0 Then
                                K = GRSummary.NumNXVars + 2
                                VarTotals(K) += .F
                                If .F < VarMinimums(K) Then
                                    VarMinimums(K) = .F
                                End If
                                If .F > VarMaximums(K) Then
                                    VarMaximums(K) = .F
                                End If
                            End If
                            If GRSummary.NumTVars > 0 Then
                                K = GRSummary.NumNXVars + 3
                                VarTotals(K) += .T * .F
                                If .T < VarMinimums(K) Then
                                    VarMinimums(K) = .T
                                End If
                                If .T > VarMaximums(K) Then
                                    VarMaximums(K) = .T
                                End If
                            End If
                        End If
                    End With
                End If
            End If
        Next I
        Charting.AppHelpers.Tick()
        'Check sample size and weights
        If GRSummary.NumRows.Total <= 0 Or GRSummary.SumWeights <= 0 Then
            GRSummary.FormError = Charting.StringTable2.GetText(845348)
            Exit Sub
        End If
        ' MuBar is the pooled rate, weighted count over weighted exposure. For example, counts 2
        ' and 4 with times 1 and 3 give 6 / 4 = 1.5.
        GRSummary.MuBar = GRSummary.SumY / GRSummary.SumT
        ' LogLike0 is the Poisson log-likelihood with one common rate: the sum of f(y ln(MuBar t)
        ' - MuBar t - ln y!).
        GRSummary.LogLike0 = GRSummary.SumYLnT + Math.Log(Math.Abs(GRSummary.MuBar)) * GRSummary.SumY - _
            GRSummary.MuBar * GRSummary.SumT - GRSummary.SumLogGammaY1
        ' LogLikeMax is the saturated fit, where each expected count equals y: the sum of f(y ln y
        ' - y - ln y!).
        GRSummary.LogLikeMax = GRSummary.SumYLnY - GRSummary.SumY - GRSummary.SumLogGammaY1
        ' Trims the array to the accepted rows.
        ReDim Preserve _dataPoints(GRSummary.NumRows.Total)

        'Initialize the right-hand side categorical data types
        If GRSummary.NumCXVars > 0 Then
            For J = 1 To GRSummary.NumCXVars
                K = J + GRSummary.NumNXVars
                ' Once all levels are known, the helpers build CI and CIS from the collected
                ' levels and reference settings. NumLevels records the level count, which
                ' ComputeDesignRows uses to tell categorical variables from numeric ones.
                Charting.StorageHelper.AssignCategoryIndexes(GRSummary.Mdl.Cat(J).NumC, GRSummary.Mdl.Cat(J).C, GRSummary.Mdl.Vars(K).RefFlag, GRSummary.Mdl.Vars(K).Ref, GRSummary.Mdl.Cat(J).CI, GRSummary.Mdl.Cat(J).CIS)
                Charting.StorageHelper.ResolveIndexMap(GRSummary.Mdl.Cat(J).NumC, GRSummary.Mdl.Cat(J).C, GRSummary.Mdl.Cat(J).CI, GRSummary.Mdl.Cat(J).CIS, GRSummary.Mdl.Vars(K).Var)
                GRSummary.Mdl.Vars(K).NumLevels = GRSummary.Mdl.Cat(J).NumC
            Next

            For I = 1 To GRSummary.NumRows.Total
                With _dataPoints(I)
                    For J = 1 To GRSummary.NumCXVars
                        ' Replaces each row's first-seen index with its mapped level; for example,
                        ' CIndx 3 becomes CIS(3).
                        .CIndx(J) = GRSummary.Mdl.Cat(J).CIS(.CIndx(J))
                    Next
                End With
            Next

            K = 1
            Charting.RegressionEngine.SetupCategories(K, GRSummary.NumNXVars, GRSummary.NumCXVars, GRSummary.YPos, _categoryTypes, GRSummary.Mdl)
        End If

        ' SetupCategories and BuildModelTerms report problems in Mdl.FormError. It is copied to
        ' GRSummary so callers check one error field.
        If Len(GRSummary.Mdl.FormError) > 0 Then
            GRSummary.FormError = GRSummary.Mdl.FormError
            Exit Sub
        End If

        Charting.ModelFitter.BuildModelTerms(GRSummary.Mdl)
        If Len(GRSummary.Mdl.FormError) > 0 Then
            GRSummary.FormError = GRSummary.Mdl.FormError
            Exit Sub
        End If
        ' Contrasts must exist before ComputeDesignRows reads Vars(M).Contrast.
        Charting.ModelBuilder.SetupContrasts(GRSummary.NumNXVars, GRSummary.NumCXVars, GRSummary.Mdl)

        GRSummary.NX = GRSummary.Mdl.NumXs
        ComputeDesignRows(GRSummary, _dataPoints)

        SMInfo.NumActiveXs = GRSummary.Mdl.NumXs
        SMInfo.SumLogFactorialY = GRSummary.SumLogGammaY1
        ' IXD starts as the identity map 1..NumActiveXs, so every model column begins active in
        ' the submodel.
        SMInfo.IXD = New Integer(SMInfo.NumActiveXs) {}
        For J = 1 To SMInfo.NumActiveXs
            SMInfo.IXD(J) = J
        Next


        If Len(GRSummary.FormError) > 0 Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Fills each stored row's JDX with one value per active term, in term order. Nrows and Nobs
    ''' are added to, not reset, so they grow from their incoming values.
    ''' </summary>
    Private Sub ComputeDesignRows(ByRef GRSummary As GeoRegSumType, ByRef JD As DataPoint())
        Dim I As Integer, J As Integer, K As Integer, L As Integer, M As Integer
        Dim T As Double, X As Double

        ' With no model columns, no design rows are built.
        If GRSummary.Mdl.NumXs = 0 Then
            Exit Sub
        End If
        For I = 1 To GRSummary.NumRows.Total
            ' JDX has NumXs slots, but only the first K are written, where K is the number of
            ' active terms.
            ReDim JD(I).JDX(GRSummary.Mdl.NumXs)
            GRSummary.Nrows = GRSummary.Nrows + 1
            GRSummary.Nobs = GRSummary.Nobs + JD(I).F
            K = 0
            For J = 1 To GRSummary.Mdl.NumXs
                If GRSummary.Mdl.df(J).Active = 1 Then
                    K = K + 1
                    ' A term with no variables is the intercept column, with value 1.
                    If GRSummary.Mdl.df(J).NumVars = 0 Then
                        JD(I).JDX(K) = 1
                    Else
                        ' A term's value is the product over its variables. Numeric ones give
                        ' their X value, and categorical ones give the contrast entry for the
                        ' term's level and the row's level. For example, X = 2.5 times a contrast
                        ' of 1 gives 2.5.
                        For L = 1 To GRSummary.Mdl.df(J).NumVars
                            M = GRSummary.Mdl.df(J).VarId(L)
                            If GRSummary.Mdl.Vars(M).NumLevels <= 1 Then
                                If L = 1 Then
                                    X = JD(I).X(M + GRSummary.Mdl.Intercept)
                                Else
                                    X *= JD(I).X(M + GRSummary.Mdl.Intercept)
                                End If
                            Else
                                ' Categorical variables sit after the numeric ones, so M -
                                ' NumNXVars is their position in CIndx.
                                T = GRSummary.Mdl.Vars(M).Contrast(GRSummary.Mdl.df(J).Lvl(L), JD(I).CIndx(M - GRSummary.NumNXVars))
                                If L = 1 Then
                                    X = T
                                Else
                                    X *= T
                                End If
                            End If
                        Next
                        JD(I).JDX(K) = X
                    End If
                End If
            Next
        Next

    End Sub
End Class
End Namespace
