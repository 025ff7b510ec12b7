Namespace Charting
    Module WeibullAnalysis

        ''' <summary>
        ''' Delta-method confidence interval for the fitted density at one time. Requires .wMLE.M to
        ''' be at least 2, because Shape and Scale are written into slots 1 and 2. Slot 0 of each
        ''' array is unused.
        ''' </summary>
        Public Sub ComputeDensityBounds(ByRef UnCensSingle As Double, ByRef Alpha As Double, _
                                           ByRef vr As StatisticalRecords.ChartSettings, _
                                           ByRef LowerX As Double, ByRef Estimate As Double, ByRef UpperX As Double)

            ' Calculate the confidence interval based on the likelihood

            Dim hh As Double 'step
            Dim fx As Double 'function value
            Dim fxp As Double
            Dim GradEst() As Double
            Dim x() As Double
            Dim xp() As Double
            Dim j As Integer
            Dim k As Integer
            Dim Tol As Double
            Dim VC1 As Double
            Dim n As Integer
            Dim t As Double

            n = vr.CurrentGroup

            Tol = vr.DerivativeStep
            With vr.Groups(n)
                ReDim GradEst(.wMLE.M)
                ' The density is evaluated at the time measured from the MLE threshold, not at the
                ' raw time.
                t = UnCensSingle - .wMLE.Threshold.Value
                ReDim x(.wMLE.M)
                ReDim xp(.wMLE.M)

                x(1) = .wMLE.Shape.Value
                x(2) = .wMLE.Scale.Value

                ' xp starts as a copy of x so each derivative below moves only one parameter.
                For j = 1 To .wMLE.M 'do for each parameter
                    xp(j) = x(j)
                Next

                'function value at the current estimates
                Estimate = SurvivalFunctions.Density(t, vr.DistributionType, x)

                'get the gradient estimate of each parameter
                For j = 1 To .wMLE.M
                    ' The step is relative to the parameter's size, and the added Tol keeps it
                    ' above zero when the parameter is 0. For example, Tol 0.001 and Shape 2 give
                    ' a step of 0.001 * 2.001 = 0.002001.
                    hh = Tol * (Math.Abs(x(j)) + Tol)
                    xp(j) = x(j) + hh  'change the estimate
                    ' The step is re-read as the difference actually stored in xp, so the divisor
                    ' matches the change the density function sees after rounding.
                    hh = xp(j) - x(j)
                    ' Central difference: evaluate the density at half a step on each side of the
                    ' estimate.
                    xp(j) = x(j) + hh / 2.0#
                    fx = SurvivalFunctions.Density(t, vr.DistributionType, xp)
                    xp(j) = x(j) - hh / 2.0#
                    fxp = SurvivalFunctions.Density(t, vr.DistributionType, xp)
                    ' If the step rounds to zero, this gradient component keeps the 0 it got from
                    ' ReDim.
                    If hh <> 0.0# Then
                        GradEst(j) = (fx - fxp) / hh
                    End If
                    ' Restore the parameter so the next derivative is taken at the original point.
                    xp(j) = x(j)
                Next

                'variance of the estimate from the gradient and the covariance matrix
                VC1 = 0.0#
                ' Variance of the estimate is g' * Vc1 * g, with g the gradient above.
                For j = 1 To .wMLE.M
                    For k = 1 To .wMLE.M
                        VC1 = VC1 + GradEst(j) * GradEst(k) * .wMLE.Vc1(j, k)
                    Next k
                Next j

                ' Abs keeps rounding from producing a small negative value before the square root.
                VC1 = Math.Sqrt(Math.Abs(VC1))
                If Estimate <> 0.0# Then
                    ' The bounds are symmetric on the log scale, so the lower bound stays
                    ' positive. For example, Estimate 0.02, standard error 0.004 and Alpha 1.96
                    ' give hh = 0.392, so the upper bound is 0.02 * e^0.392 = 0.0296 and the lower
                    ' bound is 0.02 * e^-0.392 = 0.0135.
                    hh = Alpha * VC1 / Estimate
                    ' An exponent of 300 or more would overflow Exp. -1.7E+308 marks a bound that
                    ' could not be computed.
                    If hh < 300.0# Then
                        UpperX = Estimate * Math.Exp(hh)
                    Else
                        UpperX = -1.7E+308
                    End If
                    If (-hh < 300.0#) Then
                        LowerX = Estimate * Math.Exp(-hh)
                    Else
                        LowerX = -1.7E+308
                    End If
                Else
                    LowerX = -1.7E+308
                    UpperX = -1.7E+308
                End If

            End With
        End Sub

        ''' <summary>
        ''' Fills the axis title words for each plot type. ArrayTitle must reach index 4. Slots that
        ''' a case does not assign keep their previous text, and a ProbType outside 0 to 3 changes
        ''' nothing.
        ''' </summary>
        Public Sub SetDistTitleWords(ByRef ProbType As Integer, _
                                     ByRef TitleTime As String, ByRef TitleXY As String, _
                                     ByRef DistTitle As ChartDataModule.DistTitleType, _
                                     ByRef ArrayTitle() As String)

            'this subroutine sets the titles for the plots
            Select Case ProbType
                Case 0 'linear pp plot
                    ' When the title has only one word, slot 2 is cleared so the word order still
                    ' reads correctly.
                    If DistTitle.N = 1 Then
                        ArrayTitle(2) = ""
                        ArrayTitle(3) = TitleTime
                        ArrayTitle(4) = DistTitle.Word2
                    Else
                        ArrayTitle(2) = TitleTime
                        ArrayTitle(3) = DistTitle.Word1
                        ArrayTitle(4) = DistTitle.Word2
                    End If
                Case 1 'log pp plot
                    If DistTitle.N = 1 Then
                        ArrayTitle(2) = ""
                        ArrayTitle(3) = DistTitle.Word2
                        ArrayTitle(4) = TitleTime
                    Else
                        ArrayTitle(2) = DistTitle.Word1
                        ArrayTitle(3) = DistTitle.Word2
                        ArrayTitle(4) = TitleTime
                    End If
                Case 2
                    ArrayTitle(1) = DistTitle.Word1
                    ArrayTitle(2) = DistTitle.Word2
                    ArrayTitle(3) = TitleTime
                    ArrayTitle(4) = TitleXY
                Case 3
                    If DistTitle.N = 1 Then
                        ArrayTitle(2) = TitleTime
                        ArrayTitle(3) = TitleXY
                        ArrayTitle(4) = DistTitle.Word2
                    Else
                        ArrayTitle(1) = TitleTime
                        ArrayTitle(2) = TitleXY
                        ArrayTitle(3) = DistTitle.Word1
                        ArrayTitle(4) = DistTitle.Word2
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Cumulative hazard -ln(1 - F(z)) at one time, with bounds from moving z by Alpha standard
        ''' errors. MaxValue is only ever raised, so the caller must initialise it.
        ''' </summary>
        Public Sub ComputeCumulativeHazardBounds(ByRef UnCensSingle As Double, ByRef ProbType As Integer, _
                                            ByRef Dist As Integer, ByRef DistParms As Integer, _
                                            ByRef TrueThreshold As Double, ByRef tScale As Double, _
                                            ByRef Vc1(,) As Double, ByRef Alpha As Double, _
                                            ByRef LowerX As Double, ByRef Estimate As Double, _
                                            ByRef UpperX As Double, ByRef MaxValue As Double)

            Dim xx As Double
            Dim xxo As Double
            Dim ep As Double
            Dim Sampling_Error As Double

            If UnCensSingle > 0.0# Then
                ' ProbType 1 plots ln(time), 2 plots the Box-Cox value, and any other value plots
                ' the raw time.
                Select Case ProbType
                    Case 1
                        xx = Math.Log(UnCensSingle)
                    Case 2
                        xx = MathHelper.Boxcox(UnCensSingle)
                    Case Else
                        xx = UnCensSingle
                End Select

                If tScale > 0 Then
                    'standardized value and its standard error
                    xxo = (xx - TrueThreshold) / tScale
                    ' Standard error of z = (x - location) / scale: sqrt(V11 + z^2 V22 + 2z V12) /
                    ' scale. For example, V11 0.04, V22 0.01, V12 0.005, z 1 and scale 2 give
                    ' sqrt(0.06) / 2 = 0.122.
                    Sampling_Error = Math.Sqrt(Math.Abs(Vc1(1, 1) + xxo * xxo * Vc1(2, 2) + 2.0# * xxo * Vc1(1, 2))) / tScale
                    ' For a Dist not listed here, Estimate, LowerX and UpperX keep whatever values
                    ' they came in with.
                    Select Case Dist
                        Case 4, 5, 8
                            'normal
                            Estimate = -MathHelper.SafeLog(1.0# - MathHelper2.Normal(xxo))
                            ep = xxo - Alpha * Sampling_Error
                            LowerX = -MathHelper.SafeLog(1.0# - MathHelper2.Normal(ep))
                            ep = xxo + Alpha * Sampling_Error
                            UpperX = -MathHelper.SafeLog(1.0# - MathHelper2.Normal(ep))
                        Case 1, 2, 3
                            'exponential
                            Estimate = -MathHelper.SafeLog(1.0# - MathHelper2.ExpCDF(xxo))
                            ep = xxo - Alpha * Sampling_Error
                            LowerX = -MathHelper.SafeLog(1.0# - MathHelper2.ExpCDF(ep))
                            ep = xxo + Alpha * Sampling_Error
                            UpperX = -MathHelper.SafeLog(1.0# - MathHelper2.ExpCDF(ep))
                        Case 6, 7
                            'extreme value
                            Estimate = -MathHelper.SafeLog(1.0# - MathHelper2.ExtremeValue(xxo))
                            ep = xxo - Alpha * Sampling_Error
                            LowerX = -MathHelper.SafeLog(1.0# - MathHelper2.ExtremeValue(ep))
                            ep = xxo + Alpha * Sampling_Error
                            UpperX = -MathHelper.SafeLog(1.0# - MathHelper2.ExtremeValue(ep))
                    End Select
                    If Estimate > MaxValue Then
                        MaxValue = Estimate
                    End If
                Else
                    Estimate = 0.0#
                    UpperX = 0.0#
                    LowerX = 0.0#
                End If
            Else
                Estimate = 0.0#
                UpperX = 0.0#
                LowerX = 0.0#
            End If
        End Sub

        ''' <summary>
        ''' Builds the threshold caption. TimeTransform selects the same axis transform used in
        ''' FitLinearRegression (0 linear, 1 log, otherwise Box-Cox), and DistributionType 4 is treated
        ''' as linear there too.
        ''' </summary>
        Public Function BuildThresholdLabel(ByRef vr As StatisticalRecords.ChartSettings) As String
            Dim t As String
            ' ThresholdMode 0 shows a fixed caption with no threshold number, so the numeric branches
            ' below are skipped.
            If vr.ThresholdMode = 0 Then
                Select Case vr.TimeTransform
                    Case 0
                        t = StringTable2.GetText(171937)
                    Case 1
                        If vr.DistributionType = 4 Then
                            t = StringTable2.GetText(171937)
                        Else
                            t = StringTable2.GetText(908635)
                        End If
                    Case Else
                        t = StringTable2.GetText(908652)
                End Select
                GoTo 5000
            End If
            Select Case vr.TimeTransform
                Case 0
                    ' The sign is carried by the caption text chosen here, so the number is
                    ' printed as an absolute value.
                    If vr.Groups(vr.CurrentGroup).wPP.Threshold.Value > 0.0# Then
                        t = StringTable2.GetText(908675) & FormatHelpers.FormatNumber(vr.Groups(vr.CurrentGroup).wPP.Threshold.Value, vr.ThresholdFormat)
                    Else
                        t = StringTable2.GetText(908686) & FormatHelpers.FormatNumber(Math.Abs(vr.Groups(vr.CurrentGroup).wPP.Threshold.Value), vr.ThresholdFormat)
                    End If

                Case 1
                    If vr.DistributionType = 4 Then
                        If vr.CenterY > 0.0# Then
                            t = StringTable2.GetText(908675) & FormatHelpers.FormatNumber(vr.Groups(vr.CurrentGroup).wPP.Threshold.Value, vr.ThresholdFormat)
                        Else
                            t = StringTable2.GetText(908686) & FormatHelpers.FormatNumber(Math.Abs(vr.Groups(vr.CurrentGroup).wPP.Threshold.Value), vr.ThresholdFormat)
                        End If
                    Else
                        If vr.Groups(vr.CurrentGroup).wPP.Threshold.Value > 0.0# Then
                            t = StringTable2.GetText(908697) & FormatHelpers.FormatNumber(vr.Groups(vr.CurrentGroup).wPP.Threshold.Value, vr.ThresholdFormat) & StringTable2.GetText(36886)
                        Else
                            t = StringTable2.GetText(908714) & FormatHelpers.FormatNumber(Math.Abs(vr.Groups(vr.CurrentGroup).wPP.Threshold.Value), vr.ThresholdFormat) & StringTable2.GetText(36886)
                        End If
                    End If
                Case Else
                    If vr.Groups(vr.CurrentGroup).wPP.Threshold.Value > 0.0# Then
                        t = StringTable2.GetText(908731)
                    Else
                        t = StringTable2.GetText(908731)
                    End If
            End Select
5000:
            Return t
        End Function

        ''' <summary>
        ''' Reads every row that passes the row filter into Row and builds the per-group time and
        ''' count statistics. Fewer than 3 usable rows sets msg and returns before Row is trimmed,
        ''' sorted or grouped.
        ''' </summary>
        Public Sub LoadFailureData(ByRef vr As StatisticalRecords.ChartSettings, ByRef nd() As String, _
              ByRef Factor() As StatisticalTypes.FactorType, ByRef vptr() As ValueModule.ValueType, ByRef ArrayTitle() As String, ByRef lp() As Object, _
               ByRef lpp As ChartDataModule.LinePlotParmsType, ByRef Row() As StatisticalRecords.WeibullRowType, ByRef lp0() As Object, ByRef msg As String, _
               ByRef PanelFrm1 As BRAVATRO.PanelFrm)

            'Purpose: This subroutine copies the selected data to the row array
            '        and calculates the statistics of each group.
            'Post: Row contains the time, censor, count and group of each used row
            '      vr contains the group statistics
            '      nd contains the group names
            '      msg contains the error message

            Dim i As Integer, k As Integer, ii As Integer, gi As Integer, c As Integer
            Dim Censor As Integer, t As Double, x As Double, w As Double
            Dim NumRows As Integer 'number of rows to read
            Dim tmp As Double 'temporary value
            Dim NonMissing As Integer 'used to check for values that are missing
            Dim tmpValue As Object

            msg = ""

            With PanelFrm1
                RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(713487))
            End With

            NumRows = ExportHelpers.GetLastDataRow()
            ' Row is sized for every row in the data and trimmed to the rows kept at the end.
            ArrayHelper2.DimWeibullTable(NumRows, Row)

            lpp.NumGroups = 0
            ' lp grows in blocks of 10 group values, and slot 0 is unused.
            k = 10
            ReDim lp(k)

            'Read the data
            vr.LargestTime = 0.0#
            ii = 0
            For i = 1 To NumRows
                If i Mod 50 = 0 Then
                    With PanelFrm1
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(819517) & CStr(i))
                    End With
                    AppHelpers.Tick()
                End If
                If ConditionChecker.TryAdvance(i) = True Then
                    ExportHelpers.ApplyRowValues(i, vr.VariableCount, vptr, lp0, NonMissing)
                    ' NonMissing 0 means the row is kept. Any check below that sets it to 1 drops
                    ' the row.
                    NonMissing = 0
                    'used to determine whether missing or not
                    If vptr(1).IsMissing = False Then
                        t = lp0(vptr(1).VarNo)
                        ' A zero time is replaced by ZeroTimeValue, and a time still at or below zero
                        ' drops the row.
                        If t = 0.0# Then t = vr.ZeroTimeValue
                        If t <= 0 Then NonMissing = 1
                    Else
                        NonMissing = 1
                    End If
                    'determine censor variable
                    If vr.CensorColumn = 0 Then
                        Censor = 1
                    Else
                        ' The codes are 1 failure, 0 right censored, 2 left censored and 3
                        ' interval censored (see the list further down). A blank or unrecognised
                        ' label counts as a failure. If two labels are equal, the first matching
                        ' Case wins.
                        Select Case Trim(CStr(lp0(vr.CensorColumn)))
                            Case ""
                                Censor = 1
                            Case vr.FailureLabel
                                Censor = 1
                            Case vr.RightCensoredLabel
                                Censor = 0
                            Case vr.LeftCensoredLabel
                                Censor = 2
                            Case vr.IntervalCensoredLabel
                                Censor = 3
                            Case Else
                                Censor = 1
                        End Select
                    End If
                    'determine censor time variable
                    If Censor = 3 Then
                        'get the censor time
                        If vr.IntervalEndColumn > 0 Then
                            ' -1.7E+308 marks a missing second time, which drops the row.
                            If lp0(vr.IntervalEndColumn) <> -1.7E+308 Then
                                w = lp0(vr.IntervalEndColumn)
                                If w = 0.0# Then w = vr.ZeroTimeValue
                                If w <= 0 Then NonMissing = 1
                                ' An interval of zero width is recorded as an exact failure.
                                If w = t Then
                                    Censor = 1
                                ElseIf t < w Then
                                    'swap
                                    tmp = t
                                    t = w
                                    w = tmp
                                End If
                            Else
                                NonMissing = 1
                            End If
                        Else
                            ' Without a second time column, an interval row is treated as left
                            ' censored at its single time.
                            Censor = 2
                        End If
                    End If
                    'determine count variable
                    If vr.CountColumn = 0 Then
                        x = 1
                    Else
                        x = lp0(vr.CountColumn)
                        ' Counts below 1 drop the row.
                        If x < 1 Then NonMissing = 1
                    End If
                    If NonMissing = 0 Then
                        ii = ii + 1
                        With Row(ii)
                            .Row = i
                            .Censor = Censor
                            .Count = x
                            .Time = t
                            .Time0 = w
                        End With
                        ' LargestTime tracks the largest time seen, including interval starts.
                        If vr.LargestTime < t Then vr.LargestTime = t
                        If vr.LargestTime < w Then vr.LargestTime = w
                        'look to see if there is a group variable
                        If vr.GroupFactorIndex > 0 Then
                            Row(ii).Group = lp0(vptr(vr.GroupFactorIndex).VarNo)
                            ' Linear search for the value among the groups found so far. gi
                            ' becomes -1 when it is already present.
                            gi = 0
                            For c = 1 To lpp.NumGroups
                                If StatisticsFunctions.AreVariantsEqual(Factor(vr.GroupFactorIndex).Var.DataType, lp0(vptr(vr.GroupFactorIndex).VarNo), lp(c)) Then
                                    gi = -1
                                    Exit For
                                End If
                            Next c
                            If gi = 0 Then
                                lpp.NumGroups = lpp.NumGroups + 1
                                If lpp.NumGroups > k Then
                                    k = k + 10
                                    ReDim Preserve lp(k)
                                End If
                                lp(lpp.NumGroups) = Row(ii).Group
                            End If
                        Else
                            Row(ii).Group = 1
                            lpp.NumGroups = 1
                            lp(1) = 1
                        End If
                    End If
                End If
            Next i

            ' RowCount and obscount both hold the number of rows kept.
            vr.RowCount = ii
            lpp.obscount = ii

            AppHelpers.Tick()

            'Check for the minimum number of obs
            If ii < 3 Then
                msg = StringTable2.GetText(908770)
                Exit Sub
            End If

            'redim the weibull row
            ReDim Preserve Row(ii)
            'Determine the group names
            If vr.GroupFactorIndex > 0 Then
                ' Group values are sorted before names are formatted, so nd(c) and lp(c) refer to
                ' the same group. GroupNum below indexes this sorted order.
                StorageHelper.SortGroupValues(Factor(vr.GroupFactorIndex).Var.VarNo, lpp.NumGroups, lp)
                ReDim nd(lpp.NumGroups)
                For c = 1 To lpp.NumGroups
                    nd(c) = ExportHelpers.FormatValue(lp(c), Factor(vr.GroupFactorIndex), vr.GroupLabelMode, 0, "", tmpValue)
                Next c
            Else
                ReDim nd(1)
            End If
            ' Rows are sorted by time because FitLinearRegression compares each row with the next
            ' one to handle ties.
            WeibullFunctions.SortRowsByTime(ii, Row)
            vr.GroupCount = lpp.NumGroups
            vr.AssignedRowCount = 0
            AppHelpers.Tick()

            'allocate memory for the group statistics
            ReDim vr.Groups(vr.GroupCount)

            'initialize the fit structures of the template group
            ArrayHelper2.InitParms(vr.Groups(0).wPP)
            ' Groups 1 to GroupCount start as Clone of group 0, which holds the initialised fit
            ' structures.
            ArrayHelper2.InitParms(vr.Groups(0).wMLE)

            For k = 1 To vr.GroupCount
                vr.Groups(k) = vr.Groups(0).Clone()
            Next k

            'calculate statistics for time variable
            'for each censor type:
            'FAILURES (1),
            'right CENSORED DATA (0),
            'left CENSORED (2),
            'INTERVAL-CENSORED (3)
            For k = 1 To vr.GroupCount
                With vr.Groups(k)
                    .TMax = -1.7E+308
                    .TMin = 1.7E+308
                    ' Each maximum starts at -1.7E+308 and each minimum at +1.7E+308, so the first
                    ' time of each type replaces both.
                    .TMaxFCensor = -1.7E+308
                    .TMinFCensor = 1.7E+308

                    .TMaxRCensor = -1.7E+308
                    .TMinRCensor = 1.7E+308

                    .TMaxICensor = -1.7E+308
                    .TMinICensor = 1.7E+308

                    .TMaxLCensor = -1.7E+308
                    .TMinLCensor = 1.7E+308
                End With
            Next k
            For i = 1 To ii
                With Row(i)
                    If vr.GroupFactorIndex > 0 Then
                        For k = 1 To vr.GroupCount
                            If StatisticsFunctions.AreVariantsEqual(Factor(vr.GroupFactorIndex).Var.DataType, .Group, lp(k)) Then
                                Exit For
                            End If
                        Next k
                    Else
                        k = 1
                    End If
                    ' GroupNum is the row's index into the sorted group list.
                    .GroupNum = k
                    Censor = .Censor
                    x = .Count
                    t = Row(i).Time
                    w = Row(i).Time0
                    vr.AssignedRowCount = vr.AssignedRowCount + 1
                    With vr.Groups(k)
                        If .TMax < t Then .TMax = t
                        If .TMin > t Then .TMin = t

                        Select Case Censor
                            Case 1
                                .NumFailCensorRows = .NumFailCensorRows + 1
                                .SumFailCensorCount = .SumFailCensorCount + x
                                ' MaxEventTime is the largest time among rows that are not right
                                ' censored. Hazard curves are evaluated only up to this time.
                                If vr.MaxEventTime < t Then vr.MaxEventTime = t
                                If .TMaxFCensor < t Then .TMaxFCensor = t
                                If .TMinFCensor > t Then .TMinFCensor = t
                            Case 0
                                .NumRightCensorRows = .NumRightCensorRows + 1
                                .SumRightCensorCount = .SumRightCensorCount + x
                                If .TMaxRCensor < t Then .TMaxRCensor = t
                                If .TMinRCensor > t Then .TMinRCensor = t
                            Case 2
                                .NumLeftCensorRows = .NumLeftCensorRows + 1
                                .SumLeftCensorCount = .SumLeftCensorCount + x
                                If .TMaxLCensor < t Then .TMaxLCensor = t
                                If .TMinLCensor > t Then .TMinLCensor = t
                                If vr.MaxEventTime < t Then vr.MaxEventTime = t
                            Case 3
                                .NumIntCensorRows = .NumIntCensorRows + 1
                                .SumIntCensorCount = .SumIntCensorCount + x
                                If .TMaxICensor < t Then .TMaxICensor = t
                                If .TMinICensor > t Then .TMinICensor = t
                                ' Both ends of an interval widen the interval range and the
                                ' group's overall time range.
                                If .TMaxICensor < w Then .TMaxICensor = w
                                If .TMinICensor > w Then .TMinICensor = w
                                If .TMax < w Then .TMax = w
                                If .TMin > w Then .TMin = w
                                If vr.MaxEventTime < t Then vr.MaxEventTime = t
                        End Select
                    End With
                End With
            Next i

            'mark times that were never set
            For k = 1 To vr.GroupCount
                With vr.Groups(k)
                    ' An unused minimum is reset to -1.7E+308 so that both ends of an empty range
                    ' read as -1.7E+308, which EstimateThreshold tests for.
                    If .TMinFCensor = 1.7E+308 Then .TMinFCensor = -1.7E+308
                    If .TMinRCensor = 1.7E+308 Then .TMinRCensor = -1.7E+308
                    If .TMinICensor = 1.7E+308 Then .TMinICensor = -1.7E+308
                    If .TMinLCensor = 1.7E+308 Then .TMinLCensor = -1.7E+308
                End With
            Next k

        End Sub

        ''' <summary>
        ''' Rows must be sorted by time. Only rows that are not right censored become plot points,
        ''' and each point is weighted by its Count.
        ''' </summary>
        Public Sub FitLinearRegression(ByRef vr As StatisticalRecords.ChartSettings, ByRef Row() As StatisticalRecords.WeibullRowType)

            'Purpose: To calculate a starting solution for the
            'parameter estimates by least squares on the probability plot.
            'Pre: Row contains the variables to be used in calculation
            '     vr contains the wPP record
            'Post: wPP contains the shape and scale estimates

            'CAUTION:
            'Goodness-of-fit calculation is critical when
            'using the Threshold Option, do not change this
            'regression initial value unless you have a better
            ' estimate which optimizes the goodness-of-fit

            Dim Rank As Integer = vr.CurrentGroup
            Dim n As Integer 'length of data
            Dim Intensity As Double 'adjusted rank
            Dim meanx As Double 'sum of X
            Dim meanY As Double 'sum of Y
            Dim XX As Double 'mean of X
            Dim yy As Double 'mean of Y
            Dim w As Double 'sum of weights
            Dim count As Double 'total count of the uncensored points
            Dim Diff As Double 'plotting position
            Dim dify As Double 'rank increment
            Dim sxy As Double 'centered sum of xy
            Dim sxx As Double 'centered sum of x^2
            Dim syy As Double 'centered sum of y^2
            Dim sumXX As Double 'sum of x^2
            Dim sumXY As Double 'sum of xy
            Dim sumYY As Double 'sum of y^2
            Dim a As Double 'intercept
            Dim b As Double 'slope
            Dim Last As Double 'number of items passed
            Dim DontSkip As Integer 'used to skip over ties
            Dim j As Integer 'loop counter
            Dim t As Double 'time minus threshold
            Dim dx As Double 'difference between x values
            Dim dy As Double 'differences between Y values

            n = vr.Groups(Rank).N
            w = vr.Groups(Rank).SumTotalCount
            Intensity = 0.0#
            Last = 0.0#
            DontSkip = 0
            vr.Groups(Rank).Nxy = 0
            meanx = 0.0#
            meanY = 0.0#
            sumXY = 0.0#
            sumXX = 0.0#
            sumYY = 0.0#
            For j = 1 To n
                With Row(j)
                    ' Right-censored rows get no point, but their counts still advance Last, which
                    ' raises the rank increment of later failures.
                    If .Censor <> 0 Then
                        'get x and y for each point
                        vr.Groups(Rank).Nxy = vr.Groups(Rank).Nxy + 1
                        If vr.TimeTransform = 0 Or vr.DistributionType = 4 Then
                            ' Y is the time minus the threshold, taken as is, as its log, or as
                            ' its Box-Cox value.
                            .Y = .Time - vr.Groups(Rank).wPP.Threshold.Value
                        Else
                            t = .Time - vr.Groups(Rank).wPP.Threshold.Value
                            If t > 0.0# Then
                                If vr.TimeTransform = 1 Then
                                    .Y = Math.Log(t)
                                Else
                                    .Y = MathHelper.Boxcox(t)
                                End If
                            Else
                                ' -99 is stored when the shifted time is not positive, and the
                                ' point still enters the sums.
                                .Y = -99.0#
                            End If
                        End If
                        ' A right-censored row at the same time as this failure is counted as
                        ' passed before the rank is computed. DontSkip then stops that row from
                        ' adding its count to Last a second time.
                        If j < n Then
                            If .Time = Row(j + 1).Time And Row(j + 1).Censor = 0 Then
                                Last = Last + Row(j + 1).Count
                                DontSkip = 1
                            End If
                        End If
                        ' Adjusted rank increment = (w + 1 - previous rank) / (1 + w - items
                        ' passed). For example, with w = 10 and one right-censored item after the
                        ' first failure, the second increment is (11 - 1) / (11 - 2) = 1.111, so
                        ' the rank becomes 2.111.
                        dify = (w + 1.0# - Intensity) / (1.0# + w - Last)
                        count = count + .Count
                        Intensity = Intensity + dify * .Count

                        'adjusted for ties and censoring
                        Diff = WeibullFunctions.ComputePlottingPosition(vr.PlottingPositionType, Intensity, w)

                        ' The x coordinate is the inverse of the chosen distribution at the
                        ' plotting position.
                        Select Case vr.DistributionType
                            Case 5, 8
                                .X = MathHelper2.Normal_Inverse(Diff)
                            Case 1, 2, 3
                                .X = MathHelper2.NormalQuantile(Diff)
                            Case 6, 7
                                .X = MathHelper2.InverseExtremeValue(Diff)
                            Case 4
                                .X = MathHelper2.Inverse_LogisticDist(Diff)
                        End Select
                        meanx = meanx + .X * .Count
                        meanY = meanY + .Y * .Count
                        sumXX = sumXX + .X * .X * .Count
                        sumYY = sumYY + .Y * .Y * .Count
                        sumXY = sumXY + .X * .Y * .Count
                        Last = Last + .Count
                    ElseIf DontSkip = 0 Then
                        Last = Last + .Count
                    Else
                        DontSkip = 0
                    End If
                End With
            Next j

            ' If no point was kept, both means stay 0.
            If count > 0.0# Then
                XX = meanx / count
                yy = meanY / count
            End If

            sxx = 0.0#
            sxy = 0.0#
            syy = 0.0#

            For j = 1 To n
                With Row(j)
                    If .Censor <> 0 Then
                        dx = .X - XX
                        dy = .Y - yy
                        sxy = sxy + dx * dy * .Count
                        sxx = sxx + dx * dx * .Count
                        syy = syy + dy * dy * .Count
                    End If
                End With
            Next j

            With vr.Groups(Rank)
                ' RegressXOnY 0 regresses Y on X, and any other value regresses X on Y. When a
                ' denominator is zero, the previous estimates are kept.
                Select Case vr.DistributionType
                    'each distribution uses its own transform
                    Case 8
                        If vr.RegressXOnY = 0 Then
                            ' Shape is the reciprocal of the Y-on-X slope, and Scale is exp of the
                            ' intercept.
                            If sxy <> 0.0# Then .wPP.Shape.Value = sxx / sxy

                            If .wPP.Shape.Value <> 0.0# Then
                                a = yy - 1.0# / .wPP.Shape.Value * XX
                                .wPP.Scale.Value = Math.Exp(a)
                            End If
                        Else
                            If syy > 0.0# Then
                                .wPP.Shape.Value = sxy / syy
                                a = XX - .wPP.Shape.Value * yy
                                a = -a / .wPP.Shape.Value
                                ' An exponent of 300 or more would overflow Exp, so Scale falls
                                ' back to 1.
                                If a < 300.0# Then
                                    .wPP.Scale.Value = Math.Exp(a)
                                Else
                                    .wPP.Scale.Value = 1.0#
                                End If
                            End If
                        End If

                    Case 4
                        If vr.RegressXOnY = 0 Then
                            ' Line through the origin: Shape is fixed at 1 and only the slope is
                            ' fitted.
                            .wPP.Shape.Value = 1.0#
                            If sumXX > 0.0# Then
                                .wPP.Scale.Value = sumXY / sumXX
                            Else
                                .wPP.Scale.Value = 1.0#
                            End If
                        Else
                            .wPP.Shape.Value = 1.0#
                            If sumXY > 0.0# Then
                                .wPP.Scale.Value = sumYY / sumXY
                            Else
                                .wPP.Scale.Value = 1.0#
                            End If
                        End If

                    Case 1, 2, 3, 5, 6, 7
                        If vr.RegressXOnY = 0 Then
                            'regression of y on x
                            If sxx > 0.0# Then
                                b = sxy / sxx
                                If count > 0.0# Then
                                    ' Scale holds the slope and Shape holds the intercept.
                                    .wPP.Scale.Value = b
                                    .wPP.Shape.Value = yy - b * XX
                                End If
                            End If
                        Else
                            'regression of x on y
                            If count > 0.0# Then
                                If syy > 0.0# Then
                                    b = sxy / syy
                                    a = XX - b * yy
                                    If b <> 0.0# Then
                                        ' The X-on-Y line is inverted so that Scale and Shape
                                        ' describe Y on X: slope 1/b and intercept -a/b.
                                        .wPP.Scale.Value = 1.0# / b
                                        .wPP.Shape.Value = -.wPP.Scale.Value * a
                                    End If
                                End If
                            End If
                        End If
                End Select

            End With
        End Sub


        ''' <summary>
        ''' r^2 of the probability plot at one threshold. As a side effect, it leaves wPP holding
        ''' the threshold and the fit for this call.
        ''' </summary>
        Public Function GetThresholdCorrelation(ByRef Threshold As Double, ByRef vr As StatisticalRecords.ChartSettings, ByRef Row() As StatisticalRecords.WeibullRowType) As Double

            'Purpose: To calculate the goodness-of-fit statistic = r^2
            'Pre: Row contains the variables to be used in calculation
            '     vr contains the wpp record
            '     Threshold is the value to evaluate
            'Post:   returns the goodness-of-fit statistic = r^2

            Dim n As Integer 'number of points used
            Dim j As Integer 'counter
            Dim m As Integer 'data counter
            Dim x() As Double 'x values
            Dim y() As Double 'y values
            Dim W() As Double 'weight variable
            Dim h As Double 'sum of weights
            Dim tx As Double 'sum of x
            Dim ty As Double 'sum of y
            Dim xx As Double 'mean of x
            Dim yy As Double 'mean of y
            Dim sumxy As Double 'sum of x * y
            Dim sumx2 As Double 'sum of x * x
            Dim sumy2 As Double 'sum of y * y
            Dim sumx As Double 'centered sum of x * x
            Dim sumy As Double 'centered sum of x * y
            Dim Sumw As Double 'centered sum of y * y
            Dim Diffx As Double 'difference
            Dim Diffy As Double 'difference
            Dim GrandTotal As Integer 'number of data values

            'fit the plot at this threshold
            vr.Groups(vr.CurrentGroup).wPP.Threshold.Value = Threshold
            FitLinearRegression(vr, Row)

            With vr
                'put the data in the plotting points arrays
                GrandTotal = vr.Groups(vr.CurrentGroup).Nxy 'total number of data values
                ReDim x(GrandTotal) 'x values
                ReDim y(GrandTotal) 'y values
                ReDim W(GrandTotal) 'weight variable
                n = 0
                tx = 0.0#
                ty = 0.0#
                h = 0.0#
                sumxy = 0.0#
                sumy2 = 0.0#
                sumx2 = 0.0#
                For m = 1 To vr.Groups(vr.CurrentGroup).N
                    With Row(m)
                        'only uncensored points with a positive count are used
                        If .Censor <> 0 And .Count > 0.0# Then
                            n = n + 1
                            x(n) = .X
                            y(n) = .Y
                            W(n) = .Count
                            tx = tx + .X * .Count
                            ty = ty + .Y * .Count
                            h = h + .Count
                            sumxy = sumxy + .X * .Y * .Count
                            sumy2 = sumy2 + .Y * .Y * .Count
                            sumx2 = sumx2 + .X * .X * .Count
                        End If
                    End With
                Next m

                'determine coefficient of determination (r^2)

                If h > 0.0# And n > 1 Then
                    ' DistributionType 4 was fitted through the origin, so r^2 is taken about zero
                    ' instead of about the means.
                    If vr.DistributionType = 4 Then
                        'correlation through the origin
                        If sumx2 > 0.0# And sumy2 > 0.0# Then
                            Return sumxy * sumxy / sumx2 / sumy2
                        Else
                            ' Degenerate fits return 0, so they never beat a candidate with real
                            ' spread.
                            Return 0.0#
                        End If
                    Else
                        yy = ty / h
                        xx = tx / h
                        sumx = 0.0#
                        sumy = 0.0#
                        Sumw = 0.0#

                        For j = 1 To n
                            Diffx = x(j) - xx
                            Diffy = y(j) - yy
                            sumx = sumx + Diffx * Diffx * W(j)
                            Sumw = Sumw + Diffy * Diffy * W(j)
                            sumy = sumy + Diffx * Diffy * W(j)
                        Next j

                        If sumx > 0.0# And Sumw > 0.0# Then
                            'pearsons correlation coeff.
                            Return sumy * sumy / sumx / Sumw
                        Else
                            Return 0.0#
                        End If
                    End If
                Else
                    Return 0.0#
                End If

            End With
        End Function

        ''' <summary>
        ''' Searches the threshold that maximises plot r^2, using a population of candidates that
        ''' moves toward the best one. The search runs only when ThresholdMode is 2. Otherwise the
        ''' current threshold is refitted as is.
        ''' </summary>
        Public Sub EstimateThreshold(ByRef vr As StatisticalRecords.ChartSettings, ByRef Row() As StatisticalRecords.WeibullRowType, ByRef PanelFrm1 As BRAVATRO.PanelFrm)

            'Purpose: To search for the Threshold that optimizes the goodness-of-fit
            'Pre: Row contains the variables to be used in calculation
            '     vr contains the wPP record
            'Post:   wPP.Threshold.value = value that optimizes the goodness-of-fit

            Dim topvalue As Integer 'index of the best threshold
            Dim StepWeight As Double 'weight of the best threshold in each step
            Dim iterp As Integer 'iteration counter
            Dim k As Integer 'loop counter
            Dim Sample1 As Integer 'random index
            Dim Sample2 As Integer 'random index
            Dim TopR2 As Double 'stores the top r2
            Dim MaxVal As Double 'maximum value
            Dim UpperLimit As Double 'upper limit of search space
            Dim CrossoverProb As Double 'chance of no difference step
            Dim MinThreshold As Double 'smallest threshold allowed
            Dim LowerLimit As Double 'lower limit of search space
            Dim ChangeCount As Integer 'number of times a value changed
            Dim iterations As Integer 'number of candidates
            Dim TotalNumberCensorRows As Integer
            Dim NewR2 As Double 'new r^2
            Dim Bias As Double 'half width of the search space
            Dim ThresholdStep As Double 'candidate threshold
            Dim NewThresholdEst As Double 'new threshold estimate
            Dim SqGoodFitStats() As Double 'stores the r^2 of each candidate
            Dim ThresholdEst() As Double 'stores the candidate thresholds

            topvalue = 0
            If vr.ThresholdMode = 2 Then
                MaxVal = 1.7E+308
                With vr.Groups(vr.CurrentGroup)
                    'calculate the maximum limit
                    If .TMinFCensor <> -1.7E+308 Then
                        ' The threshold must stay below the earliest time that is not right
                        ' censored, so that the shifted times used by the log and Box-Cox plots
                        ' stay positive.
                        If MaxVal > .TMinFCensor Then MaxVal = .TMinFCensor
                    End If
                    If .TMinICensor <> -1.7E+308 Then
                        If MaxVal > .TMinICensor Then MaxVal = .TMinICensor
                    End If
                    If .TMinLCensor <> -1.7E+308 Then
                        If MaxVal > .TMinLCensor Then MaxVal = .TMinLCensor
                    End If
                    TotalNumberCensorRows = .NumFailCensorRows + .NumIntCensorRows + .NumLeftCensorRows
                    ' With 2 or fewer such rows, the search is skipped and the threshold is set to
                    ' 0.
                    If TotalNumberCensorRows <= 2 Then
                        .wPP.Threshold.Value = 0.0#
                        .wMLE.Threshold.Value = 0.0#
                        FitLinearRegression(vr, Row)
                        Exit Sub
                    End If
                End With
                ' For example, with MaxVal 120, UpperLimit is 119.9988.
                UpperLimit = MaxVal * 0.99999
                LowerLimit = vr.ThresholdFloor
                MinThreshold = vr.ThresholdFloor
                ' If the configured minimum is not below the upper limit, 0 is used instead.
                If LowerLimit > UpperLimit Then LowerLimit = 0.0#
                If MinThreshold > UpperLimit Then MinThreshold = 0.0#
                iterations = vr.PopulationSize
                Bias = (UpperLimit - LowerLimit) / 2.0#
                ReDim ThresholdEst(iterations)
                ReDim SqGoodFitStats(iterations)

                'random starting candidates
                TopR2 = -1.7E+308
                StepWeight = vr.DifferentialWeight
                CrossoverProb = vr.CrossoverProbability
                For k = 1 To iterations
                    ' NextDouble is in [0, 1), so the start candidates fall in [LowerLimit,
                    ' UpperLimit). For example, with limits 0 and 100, candidates fall in [0, 100).
                    ThresholdEst(k) = (UpperLimit + LowerLimit) / 2.0# + (2.0# * RandomSource.NextDouble() - 1.0#) * Bias
                    ' A candidate outside the allowed range is redrawn uniformly in [0, MaxVal).
                    If ThresholdEst(k) >= MaxVal Then
                        ThresholdEst(k) = MaxVal * RandomSource.NextDouble()
                    End If
                    If ThresholdEst(k) <= MinThreshold Then
                        ThresholdEst(k) = MaxVal * RandomSource.NextDouble()
                    End If
                    SqGoodFitStats(k) = GetThresholdCorrelation(ThresholdEst(k), vr, Row)
                    If SqGoodFitStats(k) > TopR2 Then
                        TopR2 = SqGoodFitStats(k)
                        topvalue = k
                    End If
                Next k
                ' Keeps topvalue a valid index even when no comparison succeeds, for example when
                ' every r^2 is NaN.
                If topvalue = 0 Then
                    topvalue = 1
                End If

                ' At most MaxGenerations sweeps. The loop stops early after a sweep with no
                ' improvement.
                For iterp = 1 To vr.MaxGenerations
                    vr.Groups(vr.CurrentGroup).wPP.DeIters = iterp
                    If iterp Mod 5 = 0 Then
                        With PanelFrm1
                            RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(908940) & CStr(iterp))
                        End With
                        AppHelpers.Tick()
                    End If
                    ChangeCount = 0
                    For k = 1 To iterations

                        'pick two random candidates
                        Sample1 = CInt(CSng(RandomSource.NextDouble() * iterations)) + 1
                        ' CInt rounds, so the value can reach iterations + 1 and is clamped here.
                        If Sample1 > iterations Then Sample1 = iterations
                        Sample2 = CInt(CSng(RandomSource.NextDouble() * iterations)) + 1
                        If Sample2 > iterations Then Sample2 = iterations

                        'move the candidate toward the best one
                        ThresholdStep = ThresholdEst(k) * (1.0# - StepWeight) + ThresholdEst(topvalue) * StepWeight
                        ' Candidates are pulled toward the best one by StepWeight. With
                        ' probability 1 - CrossoverProb, a scaled difference of two random
                        ' candidates is added as well.
                        If RandomSource.NextDouble() > CrossoverProb Then
                            ThresholdStep = ThresholdStep + StepWeight * (ThresholdEst(Sample1) - ThresholdEst(Sample2))
                        End If
                        If ThresholdStep >= MaxVal Then ThresholdStep = MinThreshold + (MaxVal - MinThreshold) * RandomSource.NextDouble()
                        If ThresholdStep <= MinThreshold Then ThresholdStep = MinThreshold + (MaxVal - MinThreshold) * RandomSource.NextDouble()
                        NewThresholdEst = ThresholdStep
                        'test the candidate threshold
                        NewR2 = GetThresholdCorrelation(NewThresholdEst, vr, Row)

                        'keep it if the new rsquare is better than the old one
                        If NewR2 > SqGoodFitStats(k) Then
                            ChangeCount = ChangeCount + 1
                            ThresholdEst(k) = NewThresholdEst
                            SqGoodFitStats(k) = NewR2
                            If NewR2 > TopR2 Then
                                TopR2 = NewR2
                                topvalue = k
                            End If
                        End If
                    Next k

                    If ChangeCount = 0 Then Exit For
                Next iterp

                ' The threshold is set from the best candidate, and the wPP Shape and Scale are
                ' refitted at that threshold.
                vr.Groups(vr.CurrentGroup).wPP.Threshold.Value = ThresholdEst(topvalue)
                vr.Groups(vr.CurrentGroup).wMLE.Threshold.Value = ThresholdEst(topvalue)
            End If
            FitLinearRegression(vr, Row)
        End Sub

        ''' <summary>
        ''' Mean, variance, mode and median from the plot estimates. A Dist outside 1 to 8 changes
        ''' nothing.
        ''' </summary>
        Public Sub ComputeDistributionMoments(ByRef Dist As Integer, ByRef wPP As StatisticalRecords.WeibullParmsType)

            'Purpose: Uses the parameter estimates
            '         to estimate other statistics
            'Pre: Dist = Distribution number
            '    wPP contains the parameter estimates
            'Post: wPP contains the new statistics

            Dim L1 As Double 'temporary value
            Dim L2 As Double 'temporary value
            Dim b As Double 'shape parameter
            Dim d As Double 'scale parameter
            Dim g As Double 'threshold
            Dim x As Double 'temporary value
            Dim InvScale As Double 'reciprocal of the scale

            b = wPP.Shape.Value
            d = wPP.Scale.Value
            g = wPP.Threshold.Value

            'Calculate mean and variance statistics
            Select Case Dist
                Case 4, 8
                    ' Weibull formulas with a threshold. For example, b 2, d 10 and g 0 give mean
                    ' 8.862, variance 21.46, mode 7.071 and median 8.326. When b is not positive,
                    ' the statistics are left unchanged.
                    If b > 0.0# Then
                        x = 1.0# + 1.0# / b
                        L1 = Math.Exp(MathHelper.LnGamma(x))
                        wPP.Mean = g + d * L1
                        x = 1.0# + 2.0# / b
                        L2 = MathHelper.LnGamma(x) 'variance
                        wPP.Variance = d * d * (Math.Exp(L2) - L1 * L1)
                        'mode
                        If b > 1.0# Then
                            wPP.Mode = d * Math.Pow((b - 1.0#) / b, 1.0# / b) + g
                        Else
                            wPP.Mode = g
                        End If
                        wPP.median = g + d * Math.Pow(Math.Log(2.0#), 1.0# / b)
                    End If
                Case 1
                    ' Base-10 lognormal: 2.30258509299405 is ln 10, which converts d^2 to the
                    ' natural-log scale.
                    wPP.Mean = g + Math.Pow(10.0#, b + d * d * 2.30258509299405 / 2.0#)
                    wPP.median = g + Math.Pow(10.0#, b)
                    wPP.Mode = g + Math.Pow(10.0#, b - 2.30258509299405 * d * d)
                    wPP.Variance = (wPP.Mean - g) * (wPP.Mean - g) * (Math.Pow(10.0#, 2.30258509299405 * d * d) - 1.0#)
                Case 2
                    ' Natural-log lognormal, with b as the log location and d as the log scale.
                    wPP.Mean = g + Math.Exp(b + d * d / 2.0#)
                    wPP.median = g + Math.Exp(b)
                    wPP.Mode = g + Math.Exp(b - d * d)
                    wPP.Variance = Math.Exp(2.0# * b + d * d) * (Math.Exp(d * d) - 1.0#)
                Case 3
                    wPP.Mean = g + b
                    wPP.median = g + b
                    wPP.Mode = g + b
                    wPP.Variance = d * d
                Case 5
                    ' Largest extreme value: 0.5772... is Euler's constant and 1.6449... is pi^2 /
                    ' 6.
                    wPP.Mean = g + b + d * 0.577215664901533
                    wPP.Variance = 1.644934066848223 * d * d
                    wPP.Mode = g + b
                    wPP.median = g + b - d * Math.Log(Math.Log(2.0#))
                Case 7
                    wPP.Mean = g + b
                    ' Logistic: 3.2898... is pi^2 / 3, and the distribution is symmetric, so mean
                    ' = mode = median.
                    wPP.Variance = 3.289868133696446 * d * d
                    wPP.Mode = g + b
                    wPP.median = g + b
                Case 6
                    If d > 0.0# Then
                        InvScale = 1.0# / d
                        x = -b / d
                        ' With shape (InvScale) below 1, the density peaks at the threshold.
                        If InvScale < 1.0# Then
                            wPP.Mode = g
                        Else
                            wPP.Mode = (InvScale - 1.0#) / (InvScale + 1.0#)
                            If -x < 300.0# Then
                                wPP.Mode = g + Math.Pow(wPP.Mode * Math.Exp(-x), 1.0# / InvScale)
                            Else
                                wPP.Mode = -1.7E+308
                            End If
                        End If
                        ' Log-logistic moments: the mean is finite only for InvScale > 1 and the
                        ' variance only for InvScale > 2.
                        wPP.Mean = g + Math.Exp(-x / InvScale) * 3.14159265358979 / InvScale / Math.Sin(3.14159265358979 / InvScale)
                        wPP.Variance = Math.Exp(-2.0# * x / InvScale) * 2.0# * 3.14159265358979 / InvScale / Math.Sin(6.28318530717958 / InvScale)
                        wPP.Variance = wPP.Variance - (wPP.Mean - g) ^ 2.0#
                        If -x < 300.0# Then
                            wPP.median = g + Math.Pow(Math.Exp(-x), 1.0# / InvScale)
                        Else
                            wPP.median = -1.7E+308
                        End If
                    Else
                        ' A non-positive scale leaves every statistic at -1.7E+308.
                        wPP.Mean = -1.7E+308
                        wPP.Variance = -1.7E+308
                        wPP.Mode = -1.7E+308
                        wPP.median = -1.7E+308
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' Values outside 1 to 8 return an empty string.
        ''' </summary>
        Public Function GetDistributionName(ByRef ForSim As Integer) As String
            'Converts the dist option into a string
            'Pre: None
            'Post: returns a string
            Select Case ForSim
                Case 1
                    Return StringTable2.GetText(582807)
                Case 2
                    Return StringTable2.GetText(582830)
                Case 3
                    Return StringTable2.GetText(337202)
                Case 4
                    Return StringTable2.GetText(533355)
                Case 5
                    Return StringTable2.GetText(582740)
                Case 6
                    Return StringTable2.GetText(582784)
                Case 7
                    Return StringTable2.GetText(582767)
                Case 8
                    Return StringTable2.GetText(423773)
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Distance between Probability and the fitted CDF at one time, and at z shifted by -Alpha
        ''' and +Alpha standard errors.
        ''' </summary>
        Public Sub ComputeBoundsAtX(ByRef Probability As Double, ByRef UnCensSingle As Double, ByRef ProbType As Integer, _
                                    ByRef Dist As Integer, ByRef DistParms As Integer, ByRef TrueThreshold As Double, _
                                    ByRef tScale As Double, ByRef Vc1(,) As Double, ByRef Alpha As Double, _
                                    ByRef LowerDiff As Double, ByRef Diff As Double, ByRef UpperDiff As Double)

            Dim XX As Double
            Dim XXO As Double
            Dim u As Double
            Dim sampling_error As Double

            If UnCensSingle > 0.0# Then
                Select Case ProbType
                    Case 1
                        XX = Math.Log(UnCensSingle)
                    Case 2
                        XX = MathHelper.Boxcox(UnCensSingle)
                    Case Else
                        XX = UnCensSingle
                End Select

                If tScale > 0 Then
                    'standardized value and its standard error
                    XXO = (XX - TrueThreshold) / tScale
                    ' Same standard error of z as in ComputeCumulativeHazardBounds.
                    sampling_error = Math.Sqrt(Math.Abs(Vc1(1, 1) + XXO * XXO * Vc1(2, 2) + 2.0# * XXO * Vc1(1, 2))) / tScale
                    Select Case Dist
                        Case 4, 5, 8
                            'normal
                            Diff = Math.Abs(Probability - MathHelper2.Normal(XXO))
                            u = XXO - Alpha * sampling_error
                            LowerDiff = Math.Abs(Probability - MathHelper2.Normal(u))
                            u = XXO + Alpha * sampling_error
                            UpperDiff = Math.Abs(Probability - MathHelper2.Normal(u))
                        Case 1, 2, 3
                            'exponential
                            Diff = Math.Abs(Probability - MathHelper2.ExpCDF(XXO))
                            u = XXO - Alpha * sampling_error
                            LowerDiff = Math.Abs(Probability - MathHelper2.ExpCDF(u))
                            u = XXO + Alpha * sampling_error
                            UpperDiff = Math.Abs(Probability - MathHelper2.ExpCDF(u))
                        Case 6, 7
                            'extreme value
                            Diff = Math.Abs(Probability - MathHelper2.ExtremeValue(XXO))
                            u = XXO - Alpha * sampling_error
                            LowerDiff = Math.Abs(Probability - MathHelper2.ExtremeValue(u))
                            u = XXO + Alpha * sampling_error
                            UpperDiff = Math.Abs(Probability - MathHelper2.ExtremeValue(u))
                    End Select
                Else
                    ' 1 is the largest possible distance between two probabilities, returned when
                    ' the time or the scale is not positive.
                    Diff = 1.0#
                    UpperDiff = 1.0#
                    LowerDiff = 1.0#
                End If
            Else
                Diff = 1.0#
                UpperDiff = 1.0#
                LowerDiff = 1.0#
            End If
        End Sub

        ''' <summary>
        ''' Kernel-smoothed hazard rate with log-scale bounds at each grid time MRR0(0, k), k = 1 to
        ''' ExitCode. Results go to row Rank. Nothing is written unless there are at least two
        ''' usable times.
        ''' </summary>
        Public Sub ComputeHazardBounds(ByRef ExitCode As Integer, ByRef MRR0 As Double(,), ByRef mrrl As Double(,), ByRef mrru As Double(,), _
                                       ByRef Var1 As Double(,), ByRef Row() As StatisticalRecords.WeibullRowType, ByRef vr As StatisticalRecords.ChartSettings)

            Dim Rank As Integer 'group we are trying to calculate
            Dim Bandwidth As Double 'smoothing bandwidth
            Dim Counts() As Double 'counts of the distinct times
            Dim Times() As Double 'distinct times
            Dim HazardInc() As Double 'hazard increment at each time
            Dim VarInc() As Double 'variance increment at each time
            Dim PrevHazard As Double 'previous cumulative hazard
            Dim PrevVar As Double 'previous variance
            Dim Hazard_sum As Double 'smoothed hazard
            Dim Var_hazard_sum As Double 'variance of the smoothed hazard
            Dim KernelType As Integer 'kernel used for smoothing
            Dim i As Integer 'loop counter
            Dim k As Integer 'loop counter
            Dim Weight As Double 'scaled kernel weight
            Dim New_Y As Double 'kernel weight
            Dim NumDistinctTimes As Integer 'number of distinct times
            Dim n As Integer
            Dim found As Integer 'set when a weight was positive
            Dim tmp As Double 'time point
            Dim MaxTime As Double 'largest distinct time
            Dim var_t As Double
            Dim Var2 As Double

            Rank = vr.CurrentGroup

            n = vr.Groups(Rank).N

            ReDim HazardInc(n)
            ReDim VarInc(n)
            ReDim Counts(n)
            ReDim Times(n)

            'obtain increments between the distinct times
            NumDistinctTimes = 0
            PrevHazard = 0.0#
            PrevVar = 0.0#
            For i = 1 To n
                With Row(i)
                    ' Only rows that are not right censored and have a cumulative hazard (not
                    ' -1.7E+308) give increments.
                    If .Censor <> 0 And .Hazard(4).Value <> -1.7E+308 Then
                        NumDistinctTimes = NumDistinctTimes + 1
                        Times(NumDistinctTimes) = .Time
                        Counts(NumDistinctTimes) = .Count
                        var_t = .Hazard(4).SE ^ 2.0#
                        HazardInc(NumDistinctTimes) = .Hazard(4).Value - PrevHazard
                        ' The variance increment is the change in SE^2, and Abs keeps it
                        ' non-negative.
                        VarInc(NumDistinctTimes) = Math.Abs(var_t - PrevVar)
                        PrevHazard = .Hazard(4).Value
                        PrevVar = var_t
                    End If
                End With
            Next i
            AppHelpers.Tick()

            If NumDistinctTimes > 1 Then
                MaxTime = Times(NumDistinctTimes)

                ' BandwidthInPercent 0 takes BandwidthInput as the bandwidth. Otherwise BandwidthInput is a percent of
                ' MaxEventTime, for example 10 and 500 give 50.
                If vr.BandwidthInPercent = 0 Then
                    vr.KernelBandwidth = vr.BandwidthInput
                Else
                    vr.KernelBandwidth = vr.BandwidthInput / 100.0# * vr.MaxEventTime
                End If
                ' A non-positive bandwidth becomes 1000, and any bandwidth is then capped at
                ' MaxEventTime. The result is stored back in vr.KernelBandwidth.
                If vr.KernelBandwidth <= 0.0# Then vr.KernelBandwidth = 1000.0#
                If vr.KernelBandwidth > vr.MaxEventTime Then
                    vr.KernelBandwidth = vr.MaxEventTime
                End If
                Bandwidth = vr.KernelBandwidth

                KernelType = vr.KernelType

                For k = 1 To ExitCode
                    If k Mod 50 = 0 Then AppHelpers.Tick()

                    tmp = MRR0(0, k)
                    ' Grid times beyond the largest time that is not right censored get -1.7E+308.
                    If tmp <= vr.MaxEventTime Then
                        Hazard_sum = 0.0#
                        Var_hazard_sum = 0.0#
                        found = 0
                        For i = 1 To NumDistinctTimes
                            New_Y = SurvivalFunctions.KernelWeight(KernelType, Bandwidth, tmp, Times(i), MaxTime)
                            If New_Y > 0.0# Then
                                found = 1
                                ' The kernel is scaled by 1/bandwidth, so the variance uses the
                                ' square of that weight.
                                Weight = New_Y / Bandwidth
                                Hazard_sum = Hazard_sum + Weight * HazardInc(i)
                                Var_hazard_sum = Var_hazard_sum + Weight * Weight * VarInc(i)
                            ElseIf found = 1 Then
                                Exit For
                            End If
                        Next i
                        ' A sum that is not positive marks every output at this grid time as
                        ' -1.7E+308.
                        If Hazard_sum > 0.0# Then
                            MRR0(Rank, k) = Hazard_sum
                            MathHelper.LimitValue(Hazard_sum, vr.Step, vr.XAxisMax)
                            Var1(Rank, k) = Math.Sqrt(Math.Abs(Var_hazard_sum))
                            If MRR0(Rank, k) <> -1.7E+308 Then
                                If MRR0(Rank, k) > 0.0# Then
                                    ' Bounds are h * exp(-/+ HazardZ * se / h). For example, h
                                    ' 0.02, se 0.005 and HazardZ 1.96 give 0.0123 and 0.0326.
                                    Var2 = vr.HazardZ * Var1(Rank, k) / MRR0(Rank, k)
                                    If -Var2 < 300.0# Then
                                        mrrl(Rank, k) = MRR0(Rank, k) * Math.Exp(-Var2)
                                    Else
                                        mrrl(Rank, k) = -1.7E+308
                                    End If
                                    If Var2 < 300.0# Then
                                        mrru(Rank, k) = MRR0(Rank, k) * Math.Exp(Var2)
                                    Else
                                        mrru(Rank, k) = -1.7E+308
                                    End If
                                End If
                            Else
                                mrrl(Rank, k) = -1.7E+308
                                mrru(Rank, k) = -1.7E+308
                            End If
                        Else
                            MRR0(Rank, k) = -1.7E+308
                            Var1(Rank, k) = -1.7E+308
                            mrrl(Rank, k) = -1.7E+308
                            mrru(Rank, k) = -1.7E+308
                        End If
                    Else
                        MRR0(Rank, k) = -1.7E+308
                        Var1(Rank, k) = -1.7E+308
                        mrrl(Rank, k) = -1.7E+308
                        mrru(Rank, k) = -1.7E+308
                    End If
                Next k
            End If
        End Sub

    End Module
End Namespace
