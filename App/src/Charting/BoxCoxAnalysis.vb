' Reads numeric column values from rows that pass the row condition and then fits a Box-Cox
' transform to them. It evaluates a grid of lambda values, finds the lambda with the smallest sum
' of squares by golden-section search, and finds lower and upper confidence bounds around it.
' Finally it plots SD against lambda. Run sets the order: BCCompute fills Y1 and BoxCox(0),
' BoxCoxTransformer.ComputeGeometricMean prepares Y2, the grid is transformed, then
' FindOptimalLambda runs, then FindLambdaBound twice, then BCScatterPlot. The steps share state
' through fields: the BoxCox slots, Y1 and Y2, Mean1, and PF, whose notes box receives a progress
' line from every transform.
Namespace Charting
Friend NotInheritable Class BoxCoxAnalysis

#Region " Local Definitions "

    ''' <summary>
    ''' Slot 0 holds the counts, range and geometric-mean settings of the data. Slots 1 to
    ''' NumStepsLambda hold the lambda grid. The three slots after them hold the optimum, the lower
    ''' bound and the upper bound, which BCScatterPlot reads as J1, J2 and J3.
    ''' </summary>
    Private BoxCox() As StatisticalTypes.BoxCoxType
    Private NumBoxCox As Double
    ''' <summary>
    ''' NumLambdas is the iteration limit given to both FindOptimalLambda and FindLambdaBound.
    ''' </summary>
    Private NumLambdas As Integer
    Private BoxCoxDelta As Double
    Private DeltaType As Integer
    Private LambdaString, YourString, OutMsg, Blanks As String
    Private BCLabel, BCLabel2 As String
    Private YZVar, YZVar2 As String
    ''' <summary>
    ''' Mean1.N counts the non-missing values that passed the row condition; Run and BCScatterPlot
    ''' both need at least 4 of them.
    ''' </summary>
    Private Mean1 As TestResultTypes.MeanType
    Private MeanString As String
    Private PF As BRAVATRO.PanelFrm
    Private VLst() As Integer
    Private HeType As PlotData.HeType
    ''' <summary>
    ''' K1 is passed to FindLambdaBound as the confidence level in percent; BCScatterPlot declares
    ''' its own Integer K1 as a point counter, which hides this field there.
    ''' </summary>
    Private K1, lambda, BnStart As Double
    Private LambdaValues() As Double
    ''' <summary>
    ''' BnStart and BnEnd bound both the lambda grid and the starting interval of the golden-section
    ''' search; StepLambda is the stopping tolerance for both searches.
    ''' </summary>
    Private BnEnd, StepLambda As Double
    Private X, Y, NumStepsLambda, NumIdent, GeoC2, NumTotalRows, NumVBL As Integer
    Private McA() As PlotData.VariableInfo
    Private Servers() As Object, Caption() As String
    Private Ruler As PlotData.RulerType
    Private RulerV() As PlotData.RulerType
    Private Section As Integer
    Private Crit2WayAnova() As PlotData.SectionListType
    Private YesGeoMean, Nodisplay, Geo2Start, NoOfLabels, LenLabels, RecovError, Panel, PlotType, NonZeroPos, NonZero, NumPlots, NumLabels As Integer
    Private DVar As ValueModule.ValueType
    Private MyStringLen As Integer
    Private ColV() As Integer
    Private VarLabel As String
    Private MyString() As String, Runit() As String
    Private MyTitle As Object
    ''' <summary>
    ''' Y1 receives raw values in read order from index 1; Y2 is the array every BCTransform call
    ''' reads.
    ''' </summary>
    Private Y1, Y2 As Double()
