' Reads worksheet rows into weighted survival records, computes pairwise group comparisons and
' weighted test statistics, and turns each group's results into plot series. LoadSurvivalData
' checks each row and passes accepted values to AddSurvivalRow, which appends a record and assigns
' it a group number. It then resolves group order and labels and calls PrepareGroups.
' ComputeHazardRatios reads the records held in the shared KM structure and fills its hazard
' strata, Z accumulators and CsValues. BuildSurvivalPlotData and BuildHazardPlotData only read the
' per-row ST/HT results and the KM hazard tables, so those must already be filled.
Namespace Charting
    Partial Module KaplanMeierAnalysis


        ''' <summary>
        ''' Fills SortRow(1..KM.N) with accepted rows. With fewer than 3 accepted rows it sets
        ''' KM.FormError and returns before groups are resolved, and SortRow keeps its full size.
        ''' </summary>
        Public Sub LoadSurvivalData(ByRef KM As ChartDataModule.KMType, ByRef SortRow() As ChartDataModule.KMRowType, ByRef PnlFrm As BRAVATRO.PanelFrm)
            ' Nonzero means the current row is excluded. ApplyRowValues supplies it first, then
            ' each check below can only raise it to 1.
            Dim MissVal As Integer
            ' Stored as the row's Censor field, where 1 marks a failure and 0 a censored
            ' observation.
            Dim OBS_EVENT As Integer
            Dim Row As Integer
            Dim G As Integer
            Dim TimeOB As Double
            Dim WT As Double
            Dim KMFreq As Double
            Dim CensItem As String
            Dim FormatResult As Object
            Dim ObsValues() As Object
            Dim NumRows As Integer
            Dim NumPossGroups As Integer

            'Initialize Analysis

            KM.FormError = ""
            RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(713487))

            ' ObsValues is indexed by column position, so it must reach the highest column any
            ' role variable uses.
            ReDim ObsValues(KM.MaxColUsed)
            NumRows = ExportHelpers.GetLastDataRow()
            ' Sized for every worksheet row because the number of accepted rows is unknown until
            ' the loop ends; it is trimmed at the end.
            ReDim SortRow(NumRows)

            'Initialize
            KM.LPP.NumGroups = 0
            ' Starting capacity of KM.Group. AddSurvivalRow grows it by 10 through this ByRef
            ' counter, so the larger size carries over to later rows.
            NumPossGroups = 10
            ReDim KM.Group(NumPossGroups)
            KM.OverAllMax = 0
            KM.N = 0
            KM.TMaxFail = 0
            For Row = 1 To NumRows


                'Show Progress
                If Row Mod 50 = 0 Then
                    RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(819517) & CStr(Row))

                    AppHelpers.Tick()
                End If
                ' Rows rejected by TryAdvance are skipped entirely and never reach ApplyRowValues.
                If ConditionChecker.TryAdvance(Row) = True Then
                    Call ExportHelpers.ApplyRowValues(Row, KM.NumVars, KM.ValueTypes, ObsValues, MissVal)


                    If MissVal = 0 Then
                        TimeOB = ObsValues(KM.TimeVar)
                        ' The comparison is inclusive, so a time exactly equal to Time0Min is
                        ' rejected.
                        If TimeOB <= KM.Time0Min Then
                            MissVal = 1
                        End If
                        ' Without a censor variable, every accepted row counts as a failure.
                        If KM.CensorVar = 0 Then
                            OBS_EVENT = 1
                        Else
                            ' Codes are compared as trimmed text. CFail is tested first, so if
                            ' both codes are equal the row counts as a failure.
                            CensItem = Trim(CStr(ObsValues(KM.CensorVar)))

                            If CensItem = "" Then
                                MissVal = 1
                            ElseIf CensItem = KM.CFail Then
                                OBS_EVENT = 1
                            ElseIf CensItem = KM.CCensor Then
                                OBS_EVENT = 0
                            Else

                                ' UnKnownType decides codes that match neither value: 0 treats
                                ' them as censored, 1 as failures, and any other value drops the
                                ' row.
                                Select Case KM.UnKnownType
                                    Case 0
                                        OBS_EVENT = 0
                                    Case 1
                                        OBS_EVENT = 1
                                    Case Else
                                        MissVal = 1
                                End Select
                            End If
                        End If
                        ' The optional entry time is clamped to 0 when negative. A row is dropped
                        ' only when entry is strictly later than its event time, so equal times
                        ' are kept.
                        If KM.Time0Var > 0 Then
                            WT = ObsValues(KM.Time0Var)
                            If WT < 0 Then
                                WT = 0
                            End If
                            If WT > TimeOB Then
                                MissVal = 1
                            End If
                        Else
                            WT = 0
                        End If
                        ' Frequency is a Double weight, so fractional counts pass. Zero or
                        ' negative weights drop the row.
                        If KM.FreqVar = 0 Then
                            KMFreq = 1
                        Else
                            KMFreq = CDbl(ObsValues(KM.FreqVar))
                            If KMFreq <= 0 Then
                                MissVal = 1
                            End If
                        End If
                    End If 'missVal = 0 test
                    ' Every check above runs even after an earlier one has failed, because each
                    ' only sets MissVal. Only this final test decides whether the row is kept.
                    If MissVal = 0 Then
                        ' The raw group value is passed on, and AddSurvivalRow turns it into a
                        ' group number.
                        AddSurvivalRow(ObsValues(KM.GroupVar), WT, TimeOB, KMFreq, OBS_EVENT, NumPossGroups, KM, SortRow)
                    End If
                End If
            Next
            KM.LPP.obscount = KM.N
            AppHelpers.Tick()


            ' At least 3 accepted records are required before any grouping or computation.
            If KM.N < 3 Then
                KM.FormError = StringTable2.GetText(755732)
                Exit Sub
            End If
            ' Trims SortRow so its upper bound equals KM.N, the number of records actually added.
            ReDim Preserve SortRow(KM.N)

            'Sort and Compute


            If KM.GroupPos > 0 Then
                ' Builds KM.GOrder from the distinct group values collected in first-seen order.
                ' Each label is then formatted through the variable's value labels.
                Call StorageHelper.ResolveOrderedIndex(KM.LPP.NumGroups, KM.Group, KM.GOrder, KM.Vars(KM.GroupPos).Var)
                ReDim KM.GroupLabels(KM.LPP.NumGroups)
                For G = 1 To KM.LPP.NumGroups
                    KM.GroupLabels(G) = ExportHelpers.FormatValue(KM.Group(G), KM.Vars(KM.GroupPos), KM.ValueLabels, 0, "", FormatResult)
                Next
            Else
                ' Without a grouping variable there is one group, with a fixed label and an order
                ' table of one entry.
                ReDim KM.GroupLabels(1)
                KM.GroupLabels(1) = StringTable2.GetText(28068)
                ReDim KM.GOrder(1)
                KM.GOrder(1) = 1
            End If
            KM.NumGroups = KM.LPP.NumGroups
            ' One KMGroups entry per group, indexed from 1.
            ReDim KM.KMGroups(KM.NumGroups)

            Call PrepareGroups(KM, SortRow, PnlFrm)

            AppHelpers.Tick()


        End Sub

        ''' <summary>
        ''' Appends at index KM.N + 1, so Rows must already have room. TMaxFail tracks the largest
        ''' time among failures and OverAllMax the largest among all records, and both consider the
        ''' entry time as well as the event time.
        ''' </summary>
        Public Sub AddSurvivalRow(ByVal GroupValue As Object, ByVal StartTime As Double, ByVal EventTime As Double, ByVal Freq As Double, _
            ByVal CensorFlag As Integer, ByRef MaxGroups As Integer, ByRef KM As ChartDataModule.KMType, _
            ByRef Rows() As ChartDataModule.KMRowType)


            KM.N = KM.N + 1
            With Rows(KM.N)
                .Censor = CensorFlag
                .Count = Freq
                .Time = EventTime
                .Time0 = StartTime
                If .Censor = 1 Then
                    If KM.TMaxFail < EventTime Then
                        KM.TMaxFail = EventTime
                    End If
                    If KM.TMaxFail < StartTime Then
                        KM.TMaxFail = StartTime
                    End If
                End If
                If KM.OverAllMax < EventTime Then
                    KM.OverAllMax = EventTime
                End If
                If KM.OverAllMax < StartTime Then
                    KM.OverAllMax = StartTime
                End If
                ' Group numbers are 1-based positions in KM.Group, in the order values are first
                ' seen. Each lookup is a linear scan, so total cost grows with rows times distinct
                ' groups.
                If KM.GroupPos > 0 Then
                    .Group = GroupValue
                    Dim ItemMatch As Boolean = False
                    Dim CGN As Integer
                    For GroupIdx As Integer = 1 To KM.LPP.NumGroups
                        If StatisticsFunctions.AreVariantsEqual(KM.Vars(KM.GroupPos).Var.DataType, GroupValue, KM.Group(GroupIdx)) Then
                            ItemMatch = True
                            CGN = GroupIdx : Exit For
                        End If
                    Next
                    If ItemMatch = False Then
                        KM.LPP.NumGroups = KM.LPP.NumGroups + 1
                        ' Grows capacity by 10 at a time. For example, the 11th distinct value
                        ' raises MaxGroups from 10 to 20 while keeping existing entries.
                        If KM.LPP.NumGroups > MaxGroups Then
                            MaxGroups = MaxGroups + 10
                            ReDim Preserve KM.Group(MaxGroups)
                        End If
                        KM.Group(KM.LPP.NumGroups) = .Group
                        .GroupNum = KM.LPP.NumGroups
                    Else
                        .GroupNum = CGN
                    End If
                Else
                    ' Ungrouped data puts every record in group 1. This needs KM.Group sized to at
                    ' least 1, which LoadSurvivalData guarantees.
                    .Group = 1
                    .GroupNum = 1
                    KM.LPP.NumGroups = 1
                    KM.Group(1) = 1
                End If

            End With

        End Sub

        ''' <summary>
        ''' Needs at least two groups and otherwise returns leaving KM untouched. Each distinct
        ''' failure time yields per-group weighted risk and failure counts. These feed pairwise
        ''' observed/expected strata, ratio estimates with intervals, and ten weighted accumulations
        ''' whose quadratic forms go into KM.CsValues.
        ''' </summary>
        Public Sub ComputeHazardRatios(ByRef KM As ChartDataModule.KMType, ByRef DataToBeSorted() As ChartDataModule.KMRowType, ByRef PnlFrm As BRAVATRO.PanelFrm)

            Dim ST As Double

            Dim DupFound As Integer
            Dim M As Integer
            Dim NF() As Double
            Dim NR() As Double
            Dim Fails As Double
            Dim Survivors As Double
            Dim ExpA As Double
            Dim ExpB As Double
            Dim AtRisk As Double
            Dim Num6 As Double
            Dim NumnMinus1 As Double
            Dim NumTT As Double
            Dim NumTTN As Double
            Dim V As Double
            Dim TTFail As Double
            Dim TestNo As Integer
            Dim ProdS As Double
            Dim Delta As Double
            Dim Ksum() As Double
            Dim LIX() As Integer


            Dim ProdS1 As Double
            Dim SSm1 As Double
            Dim CG2 As Integer
            Dim IJ As Integer
            Dim Row As Integer
            Dim n As Integer
            Dim G1 As Integer
            Dim TT As Integer
            Dim TTN As Integer
            Dim TimeIdx As Integer
            Dim list1() As Double
            Dim list2() As Integer

            n = KM.N
            G1 = KM.NumGroups
            ' One less than the group count. It is passed as the dimension argument to
            ' QuadraticFormTensor.
            IJ = G1 - 1
            If G1 <= 1 Then Exit Sub

            ' Ten weightings, matching Ksum(1) through Ksum(10) below.
            KM.NumTests = 10

            ReDim KM.ZMatrix(KM.NumTests, G1)

            ReDim KM.ZScoreCube(KM.NumTests, G1, G1)

            ReDim KM.HazardStrata(G1, G1)
            ReDim Ksum(KM.NumTests)
            ' list1 holds each distinct failure time and list2 the row where it was first seen.
            ' There can be at most n of them.
            ReDim list1(n)
            ReDim list2(n)
            TestNo = 0
            For Row = 1 To n

                'Show Progress
                If Row Mod 100 = 0 Then
                    RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(975176) & Row.ToString())
                End If
                With DataToBeSorted(Row)

                    'Find first occurence of new time at bottom of interval

                    If .Censor = 1 Then
                        ST = .Time
                        DupFound = 0

                        ' Linear duplicate search, so distinct-time detection is quadratic in the
                        ' number of failures.
                        For TT = 1 To TestNo
                            If ST = list1(TT) Then
                                DupFound = 1
                                Exit For

                            End If
                        Next TT
                        If DupFound = 0 Then
                            TestNo = TestNo + 1
                            list1(TestNo) = ST
                            list2(TestNo) = Row
                            ReDim NF(G1)
                            ReDim NR(G1)
                            ' Rescans all rows for each distinct time, so cost grows with rows
                            ' times distinct failure times.
                            For TT = 1 To n
                                With DataToBeSorted(TT)
                                    ' Risk set rule: entered strictly before t and not yet ended
                                    ' before t. For example, a row with Time0 2 and Time 5 is at
                                    ' risk at t = 5 and also fails there if Censor is 1, but a row
                                    ' with Time0 equal to t is not at risk.
                                    If ST <= .Time AndAlso ST > .Time0 Then
                                        M = .GroupNum
                                        NR(M) = NR(M) + .Count
                                        If .Censor = 1 And ST = .Time Then
                                            NF(M) = NF(M) + .Count
                                        End If

                                    End If
                                End With
                            Next TT
                            ' Index 0 collects totals across all groups.
                            For TT = 1 To G1
                                NR(0) = NR(0) + NR(TT)
                                NF(0) = NF(0) + NF(TT)
                            Next
                            ' Results are stored on the row that first carried this time. Later
                            ' they are found again through list2.
                            .RiskIncrement = NR(0)
                            .DeathIncrement = NF(0)




                            ReDim .ZValues(G1)

                            ReDim .ZScores(G1, G1)
                            ' ProdS = NF0 (NR0 − NF0) / (NR0 − 1). For example, NR0 = 10 and NF0 =
                            ' 2 give 2 × 8 / 9 ≈ 1.778. With a single subject at risk it falls
                            ' back to NF0.
                            If NR(0) > 0 Then
                                If NR(0) > 1 Then
                                    ProdS = (NR(0) - NF(0)) / (NR(0) - 1)
                                    ProdS = ProdS * NF(0)
                                Else
                                    ProdS = NF(0)
                                End If

                                '0sum = Sum of weights times difference between observed and estimate UNDER Ha (hazard)

                                For TT = 1 To G1
                                    For TTN = 1 To G1
                                        If TT <> TTN Then

                                            ' Treats the two groups as their own two-sample risk
                                            ' set. With NR 6 and 4 and 2 failures, ExpA = 1.2 and
                                            ' ExpB = 0.8, and V = 24/100 × 2 × 8/9 ≈ 0.427. Both
                                            ' (TT,TTN) and (TTN,TT) are accumulated, mirrored.
                                            Fails = NF(TT) + NF(TTN)
                                            Survivors = (NR(TT) - NF(TT) + NR(TTN) - NF(TTN))
                                            NumTT = NR(TT)

                                            NumTTN = NR(TTN)
                                            AtRisk = Fails + Survivors
                                            If AtRisk > 0 Then
                                                ExpA = Fails * NumTT / AtRisk

                                                ExpB = Fails * NumTTN / AtRisk
                                                With KM.HazardStrata(TT, TTN)
                                                    .ObservedA = .ObservedA + NF(TT)
                                                    .ObservedB = .ObservedB + NF(TTN)
                                                    .ExpectedA = .ExpectedA + ExpA
                                                    .ExpectedB = .ExpectedB + ExpB
                                                    If AtRisk > 1 Then
                                                        Num6 = (NumTT * NumTTN)
                                                        NumnMinus1 = (AtRisk - 1)

                                                        V = Num6 / AtRisk / AtRisk * Fails * Survivors / NumnMinus1


                                                        .Variance = .Variance + V

                                                    End If
                                                End With
                                            End If
                                        End If

                                    Next
                                Next
                                For TT = 1 To G1

                                    If NR(TT) > 0 Then
                                        ' Observed minus expected failures for the group, using
                                        ' the pooled failure rate. For example, NR 6, NF 2, NR0 10
                                        ' and NF0 3 give 6 × (2/6 − 0.3) = 0.2.
                                        TTFail = NR(TT) * (NF(TT) / NR(TT) - NF(0) / NR(0))

                                        .ZValues(TT) = TTFail
                                        ' TTFail is reused here as the group's share of the total
                                        ' risk set.
                                        TTFail = NR(TT) / NR(0)


                                        For TTN = 1 To G1


                                            ' Delta is 1 on the diagonal, so ZScores(TT,TTN) =
                                            ' ProdS × p_TT × (δ − p_TTN). Groups with nobody at
                                            ' risk leave their entries at zero.
                                            If TT = TTN Then
                                                Delta = 1
                                            Else
                                                Delta = 0
                                            End If
                                            If NR(TTN) > 0 Then
                                                ProdS1 = (Delta - (NR(TTN) / NR(0)))
                                                SSm1 = ProdS * TTFail * ProdS1

                                                .ZScores(TT, TTN) = SSm1
                                            End If
                                        Next

                                    End If

                                Next
                            End If
                            'NEXT TEST TIME
                        End If


                    End If
                End With

            Next

            If TestNo > 0 Then
                For TT = 1 To G1

                    RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(975201) & TT.ToString())
                    For TTN = 1 To G1
                        If TT <> TTN Then


                            With KM.HazardStrata(TT, TTN)
                                ' Pairs with zero expected failures on either side keep all ratio
                                ' and test fields at their defaults.
                                If .ExpectedA > 0 And .ExpectedB > 0 Then
                                    ' LRatioCM.SE first holds 1/EA + 1/EB, which the statistic
                                    ' below uses directly. Only afterwards is it square-rooted
                                    ' into a standard error, so these steps must stay in this
                                    ' order.
                                    .LRatioCM.SE = 1 / .ExpectedA + 1 / .ExpectedB
                                    .CsCmHypothesis.Ts = .LRatioCM.SE * (.ObservedA - .ExpectedA) ^ 2
                                    ' The statistic becomes a probability as one minus
                                    ' MathHelper2.Evaluate with argument 1.
                                    .CsCmHypothesis.Prob = 1 - MathHelper2.Evaluate(.CsCmHypothesis.Ts, 1)

                                    If .Variance > 0 Then

                                        .CsMhHypothesis.Ts = (.ObservedA - .ExpectedA) ^ 2 / .Variance
                                        .CsMhHypothesis.Prob = 1 - MathHelper2.Evaluate(.CsMhHypothesis.Ts, 1)

                                    End If
                                    .LRatioCM.SE = Math.Sqrt(Math.Abs(.LRatioCM.SE))
                                    ' Each side's ratio is observed over expected, and their
                                    ' quotient is logged for the interval. For example, 10/8 ÷ 6/8
                                    ' ≈ 1.667 has log ≈ 0.511. With SE √(1/8 + 1/8) = 0.5 and
                                    ' ZAlpha 1.96, the log bounds are 0.511 ± 0.98.
                                    .HazardRatioA = .ObservedA / .ExpectedA
                                    .HazardRatioB = .ObservedB / .ExpectedB
                                    If .HazardRatioB > 0 Then
                                        .RatioCM.Value = .HazardRatioA / .HazardRatioB
                                        If .RatioCM.Value > 0 Then
                                            .LRatioCM.Value = Math.Log(.RatioCM.Value)
                                            .LRatioCM.Lower = .LRatioCM.Value - KM.ZAlpha * .LRatioCM.SE
                                            .LRatioCM.Upper = .LRatioCM.Value + KM.ZAlpha * .LRatioCM.SE
                                            .RatioCM.Lower = Math.Exp(.LRatioCM.Lower)
                                            .RatioCM.Upper = Math.Exp(.LRatioCM.Upper)

                                        End If
                                    End If
                                    ' The second estimate uses (O − E)/V on the log scale with SE
                                    ' 1/√V. For example, O − E = 2 and V = 4 give log 0.5, SE 0.5
                                    ' and ratio e^0.5 ≈ 1.649.
                                    If .Variance > 0 Then
                                        .LRatioMH.SE = 1 / Math.Sqrt(.Variance)
                                        .LRatioMH.Value = (.ObservedA - .ExpectedA) / .Variance
                                        .LRatioMH.Lower = .LRatioMH.Value - KM.ZAlpha * .LRatioMH.SE
                                        .LRatioMH.Upper = .LRatioMH.Value + KM.ZAlpha * .LRatioMH.SE
                                        .RatioMH.Value = Math.Exp(.LRatioMH.Value)
                                        .RatioMH.Lower = Math.Exp(.LRatioMH.Lower)
                                        .RatioMH.Upper = Math.Exp(.LRatioMH.Upper)
                                    End If
                                End If
                            End With
                        End If
                    Next TTN
                Next TT

                ' LIX sets the order in which distinct times are visited. The weights below are
                ' running products, so they depend on that order.
                Call RankUtilities.SortIndices2(TestNo, list1, LIX)

                Dim PRODD As Double
                Dim SSM As Double
                PRODD = 1
                SSM = 1
                For TimeIdx = 1 To TestNo
                    If TimeIdx Mod 100 = 0 Then RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(975230) & TimeIdx.ToString())
                    Row = list2(LIX(TimeIdx))
                    With DataToBeSorted(Row)
                        ' PRODD is updated before it is used, so Ksum(4) and Ksum(5) include the
                        ' current time. For example, risk 10 and 2 deaths give PRODD = 1 − 2/11 ≈
                        ' 0.818.
                        PRODD = PRODD * (1 - .DeathIncrement / (.RiskIncrement + 1))
                        Ksum(1) = 1
                        Ksum(2) = .RiskIncrement
                        Ksum(3) = Math.Sqrt(Math.Abs(.RiskIncrement))
                        Ksum(4) = PRODD
                        Ksum(5) = PRODD * .RiskIncrement / (.RiskIncrement + 1)
                        ' Ksum(6) to Ksum(10) use SSM from the preceding times only. At the first
                        ' time SSM is 1, so Ksum(7), Ksum(8), Ksum(9) and Ksum(10) are all 0
                        ' there.
                        Ksum(9) = 1 - SSM
                        Ksum(6) = SSM
                        Ksum(8) = SSM * (1 - SSM)
                        Ksum(7) = Math.Sqrt(SSM) * Math.Sqrt(1 - SSM)
                        Ksum(10) = Math.Sqrt(SSM) * (1 - SSM) * (1 - SSM)

                        ' Prevents a division by zero. SSM keeps its value when nobody is at risk.
                        If .RiskIncrement > 0 Then

                            SSM = SSM * (1 - .DeathIncrement / .RiskIncrement)
                        End If


                        For TT = 1 To G1


                            For TTN = 1 To KM.NumTests


                                ' ZMatrix(test, group) is the weighted sum of
                                ' observed-minus-expected across times.
                                KM.ZMatrix(TTN, TT) += .ZValues(TT) * Ksum(TTN)
                            Next
                            For CG2 = 1 To G1


                                For TTN = 1 To KM.NumTests


                                    ' The covariance terms carry the weight squared, matching the
                                    ' linear weighting of ZMatrix.
                                    KM.ZScoreCube(TTN, TT, CG2) += (.ZScores(TT, CG2) * Ksum(TTN)) * Ksum(TTN)
                                Next
                            Next


                        Next

                    End With
                Next TimeIdx

            End If
            ' Sized and filled even when no failure time exists, in which case the accumulators
            ' are all zero.
            ReDim KM.CsValues(KM.NumTests)

            For TTN = 1 To KM.NumTests

                ' Reduces each test's weighted vector and covariance to a single value stored in
                ' CsValues.
                Call MatrixRoutines.QuadraticFormTensor(IJ, TTN, KM.ZMatrix, KM.ZScoreCube, KM.CsValues(TTN))

            Next

        End Sub






        ''' <summary>
        ''' Builds group M's series as a step curve. A start point is followed by two points at each
        ''' failure time, one at the old level and one at the new, which draws a vertical drop.
        ''' Censored rows become markers. Points follow SortRow order, so the steps are only
        ''' monotone in time if the rows are time-ordered.
        ''' </summary>
        Sub BuildSurvivalPlotData(ByVal T As KMPlotHelpers.PlotKind, ByVal M As Integer, ByRef KM As ChartDataModule.KMType, ByRef SortRow() As ChartDataModule.KMRowType, ByRef DPD As ChartStructures.LinePlotDataType)


            Dim NR As Integer
            If KM.N < 1 Then Exit Sub
            DPD.Label = KM.GroupLabels(M)


            DPD.XMinMax.Min = KM.TMin
            DPD.XMinMax.Max = KM.TMax


            ' Keeps only element 0 before AddDataPoint appends. The array is trimmed to
            ' NumDataPoints at the end.
            ReDim Preserve DPD.XYData(0)
            Dim AllValue As Double
            Dim UpLimVal As Double
            Dim LowLimVal As Double
            Dim LastTime As Double

            NR = KM.N
            ' The percent line starts at 1, and the number line starts at 0 with hazard-based Y
            ' and interval ranges. Any other kind leaves values at 0 and the ranges unset.
            Select Case T
                Case KMPlotHelpers.PlotKind.LegendPercentLine


                    AllValue = 1

                    UpLimVal = 1

                    LowLimVal = 1
                Case KMPlotHelpers.PlotKind.LegendNumberLine


                    AllValue = 0

                    UpLimVal = 0

                    LowLimVal = 0

                    DPD.YMinMax.Min = KM.HazardMin

                    DPD.YMinMax.Max = KM.HazardMax

                    DPD.CLMinMax.Min = KM.HazardCLMin

                    DPD.CLMinMax.Max = KM.HazardCLMax

            End Select


            LastTime = 0

            Call KMPlotHelpers.AddDataPoint(LastTime, AllValue, LowLimVal, UpLimVal, 0, DPD)
            Dim OrigTime As Double
            OrigTime = LastTime

            Dim OrigVal As Double
            OrigVal = AllValue
            For I As Integer = 1 To NR


                With SortRow(I)

                    If .GroupNum = M Then

                        ' Any nonzero Censor counts as a failure here.
                        If .Censor Then

                            ' Remembers the level before the first drop at this time, so repeated
                            ' failures at one time keep the pre-drop level in OrigVal.
                            If OrigTime <> .Time Then
                                OrigTime = .Time
                                OrigVal = AllValue
                            End If
                            Call KMPlotHelpers.AddDataPoint(.Time, AllValue, LowLimVal, UpLimVal, 0, DPD)

                            Select Case T
                                Case KMPlotHelpers.PlotKind.LegendPercentLine
                                    AllValue = .ST.Value
                                    UpLimVal = .ST.Upper
                                    LowLimVal = .ST.Lower
                                Case KMPlotHelpers.PlotKind.LegendNumberLine
                                    AllValue = .HT.Value
                                    UpLimVal = .HT.Upper
                                    LowLimVal = .HT.Lower
                            End Select


                            Call KMPlotHelpers.AddDataPoint(.Time, AllValue, LowLimVal, UpLimVal, 0, DPD)

                        Else


                            ' A censored row at the same time as the latest failure is marked at
                            ' the pre-drop level, with zeroed limits. For example, a failure at 5
                            ' moving 0.9 to 0.8 puts a censor at 5 at 0.9.
                            If .Time = OrigTime Then

                                Call KMPlotHelpers.AddDataPoint(.Time, OrigVal, 0, 0, 1, DPD)

                            Else
                                Call KMPlotHelpers.AddDataPoint(.Time, AllValue, 0, 0, 1, DPD)

                            End If

                        End If
                    End If
                End With

            Next
            ' Extends the last level flat to the group's latest censoring time when it comes after
            ' the last failure. This is skipped if only the origin point exists.
            If KM.KMGroups(M).TMaxFail < KM.KMGroups(M).TMaxCensor Then
                If DPD.NumDataPoints > 1 Then

                    Call KMPlotHelpers.AddDataPoint(KM.KMGroups(M).TMaxCensor, AllValue, LowLimVal, UpLimVal, 0, DPD)

                End If
            End If
            ReDim Preserve DPD.XYData(DPD.NumDataPoints)
        End Sub


        ''' <summary>
        ''' Copies group M's precomputed hazard values and limits for indices 1 to NumSurvivors. The
        ''' x value comes from row 0 of KM.HazNP, which is shared across groups. The X range spans
        ''' failure times only.
        ''' </summary>
        Sub BuildHazardPlotData(ByVal M As Integer, ByRef KM As ChartDataModule.KMType, ByRef SurvData() As ChartDataModule.KMRowType, ByRef DPD As ChartStructures.LinePlotDataType)
            If KM.N < 1 Then Exit Sub
            DPD.Label = KM.GroupLabels(M)


            DPD.XMinMax.Min = KM.TMinFail
            DPD.XMinMax.Max = KM.TMaxFail
            DPD.YMinMax.Min = KM.MinHazardRate
            DPD.YMinMax.Max = KM.MaxHazardRate
            DPD.CLMinMax.Min = KM.MinHazardRateCL
            DPD.CLMinMax.Max = KM.MaxHazardRateCL

            ReDim Preserve DPD.XYData(0)
            For I As Integer = 1 To KM.LPP.NumSurvivors
                Dim AllValue As Double = KM.HazNP(M, I)
                Dim LowLimVal As Double = KM.HazNPCLL(M, I)
                Dim UpLimVal As Double = KM.HazNPCLU(M, I)
                KMPlotHelpers.AddDataPoint(KM.HazNP(0, I), AllValue, LowLimVal, UpLimVal, 0, DPD)
            Next
            ReDim Preserve DPD.XYData(DPD.NumDataPoints)



        End Sub






    End Module
End Namespace
