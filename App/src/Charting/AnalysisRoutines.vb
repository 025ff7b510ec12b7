' Fits and reports a mixed model from per-subject records that are read in subject order from a
' binary work file, so every pass seeks back to the start before its subject loop.
' ComputeModelStatistic builds pooled cross-products, a residual variance and the estimability
' projection held in state.Estimability, which CheckEstimability and BuildAdjustedMeansTests later
' read. EvaluateModelPool fills one pool's G and R parameters and its likelihood. RunPoolAnalysis
' turns per-subject derivative pieces into a gradient, a Hessian and their inverses.
' RunFullAnalysis uses those inverses to build an adjusted fixed-effect covariance, then prepares
' contrasts, covariate value combinations and the hypothesis design matrix, all through the shared
' AnalysisState.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Module AnalysisRoutines

    ''' <summary>
    ''' Pools X'X, X'Y and Y'Y over every subject record and solves for beta from the inverse of
    ''' X'X. The residual variance is SSE divided by (total rows minus numXs plus the rank value
    ''' that InvertWithRank returns). It also stores the projection built from xxInv and xx, which
    ''' later estimability checks compare contrast rows against. The work file is opened at the
    ''' start and closed at the end.
    ''' </summary>
    Sub ComputeModelStatistic(ByRef state As MixedModelTypes.AnalysisState)

        Dim beta() As Double
        Dim quad, cross As Double
        Dim subj, row, col, k, ni, totalRows, numXs, estParms As Integer
        Dim sData(0) As MixedModelTypes.MxM_SDataType
        Dim sse As Double
        Dim rank As Integer
        Dim det As Double
        Dim xx(,), xxSubj(,), xxInv(,) As Double
        Dim xy(), xySubj() As Double
        Dim yy As Double

        Call FileHelpers.OpenDataFile(1, StringTable2.GetText(1037022), StringTable2.GetText(533622), state.FileNumber, state.WorkFile, FileHelpers.StorageFormat.Binary)
        ' Records hold no subject key and are read one per subject in order, so reading must begin
        ' at offset zero.
        Call state.WorkFile.Seek(0L, System.IO.SeekOrigin.Begin)
        numXs = state.Model.NumXs
        ' The arrays are 1-based, and ReDim zeroes them so that the sums below start from zero.
        ReDim xx(numXs, numXs)
        ReDim xy(numXs)
        yy = 0.0#
        totalRows = 0

        'Accumulate X'X, X'Y and Y'Y over all subjects
        '---------------------------------------------
        For subj = 1 To state.NumSubjects
            ' The record read on each pass must belong to subject subj, because its row count is
            ' taken from state.Subjects(subj).
            Call state.WorkFile.ReadRecord(sData(0))
            ni = state.Subjects(subj).validRowsCount
            totalRows = totalRows + ni
            With sData(0)
                ' Builds this subject's ni-row contribution to X'X and X'Y. Y'Y is summed directly
                ' in the loop below.
                Call MatrixPrinter.CrossProductTransposed(ni, numXs, .Xi, xxSubj)
                Call MatrixPrinter.MultiplyVectorSparse(1, ni, numXs, .Xi, .Yi, xySubj)
                For k = 1 To ni
                    yy = yy + .Yi(k) * .Yi(k)
                Next k
            End With
            ' Only the lower triangle (row >= col) is accumulated, which halves the work. The
            ' upper triangle is mirrored after all subjects are added.
            For col = 1 To numXs
                xy(col) = xy(col) + xySubj(col)
                For row = col To numXs
                    xx(row, col) = xx(row, col) + xxSubj(row, col)
                Next row
            Next col
        Next subj

        ' Makes xx fully symmetric before it is inverted and used in the quadratic form.
        For col = 1 To numXs
            For row = col + 1 To numXs
                xx(col, row) = xx(row, col)
            Next row
        Next col

        Call MatrixPrinter.InvertWithRank(0, xx, xxInv, numXs, det, rank, state.Tolerance)
        ' beta is xxInv times X'Y. quad = beta'X'X beta and cross = beta'X'Y feed the SSE
        ' expansion below.
        Call MatrixPrinter.MultiplyVectorSparse(0, numXs, numXs, xxInv, xy, beta)
        Call MatrixPrinter.QuadraticFormSparse(numXs, beta, xx, quad)
        Call MatrixPrinter.DotProduct(numXs, beta, xy, cross)
        ' Expands (y - Xb)'(y - Xb) = y'y - 2b'X'y + b'X'Xb, so no second pass over the data is
        ' needed. Example: yy=100, cross=80, quad=70 gives sse = 100 - 160 + 70 = 10.
        sse = yy - 2.0# * cross + quad
        ' Example: numXs=4 and a returned rank value of 1 give estParms=3, so 50 rows divide SSE
        ' by 47.
        estParms = numXs - rank
        ' A zero or negative denominator falls back to Sigma2 = 1 rather than dividing by it.
        If totalRows - estParms > 0 Then
            state.Sigma2 = sse / (totalRows - estParms)
        Else
            state.Sigma2 = 1.0#
        End If

        ' CheckEstimability reads validRowsCount as the projection's column count and uses the
        ' fixed 1e-5 tolerance.
        state.Estimability.validRowsCount = numXs
        state.Estimability.Tolerance = 0.00001
        Call MatrixPrinter.MultiplyMatricesTransposed(0, numXs, numXs, numXs, xxInv, xx, state.Estimability.Projection)
        Call state.WorkFile.Close()

    End Sub

    ''' <summary>
    ''' Marks each row of detail.X as estimable (1) or not (0) by multiplying it by flags.Projection
    ''' and checking that the product reproduces the row within tolerance. Estimable(0) is an
    ''' overall flag that stays 1 only if every row passes.
    ''' </summary>
    Sub CheckEstimability(ByRef detail As Statistics.CDetailType, ByRef flags As MixedModelTypes.EstimableFlags)

        Dim col As Integer
        Dim product(,) As Double
        Dim row As Integer

        ' ReDim zeroes Estimable. Index 0 holds the overall flag and indices 1..Nrows hold the
        ' per-row flags.
        ReDim detail.Estimable(detail.Nrows)
        Call MatrixPrinter.MultiplyMatricesTransposed(0, detail.Nrows, detail.NCols, flags.validRowsCount, detail.X, flags.Projection, product)
        detail.Estimable(0) = 1
        For row = 1 To detail.Nrows
            detail.Estimable(row) = 1
            For col = 1 To detail.NCols
                ' A zero entry has no magnitude to scale by, so the test is absolute: with
                ' tolerance 1e-5, a product of 4e-6 passes. Nonzero entries use a relative test:
                ' an entry of 2.0 against 2.00003 differs by 3e-5, which is at least 2e-5, so the
                ' row fails.
                If detail.X(row, col) = 0.0# Then
                    If Math.Abs(detail.X(row, col) - product(row, col)) >= flags.Tolerance Then
                        detail.Estimable(row) = 0
                        detail.Estimable(0) = 0
                    End If
                ElseIf Math.Abs(detail.X(row, col) - product(row, col)) >= flags.Tolerance * Math.Abs(detail.X(row, col)) Then
                    detail.Estimable(row) = 0
                    detail.Estimable(0) = 0
                End If
            Next col
        Next row

    End Sub

    ''' <summary>
    ''' Builds the one-row L matrix for the least-squares mean of the level combination stored in
    ''' model.df(dfIndex), for the term termIndex. Each design column gets a weight that depends on
    ''' how its class variables overlap the term's. The result is written back to LSMean(0) of that
    ''' df entry, with alpha and the df label set.
    ''' </summary>
    Sub BuildLsMeanContrast(ByRef termIndex As Integer, ByRef dfIndex As Integer, ByRef alpha As Double, ByRef model As Statistics.MdlModelType)

        ' An out-of-range term index leaves the model untouched.
        If termIndex < 1 Or termIndex > model.NumTerms Then
            Exit Sub
        End If

        Dim dfLevels(), termVarIds() As Integer
        Dim tv, k, v, inTerm As Integer
        Dim matchPos() As Integer
        Dim matchCount As Integer
        Dim matchedIds() As Integer
        Dim sharedCount, numClassVars As Integer
        Dim numLevels() As Integer
        Dim test As Statistics.LinTestType
        Dim s, col, colClassVars As Integer
        Dim divisor, divisor2 As Double
        Dim levelHit, varHit As Integer

        test = CType(model.df(dfIndex).LSMean(0).Clone(), Statistics.LinTestType)
        test.Ls.Alpha = alpha
        test.Name = model.df(dfIndex).Label
        ' The count comes from the df entry, but the ids come from the term, so the term must
        ' supply at least numClassVars class variable ids.
        numClassVars = model.df(dfIndex).V.NumClassVars
        ReDim dfLevels(numClassVars)
        ReDim termVarIds(numClassVars)
        ReDim numLevels(numClassVars)
        For v = 1 To numClassVars
            dfLevels(v) = model.df(dfIndex).V.ClassLvl(v)
            termVarIds(v) = model.Terms(termIndex).V.ClassVarId(v)
            numLevels(v) = model.Vars(termVarIds(v)).NumLevels
        Next v

        test.L.Nrows = 1
        test.L.NCols = model.NumXs
        ReDim test.L.X(test.L.Nrows, test.L.NCols)

        For col = 1 To model.NumXs
            ' df is indexed by design column here, one entry per X column, while dfIndex above
            ' selects the target entry.
            With model.df(col)
                colClassVars = .V.NumClassVars
                ' Columns with no class variables, such as the intercept or pure covariates, get
                ' weight 1.
                If colClassVars = 0 Then
                    test.L.X(1, col) = 1.0#
                Else
                    ReDim matchedIds(numClassVars)
                    ReDim matchPos(numClassVars)
                    sharedCount = 0
                    matchCount = 0
                    ' For each term variable, finds it among this column's class variables.
                    ' sharedCount counts shared variables. matchCount counts those whose level
                    ' also equals the target level. A level mismatch exits without recording a
                    ' match.
                    For tv = 1 To numClassVars
                        For k = 1 To colClassVars
                            If termVarIds(tv) = .V.ClassVarId(k) Then
                                matchedIds(tv) = .V.ClassVarId(k)
                                sharedCount = sharedCount + 1
                                If dfLevels(tv) <> .V.ClassLvl(k) Then
                                    Exit For
                                End If
                                matchPos(tv) = k
                                matchCount = matchCount + 1
                                Exit For
                            End If
                        Next k
                    Next tv

                    ' The column shares nothing with the term, so it is averaged over its levels.
                    ' Example: an unrelated 3-level factor gets 1/3.
                    If sharedCount = 0 Then
                        test.L.X(1, col) = 1.0# / .V.NumLevels
                    ElseIf sharedCount = colClassVars Then
                        If matchCount = sharedCount Then
                            test.L.X(1, col) = 1.0#
                        Else
                            test.L.X(1, col) = 0.0#
                        End If
                    ElseIf sharedCount = numClassVars Then
                        If matchCount = sharedCount Then
                            divisor = 1.0#
                            For k = 1 To colClassVars
                                inTerm = 0
                                ' matchedIds is filled at term positions, and in this branch every
                                ' term variable was shared, so positions 1..sharedCount are all
                                ' set.
                                For s = 1 To sharedCount
                                    If matchedIds(s) = .V.ClassVarId(k) Then
                                        inTerm = 1
                                        Exit For
                                    End If
                                Next s
                                If inTerm = 0 Then
                                    divisor = divisor * model.Vars(.V.ClassVarId(k)).NumLevels
                                End If
                            Next k
                            test.L.X(1, col) = 1.0# / divisor
                        Else
                            test.L.X(1, col) = 0.0#
                        End If
                    Else
                        ' Partial overlap: the counts are redone per column variable, and divisor2
                        ' multiplies the level counts of column variables not in the term.
                        ' Example: target (a1,b1) and column A*C at a1 with 2 C levels gives 1
                        ' shared, 1 matched, divisor2=2, weight 0.5.
                        divisor2 = 1.0#
                        sharedCount = 0
                        matchCount = 0
                        For k = 1 To colClassVars
                            varHit = 0
                            levelHit = 0
                            For tv = 1 To numClassVars
                                If termVarIds(tv) = .V.ClassVarId(k) Then
                                    sharedCount = sharedCount + 1
                                    varHit = 1
                                    If dfLevels(tv) = .V.ClassLvl(k) Then
                                        matchCount = matchCount + 1
                                        levelHit = 1
                                    End If
                                End If
                            Next tv
                            If varHit = 0 Then
                                divisor2 = divisor2 * model.Vars(.V.ClassVarId(k)).NumLevels
                            End If
                        Next k
                        ' A nonzero weight needs at least one shared variable, all shared levels
                        ' matching, and at least one extra variable with more than one level.
                        If sharedCount > 0 And sharedCount = matchCount And divisor2 > 1.0# Then
                            test.L.X(1, col) = 1.0# / divisor2
                        Else
                            test.L.X(1, col) = 0.0#
                        End If
                    End If
                End If
            End With
        Next col

        model.df(dfIndex).LSMean(0) = CType(test.Clone(), Statistics.LinTestType)

    End Sub

    ''' <summary>
    ''' Gives test.C one factor per hypothesis mu column. Each factor is a single row of ones,
    ''' NumLevels wide for a factor with more than one level and 1 by 1 otherwise.
    ''' </summary>
    Sub InitializeContrastDetails(ByRef test As Statistics.LinTestType, ByRef hypo As Statistics.HypoTestType, ByRef factors() As StatisticalTypes.FactorType)

        Dim i, row, col, nCols, nRows, varId As Integer

        test.C.NumVars = hypo.NumMuCols
        ReDim test.C.V(hypo.NumMuCols)
        For i = 1 To hypo.NumMuCols
            varId = hypo.VarId(i)
            ' Factors with one or zero levels collapse to a 1-by-1 entry of 1.
            If factors(varId).NumLevels > 1 Then
                nRows = 1
                nCols = factors(varId).NumLevels
            Else
                nRows = 1
                nCols = 1
            End If
            With test.C.V(i)
                .NCols = nCols
                .Nrows = nRows
                ReDim .X(nRows, nCols)
                For row = 1 To nRows
                    For col = 1 To nCols
                        .X(row, col) = 1.0#
                    Next col
                Next row
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Builds a symmetric size-by-size matrix from columns colA and colB of source. Equal columns
    ''' give a times a-transposed, and different columns give a b' + b a'. Example: a=(1,2), b=(3,4)
    ''' gives [[6,10],[10,16]]. result is reset on entry, so it holds only this call's product.
    ''' </summary>
    Sub AccumulateCrossProducts(ByRef colA As Integer, ByRef colB As Integer, ByRef size As Integer, ByRef rowCount As Integer, ByRef source(,) As Double, ByRef result(,) As Double)

        Dim row, col As Integer
        Dim term1, term2 As Double

        ReDim result(size, size)
        If colA = colB Then
            For row = 1 To size
                ' Only the upper triangle is computed, and each value is mirrored into the lower
                ' one.
                For col = row To size
                    term1 = source(row, colA) * source(col, colB)
                    result(row, col) = result(row, col) + term1
                    result(col, row) = result(row, col)
                Next col
            Next row
        Else
            For row = 1 To size
                For col = row To size
                    term1 = source(row, colA) * source(col, colB)
                    term2 = source(row, colB) * source(col, colA)
                    result(row, col) = result(row, col) + term1 + term2
                    result(col, row) = result(row, col)
                Next col
            Next row
        End If

    End Sub

    ''' <summary>
    ''' Returns a label that fits maxWidth as measured by ReportPrinter.TextWidth. In mode 0 it
    ''' joins the effect's variable names and, if too wide, truncates every name to 9, 8, ...
    ''' characters. Any other mode trims defaultLabel one character at a time instead.
    ''' </summary>
    Function BuildEffectLabel(ByRef mode As Integer, ByRef maxWidth As Integer, ByRef defaultLabel As String, ByRef df As Statistics.MLDFType) As String

        Dim nameLength As Integer
        Dim varName As String
        Dim k, done As Integer
        Dim label As String
        Dim width As Integer

        If mode = 0 Then
            ' With no variables, df.Label is returned as it is, without a width check.
            If df.NumVars = 0 Then
                label = df.Label
            Else
                label = ""
                For k = 1 To df.NumVars
                    varName = df.NameVars(k)
                    If Len(varName) > 0 Then
                        If Len(label) = 0 Then
                            label = varName
                        Else
                            label = label & StringTable2.GetText(181313) & varName
                        End If
                    End If
                Next k

                'Shorten the variable names until the label fits
                done = 0
                ' Starts at 10 so the first shortening pass uses 9 characters. Names already
                ' shorter than the limit pass through Left unchanged.
                nameLength = 10
                width = ReportPrinter.TextWidth(label)
                Do While width > maxWidth And done = 0
                    nameLength = nameLength - 1
                    ' Below one character the loop stops, leaving the one-character-per-name label
                    ' even if it is still too wide.
                    If nameLength < 1 Then
                        done = 1
                    Else
                        label = ""
                        For k = 1 To df.NumVars
                            varName = df.NameVars(k)
                            If Len(varName) > 0 Then
                                If Len(label) = 0 Then
                                    label = Left(varName, nameLength)
                                Else
                                    label = label & StringTable2.GetText(181313) & Left(varName, nameLength)
                                End If
                            End If
                        Next k
                        width = ReportPrinter.TextWidth(label)
                    End If
                Loop
            End If
        Else
            label = defaultLabel
            ' The label is first capped at maxWidth characters, then shortened until its rendered
            ' width fits.
            If Len(label) > maxWidth Then
                label = Left(label, maxWidth)
            End If
            nameLength = Len(label)
            width = ReportPrinter.TextWidth(label)
            Do While width > maxWidth
                nameLength = nameLength - 1
                ' Setting width to -1 ends the loop and leaves the last label built, at one
                ' character.
                If nameLength < 1 Then
                    width = -1
                Else
                    label = Left(label, nameLength)
                    width = ReportPrinter.TextWidth(label)
                End If
            Loop
        End If

        Return label

    End Function

    ''' <summary>
    ''' For every group and every G unit, builds a numXs-by-numXs 0/1 matrix that marks the (GRow,
    ''' GCol) cells listed for that unit in the group's non-zero list. The mark is mirrored so each
    ''' matrix is symmetric. The full list is scanned once per unit.
    ''' </summary>
    Sub BuildGroupDesignMatrices(ByRef state As MixedModelTypes.AnalysisState)

        Dim unit, numUnits, row, col, k, numXs, grp As Integer

        For grp = 1 To state.NumGroups
            numUnits = state.GStructure(grp).NumGU
            numXs = state.GroupModels(grp).NumXs
            ReDim state.GStructure(grp).GD(numUnits)
            For unit = 1 To numUnits
                ' Sized by the group model's NumXs, so every GRow and GCol in the list must fall
                ' within 1..NumXs.
                ReDim state.GStructure(grp).GD(unit).X(numXs, numXs)
                With state.GStructure(grp)
                    For k = 1 To .Gnz.NumNonZero
                        If unit = .Gnz.NonZero(k).GUid Then
                            row = .Gnz.NonZero(k).GRow
                            col = .Gnz.NonZero(k).GCol
                            state.GStructure(grp).GD(unit).X(row, col) = 1.0#
                            If row <> col Then
                                state.GStructure(grp).GD(unit).X(col, row) = 1.0#
                            End If
                        End If
                    Next k
                End With
            Next unit
        Next grp

    End Sub

    ''' <summary>
    ''' Fills one pool entry's G and R parameters, either from defaults (1 for variances,
    ''' StartCorr(StartCorrIndex) for correlations) or, when UseStartValues is set, from consecutive
    ''' entries of the pool's T vector. It retries failing G levels and R sets up to MaxTries,
    ''' computes the likelihood, and records the pool as the current best.
    ''' </summary>
    Sub EvaluateModelPool(ByRef poolIndex As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef panel As BRAVATRO.PanelFrm)

        ' The pool starts as acceptable and is cleared when any group level fails its G check.
        state.Pool(poolIndex).GOkay = 1

        Dim parmValue As Double
        Dim unitA, unitB, grpR As Integer
        Dim det As Double
        Dim gMat(,), gInv(,) As Double
        Dim rank, level, unit, attempt, bestIndex, candidate, k As Integer
        ' tIndex is never reset, so T is consumed strictly in request order: G diagonals, then G
        ' off-diagonals per attempt, level and group, then R diagonals and correlations per
        ' attempt.
        Dim tIndex As Integer = 0
        Dim grp As Integer

        'G matrix parameters
        '-------------------
        For grp = 1 To state.NumGroups
            For level = 1 To state.GStructure(grp).NumGrpLevels
                For attempt = 1 To state.MaxTries
                    ' gMat is rebuilt from zero on every attempt.
                    ReDim gMat(state.GStructure(grp).NumGUDiag, state.GStructure(grp).NumGUDiag)
                    For unit = 1 To state.GStructure(grp).NumGU
                        ' Single-term units are variances. ParmG is indexed by the unit's GUid,
                        ' and gMat gets the parameter passed through TransformParameter a second
                        ' time with mode 0.
                        If state.GStructure(grp).GU(unit).NumTrms = 1 Then
                            If state.UseStartValues = 0 Then
                                parmValue = 1.0#
                            Else
                                tIndex = tIndex + 1
                                parmValue = state.Pool(poolIndex).T(tIndex)
                            End If
                            parmValue = Transform.TransformParameter(2, 1, parmValue)
                            unitA = state.GStructure(grp).GU(unit).Trm(1).GUid
                            state.Pool(poolIndex).GR(grp).Grp(level).ParmG(unitA) = parmValue
                            gMat(unitA, unitA) = Transform.TransformParameter(2, 0, parmValue)
                        End If
                    Next unit

                    ' Two-term units are off-diagonal entries. Their ParmG slot is indexed by unit
                    ' position, not by GUid, and the transform code is 4 or 3 depending on
                    ' CorrelationFlag.
                    If state.GStructure(grp).OffDiag = 1 Then
                        For unit = 1 To state.GStructure(grp).NumGU
                            If state.GStructure(grp).GU(unit).NumTrms = 2 Then
                                unitA = state.GStructure(grp).GU(unit).Trm(1).GUid
                                unitB = state.GStructure(grp).GU(unit).Trm(2).GUid
                                If state.CorrelationFlag <> 0 Then
                                    If state.UseStartValues = 0 Then
                                        parmValue = state.StartCorr(state.StartCorrIndex)
                                    Else
                                        tIndex = tIndex + 1
                                        parmValue = state.Pool(poolIndex).T(tIndex)
                                    End If
                                    state.Pool(poolIndex).GR(grp).Grp(level).ParmG(unit) = Transform.TransformParameter(4, 1, parmValue)
                                Else
                                    If state.UseStartValues = 0 Then
                                        parmValue = state.StartCorr(state.StartCorrIndex)
                                    Else
                                        tIndex = tIndex + 1
                                        parmValue = state.Pool(poolIndex).T(tIndex)
                                    End If
                                    state.Pool(poolIndex).GR(grp).Grp(level).ParmG(unit) = Transform.TransformParameter(3, 1, parmValue)
                                End If
                                ' gMat receives the untransformed value, while ParmG holds the
                                ' transformed one.
                                gMat(unitA, unitB) = parmValue
                                gMat(unitB, unitA) = gMat(unitA, unitB)
                            End If
                        Next unit
                    End If

                    With state.Pool(poolIndex).GR(grp).Grp(level)
                        .GOkay = 1
                        If state.GStructure(grp).OffDiag = 1 Then
                            ' Only groups with off-diagonal terms are inverted. A negative
                            ' determinant marks this level and the whole pool as failed, so
                            ' diagonal-only groups always pass.
                            Call MatrixPrinter.InvertWithRank(0, gMat, gInv, state.GStructure(grp).NumGUDiag, det, rank, state.Tolerance)
                            If det < 0.0# Then
                                .GOkay = 0
                                state.Pool(poolIndex).GOkay = 0
                            End If
                        End If
                        ' Success ends the retries. With UseStartValues = 0 every retry produces
                        ' the same values, so a failing level fails on every attempt.
                        If .GOkay = 1 Then
                            Exit For
                        End If
                    End With
                Next attempt

                ' A level that never passed leaves the pool marked as failed.
                If state.Pool(poolIndex).GR(grp).Grp(level).GOkay = 0 Then
                    state.Pool(poolIndex).GOkay = 0
                End If
            Next level
        Next grp

        'R matrix parameters
        '-------------------
        For attempt = 1 To state.MaxTries
            ' Each attempt rebuilds every R block from fresh values and then lets Transform.CheckR
            ' set ROKay. A passing check stops the retries.
            For grp = 1 To state.NumRBlocks
                For grpR = 1 To state.Pool(poolIndex).ParmR(grp).NGrps
                    With state.Pool(poolIndex).ParmR(grp).Grp(grpR)
                        .RDim = state.RDim
                        For k = 1 To .NDiag
                            If state.UseStartValues = 0 Then
                                parmValue = 1.0#
                            Else
                                tIndex = tIndex + 1
                                parmValue = state.Pool(poolIndex).T(tIndex)
                            End If
                            .Diag(k) = Transform.TransformParameter(2, 1, parmValue)
                        Next k
                        ' Correlations use transform code 1 or 0 depending on CorrelationFlag, and
                        ' diagonals always use code 2.
                        If state.CorrelationFlag <> 0 Then
                            For k = 1 To .NCorr
                                If state.UseStartValues = 0 Then
                                    parmValue = state.StartCorr(state.StartCorrIndex)
                                Else
                                    tIndex = tIndex + 1
                                    parmValue = state.Pool(poolIndex).T(tIndex)
                                End If
                                .Corr(k) = Transform.TransformParameter(1, 1, parmValue)
                            Next k
                        Else
                            For k = 1 To .NCorr
                                If state.UseStartValues = 0 Then
                                    parmValue = state.StartCorr(state.StartCorrIndex)
                                Else
                                    tIndex = tIndex + 1
                                    parmValue = state.Pool(poolIndex).T(tIndex)
                                End If
                                .Corr(k) = Transform.TransformParameter(0, 1, parmValue)
                            Next k
                        End If
                    End With
                    ' Expands this group's parameters into state.RStructure with dimension RDim.
                    Call MatrixIo.BuildRMatrix(state.CorrelationFlag, state.Pool(poolIndex).ParmR(grp).Grp(grpR), state.RDim, state.RStructure)
                Next grpR
            Next grp
            Call Transform.CheckR(state.Pool(poolIndex))
            If state.Pool(poolIndex).ROKay = 1 Then
                Exit For
            End If
        Next attempt

        Call ModelDataBuilder.ComputeLikelihood(poolIndex, state, panel)

        ' bestIndex keeps its default of zero here, so the pool is also copied into Pool(0). Its
        ' likelihood becomes Fit.MaxLikelihood and BestLikelihood.
        state.BestPool = CType(state.Pool(poolIndex).Clone(), MixedModelTypes.MxM_PoolType)
        state.BestIndex = bestIndex
        state.Fit.MaxLikelihood = state.Pool(poolIndex).Likelihood
        state.Pool(bestIndex) = CType(state.Pool(poolIndex).Clone(), MixedModelTypes.MxM_PoolType)
        candidate = bestIndex
        If state.Pool(candidate).Likelihood > state.Fit.MaxLikelihood Then
            state.Fit.MaxLikelihood = state.Pool(candidate).Likelihood
            state.BestIndex = candidate
            state.BestPool = CType(state.Pool(candidate).Clone(), MixedModelTypes.MxM_PoolType)
        End If
        state.BestLikelihood = state.Fit.MaxLikelihood

    End Sub

    ''' <summary>
    ''' Computes the gradient and Hessian of the variance parameters for one pool. Per-subject
    ''' derivative pieces are accumulated through V, its inverse, V^-1 X and the Z matrices. These
    ''' are combined according to HessianType and hessianOption, the Hessian is inverted into Vc,
    ''' and H is inverted into W. A pool flagged with LikeTrouble stops right after storage is
    ''' allocated.
    ''' </summary>
    Sub RunPoolAnalysis(ByRef poolIndex As Integer, ByRef hessianOption As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef panel As BRAVATRO.PanelFrm)

        Dim minPivot As Double
        Dim zMats(,) As MatrixPrinter.MatrixType
        Dim cross2(,), cross3(,) As Double
        Dim rank2, structCount As Integer
        Dim structValues() As Double
        Dim structRows(), structCols() As Integer
        Dim det As Double
        Dim rank As Integer
        Dim tol As Double
        Dim note As String
        Dim i, p, q, ni, numXs As Integer
        Dim sData(0) As MixedModelTypes.MxM_SDataType

        Call Transform.PrepareModel(poolIndex, state, panel)
        Call BuildGroupDesignMatrices(state)
        ' Subject records are read in order from the start of the work file, which must already be
        ' open.
        Call state.WorkFile.Seek(0L, System.IO.SeekOrigin.Begin)
        numXs = state.Model.NumXs
        tol = state.Tolerance
        Call AppHelpers.Tick()

        ' Hy starts as a clone of SData2, then its per-parameter arrays are resized for NumParms
        ' and numXs.
        state.Pool(poolIndex).Hy = CType(state.SData2.Clone(), MixedModelTypes.MxM_SData2Type)
        With state.Pool(poolIndex)
            ReDim .Hy.Pvec(state.NumParms)
            ReDim .Hy.Pmat(state.NumParms, state.NumParms)
            ReDim .Hy.H(state.NumParms, state.NumParms)
            For i = 1 To state.NumParms
                With .Hy.Pvec(i)
                    ReDim .P(numXs, numXs)
                    ReDim .H2r(numXs, 1)
                    ReDim .H3r(numXs, numXs)
                End With
                For p = 1 To state.NumParms
                    ReDim state.Pool(poolIndex).Hy.Pmat(i, p).Hrs2(1, 1)
                    ReDim state.Pool(poolIndex).Hy.Pmat(i, p).Hrs3(numXs, numXs)
                Next p
            Next i

            ' Exits before any accumulation, leaving Gradient, Hessian, Vc and W as they were.
            If state.Pool(poolIndex).LikeTrouble = 1 Then
                Exit Sub
            End If

            ' The C matrices are derived from XvX1 before the subject loop, so they are available
            ' while derivatives are accumulated.
            Call TensorBuilder.BuildCMatrices(numXs, state.Pool(poolIndex).XvX1, .Hy.C, .Hy.CP, state.Tolerance)

            'Accumulate derivative pieces over all subjects
            '----------------------------------------------
            For i = 1 To state.NumSubjects
                note = StringTable2.GetText(1038957) & i
                Call RichTextHelper.AppendNote(panel.RichTextBox_Notes, note)
                Call state.WorkFile.ReadRecord(sData(0))
                ni = state.Subjects(i).validRowsCount
                .Hy.Ni = ni
                Call ModelDataBuilder.GetSubjectStructure(poolIndex, i, structCount, structRows, structCols, structValues, state, panel)
                Call ModelDataBuilder.BuildV(ni, state.NumGroups, sData(0), state.Pool(poolIndex).GR, .Hy.V, structCount, structRows, structCols, structValues)
                ' Inverts this subject's ni-by-ni V and forms V^-1 combined with the subject's X.
                ' Transform.AccumulateDerivatives then adds this subject's share to the Pvec and
                ' Pmat pieces.
                Call MatrixPrinter.InvertWithRank(0, .Hy.V, .Hy.V1, ni, det, rank, tol)
                Call MatrixPrinter.MultiplyMatricesTransposed(1, ni, ni, numXs, .Hy.V1, sData(0).Xi, .Hy.V1X)
                Call Transform.BuildZMatrices(state, sData(0), zMats)
                Call Transform.AccumulateDerivatives(poolIndex, hessianOption, i, state, sData(0), zMats)
            Next i

            'Gradient
            '--------
            ReDim .Hy.Hessian(state.NumParms, state.NumParms)
            ReDim .Hy.Gradient(state.NumParms)
            For p = 1 To state.NumParms
                ' G3 is reduced by the trace of H3r over the numXs diagonal entries before it is
                ' used in the gradient.
                .Hy.Pvec(p).G3 = .Hy.Pvec(p).G3 - MatrixPrinter.Trace(numXs, .Hy.Pvec(p).H3r)
                ' hessianOption 0 always uses -G2. Otherwise the gradient is G1 + G2, with G3
                ' added when HessianType is not 0.
                If state.HessianType = 0 Then
                    If hessianOption = 0 Then
                        .Hy.Gradient(p) = -.Hy.Pvec(p).G2
                    Else
                        .Hy.Gradient(p) = .Hy.Pvec(p).G1 + .Hy.Pvec(p).G2
                    End If
                Else
                    If hessianOption = 0 Then
                        .Hy.Gradient(p) = -.Hy.Pvec(p).G2
                    Else
                        .Hy.Gradient(p) = .Hy.Pvec(p).G1 + .Hy.Pvec(p).G2 + .Hy.Pvec(p).G3
                    End If
                End If
            Next p

            'Hessian
            '-------
            For p = 1 To state.NumParms
                For q = 1 To state.NumParms
                    Call MatrixPrinter.MultiplyMatricesTransposed(1, numXs, 1, 1, .Hy.Pvec(p).H2r, .Hy.Pvec(q).H2r, cross2)
                    Call MatrixPrinter.MultiplyMatricesTransposed(0, numXs, numXs, numXs, .Hy.Pvec(p).H3r, .Hy.Pvec(q).H3r, cross3)
                    With state.Pool(poolIndex).Hy.Pmat(p, q)
                        ' H2rs is Hrs2 minus twice the product of the two H2r columns. H3rs is the
                        ' trace of Hrs3 minus the trace of H3r_p times H3r_q.
                        .H2rs = .Hrs2(1, 1) - cross2(1, 1) * 2.0#
                        .H3rs = MatrixPrinter.Trace(numXs, .Hrs3)
                        .H3rs = .H3rs - MatrixPrinter.Trace(numXs, cross3)
                        ' Option 0 takes the negated H1 term, option 1 halves it, and other
                        ' options average the summed terms. Example: HessianType 1, option 2,
                        ' H1rs=4, H2rs=-1, H3rs=2 gives (4 - 1 + 2) * 0.5 = 2.5.
                        If state.HessianType = 0 Then
                            Select Case hessianOption
                                Case 0
                                    .Hessian = -.H1rs
                                Case 1
                                    .Hessian = -.H1rs * 0.5
                                Case Else
                                    .Hessian = (.H1rs + .H2rs) * 0.5
                            End Select
                        Else
                            Select Case hessianOption
                                Case 0
                                    .Hessian = -(.H1rs + .H3rs)
                                Case 1
                                    .Hessian = -(.H1rs + .H3rs) * 0.5
                                Case Else
                                    .Hessian = (.H1rs + .H2rs + .H3rs) * 0.5
                            End Select
                        End If
                        state.Pool(poolIndex).Hy.Hessian(p, q) = .Hessian
                    End With
                Next q
            Next p
        End With

        With state.Pool(poolIndex)
            ' Vc is the inverse of the Hessian. HessWarning is 1 when det <= tol and becomes 2
            ' when any diagonal of Vc is <= tol.
            Call MatrixPrinter.InvertWithRank(0, .Hy.Hessian, .Hy.Vc, state.NumParms, det, rank, tol)
            .Hy.HessWarning = 0
            If det <= tol Then
                .Hy.HessWarning = 1
            End If
            For i = 1 To state.NumParms
                If .Hy.Vc(i, i) <= tol Then
                    .Hy.HessWarning = 2
                End If
            Next i
            If .Hy.HessWarning > 0 Then
                ' Rows and columns of the Hessian for parameters with a non-positive variance are
                ' zeroed, and Vc is recomputed from the reduced matrix.
                For i = 1 To state.NumParms
                    If .Hy.Vc(i, i) <= tol Then
                        For p = 1 To state.NumParms
                            .Hy.Hessian(i, p) = 0.0#
                            .Hy.Hessian(p, i) = 0.0#
                        Next p
                    End If
                Next i
                Call MatrixPrinter.InvertWithRank(0, .Hy.Hessian, .Hy.Vc, state.NumParms, det, rank, tol)
            End If

            note = StringTable2.GetText(1038998)
            Call RichTextHelper.AppendNote(panel.RichTextBox_Notes, note)
            Call AppHelpers.Tick()
            ' W is the inverse of H, and its determinant output lands in minPivot.
            Call MatrixPrinter.InvertWithRank(0, .Hy.H, .Hy.W, state.NumParms, minPivot, rank2, state.Tolerance)
        End With

    End Sub

    ''' <summary>
    ''' Combines the contrast's factor matrices into one matrix by successive Kronecker products,
    ''' working from the last factor to the first and starting from a 1-by-1 matrix of 1. Row and
    ''' column counts multiply at each step. Example: factors of 1x3 and 2x2 give a 2x6 result,
    ''' which is copied into result.
    ''' </summary>
    Sub ComputeContrastProduct(ByRef mode As Integer, ByRef contrast As Statistics.ContrastType, ByRef nRows As Integer, ByRef nCols As Integer, ByRef result(,) As Double)

        Dim k, col, factorCols, prodCols, factorRows, prodRows As Integer
        Dim current(,) As Double
        Dim product(,) As Double

        nRows = 1
        nCols = 1
        ReDim current(nRows, nCols)
        current(1, 1) = 1.0#
        For k = contrast.NumVars To 1 Step -1
            factorRows = contrast.V(k).Nrows
            factorCols = contrast.V(k).NCols
            Call MatrixPrinter.KroneckerProductSparse(nRows, nCols, current, factorRows, factorCols, contrast.V(k).X, prodRows, prodCols, product)
            nRows = prodRows
            nCols = prodCols
            ' current takes the product so the next factor is applied to the accumulated matrix.
            Call CopyProduct(prodRows, prodCols, product, nRows, nCols, current)
        Next k

        ReDim result(nRows, nCols)
        For k = 1 To nRows
            For col = 1 To nCols
                result(k, col) = product(k, col)
            Next col
        Next k

    End Sub

    ''' <summary>
    ''' Builds linear test 0 with one row per test variable across all model columns, named by
    ''' joining the variable names, and tests it against pool 0 and the stored estimability
    ''' projection. It does nothing when there are no test variables.
    ''' </summary>
    Sub BuildAdjustedMeansTests(ByRef state As MixedModelTypes.AnalysisState)

        If state.NumTestVars > 0 Then
            state.LinTests(0).Active = 1
            state.LinTests(0).L.NCols = state.Model.NumXs
            state.LinTests(0).L.Nrows = state.NumTestVars
            ReDim state.LinTests(0).L.X(state.LinTests(0).L.Nrows, state.LinTests(0).L.NCols)
            state.LinTests(0).Name = ""

            Dim value As Double
            Dim col, row As Integer

            For row = 1 To state.LinTests(0).L.Nrows
                state.LinTests(0).Name = state.LinTests(0).Name & state.TestVars(row).VarName
                If row < state.NumTestVars Then
                    state.LinTests(0).Name = state.LinTests(0).Name & StringTable2.GetText(280137)
                End If
                For col = 1 To state.LinTests(0).L.NCols
                    ' Setting Row before each read makes GetRowValue return the value for column
                    ' col.
                    state.TestVars(row).Var.Row = col
                    value = ExportHelpers.GetRowValue(state.TestVars(row).Var)
                    ' -1.7E+308 is treated as an empty value and becomes 0 in L.
                    If value = -1.7E+308 Then
                        value = 0.0#
                    End If
                    state.LinTests(0).L.X(row, col) = value
                Next col
            Next row

            Call ContrastBuilder.TestContrast(0, state.LinTests(0), state.Pool(0), state.Estimability, state.Tolerance, state.NumParms)
        End If

    End Sub

    ''' <summary>
    ''' Runs the full analysis for one pool. It accumulates per-subject P, S and Q pieces and builds
    ''' an adjusted fixed-effect covariance CStar from XvX1 and the inverse Hessian weights in W. It
    ''' then sets first-level-versus-other contrasts for class variables, builds covariate value
    ''' combinations, and builds the hypothesis level table and its design matrix DMat.
    ''' </summary>
    Sub RunFullAnalysis(ByRef poolIndex As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef panel As BRAVATRO.PanelFrm)

        Dim tol, qVal, pVal, sVal As Double
        Dim lvl As Integer
        Dim note As String
        Dim zMats(,) As MatrixPrinter.MatrixType
        Dim i, count, rep, found, p, row, col, q, level, classCount, contCount, ni, hit, structCount, totalRows, blockSize, repeats, numXs As Integer
        Dim pcp(,), sumMat(,), termMat(,) As Double
        Dim structValues() As Double
        Dim structRows(), structCols() As Integer
        Dim contrastRow As Integer
        Dim sData(0) As MixedModelTypes.MxM_SDataType
        Dim term, v, muCol, varId As Integer
        Dim det As Double
        Dim rank As Integer

        Call Transform.PrepareModel(poolIndex, state, panel)
        Call BuildGroupDesignMatrices(state)
        Call state.WorkFile.Seek(0L, System.IO.SeekOrigin.Begin)
        numXs = state.Model.NumXs
        tol = state.Tolerance

        With state.Pool(poolIndex)
            ReDim .Hy.Pvec(state.NumParms)
            ReDim .Hy.Pmat(state.NumParms, state.NumParms)
            ReDim .Hy.H(state.NumParms, state.NumParms)
            For i = 1 To state.NumParms
                ReDim state.Pool(poolIndex).Hy.Pvec(i).P(numXs, numXs)
                ' Only pairs with i <= p are allocated. Each mirrored (p,i) entry is set from a
                ' clone of (i,p) right after that entry's S and Q are sized.
                For p = i To state.NumParms
                    ReDim state.Pool(poolIndex).Hy.Pmat(i, p).S(numXs, numXs)
                    ReDim state.Pool(poolIndex).Hy.Pmat(i, p).Q(numXs, numXs)
                    If i <> p Then
                        .Hy.Pmat(p, i) = CType(.Hy.Pmat(i, p).Clone(), MixedModelTypes.MxM_PmatType)
                    End If
                Next p
            Next i

            'Accumulate over all subjects
            '----------------------------
            totalRows = 0
            For i = 1 To state.NumSubjects
                note = StringTable2.GetText(1039053) & i
                Call RichTextHelper.AppendNote(panel.RichTextBox_Notes, note)
                Call AppHelpers.Tick()
                Call state.WorkFile.ReadRecord(sData(0))
                ni = state.Subjects(i).validRowsCount
                state.SData2.Ni = ni
                .Hy.Ni = ni
                totalRows = totalRows + ni
                Call ModelDataBuilder.GetSubjectStructure(poolIndex, i, structCount, structRows, structCols, structValues, state, panel)
                Call ModelDataBuilder.BuildV(ni, state.NumGroups, sData(0), state.Pool(poolIndex).GR, .Hy.V, structCount, structRows, structCols, structValues)
                Call MatrixPrinter.InvertWithRank(0, .Hy.V, .Hy.V1, ni, det, rank, tol)
                Call MatrixPrinter.MultiplyMatricesTransposed(1, ni, ni, numXs, .Hy.V1, sData(0).Xi, .Hy.V1X)
                Call Transform.BuildZMatrices(state, sData(0), zMats)
                ' ContrastBuilder.AccumulateSubject adds this subject's share using the V inverse
                ' and V^-1 X just computed.
                Call ContrastBuilder.AccumulateSubject(i, poolIndex, state, sData(0), zMats)
            Next i

            For p = 1 To state.NumParms
                ' For each parameter, CP combines XvX1 with P, and CPC combines CP with XvX1
                ' again.
                Call MatrixPrinter.MultiplyMatricesTransposed(0, numXs, numXs, numXs, state.Pool(poolIndex).XvX1, .Hy.Pvec(p).P, .Hy.Pvec(p).CP)
                Call MatrixPrinter.MultiplyMatricesTransposed(0, numXs, numXs, numXs, .Hy.Pvec(p).CP, state.Pool(poolIndex).XvX1, .Hy.Pvec(p).CPC)
            Next p

            ' The Hessian and its inverse Vc already held in Hy are copied into H and W, so W(p,q)
            ' weights the terms below.
            Call MatrixPrinter.CopyMatrix(state.NumParms, state.NumParms, .Hy.Hessian, .Hy.H)
            Call MatrixPrinter.CopyMatrix(state.NumParms, state.NumParms, .Hy.Vc, .Hy.W)

            'Adjusted covariance of the fixed effects
            '----------------------------------------
            ReDim .Hy.CStar(numXs, numXs)
            ReDim sumMat(numXs, numXs)
            For p = 1 To state.NumParms
                For q = 1 To state.NumParms
                    ReDim termMat(numXs, numXs)
                    Call MatrixPrinter.MultiplyMatricesTransposed(0, numXs, numXs, numXs, .Hy.Pvec(p).P, .Hy.Pvec(q).CP, pcp)
                    For row = 1 To numXs
                        For col = 1 To numXs
                            qVal = .Hy.Pmat(p, q).Q(row, col)
                            pVal = pcp(row, col)
                            sVal = .Hy.Pmat(p, q).S(row, col)
                            ' termMat is Q - PCP - S/4 for the pair (p,q). Example: q=1, p=0.4,
                            ' s=0.8 gives 1 - 0.4 - 0.2 = 0.4.
                            termMat(row, col) = termMat(row, col) + qVal - pVal - sVal / 4.0#
                        Next col
                    Next row
                    ' Adds termMat scaled by W(p,q) into sumMat, summing over every parameter
                    ' pair.
                    Call MatrixPrinter.AddScaledMatrix(numXs, numXs, .Hy.W(p, q), termMat, sumMat)
                Next q
            Next p

            note = StringTable2.GetText(1039110)
            Call RichTextHelper.AppendNote(panel.RichTextBox_Notes, note)
            Call AppHelpers.Tick()
            ' Forms the XvX1-sumMat-XvX1 sandwich into CStar. The loop below then sets CStar =
            ' XvX1 + 2 times that product, mirroring the upper triangle.
            Call MatrixPrinter.SandwichProductPanel(1, numXs, numXs, state.Pool(poolIndex).XvX1, sumMat, .Hy.CStar, panel)
            For p = 1 To numXs
                For q = p To numXs
                    .Hy.CStar(p, q) = state.Pool(poolIndex).XvX1(p, q) + 2.0# * .Hy.CStar(p, q)
                    .Hy.CStar(q, p) = .Hy.CStar(p, q)
                Next q
            Next p
        End With

        'Contrasts for the class variables
        '---------------------------------
        For varId = 1 To state.Model.NumXVars
            With state.Model.Vars(varId)
                ' Non-subject class variables get NumLevels-1 contrast rows comparing level 1 with
                ' level r+1. Example: 3 levels give [1,-1,0] and [1,0,-1].
                If .NumLevels > 1 And .SubjectType = 0 Then
                    .NumMixedContrasts = .NumLevels - 1
                    ReDim .MixedContrast(.NumMixedContrasts, .NumLevels)
                    For contrastRow = 1 To .NumLevels - 1
                        .MixedContrast(contrastRow, 1) = 1.0#
                        For lvl = 2 To .NumLevels
                            If lvl = contrastRow + 1 Then
                                .MixedContrast(contrastRow, lvl) = -1.0#
                            Else
                                .MixedContrast(contrastRow, lvl) = 0.0#
                            End If
                        Next lvl
                    Next contrastRow
                End If
            End With
        Next varId

        With state.Model
            'Covariates in the model
            '-----------------------
            ReDim .COV.CovVarId(.NumXVars)
            .COV.NumCovVars = 0
            For term = 1 To .NumTerms
                For p = 1 To .Terms(term).NumVars
                    varId = .Terms(term).VarId(p)
                    If .Vars(varId).NumLevels = 0 Then
                        hit = 0
                        For q = 1 To .COV.NumCovVars
                            If varId = .COV.CovVarId(q) Then
                                hit = 1
                                Exit For
                            End If
                        Next q
                        If hit = 0 Then
                            .COV.NumCovVars = .COV.NumCovVars + 1
                            .COV.CovVarId(.COV.NumCovVars) = varId
                        End If
                    End If
                Next p
            Next term
            ReDim Preserve .COV.CovVarId(.COV.NumCovVars)

            If .COV.NumCovVars > 0 Then
                ' NumCombos is the product of the covariates' item counts. Items of Type 0 take
                ' the variable's mean as their value.
                .COV.NumCombos = 1
                For q = 1 To .COV.NumCovVars
                    varId = .COV.CovVarId(q)
                    .COV.NumCombos = .COV.NumCombos * .Vars(varId).MixedModelInput.COV.NumCovItems
                    For p = 1 To .Vars(varId).MixedModelInput.COV.NumCovItems
                        If .Vars(varId).MixedModelInput.COV.CovItem(p).Type = 0 Then
                            .Vars(varId).MixedModelInput.COV.CovItem(p).Value = .Vars(varId).Mean
                        End If
                    Next p
                Next q

                ReDim .COV.Value(.COV.NumCombos, .COV.NumCovVars)
                blockSize = 1
                ' Fills the combination table so the last covariate varies fastest. Example: items
                ' 2 and 3 give 6 rows. Column 2 cycles 1,2,3,1,2,3 (blockSize 1, repeats 2) and
                ' column 1 reads 1,1,1,2,2,2 (blockSize 3, repeats 1).
                For q = .COV.NumCovVars To 1 Step -1
                    varId = .COV.CovVarId(q)
                    repeats = CInt(.COV.NumCombos / (blockSize * .Vars(varId).MixedModelInput.COV.NumCovItems))
                    count = 0
                    For rep = 1 To repeats
                        For p = 1 To .Vars(varId).MixedModelInput.COV.NumCovItems
                            For i = 1 To blockSize
                                count = count + 1
                                .COV.Value(count, q) = .Vars(varId).MixedModelInput.COV.CovItem(p).Value
                            Next i
                        Next p
                    Next rep
                    blockSize = blockSize * .Vars(varId).MixedModelInput.COV.NumCovItems
                Next q
            End If

            'Class variables for the hypothesis matrix
            '-----------------------------------------
            ReDim .H.VarId(.NumXVars)
            ReDim .H.Levels(.NumXVars)
            .H.NumMuCols = 0
            .H.NumDfs = .NumXs
            For term = 1 To .NumTerms
                For p = 1 To .Terms(term).NumVars
                    varId = .Terms(term).VarId(p)
                    If .Vars(varId).NumLevels > 1 Then
                        hit = 0
                        For q = 1 To .H.NumMuCols
                            If varId = .H.VarId(q) Then
                                hit = 1
                                Exit For
                            End If
                        Next q
                        If hit = 0 Then
                            .H.NumMuCols = .H.NumMuCols + 1
                            .H.VarId(.H.NumMuCols) = varId
                            .H.Levels(.H.NumMuCols) = .Vars(varId).NumLevels
                        End If
                    End If
                Next p
            Next term

            ReDim .H.Vars(.H.NumMuCols)
            For q = 1 To .H.NumMuCols
                .H.Vars(q) = CType(.Vars(.H.VarId(q)).Clone(), StatisticalTypes.FactorType)
            Next q
        End With

        note = StringTable2.GetText(1039165)
        Call RichTextHelper.AppendNote(panel.RichTextBox_Notes, note)
        Call AppHelpers.Tick()
        ' Expands every combination of the hypothesis variables' levels into Mu, one row per
        ' combination, and sets NumMuRows.
        Call MatrixIo.ExpandLevelCombinations(state.Model.H.NumMuCols, state.Model.H.Levels, state.Model.H.NumMuRows, state.Model.H.Mu)

        note = StringTable2.GetText(1039220)
        Call RichTextHelper.AppendNote(panel.RichTextBox_Notes, note)
        Call AppHelpers.Tick()

        With state.Model
            ReDim .H.DMat(.H.NumMuRows, .H.NumDfs)
            ' DMat(q,p) is 1 when every class variable of df column p has its level in mu row q,
            ' or when the column has no class variables at all. Otherwise it stays 0 from the
            ' ReDim. Continuous variables do not affect the match.
            For q = 1 To .H.NumMuRows
                For p = 1 To .H.NumDfs
                    found = 0
                    hit = 0
                    contCount = 0
                    classCount = 0
                    hit = 0
                    For v = 1 To .df(p).NumVars
                        varId = .df(p).VarId(v)
                        If .Vars(varId).NumLevels <= 1 Then
                            contCount = contCount + 1
                        Else
                            level = .df(p).Lvl(v)
                            classCount = classCount + 1
                            found = 0
                            For muCol = 1 To .H.NumMuCols
                                If varId = .H.VarId(muCol) Then
                                    If level = .H.Mu(muCol, q) Then
                                        found = 1
                                        Exit For
                                    End If
                                End If
                            Next muCol
                            If found = 1 Then
                                hit = hit + 1
                            End If
                        End If
                    Next v
                    If classCount = 0 Then
                        .H.DMat(q, p) = 1.0#
                    ElseIf classCount = hit Then
                        .H.DMat(q, p) = 1.0#
                    End If
                Next p
            Next q

            ' With at most one covariate combination, covariate-means reporting and plotting are
            ' turned into plain means reporting and plotting.
            If .COV.NumCombos <= 1 Then
                If state.CovMeansReport = 1 Then
                    state.MeansReport = 1
                    state.CovMeansReport = 0
                End If
                If state.CovMeansPlot = 1 Then
                    state.MeansPlot = 1
                    state.CovMeansPlot = 0
                End If
            End If
        End With

    End Sub

End Module
End Namespace