#End Region

    ''' <summary>
    ''' Gathers values from the columns ColV(1 to NumVBL) into Y1 one after another, so Y1 is sized
    ''' for NumTotalRows times NumVBL entries; 2 columns of 500 rows give 1000 slots, filled only as
    ''' far as the non-missing count.
    ''' </summary>
    Private Sub BCCompute()
        Dim Y As Double
        Dim I, K, ValidCnt As Integer
        Dim NTot As Integer = NumTotalRows * NumVBL

        ReDim Y1(NTot)

        BootstrapLimits.ResetMean(Mean1)
        Mean1.Mean = 0
        Mean1.N = 0
        BoxCox(0).Delta = BoxCoxDelta
        BoxCox(0).DeltaType = DeltaType
        BoxCox(0).NumTotalRows = 0
        BoxCox(0).NumFiltered = 0
        BoxCox(0).NumNotMissing = 0
        BoxCox(0).NumPositive = 0
        ValidCnt = 0
        ' Both limits start at the same large negative sentinel and are replaced by the first
        ' valid value; with no valid value they stay at the sentinel.
        BoxCox(0).YMaximum = -1.7E+308
        BoxCox(0).YMinimum = -1.7E+308

        For K = 1 To NumVBL
            DVar.VarNo = ColV(K)
            DVar.InternalType = BRAVATRO.Enums._InternalType.Numeric
            VarLabel = ExportHelpers.BuildLabel(MyStringLen, 0, 0, ColV(K))
            For I = 1 To NumTotalRows
                ' Counts rows over all columns, so 2 columns of 500 rows end at 1000.
                BoxCox(0).NumTotalRows += 1
                If I Mod 1000 = 0 Then
                    'progress update every 1000 rows
                    Call AppHelpers.Tick()
                    RichTextHelper.AppendNote(PF.RichTextBox_Notes, StringTable2.GetText(268331) & I)
                End If

                ' Only rows passing the row condition are read; the others still count in
                ' NumTotalRows.
                If ConditionChecker.TryAdvance(I) = True Then
                    DVar.Row = I
                    MyTitle = ExportHelpers.GetRowValue(DVar)
                    If DVar.IsMissing = False Then
                        BoxCox(0).NumNotMissing += 1
                        Mean1.N = Mean1.N + 1
                        Y = CDbl(MyTitle)
                        ' NumNotMissing was just incremented, so values land at indices 1, 2, 3
                        ' and slot 0 stays empty.
                        Y1(BoxCox(0).NumNotMissing) = Y
                        If Y > 0 Then
                            BoxCox(0).NumPositive += 1
                        End If
                        ' ValidCnt records whether a first value has seeded the range, so the
                        ' comparisons below never run against the sentinel.
                        If ValidCnt = 0 Then
                            BoxCox(0).YMinimum = Y
                            BoxCox(0).YMaximum = Y
                            ValidCnt = 1
                        Else
                            If Y < BoxCox(0).YMinimum Then BoxCox(0).YMinimum = Y
                            If Y > BoxCox(0).YMaximum Then BoxCox(0).YMaximum = Y
                        End If
                    End If
                End If
            Next I
            Call AppHelpers.Tick()
        Next K

    End Sub

    ''' <summary>
    ''' Same pass as BCCompute but for the single column ColV(colV2), so Y1 needs only NumTotalRows
    ''' slots; rows passing the condition are also counted in NumFiltered.
    ''' </summary>
    Private Sub BCComputeN(ByVal colV2 As Integer)
        Dim Y As Double
        Dim I, ValidCnt As Integer
        DVar.VarNo = ColV(colV2)
        DVar.InternalType = BRAVATRO.Enums._InternalType.Numeric

        ReDim Y1(NumTotalRows)
        BootstrapLimits.ResetMean(Mean1)
        Mean1.Mean = 0
        Mean1.N = 0
        BoxCox(0).Delta = BoxCoxDelta
        BoxCox(0).DeltaType = DeltaType
        BoxCox(0).NumTotalRows = 0 'total number of rows in database
        BoxCox(0).NumFiltered = 0 'total number of rows used in this analysis (rows meeting conditions specified)
        BoxCox(0).NumNotMissing = 0
        BoxCox(0).NumPositive = 0
        ValidCnt = 0
        BoxCox(0).YMaximum = -1.7E+308
        BoxCox(0).YMinimum = -1.7E+308
        For I = 1 To NumTotalRows
            BoxCox(0).NumTotalRows += 1
            'progress update every 1000 rows
            If I Mod 1000 = 0 Then
                Call AppHelpers.Tick()
                RichTextHelper.AppendNote(PF.RichTextBox_Notes, StringTable2.GetText(268331) & I)
            End If
            If ConditionChecker.TryAdvance(I) = True Then
                BoxCox(0).NumFiltered += 1 'successful condition
                DVar.Row = I
                MyTitle = ExportHelpers.GetRowValue(DVar)
                If DVar.IsMissing = False Then
                    BoxCox(0).NumNotMissing += 1
                    Mean1.N = Mean1.N + 1
                    Y = CDbl(MyTitle)
                    Y1(BoxCox(0).NumNotMissing) = Y

                    If Y > 0 Then BoxCox(0).NumPositive += 1
                    If ValidCnt = 0 Then
                        BoxCox(0).YMinimum = Y
                        BoxCox(0).YMaximum = Y
                        ValidCnt = 1
                    Else
                        If Y < BoxCox(0).YMinimum Then BoxCox(0).YMinimum = Y
                        If Y > BoxCox(0).YMaximum Then BoxCox(0).YMaximum = Y
                    End If
                End If
            End If
        Next I
        Call AppHelpers.Tick()
    End Sub

    ''' <summary>
    ''' Draws SD against lambda in five groups: every grid point plus the three search results, a
    ''' marker pair at the two bounds, the grid points inside the bounds, the bounds at their own
    ''' SD, and the optimum.
    ''' </summary>
    Private Sub BCScatterPlot()
        Dim I, J, J1, J2, J3, K1 As Integer
        Dim SdLambda As String = ""
        Dim PV() As ChartStructures.PlotArrayType
        Dim NTot As Integer = CInt(Mean1.N)
        ' Run skips the searches under the same condition, so with fewer than 4 values slots J1 to
        ' J3 hold nothing to plot.
        If NTot < 4 Then Exit Sub
        GeoC2 = 0

        Dim PC As ChartStructures.SpInParmsType
        With PC

            .Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            .VariableLabels = MyStringLen
            .EditInteractive = CInt(McA(42).PD(0))
            .Overlay = 0
            .NumGroups = 5
            ReDim .GroupName(.NumGroups)
            .GroupName(1) = McA(65).PD(0)
            .GroupName(2) = StringTable2.GetText(539197)
            .GroupName(3) = McA(63).PD(0)
            .GroupName(4) = McA(64).PD(0)
            .GroupName(5) = McA(62).PD(0)

            ' J1, J2 and J3 index the optimum, lower bound and upper bound that Run stores after
            ' the grid.
            J1 = NumStepsLambda + 1
            J2 = NumStepsLambda + 2
            J3 = NumStepsLambda + 3
            SdLambda = FormatHelpers.FormatNumber(BoxCox(0).Delta, BCLabel)
            If BoxCox(0).Delta = 0 Then
                .Labels.YVar = McA(66).PD(0)
            Else
                .Labels.YVar = McA(67).PD(0)
            End If
            .Labels.T = McA(59).PD(0)
            .DataLabelVar = 0
            .Labels.X = McA(61).PD(0)
            .Labels.Y = .Labels.YVar
            .Labels.Z = VarLabel
            .Labels.D = FormatHelpers.FormatNumber(BoxCox(0).Delta, YZVar2) 'delta
            .Labels.T2 = McA(68).PD(0)

            .Labels.G = ""
            .OutMsg = .Labels.T
            .Labels.XVarDataType = ValueModule.DataKind.Ascending2
            .Labels.YVarDataType = ValueModule.DataKind.Ascending2
            With McA(41)
                PC.PlotSubType = .PlotSubType
                PC.ShowRadiusPct = .ShowRadiusPct
                PC.ShowAlpha = .ShowAlpha
                PC.ShowNoInt = .ShowNoInt
            End With
            ' Counts grid lambdas lying within the confidence interval so the point array can be
            ' sized before it is filled.
            J = 0
            For I = 1 To NumStepsLambda
                If BoxCox(I).Lambda >= BoxCox(J2).Lambda AndAlso BoxCox(I).Lambda <= BoxCox(J3).Lambda Then
                    J += 1
                End If
            Next I

            ' Sums the group sizes: NumStepsLambda + 3 for group 1, 2 for group 2, J for group 3,
            ' 2 for group 4 and 1 for group 5. With 5 grid points and J = 2 this gives 15, which
            ' K1 reaches exactly at the last point.
            .NumRows = NumStepsLambda + J + 3 + 2 + 2 + 1
            ReDim PV(.NumRows)
            ' Points are numbered from 1, so PV(0) stays empty.
            K1 = 0
            'plot of SD vs lambda

            For I = 1 To NumStepsLambda + 3
                K1 += 1
                With PV(K1)
                    .Group = 1
                    .Text = I.ToString
                    .W = 1
                    .F = 1
                    .X = BoxCox(I).Lambda
                    .Y = BoxCox(I).SD
                End With
            Next

            K1 += 1
            With PV(K1)
                .Group = 2
                .Text = StringTable2.GetText(534292)
                .W = 1
                .F = 1
                .X = BoxCox(J2).Lambda
                ' Both bound markers sit at the larger SD of the first and last grid points, so
                ' the pair lies at the height of the higher grid end.
                .Y = MathHelper.Larger(BoxCox(1).SD, BoxCox(NumStepsLambda).SD)
            End With
            K1 += 1
            With PV(K1)
                .Group = 2
                .Text = StringTable2.GetText(534292)
                .W = 1
                .F = 1
                .X = BoxCox(J3).Lambda
                .Y = MathHelper.Larger(BoxCox(1).SD, BoxCox(NumStepsLambda).SD)
            End With
            For I = 1 To NumStepsLambda
                If BoxCox(I).Lambda >= BoxCox(J2).Lambda AndAlso BoxCox(I).Lambda <= BoxCox(J3).Lambda Then
                    K1 += 1
                    With PV(K1)
                        .Group = 3
                        .Text = I.ToString
                        .W = 1
                        .F = 1
                        .X = BoxCox(I).Lambda
                        .Y = BoxCox(I).SD
                    End With
                End If
            Next

            K1 += 1
            With PV(K1)
                .Group = 4
                .Text = StringTable2.GetText(534292)
                .W = 1
                .F = 1
                .X = BoxCox(J2).Lambda
                .Y = BoxCox(J2).SD
            End With
            K1 += 1
            With PV(K1)
                .Group = 4
                .Text = StringTable2.GetText(534292)
                .W = 1
                .F = 1
                .X = BoxCox(J3).Lambda
                .Y = BoxCox(J3).SD
            End With
            K1 += 1
            With PV(K1)
                .Group = 5
                .Text = StringTable2.GetText(539256)
                .W = 1
                .F = 1
                .X = BoxCox(J1).Lambda
                .Y = BoxCox(J1).SD
            End With
            If K1 > 0 Then
                Call ChartHelpers.ShowScatterPlot(PC, PV, GeoC2, Runit, McA(41).PD(0), PF)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Each probe copies BoxCox1 with a new lambda and is scored by the SS that BCTransform leaves
    ''' in it; the trial with the smallest SS is returned.
    ''' </summary>
    Private Function FindOptimalLambda(ByVal BoxCox1 As StatisticalTypes.BoxCoxType,
                                    ByVal M As Integer, ByVal Delta As Double,
                                    ByVal A As Double, ByVal C As Double, ByRef Nstart As Integer) _
                                    As StatisticalTypes.BoxCoxType
        'Optimal Box-Cox lambda using a golden section search
        'BoxCox1 = structure containing the data settings
        'M = maximum number of iterations
        'Delta = tolerance for ending
        'A, C = initial range for lambda
        'Nstart = index of the last computed trial
        Dim Step2, [Next], NStep As Integer
        Dim SS2a, SS2b, XLambda2a, XLambda3, SS3, Latest As Double
        Dim Trial() As StatisticalTypes.BoxCoxType
        Dim Golden As Double = (3 - Math.Sqrt(5)) / 2  'Length of Golden search region = 0.382

        Step2 = 1
        Nstart = 0
        ReDim Trial(M)

        ' Trial 0 copies only N, GeoMean and GeoCnt from BoxCox1, while later trials are full
        ' clones.
        Trial(Nstart).N = CInt(BoxCox1.GeoCnt)
        Trial(Nstart).Lambda = A
        Trial(Nstart).GeoMean = BoxCox1.GeoMean
        Trial(Nstart).GeoCnt = BoxCox1.GeoCnt

        BCTransform(Y2, Trial(Nstart)) 'compute f(A)
        SS2a = Trial(Nstart).SS
        Nstart += 1
        Trial(Nstart) = CType(BoxCox1.Clone, StatisticalTypes.BoxCoxType)
        Trial(Nstart).Lambda = C
        BCTransform(Y2, Trial(Nstart)) 'compute f(C)
        SS3 = Trial(Nstart).SS

        ' The first interior point sits 38.2% of the way from A to C; with A = -2 and C = 2 it is
        ' -0.472.
        XLambda2a = A + Golden * (C - A)
        Nstart += 1
        Trial(Nstart) = CType(BoxCox1.Clone, StatisticalTypes.BoxCoxType)
        Trial(Nstart).Lambda = XLambda2a
        BCTransform(Y2, Trial(Nstart)) 'compute f(b)
        SS2b = Trial(Nstart).SS

        ' If the interior point is no lower than both ends, the interval shows no dip, so the
        ' search returns before iterating.
        If Math.Max(SS2a, SS3) <= SS2b Then
            Step2 = 0
            If SS2a < SS3 Then 'minimum at a
                Return Trial(0)
            Else
                Return Trial(2)
            End If
        End If
        ' Next starts at the interior trial and moves to any later trial with a smaller SS.
        [Next] = Nstart

        For NStep = 1 To M
            'Check for convergence.
            If Math.Abs(C - A) < Delta Then Exit For
            ' The new probe lies 38.2% of the way from the interior point towards C; continuing
            ' the example, -0.472 + 0.382 × 2.472 gives 0.472.
            XLambda3 = XLambda2a + Golden * (C - XLambda2a)
            Nstart += 1
            Trial(Nstart) = CType(BoxCox1.Clone, StatisticalTypes.BoxCoxType)
            Trial(Nstart).Lambda = XLambda3
            'Compute the sum of squares for the new lambda value
            BCTransform(Y2, Trial(Nstart))
            'Identify the trial with the smallest sum of squares
            If Trial(Nstart).SS < Trial([Next]).SS Then [Next] = Nstart
            Latest = Trial(Nstart).SS
            ' SS2a and SS3 keep the first end values, so a probe at least as high as both ends
            ' stops the search.
            If Latest >= Math.Max(SS2a, SS3) Then
                Step2 = 0
                Exit For
            End If
            'Accept point, shrink interval
            If SS2b <= Latest Then
                ' The older interior point is still lower, so the bounds swap: C takes the old A
                ' and A takes the probe, and the next probe moves the other way. Math.Abs in the
                ' convergence test allows for this reversed order.
                C = A
                A = XLambda3
            Else
                ' The probe is lower, so it becomes the interior point and the old interior point
                ' becomes end A.
                A = XLambda2a
                XLambda2a = XLambda3
                SS2b = Latest
            End If
        Next NStep

        Return Trial([Next])
    End Function

    ''' <summary>
    ''' Steps away from the best lambda until SS passes a cutoff, then bisects between a lambda
    ''' inside the cutoff and one outside it; the returned trial is the last midpoint.
    ''' </summary>
    Private Function FindLambdaBound(ByVal BCTyp As Integer, ByVal M As Integer, ByVal Badj As Double, ByVal Bend As Double,
                            ByVal BoxCoxLambda2 As StatisticalTypes.BoxCoxType) As StatisticalTypes.BoxCoxType
        'Confidence bound for lambda
        'BCTyp = 0 for the lower bound, otherwise the upper bound
        'M = maximum number of iterations
        'Badj = adjacent lambda tolerance limit; Bend = confidence bound
        'BoxCoxLambda2 = structure at the current best lambda
        Dim I, TimesthruLoop, Bmin As Integer
        Dim SS2b, SS2Next, XLambda2a, XLambda2b As Double
        Dim Trial() As StatisticalTypes.BoxCoxType

        'Find critical value
        Dim ChiValue As Double = MathHelper2.InverseChiSquare(Bend / 100, 1)

        ' The cutoff follows the likelihood-ratio rule n·ln(SS/SSmin) ≤ chi-square, that is SS ≤
        ' SSmin·exp(chi/n). With a critical value of 3.84 and GeoCnt 20, the factor is exp(0.192)
        ' ≈ 1.21. Without a positive count, the best trial comes back unchanged.
        If BoxCoxLambda2.GeoCnt > 0 Then
            ChiValue /= BoxCoxLambda2.GeoCnt
        Else
            Return CType(BoxCoxLambda2.Clone, StatisticalTypes.BoxCoxType)
        End If

        SS2Next = Math.Exp(ChiValue)
        SS2b = (BoxCoxLambda2.SS * SS2Next)
        Bmin = -1
        ReDim Trial(M)

        'finding a lambda value whose SS lies above the critical SS
        XLambda2a = BoxCoxLambda2.Lambda 'Current best lambda
        ' Both ends start at the best lambda, and only the end on the searched side moves, so the
        ' other end stays inside the cutoff for the bisection.
        XLambda2b = XLambda2a
        TimesthruLoop = 1 'at most 10 steps
