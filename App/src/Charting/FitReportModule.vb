' Prints the sections of a curve-fit report and runs a permutation test of whether separately
' fitted groups differ. RunPermutationTest pools every valid observation, reshuffles the pool
' among the groups many times while keeping each group's size, and refits each group on every
' shuffle. AccumulateBetaDistances turns a set of group fits into summed absolute differences,
' both of parameters and of predicted Y on an X grid. It is called once on the real fits and once
' per shuffle. The share of shuffles whose distance reaches the real one is stored in DT.MCBBC and
' DT.MCXXC, so RunPermutationTest must run before WriteReportSection cases 12 and 14 print those
' tables. WriteReportSection picks one table by Rpt, and case 13 redraws its page header through
' WriteRobustTableHeader.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Module FitReportModule
	
	''' <summary>
	''' Fills DT.MCBB with parameter distances between groups, and DT.MCXX with predicted-curve
	''' distances when an X grid exists. RunPermutationTest calls this with the real fits (DT, G)
	''' and again with each shuffled set (DTA, GMC). Its results are compared entry by entry, so
	''' both calls must use the same group count, parameter count and X grid.
	''' </summary>
	Sub AccumulateBetaDistances(ByRef DT As CurveFit.CFitType, ByRef G() As CurveFit.CFGroupType)
		
		Dim C2 As Double
		Dim NC As Object
		Dim I As Integer
		Dim J As Integer


        ' ReDim without Preserve resets every cell to zero. Each pair cell therefore ends up
        ' holding a single difference, while MCBB(0,0,NC) collects the total over all pairs.
        ' Example: with three groups and Beta(1) equal to 1, 2 and 4, the pair cells are (1,2)=1,
        ' (1,3)=3 and (2,3)=2, and MCBB(0,0,1)=6.
        ReDim DT.MCBB(DT.NGrps, DT.NGrps, G(1).NumParms)
		'*** Beta
        For I = 1 To (DT.NGrps - 1)
            For J = I + 1 To DT.NGrps
                ' The parameter count of group 1 is used for every group, so each group must have
                ' at least that many Beta entries.
                For NC = 1 To G(1).NumParms
                    C2 = System.Math.Abs(G(I).Beta(NC) - G(J).Beta(NC))
                    DT.MCBB(I, J, NC) = DT.MCBB(I, J, NC) + C2
                    DT.MCBB(0, 0, NC) = DT.MCBB(0, 0, NC) + C2
                Next NC
            Next J
        Next I


        ' The curve distance is computed only when an X grid was requested. DT.MCXVals must
        ' already hold DT.MCNXVals points, which RunPermutationTest sets up before its first call
        ' here.
        If (DT.MCNXVals > 0) Then

            ReDim DT.MCXX(DT.NGrps, DT.NGrps)
            ' Z(I, NC) holds the prediction of group I's model at grid point NC.
            Dim Z(DT.NGrps, DT.MCNXVals) As CurveFit.PredValueType
            Dim F As Integer
            '*** Predicted values of Y at X from G() models
            For I = 1 To DT.NGrps
                For NC = 1 To DT.MCNXVals
                    ' F is loaded with 0 before every call, so each prediction starts from the
                    ' same flag value even if the callee changes it.
                    F = 0
                    Call BootstrapModule.PredictWithLimits(F, DT.MCXVals(NC), DT, G(I), Z(I, NC))
                Next NC
            Next I
            For I = 1 To (DT.NGrps - 1)
                For J = I + 1 To DT.NGrps
                    For NC = 1 To DT.MCNXVals
                        ' -1.7E+308 marks a prediction that could not be made. A grid point is
                        ' skipped for a pair when either side is missing, so different pairs may
                        ' be summed over different numbers of points. Example: if group 2 has no
                        ' prediction at point 3 of 5, pairs that include group 2 sum over 4
                        ' points, while pair (1,3) sums over all 5.
                        If ((Z(I, NC).Yhat <> -1.7E+308) And (Z(J, NC).Yhat <> -1.7E+308)) Then
                            C2 = Math.Abs(Z(I, NC).Yhat - Z(J, NC).Yhat)
                            DT.MCXX(I, J) = DT.MCXX(I, J) + C2
                            DT.MCXX(0, 0) = DT.MCXX(0, 0) + C2
                        End If
                    Next NC
                Next J
            Next I

        End If

	End Sub
	''' <summary>
	''' Monte Carlo permutation test across groups. On return, DT.MCCount holds the number of
	''' shuffles in which every group could be fitted. DT.MCBBC and DT.MCXXC hold, for each pair and
	''' for all pairs together, the share of those shuffles whose distance was at least the distance
	''' in the real data. The rows of G are never changed, because all refits work on clones.
	''' </summary>
	Sub RunPermutationTest(ByRef DT As CurveFit.CFitType, ByRef G() As CurveFit.CFGroupType, ByRef pnlCurveFit As BRAVATRO.PanelFrm)
        Dim DTA As CurveFit.CFitType
        ' The plot options of DTA are initialised before the early exits below. DTA is replaced by
        ' a clone of DT further down, before it is used.
        Call ScatterPlotBuilder3.InitPlotOptions(DTA.FPT)
		' A comparison needs at least two groups. With one group nothing is computed and the MC
		' fields of DT are left as they were.
		If DT.NGrps <= 1 Then Exit Sub
		Dim GMC() As CurveFit.CFGroupType

        Dim I As Integer, K As Integer
		Dim XVal As Double
        Dim Iter As Integer
        Dim I1 As Integer, J1 As Integer
        Dim Yrv() As Double
        Dim iTMP() As Integer

        Dim N As Integer = 0
        ' AXMin starts at +1.7E+308 and AXMax at its negative, so the first valid xraw replaces
        ' both.
        Dim AXMin As Double = Math.Abs(-1.7E+308)
		Dim AXMax As Double = -AXMin
		' Each group is cloned so that shuffled data and refits land in GMC and never in G. N adds
		' up the weighted counts of all groups.
		ReDim GMC(DT.NGrps)
		For I = 1 To DT.NGrps
			GMC(I) = CType(G(I).Clone, CurveFit.CFGroupType)
			N = CInt(N + G(I).SumCnt)
		Next I
        ' Without more weighted observations than groups, the test stops before any shuffling.
        If N <= DT.NGrps Then Exit Sub
        '	*** Init DMC() if have valid groups
        Dim DMC(N) As CurveFit.CFDataType, GMCN(DT.NGrps) As Integer
		Dim Obs As Integer, N2 As Integer, J As Integer
		J = 0

        For I = 1 To DT.NGrps
            For Obs = 1 To G(I).NumObs
                With G(I).D(Obs)
                    ' An observation enters the pool only if it has positive weight and both
                    ' transformed values exist. It is then copied Cnt times with weight 1 each.
                    ' Example: an observation with Cnt = 3 gives three pool entries and raises
                    ' GMCN(I) by 3. J ends as the pool size.
                    If (.Cnt > 0) AndAlso (.XTran <> -1.7E+308) AndAlso (.YTran <> -1.7E+308) Then
                        ' The X range is taken from the raw X of valid observations only. It later
                        ' places the grid points used for the curve distance.
                        If (G(I).D(Obs).xraw < AXMin) Then AXMin = G(I).D(Obs).xraw
                        If (G(I).D(Obs).xraw > AXMax) Then AXMax = G(I).D(Obs).xraw
                        For N2 = 1 To CInt(.Cnt)
                            GMCN(I) = GMCN(I) + 1
                            J = J + 1
                            DMC(J) = CType(G(I).D(Obs).Clone, CurveFit.CFDataType)
                            DMC(J).Cnt = 1
                        Next N2
                    End If
                End With
            Next Obs
        Next I
        ' *** Group of each pooled observation
        Dim SGP(J) As Integer
		N = 0

        For I = 1 To DT.NGrps
            With GMC(I)
                ' Each cloned group is resized to the number of unit-weight copies it contributed.
                ' SumCnt equals NumObs because every copy has weight 1, so the group sizes stay
                ' the same across all shuffles.
                ReDim .D(GMCN(I))
                .NumObs = GMCN(I)
                .SumCnt = .NumObs
            End With

            ' Slots are numbered group by group. Example: GMCN = (3, 2) gives SGP = 1,1,1,2,2, so
            ' the first three slots always go to group 1 and the last two to group 2.
            For Obs = 1 To GMC(I).NumObs
                N = N + 1
                SGP(N) = I
            Next Obs
        Next I
        ' Builds the X grid for the curve distance. With 0 points there is no grid. With 1 point
        ' the grid is the midpoint of the range. Otherwise the points are spread evenly from AXMin
        ' to AXMax. Example: a range of 0 to 10 with 5 points gives a step of 2.5 and the points
        ' 0, 2.5, 5, 7.5 and 10.
        Select Case DT.MCNXVals
            Case 0
            Case 1
                ReDim DT.MCXVals(1)
                DT.MCXVals(1) = (AXMin + AXMax) / 2
            Case Else
                ReDim DT.MCXVals(DT.MCNXVals)
                XVal = (AXMax - AXMin) / (DT.MCNXVals - 1)
                For K = 1 To DT.MCNXVals
                    DT.MCXVals(K) = AXMin + (K - 1) * XVal
                Next K
        End Select
        ' The clone is taken after the grid is built, so DTA carries the same MCXVals. DTA then
        ' serves as the settings for each refit and as the store for the shuffled distances, which
        ' keeps the real distances in DT from being overwritten.
        DTA = CType(DT.Clone, CurveFit.CFitType) 'make temporary bkup of original data before treatment randomization.
        ' Distances of the real data are stored in DT.MCBB and DT.MCXX. Each shuffle is compared
        ' against these.
        Call AccumulateBetaDistances(DT, G)
        ' The counters are reset before the loop. MCXXC is resized even when there is no X grid,
        ' so the division at the end always finds the array.
        DT.MCCount = 0
		ReDim DT.MCXXC(DT.NGrps, DT.NGrps)
		ReDim DT.MCBBC(DT.NGrps, DT.NGrps, G(1).NumParms)

        For Iter = 1 To DT.MCIters
            ' A progress note with the iteration number is added to the panel's notes every fifth
            ' iteration.
            If ((Iter Mod 5) = 0) Then
                Call RichTextHelper.AppendNote(pnlCurveFit.RichTextBox_Notes, StringTable2.GetText(826977) & CStr(Iter))
            End If
            ' GMCN is cleared because in this loop it serves as the next fill position within each
            ' group.
            ReDim GMCN(DT.NGrps)
            ReDim Yrv(J)
            For Obs = 1 To J
                ' One uniform random key is drawn for every pooled copy.
                Yrv(Obs) = RandomSource.NextDouble()

            Next Obs
            ' The keys are ranked into iTMP. Pool entry Obs then goes to the group that owns slot
            ' iTMP(Obs). When iTMP is a permutation of 1..J, this shuffles the entries among the
            ' groups while each group receives exactly as many as it gave.
            Call RankUtilities.SortIndices2(J, Yrv, iTMP)
            For Obs = 1 To J
                I = SGP(iTMP(Obs))
                GMCN(I) = GMCN(I) + 1
                GMC(I).D(GMCN(I)) = CType(DMC(Obs).Clone, CurveFit.CFDataType)
            Next Obs

            ' Obs is reused here to count successful fits. Exit For stops at the first group that
            ' cannot be computed, which leaves Obs below NGrps. That shuffle is then dropped and
            ' adds nothing to MCCount or to the counters.
            Obs = 0
            For I = 1 To DT.NGrps
                Call BootstrapModule.FitModel(DTA, GMC(I), pnlCurveFit)
                '*** if there was a computing problem, exit loop for efficiency
                If GMC(I).CantCompute <> 0 Then Exit For
                Obs = Obs + 1
            Next I
            If (Obs = DT.NGrps) Then
                DT.MCCount = DT.MCCount + 1
                ' Distances of the shuffled fits are written into DTA.MCBB and DTA.MCXX. The ReDim
                ' inside that call clears the values from the previous iteration.
                Call AccumulateBetaDistances(DTA, GMC)
                If (DT.MCNXVals > 0) Then
                    ' A shuffle counts when its distance is greater than or equal to the real one,
                    ' so ties count as at least as extreme. These counts become the permutation
                    ' probabilities.
                    If (DTA.MCXX(0, 0) >= DT.MCXX(0, 0)) Then DT.MCXXC(0, 0) = DT.MCXXC(0, 0) + 1
                    For I1 = 1 To DT.NGrps - 1
                        For J1 = I1 + 1 To DT.NGrps
                            If (DTA.MCXX(I1, J1) >= DT.MCXX(I1, J1)) Then DT.MCXXC(I1, J1) = DT.MCXXC(I1, J1) + 1
                        Next J1
                    Next I1
                End If

                For K = 1 To G(1).NumParms
                    If (DTA.MCBB(0, 0, K) >= DT.MCBB(0, 0, K)) Then DT.MCBBC(0, 0, K) = DT.MCBBC(0, 0, K) + 1
                    For I1 = 1 To DT.NGrps - 1
                        For J1 = I1 + 1 To DT.NGrps
                            If (DTA.MCBB(I1, J1, K) >= DT.MCBB(I1, J1, K)) Then DT.MCBBC(I1, J1, K) = DT.MCBBC(I1, J1, K) + 1
                        Next J1
                    Next I1
                Next K

            End If

        Next Iter

        ' Counts are turned into proportions of the successful shuffles. Example: 98 of 100
        ' shuffles fit, and 7 of them reach the real total distance, so MCBBC(0,0,K) = 7/98 ≈
        ' 0.071. If no shuffle succeeds, MCCount stays 0 and every counter stays zero.
        If (DT.MCCount > 0) Then
            For K = 1 To G(1).NumParms
                DT.MCBBC(0, 0, K) = DT.MCBBC(0, 0, K) / DT.MCCount
                For I1 = 1 To DT.NGrps - 1
                    For J1 = I1 + 1 To DT.NGrps
                        DT.MCBBC(I1, J1, K) = DT.MCBBC(I1, J1, K) / DT.MCCount
                    Next J1
                Next I1
            Next K
            DT.MCXXC(0, 0) = DT.MCXXC(0, 0) / DT.MCCount
            For I1 = 1 To DT.NGrps - 1
                For J1 = I1 + 1 To DT.NGrps
                    DT.MCXXC(I1, J1) = DT.MCXXC(I1, J1) / DT.MCCount
                Next J1
            Next I1
        End If

	End Sub
	
	''' <summary>
	''' Writes one report section for group GN, chosen by Rpt. R(1) is the title ruler and R(2) (and
	''' R(3) for the matrix) the column rulers, while HE carries the output state through the
	''' ReportPrinter calls. GN is passed ByRef, and cases 9 and 11 reassign it, so the caller's GN
	''' ends at the last group index used (0 after a pooled pass).
	''' </summary>
	Sub WriteReportSection(ByRef Rpt As Integer, ByRef GN As Integer, ByRef DT As CurveFit.CFitType, ByRef G() As CurveFit.CFGroupType, ByRef HE As PlotData.HeType, ByRef R() As PlotData.RulerType)
		
		Dim Col As Integer
		Dim COut As Integer
		Dim I As Integer
		Dim GiN As Integer
		Dim Obs As Integer
		Dim DF As Double
        Dim TV As Double
        Dim T1 As Integer
		Dim STitle As String
		Dim MSE As Double
        Dim MSE2 As Double
        Dim SSE As Double
        Dim SSE2 As Double
        Dim DSSE As Double
        Dim COV As Double
        Dim DFM As Double
        Dim VTot As Double
        Dim N As Double
        Dim vCells() As Object
        Dim PTest As CurveFit.PredValueType
        Dim NB As Integer
        Dim NG As Integer
        Dim B As Integer
        Dim C As Integer
        Dim BR As Integer
        Dim Dol As Object
        Dim A As Integer
        Dim A4 As Integer
        Dim KT As Integer
        Dim b2 As String
        Dim b3 As String
		
		
        Select Case Rpt
            Case 1, 7
                ' Rpt 1 gives ReportType 0, which thins the rows. Rpt 7 gives ReportType 1, which
                ' prints every iteration. ReportType also picks the section id (53 or 54) and the
                ' title.
                If (Rpt = 1) Then
                    DT.ReportType = 0
                Else
                    DT.ReportType = 1
                End If

                ReportSettings.LayoutSettings.ReportStyle = 20
                HE.TitleRuler = R(1)
                Call ReportPrinter.PrintReport(HE)
                Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                T1 = 0

                Call ReportPrinter.AddSection(53 + DT.ReportType, 53 + DT.ReportType, DT.SectionCount, DT.SectionList)
                HE.FirstSectionTitle = 1
                ' One row per stored iteration of the fit, read from G(GN).CI(1..iter).
                For I = 1 To G(GN).iter
                    ' T1 = 0 means the title and column heads still have to be printed. T1 is set
                    ' to 1 once they are written.
                    If (T1 = 0) Then
                        Call ReportPrinter.SetPosition(HE, 1, 1)
                        If (DT.ReportType = 0) Then
                            STitle = StringTable2.GetText(723502)
                            Call PrintCurveFitTitle(STitle, DT, G(GN), HE)
                        Else
                            STitle = StringTable2.GetText(723453)
                            Call PrintCurveFitTitle(STitle, DT, G(GN), HE)
                        End If
                        Call ReportPrinter.Commit(HE)
                        Dim iParm As Integer
                        ' Only the first four parameters fit in this table. Names and values
                        ' beyond index 4 are left out, and vCells(0) is unused.
                        ReDim vCells(4)
                        For iParm = 1 To G(GN).NumParms
                            If (iParm <= 4) Then vCells(iParm) = G(GN).BName(iParm)
                        Next iParm

                        Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.0, 3.25, 4.5, 5.75, 7.0, 7.25, 0, 1, 1, 1, 1, 1, 1)
                        Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(807781), 0, StringTable2.GetText(57005), 0, HE)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, StringTable2.GetText(595381), 0, vCells(1), 0, vCells(2), 0, vCells(3), 0, vCells(4), 0, HE)
                        Call ReportPrinter.SetPosition(HE, 0, 0)
                        T1 = 1 'Print title and approach/equation only once
                    End If
                    'Populate Beta Array for the next print of estimates
                    ReDim vCells(4)
                    For iParm = 1 To G(GN).NumParms
                        If (iParm <= 4) Then vCells(iParm) = FormatHelpers.FormatNumber(G(GN).CI(I).Beta(iParm), DT.FmtB)
                    Next iParm

                    Dim PrintFlag As Integer


                    ' In the compact report the first five and last five iterations are always
                    ' printed. On top of that, every 10th, 20th or 100th iteration is printed
                    ' depending on the total, and all iterations are printed when there are at
                    ' most 10. The Select only ever raises PrintFlag. Example: with 37 iterations,
                    ' rows 1–5, 10, 20, 30 and 33–37 are printed.
                    If (DT.ReportType = 0) Then 'Print Compact or Long
                        PrintFlag = 0
                        If (I <= 5) Or (Math.Abs(I - G(GN).iter) <= 4) Then PrintFlag = 1
                        Select Case G(GN).iter
                            Case 1 To 10
                                PrintFlag = 1
                            Case 11 To 50
                                If ((I Mod 10) = 0) Then PrintFlag = 1
                            Case 51 To 100
                                If ((I Mod 20) = 0) Then PrintFlag = 1
                            Case Else
                                If ((I Mod 100) = 0) Then PrintFlag = 1
                        End Select
                    Else
                        PrintFlag = 1
                    End If


                    If (PrintFlag = 1) Then Call ReportPrinter.WriteCell(I, DT.Dbl, FormatHelpers.FormatNumber(G(GN).CI(I).SSError, DT.FmtSS), DT.Dbl, vCells(1), DT.Dbl, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)

                    ' T1 is handed to CheckPageEnd. The header block above runs again only if T1
                    ' comes back as 0.
                    Call ReportPrinter.CheckPageEnd(T1)
                Next I
                Call ReportPrinter.Commit(HE)
            Case 3

                ' The ReportStyle value grows with the parameter count of this group.
                ReportSettings.LayoutSettings.ReportStyle = 12 + G(GN).NumParms
                HE.TitleRuler = R(1)
                Call ReportPrinter.PrintReport(HE)
                Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                Call ReportPrinter.SetPosition(HE, 1, 1)
                HE.FirstSectionTitle = 1
                Call PrintCurveFitTitle(StringTable2.GetText(725130), DT, G(GN), HE)
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.SetPosition(HE, 0, 0)
                Call ReportPrinter.AddSection(4, 4, DT.SectionCount, DT.SectionList)
                ' The trimmed label of the Y column is stored in slot 0 of the group's parameter
                ' names. This changes G(GN) itself.
                G(GN).BName(0) = ReportSettings.ColumnLabels(DT.YVar)
                G(GN).BName(0) = Trim(G(GN).BName(0))

                Call ReportPrinter.SetTabStops(R(2), 5, 0.5, 2.25, 3.75, 5.0, 6.25, 7.0, 7.5, 0, 1, 1, 1, 1, 1, 1)
                Call ReportPrinter.ApplyTabsToSelection(R(2), HE)

                Call ReportPrinter.SetPosition(HE, 1, 1)
                Call ReportPrinter.WriteCell(StringTable2.GetText(710065), 0, StringTable2.GetText(710065), 0, StringTable2.GetText(725196), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, HE)
                ' The confidence-limit heads show 100·(1 − Alpha). Example: Alpha 0.05 prints 95.
                Call ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(725179), 0, StringTable2.GetText(472351), 0, Format(100 * (1 - G(GN).Alpha), "") & StringTable2.GetText(812047), 0, Format(100 * (1 - G(GN).Alpha), "") & StringTable2.GetText(812047), 0, HE)
                Call ReportPrinter.SetPosition(HE, 0, 0)

                ' Error degrees of freedom are the weighted count minus the parameter count. TV is
                ' the two-sided t critical value. Example: Alpha 0.05 and DF 10 give TV ≈ 2.228,
                ' so Beta 3 with standard error 0.5 gets the limits 1.886 to 4.114.
                DF = G(GN).SumCnt - G(GN).NumParms
                If (DF > 0) Then
                    TV = System.Math.Abs(MathHelper2.TQuantile(G(GN).Alpha / 2, DF))
                Else
                    TV = 0
                End If
                For Col = 1 To G(GN).NumParms
                    'Populate Array for the next print of estimates, standard errors and confidence limits
                    ReDim vCells(5)
                    vCells(1) = FormatHelpers.FormatNumber(G(GN).Beta(Col), DT.FmtB)
                    vCells(2) = FormatHelpers.FormatNumber(G(GN).StdErr(Col), DT.FmtB)
                    ' With no error degrees of freedom the limits are not computed. vCells(3) and
                    ' vCells(4) stay empty after the ReDim, so those cells print blank.
                    If (DF > 0) Then 'get confidence interval limits.
                        vCells(3) = FormatHelpers.FormatNumber(G(GN).Beta(Col) - (TV * G(GN).StdErr(Col)), DT.FmtB)
                        vCells(4) = FormatHelpers.FormatNumber(G(GN).Beta(Col) + (TV * G(GN).StdErr(Col)), DT.FmtB)
                    End If

                    Call ReportPrinter.WriteCell(G(GN).BName(Col), 0, vCells(1), DT.Dbl, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)

                Next Col
                Call ReportPrinter.Commit(HE)
                ' Footer lines under the estimates: iteration count, number of observations, R², a
                ' second observation count, the absolute seed and the weighted count.
                Call ReportPrinter.WriteCell(StringTable2.GetText(723139), 0, G(GN).iter, 0, StringTable2.GetText(827026), 0, G(GN).NumObs, 0, HE)
                Call ReportPrinter.WriteCell(StringTable2.GetText(527532), 0, FormatHelpers.FormatNumber(G(GN).R2, StringTable2.GetText(802553)), 0, StringTable2.GetText(778315), 0, G(GN).NumNmObs, 0, HE)

                Call ReportPrinter.WriteCell(StringTable2.GetText(827045), 0, Math.Abs(DT.Seed), 0, StringTable2.GetText(827068), 0, G(GN).SumCnt, 0, HE)
                ' The model text block is printed only when the group has a non-empty model
                ' string.
                If (G(GN).Mdl <> "") Then
                    Call ReportPrinter.Commit(HE)
                    Call ReportPrinter.SetPosition(HE, 1, 1)
                    Call ReportPrinter.WriteCell(StringTable2.GetText(824292), 0, HE)
                    Call ReportPrinter.SetPosition(HE, 0, 0)
                    Call ReportPrinter.WriteCell(G(GN).Mdl, 0, HE) 'Model for this row displayed as text
                End If
                Call ReportPrinter.Commit(HE)

            Case 4
                'Check if Df_Error > 0
                If (G(GN).SumCnt - G(GN).NumParms > 0) Then

                    ReportSettings.LayoutSettings.ReportStyle = 15
                    HE.TitleRuler = R(1)
                    Call ReportPrinter.PrintReport(HE)
                    Call ReportPrinter.AddSection(55, 55, DT.SectionCount, DT.SectionList)
                    Call ReportPrinter.SetPosition(HE, 1, 1)
                    Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.25, 3.5, 4.75, 5.25, 6.0, 7.0, 0, 1, 1, 1, 1, 1, 1)
                    Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                    HE.FirstSectionTitle = 1
                    Call PrintCurveFitTitle(StringTable2.GetText(656682), DT, G(GN), HE)
                    Call ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(529542), 0, StringTable2.GetText(339307), 0, HE)
                    Call ReportPrinter.WriteCell(StringTable2.GetText(527158), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(529555), 0, StringTable2.GetText(529570), 0, HE)
                    Call ReportPrinter.SetPosition(HE, 0, 0)

                    ' vCells is resized before every row, which clears the cells of the previous
                    ' row. Columns a row does not set, such as the mean square of the total rows,
                    ' therefore print empty.
                    ReDim vCells(7)
                    vCells(1) = StringTable2.GetText(339307)
                    ' The mean row has 1 degree of freedom, so its sum of squares and mean square
                    ' are the same value.
                    vCells(2) = 1.0
                    vCells(3) = FormatHelpers.FormatNumber(G(GN).SSMean, DT.FmtSS)
                    vCells(4) = FormatHelpers.FormatNumber(G(GN).SSMean, DT.FmtSS)

                    Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                    ReDim vCells(7)
                    vCells(1) = StringTable2.GetText(527420)
                    vCells(2) = G(GN).NumParms
                    ' The uncorrected regression row is the total minus the error sum of squares,
                    ' spread over all NumParms degrees of freedom.
                    vCells(3) = FormatHelpers.FormatNumber(G(GN).SSTotal - G(GN).SSError, DT.FmtSS)
                    vCells(4) = FormatHelpers.FormatNumber((G(GN).SSTotal - G(GN).SSError) / (G(GN).NumParms), DT.FmtSS)

                    Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)

                    ' The corrected model row appears only when there is more than one parameter,
                    ' since its degrees of freedom are NumParms − 1.
                    If (G(GN).NumParms - 1 > 0) Then
                        ReDim vCells(7)
                        vCells(1) = StringTable2.GetText(725667)
                        vCells(2) = G(GN).NumParms - 1

                        vCells(3) = FormatHelpers.FormatNumber(G(GN).SSModel, DT.FmtSS)
                        vCells(4) = FormatHelpers.FormatNumber((G(GN).SSModel) / (G(GN).NumParms - 1), DT.FmtSS) 'use NumParms here since 1st parameter is assumed to be intercept.

                        Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                    End If

                    If (G(GN).SumCnt - G(GN).NumParms > 0) Then
                        ReDim vCells(7)
                        vCells(1) = StringTable2.GetText(267634)
                        vCells(2) = G(GN).SumCnt - G(GN).NumParms
                        vCells(3) = FormatHelpers.FormatNumber(G(GN).SSError, DT.FmtSS)
                        vCells(4) = FormatHelpers.FormatNumber((G(GN).SSError) / (G(GN).SumCnt - G(GN).NumParms), DT.FmtSS)

                        Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                    End If

                    ReDim vCells(7)
                    vCells(1) = StringTable2.GetText(713159)
                    ' Degrees of freedom add up across the rows. Example: SumCnt 20 and 3
                    ' parameters give regression 3, model 2, error 17, corrected total 19 and
                    ' total 20, so 2 + 17 = 19 and 3 + 17 = 20.
                    vCells(2) = G(GN).SumCnt - 1

                    vCells(3) = FormatHelpers.FormatNumber(G(GN).SSCTotal, DT.FmtSS)

                    Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)

                    ReDim vCells(7)
                    vCells(1) = StringTable2.GetText(505461)
                    vCells(2) = G(GN).SumCnt

                    vCells(3) = FormatHelpers.FormatNumber(G(GN).SSTotal, DT.FmtSS)

                    Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)


                    Call ReportPrinter.Commit(HE)
                End If
            Case 5
                ' Parameter correlation matrix for group GN, printed through MatrixPrinter with
                ' the parameter names as row and column labels.
                Call ReportPrinter.AddSection(14, 14, DT.SectionCount, DT.SectionList)
                ReportSettings.LayoutSettings.ReportStyle = 4 + G(GN).NumParms
                Call MatrixPrinter.InitPrinter(DT.Mt)
                DT.Mt.Page = HE.PageTitle
                DT.Mt.SectionTitle = StringTable2.GetText(725270)
                ' With more than one group, the section title also names the grouping variable and
                ' this group's label.
                If (DT.NGrps > 1) Then DT.Mt.SectionTitle = DT.Mt.SectionTitle & StringTable2.GetText(819999) & DT.GVarName & StringTable2.GetText(519221) & G(GN).GroupLabel
                DT.Mt.Dbl = DT.Dbl
                ' Six column formats are set, matching MaxColumns = 6.
                For Col = 1 To 6
                    DT.Mt.ColFormat(Col) = StringTable2.GetText(802534)
                Next Col
                DT.Mt.NumHeaders = 1
                ReportSettings.LayoutSettings.PageIndex = 0
                DT.Mt.BoldHeaders = -1
                DT.Mt.UnderlineHeaders = -1
                DT.Mt.MatFormat = 1
                DT.Mt.NumRows = G(GN).NumParms
                DT.Mt.NumColumns = G(GN).NumParms
                DT.Mt.MaxRows = ReportSettings.LayoutSettings.MaxCount
                DT.Mt.MaxColumns = 6

                Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 0, 0, 0, 0, 0, 0)
                Call ReportPrinter.SetTabStops(R(3), 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 3, 3, 3, 3, 3, 3)
                ' R(2) and R(3) share the same stops but differ in their last seven values. R(2)
                ' is used for the labels and R(3) for the data.
                DT.Mt.LabelRuler = R(2)
                DT.Mt.DataRuler = R(3)

                Call MatrixPrinter.PrintMatrixTable(0, DT.Mt, G(GN).Corr, G(GN).BName, G(GN).BName, G(GN).BName, HE)
                Call ReportPrinter.Commit(HE)

            Case 6
                ' Table of each observation with its fitted value, limits and residual.
                Call ReportPrinter.AddSection(15, 15, DT.SectionCount, DT.SectionList)
                COut = 0

                HE.FirstSectionTitle = 1
                For Obs = 1 To G(GN).NumObs
                    If (T1 = 0) Then
                        T1 = 1
                        ReportSettings.LayoutSettings.ReportStyle = 12 + G(GN).NumObs
                        Call ReportPrinter.Commit(HE)
                        HE.TitleRuler = R(1)
                        Call ReportPrinter.PrintReport(HE)
                        Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                        Call ReportPrinter.SetPosition(HE, 1, 1)
                        Call PrintCurveFitTitle(StringTable2.GetText(528190), DT, G(GN), HE)
                        Call ReportPrinter.Commit(HE)
                        Call ReportPrinter.SetPosition(HE, 0, 0)
                        Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 1, 1, 1, 1, 1, 1)
                        Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                        Call ReportPrinter.SetPosition(HE, 1, 1)
                        Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(476727) & DT.CLAlpha, 0, StringTable2.GetText(476798) & DT.CLAlpha, 0, HE)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, "", 0, "", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(827091), 0, StringTable2.GetText(827091), 0, HE)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, ReportSettings.ColumnLabels(DT.XVar), 0, ReportSettings.ColumnLabels(DT.YVar), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(57005), 0, HE)
                        Call ReportPrinter.SetPosition(HE, 0, 0)
                    End If

                    ' Fills PTest with the fitted value, lower and upper limits and residual for
                    ' observation Obs of this group.
                    Call BootstrapModule.PredictObservation(Obs, DT, G(GN), PTest)

                    ReDim vCells(7)
                    vCells(1) = G(GN).D(Obs).Row
                    vCells(2) = FormatHelpers.FormatNumber(G(GN).D(Obs).xraw, DT.FmtX)
                    vCells(3) = FormatHelpers.FormatNumber(G(GN).D(Obs).yraw, DT.FmtY)
                    vCells(4) = FormatHelpers.FormatNumber(PTest.Yhat, DT.FmtY)
                    vCells(5) = FormatHelpers.FormatNumber(PTest.LCL, DT.FmtY)
                    vCells(6) = FormatHelpers.FormatNumber(PTest.UCL, DT.FmtY)
                    vCells(7) = FormatHelpers.FormatNumber(PTest.Resid, DT.FmtY)
                    Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, vCells(5), DT.Dbl, vCells(6), DT.Dbl, vCells(7), DT.Dbl, HE)
                    ' The header is reset only when the line count exactly equals MaxCount.
                    If (ReportSettings.LayoutSettings.CurrentCount = ReportSettings.LayoutSettings.MaxCount) Then T1 = 0
                Next Obs
                Call ReportPrinter.Commit(HE)


            Case 8
                Dim VST As Integer
                VST = 0
                ' Nothing is printed here. Each Store field that is greater than 0 is used as a
                ' target column, and the values are written into the data row of each observation.
                If (DT.StoreResid > 0) Or
                    (DT.StoreYhat > 0) Or
                    (DT.StoreUCL > 0) Or (DT.StoreLCL > 0) Then
                    VST = 1
                    For Obs = 1 To G(GN).NumObs
                        With G(GN).D(Obs)
                            Call BootstrapModule.PredictObservation(Obs, DT, G(GN), PTest)
                            '           **** save predicted values
                            If (DT.StoreResid > 0) Then Call ExportHelpers.SetCellValue(PTest.Resid, .Row, DT.StoreResid)
                            If (DT.StoreYhat > 0) Then Call ExportHelpers.SetCellValue(PTest.Yhat, .Row, DT.StoreYhat)
                            If (DT.StoreLCL > 0) Or (DT.StoreUCL > 0) Then
                                If (DT.StoreLCL > 0) Then Call ExportHelpers.SetCellValue(PTest.LCL, .Row, DT.StoreLCL)
                                If (DT.StoreUCL > 0) Then Call ExportHelpers.SetCellValue(PTest.UCL, .Row, DT.StoreUCL)
                            End If
                        End With
                    Next Obs
                    ' Called once after all observations have been stored.
                    Call AppHelpers.Tick()
                End If

            Case 9
                ReportSettings.LayoutSettings.ReportStyle = 15
                Call ReportPrinter.SetPosition(HE, 0, 0)
                ' Parameter estimates across groups, three parameters per block of columns (NB).
                NB = 3
                HE.FirstSectionTitle = 1
                For B = 1 To G(1).NumParms Step NB
                    T1 = 0
                    ' When ShowFTest is set and there are several groups, an extra pass with GN =
                    ' 0 adds the pooled fit G(0) as the last row.
                    If (DT.ShowFTest = 0 Or DT.NGrps = 1) Then
                        NG = DT.NGrps
                    Else
                        NG = DT.NGrps + 1 'need a 0 pass through data to print summary info for set of groups
                    End If

                    For GiN = 1 To NG ' For all the groups
                        If GiN <= DT.NGrps Then
                            GN = GiN
                        Else
                            GN = 0
                        End If
                        ' T1 is cleared at the start of each block of parameters, so every block
                        ' starts with its own column heads.
                        If (T1 = 0) Then
                            T1 = 1
                            HE.TitleRuler = R(1)
                            Call ReportPrinter.PrintReport(HE)
                            Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                            Call ReportPrinter.SetPosition(HE, 1, 1)

                            ' The section title is printed only above the first block.
                            If (B = 1) Then
                                Call ReportPrinter.WriteTitle(StringTable2.GetText(827110), 0, HE)
                                Call ReportPrinter.Commit(HE)
                            End If

                            Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 1.8, 2.3, 3.0, 4.25, 5.5, 6.75, 0, 1, 1, 1, 1, 1, 1)
                            Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                            ReDim vCells(7)
                            If (DT.NGrps = 1) Then
                                vCells(1) = StringTable2.GetText(26418)
                            Else
                                vCells(1) = DT.GVarName
                            End If
                            vCells(2) = StringTable2.GetText(527147)
                            vCells(3) = StringTable2.GetText(827179)
                            vCells(4) = StringTable2.GetText(748708)
                            ' Parameter slots past NumParms are left blank. Example: with 5
                            ' parameters, block B = 1 shows parameters 1–3 and block B = 4 shows 4
                            ' and 5 with the last column empty.
                            For C = 1 To NB
                                BR = B + C - 1
                                If (BR <= G(GN).NumParms) Then vCells(4 + C) = G(GN).BName(BR)
                            Next C
                            Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), 0, vCells(3), 0, vCells(4), 0, vCells(5), 0, vCells(6), 0, vCells(7), 0, HE)
                            Call ReportPrinter.SetPosition(HE, 0, 0)
                        End If

                        ReDim vCells(7)
                        With G(GN)
                            If (DT.NGrps = 1) Then
                                vCells(1) = StringTable2.GetText(413414)
                            ElseIf (GN = 0) Then
                                vCells(1) = StringTable2.GetText(577603)
                            Else
                                vCells(1) = .GroupLabel
                            End If

                            vCells(2) = .SumCnt
                            vCells(3) = .iter
                            vCells(4) = FormatHelpers.FormatNumber(.R2, StringTable2.GetText(827192))
                            For C = 1 To NB
                                BR = B + C - 1
                                If (BR <= .NumParms) Then vCells(4 + C) = FormatHelpers.FormatNumber(.Beta(BR), DT.FmtB)
                            Next C
                        End With

                        ' A label longer than SkipLineAfter characters goes on its own line, and
                        ' the numbers follow on the next line under an empty first cell.
                        If (Len(vCells(1)) > DT.SkipLineAfter) Then
                            Call ReportPrinter.WriteCell(vCells(1), 0, HE)
                            Call ReportPrinter.WriteCell("", 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, vCells(5), DT.Dbl, vCells(6), DT.Dbl, vCells(7), DT.Dbl, HE)
                        Else
                            Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, vCells(5), DT.Dbl, vCells(6), DT.Dbl, vCells(7), DT.Dbl, HE)
                        End If
                        ' Unlike case 6, this check uses >=, so the header also returns once the
                        ' line count has passed MaxCount.
                        If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then T1 = 0
                    Next GiN 'For each group
                    Call ReportPrinter.Commit(HE)
                Next B ' the beta

            Case 10
                ' Without requested X values this section prints nothing.
                If (DT.NXVals = 0) Then Exit Sub
                Call ReportPrinter.AddSection(15, 15, DT.SectionCount, DT.SectionList)

                COut = 0

                ' The column stops depend on DT.Dbl.
                If (DT.Dbl = 0) Then
                    Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 3.2, 4.7, 6.2, 6.25, 7, 7.5, 0, 1, 1, 1, 1, 1, 1)
                Else
                    Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.25, 3.5, 4.75, 6.25, 7, 7.5, 0, 1, 1, 1, 1, 1, 1)
                End If
                HE.FirstSectionTitle = 1
                For Obs = 1 To DT.NXVals
                    If (T1 = 0) Then
                        T1 = 1
                        ReportSettings.LayoutSettings.ReportStyle = 12 + G(GN).NumObs
                        Call ReportPrinter.Commit(HE)
                        HE.TitleRuler = R(1)
                        Call ReportPrinter.PrintReport(HE)
                        Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                        Call ReportPrinter.SetPosition(HE, 1, 1)
                        Call PrintCurveFitTitle(StringTable2.GetText(827207), DT, G(GN), HE)
                        Call ReportPrinter.Commit(HE)
                        Call ReportPrinter.SetPosition(HE, 0, 0)

                        Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                        Call ReportPrinter.SetPosition(HE, 1, 1)
                        Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(476727) & DT.CLAlpha, 0, StringTable2.GetText(476798) & DT.CLAlpha, 0, HE)
                        Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(827286), 0, StringTable2.GetText(600746), 0, StringTable2.GetText(600746), 0, HE)
                        Call ReportPrinter.WriteCell(DT.FPT.LabX, 0, DT.FPT.LabY, 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, HE) 'Title and Column heads
                        Call ReportPrinter.SetPosition(HE, 0, 0)
                    End If

                    ' Predictions at user-given X values use flag 1, while the curve distances in
                    ' AccumulateBetaDistances use 0.
                    Call BootstrapModule.PredictWithLimits(1, DT.XVals(Obs), DT, G(GN), PTest) 'Returns Yhat, LCL, UCL and more.
                    ReDim vCells(7)
                    vCells(1) = FormatHelpers.FormatNumber(DT.XVals(Obs), DT.FmtX)
                    vCells(2) = FormatHelpers.FormatNumber(PTest.Yhat, DT.FmtY)
                    vCells(3) = FormatHelpers.FormatNumber(PTest.LCL, DT.FmtY)
                    vCells(4) = FormatHelpers.FormatNumber(PTest.UCL, DT.FmtY)
                    Call ReportPrinter.WriteCell(vCells(1), DT.Dbl, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)


                    Call ReportPrinter.CheckPageEnd(T1)
                Next Obs
                Call ReportPrinter.Commit(HE)

            Case 11

                ' A comparison of groups needs at least two groups.
                If (DT.NGrps <= 1) Then Exit Sub
                ReportSettings.LayoutSettings.ReportStyle = 20
                Call ReportPrinter.SetPosition(HE, 0, 0)
                T1 = 0
                ' NG adds one pass with GN = 0 for the pooled fit, after the groups.
                NG = DT.NGrps + 1 'need a 0 pass through data to print summary info for set of groups

                ' SSE and DF add up the error sums of squares and error degrees of freedom of the
                ' separate group fits.
                SSE = 0
                DF = 0
                HE.FirstSectionTitle = 1
                For GiN = 1 To NG 'For all the groups
                    If (GiN <= DT.NGrps) Then
                        GN = GiN
                    Else
                        GN = 0
                    End If
                    If (T1 = 0) Then
                        T1 = 1
                        HE.TitleRuler = R(1)
                        Call ReportPrinter.PrintReport(HE)
                        Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                        Call ReportPrinter.SetPosition(HE, 1, 1)
                        Call ReportPrinter.WriteTitle(StringTable2.GetText(827303), 0, HE)
                        Call ReportPrinter.Commit(HE)
                        Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.0, 2.4, 3.0, 3.6, 4.9, 6.2, 0, 1, 1, 1, 1, 1, 1)
                        Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                        Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(527420), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(772953), 0, StringTable2.GetText(713100), 0, HE)

                        Call ReportPrinter.WriteCell(DT.GVarName, 0, StringTable2.GetText(527147), 0, StringTable2.GetText(827179), 0, StringTable2.GetText(748708), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(267634), 0, HE)

                        Call ReportPrinter.SetPosition(HE, 0, 0)
                    End If

                    ReDim vCells(7)
                    With G(GN)
                        If (GN = 0) Then
                            vCells(1) = StringTable2.GetText(577603)

                        Else
                            vCells(1) = .GroupLabel
                            ' A group adds to the totals only when it has positive error degrees
                            ' of freedom. The pooled row (GN = 0) never does.
                            If .SumCnt - .NumParms > 0 Then
                                DF = DF + (.SumCnt - .NumParms)
                                SSE = SSE + .SSError
                            End If
                        End If

                        vCells(2) = .SumCnt
                        vCells(3) = .iter
                        vCells(4) = FormatHelpers.FormatNumber(.R2, StringTable2.GetText(827192))
                        vCells(5) = .SumCnt - .NumParms
                        vCells(6) = FormatHelpers.FormatNumber(.SSError, DT.FmtSS)

                        ' *** avoid divides by zero
                        If (.SSError >= 0) Then
                            If (.SumCnt - .NumParms) > 0 Then
                                VTot = (.SSError / (.SumCnt - .NumParms))
                            Else
                                VTot = -1.7E+308
                            End If
                        Else
                            VTot = -1.7E+308
                        End If
                        vCells(7) = FormatHelpers.FormatNumber(VTot, DT.FmtSS)
                    End With

                    If (Len(vCells(1)) > DT.SkipLineAfter) Then
                        Call ReportPrinter.WriteCell(vCells(1), 0, HE)
                        Call ReportPrinter.WriteCell("", 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, vCells(5), DT.Dbl, vCells(6), DT.Dbl, vCells(7), DT.Dbl, HE)
                    Else
                        Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, vCells(5), DT.Dbl, vCells(6), DT.Dbl, vCells(7), DT.Dbl, HE)
                    End If
                    Call ReportPrinter.CheckPageEnd(T1)
                Next GiN 'For each group
                ' N is the number of extra parameters used by fitting the groups separately
                ' instead of pooled. Example: 3 groups and 2 parameters give N = 4.
                N = (DT.NGrps - 1) * G(0).NumParms
                ' Every statistic starts as the missing marker and stays missing unless the pooled
                ' error exceeds the summed group error.
                MSE = -1.7E+308
                SSE2 = -1.7E+308
                DFM = -1.7E+308
                COV = -1.7E+308
                MSE2 = -1.7E+308
                DSSE = -1.7E+308
                ' SSE2 is the extra error from forcing one curve on all groups. Example: pooled
                ' SSE 50 minus group total 30 gives SSE2 = 20.
                If (G(0).SSError - SSE > 0) Then

                    SSE2 = G(0).SSError - SSE
                    If G(0).SSCTotal > 0 Then
                        ' DSSE is 1 minus the summed group error over the pooled corrected total,
                        ' kept within 0 to 1.
                        DSSE = 1 - SSE / G(0).SSCTotal
                        If DSSE > 1 Then DSSE = 1
                        If DSSE < 0 Then DSSE = 0
                    End If

                    If (N > 0) Then
                        MSE = SSE2 / N
                        ' F = (SSE2 / N) / (SSE / DF). Example: 20/4 = 5 and 30/24 = 1.25 give COV
                        ' = 4 on 4 and 24 df. DFM is then 1 minus MathHelper2.FDistribution at
                        ' that point.
                        If (SSE > 0 And DF > 0) Then
                            MSE2 = SSE / DF
                            COV = MSE / MSE2
                            DFM = 1 - MathHelper2.FDistribution(COV, N, DF)
                        End If
                    End If
                End If
                ReDim vCells(7)
                ' The combined row shows DSSE in the R² column, the summed error df and SS, and
                ' their mean square.
                vCells(4) = FormatHelpers.FormatNumber(DSSE, StringTable2.GetText(827192))
                vCells(5) = DF
                vCells(6) = FormatHelpers.FormatNumber(SSE, DT.FmtSS)
                vCells(7) = FormatHelpers.FormatNumber(MSE2, DT.FmtSS)
                Call ReportPrinter.WriteCell(StringTable2.GetText(714345), 0, "", DT.Dbl, "", DT.Dbl, vCells(4), DT.Dbl, vCells(5), DT.Dbl, vCells(6), DT.Dbl, vCells(7), DT.Dbl, HE)
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.SetPosition(HE, 1, 1)
                HE.FirstSectionTitle = 1
                Call ReportPrinter.WriteTitle(StringTable2.GetText(827372), 0, HE)
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.0, 3.3, 4.1, 5.0, 6.3, 7.0, 0, 1, 1, 1, 1, 1, 1)
                Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                ' Small F-test table. The first row holds N, MSE, COV and DFM. The Error row,
                ' after the ReDim at 779 clears vCells, shows only its df and mean square.
                Call ReportPrinter.WriteCell(StringTable2.GetText(827419), 0, "", 0, "", 0, "", 0, StringTable2.GetText(412455), 0, HE)
                Call ReportPrinter.WriteCell(StringTable2.GetText(827432), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(713100), 0, StringTable2.GetText(827445), 0, StringTable2.GetText(757774), 0, HE)
                Call ReportPrinter.SetPosition(HE, 0, 0)

                ReDim vCells(7)
                vCells(1) = N
                vCells(2) = FormatHelpers.FormatNumber(MSE, DT.FmtSS)
                vCells(3) = FormatHelpers.FormatNumber(COV, StringTable2.GetText(513877))
                vCells(4) = FormatHelpers.FormatNumber(DFM, DT.FmtPr)

                Call ReportPrinter.WriteCell(StringTable2.GetText(413414), 0, vCells(1), DT.Dbl, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                ReDim vCells(7)
                vCells(1) = DF
                vCells(2) = FormatHelpers.FormatNumber(MSE2, DT.FmtSS)
                Call ReportPrinter.WriteCell(StringTable2.GetText(267634), 0, vCells(1), DT.Dbl, vCells(2), DT.Dbl, vCells(3), DT.Dbl, HE)
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.Commit(HE)
            Case 12

                If (DT.NGrps <= 1) Then Exit Sub
                ReportSettings.LayoutSettings.ReportStyle = 20
                T1 = 0
                ' With more than two groups, B = 0 adds an overall row. With exactly two groups
                ' the only pair already equals the overall value, so that row is left out.
                If (DT.NGrps > 2) Then
                    B = 0
                Else
                    B = 1
                End If
                HE.FirstSectionTitle = 1
                For Col = B To DT.NGrps - 1 'for all first groups
                    ' Dol is declared As Object and takes group numbers from Col + 1 to NGrps.
                    For Dol = Col + 1 To DT.NGrps 'for all second groups
                        If (T1 = 0) Then
                            T1 = 1
                            HE.TitleRuler = R(1)
                            Call ReportPrinter.PrintReport(HE)
                            Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                            Call ReportPrinter.SetPosition(HE, 1, 1)
                            Call ReportPrinter.WriteTitle(StringTable2.GetText(827460), 0, HE)
                            Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.3, 3.3, 4.5, 5, 6.3, 7, 0, 1, 1, 1, 1, 1, 1)
                            Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                            Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(43151), 0, HE)
                            Call ReportPrinter.WriteCell(StringTable2.GetText(827419), 0, StringTable2.GetText(827533), 0, StringTable2.GetText(827560), 0, StringTable2.GetText(827583), 0, HE)
                            Call ReportPrinter.WriteCell(StringTable2.GetText(827432), 0, StringTable2.GetText(757774), 0, StringTable2.GetText(827600), 0, StringTable2.GetText(827615), 0, HE)
                            Call ReportPrinter.SetPosition(HE, 0, 0)
                        End If
                        ReDim vCells(7)

                        ' For Col = 0, Dol is set to NGrps so the inner loop ends after this pass,
                        ' giving one overall row. It prints MCXXC(0,0), the share of shuffles
                        ' whose total curve distance reached the real one.
                        If (Col = 0) Then
                            Dol = DT.NGrps
                            vCells(1) = StringTable2.GetText(413414)
                            vCells(2) = FormatHelpers.FormatNumber(DT.MCXXC(0, 0), DT.FmtPr)
                            vCells(3) = DT.MCCount
                            vCells(4) = DT.MCNXVals
                        Else
                            ' A pair row joins the labels of the two groups and prints their share
                            ' from MCXXC, together with the count of successful shuffles and of
                            ' grid points.
                            vCells(1) = G(Col).GroupLabel & StringTable2.GetText(531230) & G(CInt(Dol)).GroupLabel
                            vCells(2) = FormatHelpers.FormatNumber(DT.MCXXC(Col, CInt(Dol)), DT.FmtPr)
                            vCells(3) = DT.MCCount
                            vCells(4) = DT.MCNXVals
                        End If
                        If (Len(vCells(1)) > DT.SkipLineAfter) Then
                            Call ReportPrinter.WriteCell(vCells(1), 0, HE)
                            Call ReportPrinter.WriteCell("", 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                        Else
                            Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                        End If

                        Call ReportPrinter.CheckPageEnd(T1)
                    Next Dol
                Next Col
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.Commit(HE)

            Case 13
                ' A4, the number of lines reserved for each statistic, is at least 6 and otherwise
                ' the bootstrap's alpha count.
                If (G(GN).BT.NAlphas < 6) Then
                    A4 = 6
                Else
                    A4 = G(GN).BT.NAlphas
                End If
                ' ReportStyle is sized from A4 times the number of statistic blocks: three plus
                ' one per bootstrap X value.
                ReportSettings.LayoutSettings.ReportStyle = 4 + A4 * (3 + DT.BT.NXVals)
                HE.FirstSectionTitle = 1
                Call WriteRobustTableHeader(Rpt, GN, DT, G, R, HE)

                ' When the bootstrap reported trouble, only the header and two message lines are
                ' printed, and the section ends.
                If (G(GN).BT.Trouble <> 0) Then
                    Call ReportPrinter.WriteCell(StringTable2.GetText(827638), 0, HE)
                    Call ReportPrinter.WriteCell(StringTable2.GetText(827761), 0, HE)
                    Call ReportPrinter.Commit(HE)
                    Exit Sub
                End If
                ' One block of rows per parameter. Before the next block, the header is repeated
                ' when A4 more lines would pass MaxCount.
                For A = 1 To G(GN).NumParms
                    b2 = G(GN).BName(A)       'parameter name
                    HE.FirstSectionTitle = 0
                    Call BootstrapRegression.WriteStatisticRowsAlt(b2, DT.FmtB, DT.FmtPr, G(GN).BT.MRB.B(A), G(GN).BT.NAlphas, G(GN).BT.Alpha, KT, HE)
                    If (ReportSettings.LayoutSettings.CurrentCount + A4) > ReportSettings.LayoutSettings.MaxCount Then Call WriteRobustTableHeader(Rpt, GN, DT, G, R, HE)
                Next A
                Call ReportPrinter.Commit(HE)


                ' Blocks for the limits of the mean of Y at each bootstrap X value, read from YCL.
                ' The loop at 871 prints the matching blocks from YPL.
                For Obs = 1 To G(GN).BT.NXVals
                    b2 = StringTable2.GetText(827893) & ReportSettings.ColumnLabels(DT.YVar) & StringTable2.GetText(827974) & ReportSettings.ColumnLabels(DT.XVar) & StringTable2.GetText(519221) & FormatHelpers.FormatNumber(G(GN).BT.XVals(Obs), DT.FmtX)
                    HE.FirstSectionTitle = 1
                    Call BootstrapRegression.WriteStatisticRowsAlt(b2, DT.FmtY, DT.FmtPr, G(GN).BT.MRB.YCL(Obs), G(GN).BT.NAlphas, G(GN).BT.Alpha, KT, HE)
                    If (ReportSettings.LayoutSettings.CurrentCount + A4) > ReportSettings.LayoutSettings.MaxCount Then Call WriteRobustTableHeader(Rpt, GN, DT, G, R, HE)
                Next Obs
                Call ReportPrinter.Commit(HE)
                For Obs = 1 To G(GN).BT.NXVals
                    b2 = StringTable2.GetText(827987) & ReportSettings.ColumnLabels(DT.YVar) & StringTable2.GetText(827974) & ReportSettings.ColumnLabels(DT.XVar) & StringTable2.GetText(519221) & FormatHelpers.FormatNumber(G(GN).BT.XVals(Obs), DT.FmtX)
                    HE.FirstSectionTitle = 1
                    Call BootstrapRegression.WriteStatisticRowsAlt(b2, DT.FmtY, DT.FmtPr, G(GN).BT.MRB.YPL(Obs), G(GN).BT.NAlphas, G(GN).BT.Alpha, KT, HE)
                    If (ReportSettings.LayoutSettings.CurrentCount + A4) > ReportSettings.LayoutSettings.MaxCount Then Call WriteRobustTableHeader(Rpt, GN, DT, G, R, HE)
                Next Obs
                Call ReportPrinter.Commit(HE)
                ' The closing line names the bootstrap method and the kind of limits, each chosen
                ' by whether its field is 0, together with the number of resamples Nb.
                If (G(GN).BT.Method = 0) Then
                    b2 = StringTable2.GetText(755162)
                Else
                    b2 = StringTable2.GetText(57005)
                End If
                If (G(GN).BT.CL_Type = 0) Then
                    b3 = StringTable2.GetText(146861)
                Else
                    b3 = StringTable2.GetText(828070)
                End If
                b2 = StringTable2.GetText(828091) & b2 & StringTable2.GetText(828128) & b3 & StringTable2.GetText(828181) & CStr(G(GN).BT.Nb) & StringTable2.GetText(172067)
                Call ReportPrinter.WriteCell(b2, 0, HE)
                b2 = ""
                b3 = ""
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.Commit(HE)
            ' Permutation shares for each parameter, for each pair of groups and overall. These
            ' are the MCBBC values set by RunPermutationTest.
            Case 14
                If (DT.NGrps <= 1) Then Exit Sub
                T1 = 0
                ReportSettings.LayoutSettings.ReportStyle = 20
                If (DT.NGrps > 2) Then
                    B = 0
                Else
                    B = 1
                End If
                HE.FirstSectionTitle = 1
                ' The header is printed only while T1 is 0, so all parameters continue one table
                ' until a page end clears T1.
                For A = 1 To G(1).NumParms
                    For Col = B To DT.NGrps - 1 'first group index
                        For Dol = Col + 1 To DT.NGrps 'second group index
                            If (T1 = 0) Then
                                T1 = 1
                                HE.TitleRuler = R(1)
                                Call ReportPrinter.PrintReport(HE)
                                Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                                Call ReportPrinter.SetPosition(HE, 1, 1)
                                Call ReportPrinter.WriteTitle(StringTable2.GetText(828226), 0, HE)
                                Call ReportPrinter.Commit(HE)
                                Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 2.1, 3.3, 4.4, 5, 6.3, 7, 0, 1, 1, 1, 1, 1, 1)
                                Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                                Call ReportPrinter.WriteCell(StringTable2.GetText(827419), 0, StringTable2.GetText(710065), 0, StringTable2.GetText(827533), 0, StringTable2.GetText(827560), 0, HE)
                                Call ReportPrinter.WriteCell(StringTable2.GetText(827583), 0, StringTable2.GetText(827432), 0, StringTable2.GetText(757774), 0, StringTable2.GetText(723139), 0, HE)
                                Call ReportPrinter.SetPosition(HE, 0, 0)
                            End If
                            ReDim vCells(7)
                            ' The overall row again ends its inner loop by setting Dol to NGrps.
                            ' The parameter name for this row comes from G(0), the pooled fit.
                            If (Col = 0) Then
                                Dol = DT.NGrps

                                vCells(1) = StringTable2.GetText(413414)
                                vCells(2) = G(Col).BName(A)
                                vCells(3) = FormatHelpers.FormatNumber(DT.MCBBC(0, 0, A), DT.FmtPr)
                                vCells(4) = DT.MCCount

                            Else
                                vCells(1) = G(Col).GroupLabel & StringTable2.GetText(531230) & G(CInt(Dol)).GroupLabel
                                vCells(2) = G(Col).BName(A)
                                vCells(3) = FormatHelpers.FormatNumber(DT.MCBBC(Col, CInt(Dol), A), DT.FmtPr)
                                vCells(4) = DT.MCCount

                            End If
                            If (Len(vCells(1)) > DT.SkipLineAfter) Then
                                Call ReportPrinter.WriteCell(vCells(1), 0, HE)
                                Call ReportPrinter.WriteCell("", 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                            Else
                                Call ReportPrinter.WriteCell(vCells(1), 0, vCells(2), DT.Dbl, vCells(3), DT.Dbl, vCells(4), DT.Dbl, HE)
                            End If

                            Call ReportPrinter.CheckPageEnd(T1)
                        Next Dol
                    Next Col
                Next A
                Call ReportPrinter.Commit(HE)
                Call ReportPrinter.Commit(HE)
        End Select

    End Sub

    ''' <summary>
    ''' Page header of the bootstrap table. Only Rpt 13 produces output. Case 13 calls it at the
    ''' start of the section and again whenever the next block would overflow the page.
    ''' </summary>
    Private Sub WriteRobustTableHeader(ByVal Rpt As Integer, ByVal GN As Integer, ByVal DT As CurveFit.CFitType, ByVal G() As CurveFit.CFGroupType, ByVal R() As PlotData.RulerType, ByVal HE As PlotData.HeType)
        Dim STitle As String
        Select Case Rpt
            Case 13
                HE.TitleRuler = R(1)
                Call ReportPrinter.PrintReport(HE)
                Call ReportPrinter.ApplyTabsToSelection(R(1), HE)
                Call ReportPrinter.SetPosition(HE, 1, 1)
                ' A single group gets a plain title. Otherwise the title names the grouping
                ' variable and this group's label.
                If (DT.NGrps = 1) Then
                    STitle = StringTable2.GetText(769010)
                Else
                    STitle = StringTable2.GetText(828307) & DT.GVarName & StringTable2.GetText(519221) & G(GN).GroupLabel
                End If
                Call ReportPrinter.WriteTitle(STitle, 0, HE)
                Call ReportPrinter.Commit(HE)
                ' The alignment values here differ from the other tables in the third position (0
                ' instead of 1).
                Call ReportPrinter.SetTabStops(R(2), 7, 0.5, 3.1, 3.2, 5.35, 6.7, 6.75, 7.0, 0, 1, 0, 1, 1, 1, 1)
                Call ReportPrinter.ApplyTabsToSelection(R(2), HE)
                Call ReportPrinter.WriteCell(StringTable2.GetText(828354), 0, StringTable2.GetText(828425), 0, StringTable2.GetText(828450), 0, StringTable2.GetText(828543), 0, HE)
                Call ReportPrinter.WriteCell(StringTable2.GetText(710065), 0, StringTable2.GetText(725179), 0, StringTable2.GetText(828576), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, HE)
                Call ReportPrinter.SetPosition(HE, 0, 0)
        End Select
    End Sub
	
	
End Module
End Namespace