' Steps one whole unit outwards per pass, up to 10 passes; if no step exceeds the cutoff,
' bisection starts from the last step anyway. From a best lambda of 0.5, the lower search tries
' -0.5, then -1.5.
TopTimes:
        Bmin = Bmin + 1
        Trial(Bmin) = CType(BoxCoxLambda2.Clone, StatisticalTypes.BoxCoxType)
        If BCTyp = 0 Then   'confidence on small end
            XLambda2a = XLambda2a - 1
            Trial(Bmin).Lambda = XLambda2a
        Else 'confidence on large end
            XLambda2b = XLambda2b + 1
            Trial(Bmin).Lambda = XLambda2b
        End If
        BCTransform(Y2, Trial(Bmin))
        If Trial(Bmin).SS > SS2b Then GoTo After
        TimesthruLoop = TimesthruLoop + 1
        If TimesthruLoop <= 10 Then GoTo TopTimes

After:
        'bisect between the two lambda values until they are closer than Badj
        For I = 1 To M

            Bmin = Bmin + 1
            Trial(Bmin) = CType(BoxCoxLambda2.Clone, StatisticalTypes.BoxCoxType)
            Trial(Bmin).Lambda = (XLambda2a + XLambda2b) / 2
            BCTransform(Y2, Trial(Bmin))
            ' A midpoint above the cutoff replaces the outer end and one below it replaces the
            ' inner end; the outer end is XLambda2a for the lower bound and XLambda2b for the
            ' upper bound.
            If Trial(Bmin).SS > SS2b Then
                If BCTyp = 0 Then
                    XLambda2a = Trial(Bmin).Lambda
                Else
                    XLambda2b = Trial(Bmin).Lambda
                End If
            Else
                If Trial(Bmin).SS < SS2b Then
                    If BCTyp = 0 Then
                        XLambda2b = Trial(Bmin).Lambda
                    Else
                        XLambda2a = Trial(Bmin).Lambda
                    End If
                Else
                    ' An exact hit on the cutoff collapses both ends onto it, so the gap test ends
                    ' the loop.
                    XLambda2a = Trial(Bmin).Lambda
                    XLambda2b = Trial(Bmin).Lambda
                End If
            End If
            ' Each pass halves the gap: from -0.5 and 0.5 the first midpoint is 0 and the next is
            ' ±0.25, until the gap is under Badj.
            If Math.Abs(XLambda2a - XLambda2b) < Badj Then Exit For
        Next I

        Return Trial(Bmin)

    End Function

    Private Sub BCTransform(ByVal YData() As Double, ByRef BoxCox1 As StatisticalTypes.BoxCoxType)
        'Box-Cox transform of the data for the current lambda,
        'with the mean, sum of squares, standard deviation and normality test of the result
        Dim SWError As Integer
        Dim Diff, YT As Double
        Dim I, J, K, R, L As Integer

        RichTextHelper.AppendNote(PF.RichTextBox_Notes, StringTable2.GetText(817637))
        ' With too few values the transform uses GeoCnt as the count; if that is also under 2, the
        ' trial keeps whatever SS it already had.
        If BoxCox1.N <= 2 Then
            If BoxCox1.GeoCnt >= 2 Then
                BoxCox1.N = CInt(BoxCox1.GeoCnt)
            Else
                Exit Sub
            End If
        End If
        ReDim BoxCox1.YLambda(BoxCox1.N)
        BoxCox1.Sum = 0
        BoxCox1.SumCnt = 0
        ' For lambda 0 the values are ln(y) scaled by the geometric mean g. The other branches
        ' divide (y^lambda − 1) by lambda·g^(lambda−1), so SS stays comparable across lambdas.
        ' With g = 4 and y = 9, lambda 1 and lambda 0.5 both give 8, and lambda 0 gives 4·ln 9 ≈
        ' 8.79.
        If BoxCox1.Lambda = 0 Then
            For I = 1 To BoxCox1.N
                YT = Math.Log(YData(I))
                BoxCox1.SumCnt += 1
                BoxCox1.YLambda(BoxCox1.SumCnt) = YT * BoxCox1.GeoMean
                BoxCox1.Sum = BoxCox1.Sum + BoxCox1.YLambda(BoxCox1.SumCnt)
            Next I
        ElseIf BoxCox1.Lambda > 0 Then
            ' Without a positive geometric mean the divisor falls back to 1, leaving plain
            ' (y^lambda − 1).
            If BoxCox1.GeoMean > 0 Then
                BoxCox1.GeoMeanLambda = BoxCox1.Lambda * BoxCox1.GeoMean ^ (BoxCox1.Lambda - 1)
            Else
                BoxCox1.GeoMeanLambda = 1
            End If
            For J = 1 To BoxCox1.N
                YT = YData(J) ^ BoxCox1.Lambda
                BoxCox1.SumCnt += 1
                BoxCox1.YLambda(BoxCox1.SumCnt) = (YT - 1) / BoxCox1.GeoMeanLambda
                BoxCox1.Sum = BoxCox1.Sum + BoxCox1.YLambda(BoxCox1.SumCnt)
            Next J
        Else
            If BoxCox1.GeoMean > 0 Then
                BoxCox1.GeoMeanLambda = BoxCox1.Lambda * BoxCox1.GeoMean ^ (BoxCox1.Lambda - 1)
            Else
                BoxCox1.GeoMeanLambda = 1
            End If
            For R = BoxCox1.N To 1 Step -1
                ' K runs from 1 up to N as R counts down, so negative lambdas read YData in the
                ' same order as positive ones.
                K = BoxCox1.N + 1 - R
                YT = YData(K) ^ BoxCox1.Lambda
                BoxCox1.SumCnt += 1
                BoxCox1.YLambda(BoxCox1.SumCnt) = (YT - 1) / BoxCox1.GeoMeanLambda
                BoxCox1.Sum = BoxCox1.Sum + BoxCox1.YLambda(BoxCox1.SumCnt)
            Next R
        End If
        ' A sentinel mean marks a transform that produced no values.
        If BoxCox1.SumCnt > 0 Then
            BoxCox1.Mean = BoxCox1.Sum / BoxCox1.SumCnt
        Else
            BoxCox1.Mean = -1.7E+308
        End If
        BoxCox1.SS = 0
        For L = 1 To BoxCox1.SumCnt
            Diff = BoxCox1.YLambda(L) - BoxCox1.Mean
            BoxCox1.SS = BoxCox1.SS + Diff * Diff
        Next L
        ' SD uses the n − 1 divisor; a single value gets SD 0 instead of a division by zero.
        If BoxCox1.SumCnt = 1 Then
            BoxCox1.SD = 0
        Else
            BoxCox1.SD = Math.Sqrt(BoxCox1.SS / (BoxCox1.SumCnt - 1.0))
        End If
        ' The Shapiro-Wilk statistic and its probability are stored on the trial in SWilk and
        ' SWilkProb.
        ShapiroWilkHelper.ComputeShapiroWilk(BoxCox1.N, BoxCox1.YLambda, BoxCox1.SWilk, BoxCox1.SWilkProb, SWError)
    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        McA = Records
        PF = Frm
        ' The columns ColV(1 to NumVBL) and the search limits (NumStepsLambda grid points from
        ' BnStart to BnEnd, tolerance StepLambda, at most NumLambdas iterations, limits at K1
        ' percent) are read by no file.
        NumTotalRows = ExportHelpers.GetLastDataRow()
        ' Slot 0, the grid and the three search results, in the layout BCScatterPlot reads.
        ReDim BoxCox(NumStepsLambda + 3)
        BCCompute()
        ' Every later BCTransform reads Y2, and every trial is cloned from BoxCox(0) as set here.
        BoxCoxTransformer.ComputeGeometricMean(Y1, Y2, BoxCox(0))
        ' The search needs 4 values, as BCScatterPlot does.
        If Mean1.N >= 4 Then
            For I As Integer = 1 To NumStepsLambda
                BoxCox(I) = CType(BoxCox(0).Clone, StatisticalTypes.BoxCoxType)
                ' Spaces the grid evenly, including both ends: BnStart −2, BnEnd 2 and 5 steps
                ' give −2, −1, 0, 1, 2.
                BoxCox(I).Lambda = BnStart + (I - 1) * (BnEnd - BnStart) / (NumStepsLambda - 1)
                BCTransform(Y2, BoxCox(I))
            Next I
            ' Searches the same BnStart to BnEnd range as the grid; NumIdent receives the index of
            ' the last trial computed.
            BoxCox(NumStepsLambda + 1) = FindOptimalLambda(BoxCox(0), NumLambdas, StepLambda, BnStart, BnEnd, NumIdent)
            ' Both bounds start from the optimum just stored, so it must be computed first.
            BoxCox(NumStepsLambda + 2) = FindLambdaBound(0, NumLambdas, StepLambda, K1, BoxCox(NumStepsLambda + 1))
            BoxCox(NumStepsLambda + 3) = FindLambdaBound(1, NumLambdas, StepLambda, K1, BoxCox(NumStepsLambda + 1))
        End If
        ' Called even with fewer than 4 values, in which case it returns without plotting.
        BCScatterPlot()
    End Sub
End Class
End Namespace
