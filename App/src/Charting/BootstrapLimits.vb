' Runs a bootstrap over the first paired sample and turns the replicate differences into
' confidence limits. It also builds pooled and per-group sums of squares for two groups of one
' variable, then passes them to the RunTester routines. Other routines format a value and
' probability pair into a significance status, build a t interval for a mean, and run a
' Bartlett-style variance test and an F test on absolute deviations from group means. The
' bootstrap loop keeps its counter in state.Bootstrap.j, and ComputeGroupMeans reads that counter
' as the slot to fill, so resampling must run inside that loop.
Option Strict Off
Option Explicit On

Imports System.Math
Namespace Charting
Partial Module BootstrapLimits
	
    ''' <summary>
    ''' Replicates run 1..Nb, with progress noted every 100. The limits routine then gets the filled
    ''' Diff.X, extreme Min and Max sentinels, and the sample mean as the point value. It returns
    ''' with nothing changed when the first sample is empty.
    ''' </summary>
    Public Sub RunBootstrapAnalysis(ByRef state As Network.PairedStatistic, ByRef panel As BRAVATRO.PanelFrm)

        Dim Xval() As Integer
        Dim FEnd1 As Integer
        Dim N As Integer
        N = state.Bootstrap.Nb
        FEnd1 = state.Descriptive_1.N
        If FEnd1 <= 0 Then
            Exit Sub
        End If
        ' Sized Nb+1 so the 1-based replicate index j can address Diff.X directly; slot 0 stays
        ' unused.
        state.Bootstrap.T2B.Diff.X = New Double(N) {}
        ' The counter is the shared field state.Bootstrap.j, not a local, because code called
        ' inside the loop reads it to know which replicate slot to write.
        For state.Bootstrap.j = 1 To N
            AppHelpers.DrawSample(FEnd1, Xval)
            ' When Redos is zero or less, ResampleMean is never called for that draw.
            For I As Integer = 1 To state.Bootstrap.Redos
                ResampleMean(FEnd1, Xval, state)
            Next I
            If state.Bootstrap.j Mod 100 = 0 Then
                With panel
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(834732) & CStr(state.Bootstrap.j))
                End With
                AppHelpers.Tick()
            End If
            'End R-Loop
        Next state.Bootstrap.j

        ' Min gets the -1.7E+308 sentinel and Max its absolute value, 1.7E+308, leaving the limit
        ' routine an unbounded range.
        state.Bootstrap.T2B.Diff.Min = -1.7E+308
        state.Bootstrap.T2B.Diff.Max = Math.Abs(-1.7E+308)
        state.Bootstrap.T2B.Diff.Value = state.Descriptive_1.Mean

        BootstrapRegression.ComputeBootstrapLimits(N, state.Bootstrap.NAlphas, state.Bootstrap.Percentiles, state.Bootstrap.CL_Type, state.Bootstrap.Alpha, state.Bootstrap.T2B.Diff)
    End Sub
	
    ''' <summary>
    ''' Runs the same resampling loop as RunBootstrapAnalysis, but passes the replicates to
    ''' ComputeSummaryLimits instead of BootstrapRegression.ComputeBootstrapLimits.
    ''' </summary>
    Public Sub RunBootstrapAnalysisLegacy(ByRef state As Network.PairedStatistic, ByRef panel As BRAVATRO.PanelFrm)

        Dim Xval() As Integer
        Dim FEnd1 As Integer
        Dim N As Integer
        N = state.Bootstrap.Nb
        FEnd1 = state.Descriptive_1.N
        If FEnd1 <= 0 Then
            Exit Sub
        End If
        state.Bootstrap.T2B.Diff.X = New Double(N) {}
        For state.Bootstrap.j = 1 To N
            AppHelpers.DrawSample(FEnd1, Xval)
            For I As Integer = 1 To state.Bootstrap.Redos
                ResampleMean(FEnd1, Xval, state)
            Next I
            If state.Bootstrap.j Mod 100 = 0 Then
                With panel
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(834732) & CStr(state.Bootstrap.j))
                End With
                AppHelpers.Tick()
            End If
            'End R-Loop
        Next state.Bootstrap.j

        state.Bootstrap.T2B.Diff.Min = -1.7E+308
        state.Bootstrap.T2B.Diff.Max = Math.Abs(-1.7E+308)
        state.Bootstrap.T2B.Diff.Value = state.Descriptive_1.Mean

        ComputeSummaryLimits(N, state.Bootstrap.NAlphas, state.Bootstrap.Percentiles, state.Bootstrap.CL_Type, state.Bootstrap.Alpha, state.Bootstrap.T2B.Diff)
    End Sub
	
    ''' <summary>
    ''' Writes both resampled means and their difference into slot state.Bootstrap.j. It must run
    ''' while that counter names the current replicate. An index that appears twice in sample1 or
    ''' sample2 counts that observation twice.
    ''' </summary>
    Public Sub ComputeGroupMeans(ByRef count1 As Integer, ByRef count2 As Integer, ByRef sample1() As Integer, ByRef sample2() As Integer, ByRef state As Network.PairedStatistic)

        Dim Count As Integer
        Dim j1 As Integer
        Count = state.Bootstrap.j
        Dim M1, M2 As Double
        Dim X1, X2 As Double
        X1 = 0
        For j1 = 1 To count1
            X1 = X1 + state.Observations1(sample1(j1))
        Next j1
        ' With count1 of zero the loop is skipped and the Double division gives 0/0, which is NaN,
        ' not an error.
        M1 = X1 / count1
        X2 = 0
        For j1 = 1 To count2
            X2 = X2 + state.Observations2(sample2(j1))
        Next j1
        M2 = X2 / count2
        state.Bootstrap.T2B.M1.X(Count) = M1
        state.Bootstrap.T2B.M2.X(Count) = M2
        state.Bootstrap.T2B.Diff.X(Count) = M1 - M2
    End Sub
	
    ''' <summary>
    ''' Each side is treated as a group with one variable. Group 0 pools both sides, and group 2's
    ''' values are moved by shift before any sum. For values1 {1,3}, values2 {2,4} and shift 1,
    ''' group 2 becomes {3,5}. Means are 2 and 4, each group's Ss is 2, pooled Ss is 4, and Vc comes
    ''' out as 2 for every group.
    ''' </summary>
    Public Sub ComputeT2Statistics(ByRef context As StatTypes.AnalysisContext, ByRef count1 As Double, ByRef count2 As Double, ByRef shift As Double, ByRef values1() As Double, ByRef values2() As Double, ByRef panel As BRAVATRO.PanelFrm)

        Dim j1, Group, VarIndex, i1, J2, Ztr, FEnd1 As Integer
        context.Uvn = 0
        context.VarCount = 1
        context.GroupCount = 2
        Dim Temp As Double
        Dim N1, N2 As Integer
        Dim Nt As Double
        ' Under Option Strict Off the Double counts are converted to Integer by rounding.
        N1 = count1
        N2 = count2
        ' The fresh arrays start at zero, which the running sums below depend on.
        ReDim context.Groups(2)
        ReDim context.Vnv(context.VarCount)
        For i1 = 0 To context.GroupCount
            ReDim context.Groups(i1).Mean(context.VarCount)
            ReDim context.Groups(i1).Vc(context.VarCount, context.VarCount)
            ReDim context.Groups(i1).Ss(context.VarCount, context.VarCount)
        Next i1
        context.Groups(1).N = N1
        context.Groups(2).N = N2
        context.Groups(0).N = N1 + N2
        context.ObsCount = N1 + N2
        Dim GVal() As StatTypes.GroupEntry
        ReDim GVal(context.ObsCount)
        Dim Nt2 As Integer
        Nt2 = 0
        For j1 = 1 To N1
            Nt2 = Nt2 + 1
            ReDim GVal(Nt2).Values(1)
            GVal(Nt2).Values(1) = values1(j1)
            GVal(Nt2).Gr = 1
            context.Groups(1).Mean(1) = context.Groups(1).Mean(1) + values1(j1)
            context.Groups(0).Mean(1) = context.Groups(0).Mean(1) + values1(j1)
        Next j1
        For j1 = 1 To N2
            Nt2 = Nt2 + 1
            ReDim GVal(Nt2).Values(1)
            GVal(Nt2).Values(1) = values2(j1) + shift
            GVal(Nt2).Gr = 2
            context.Groups(2).Mean(1) = context.Groups(2).Mean(1) + GVal(Nt2).Values(1)
            context.Groups(0).Mean(1) = context.Groups(0).Mean(1) + GVal(Nt2).Values(1)
        Next j1
        'Calculate The Mean Values
        For Ztr = 0 To context.GroupCount
            If context.Groups(Ztr).N > 0 Then
                For J2 = 1 To context.VarCount
                    context.Groups(Ztr).Mean(J2) = context.Groups(Ztr).Mean(J2) / context.Groups(Ztr).N
                Next J2
            End If
        Next Ztr
        'Calculate The Sum Squares Matrices
        Dim Xr() As Double
        ReDim Xr(context.VarCount)
        ' Deviations are taken from each observation's own group mean. Group 0 therefore gathers
        ' the pooled within-group sum of squares, not one about the grand mean.
        For FEnd1 = 1 To context.ObsCount
            If (FEnd1 Mod 200 = 0) Then
                AppHelpers.Tick()
            End If
            With GVal(FEnd1)
                For Group = 1 To context.VarCount
                    Xr(Group) = MathHelper.SafeAdd(.Values(Group), -context.Groups(.Gr).Mean(Group))
                Next Group
                For Group = 1 To context.VarCount
                    Temp = Xr(Group)
                    ' Only the upper triangle is built here; the loop after it mirrors it into the
                    ' lower triangle.
                    For VarIndex = Group To context.VarCount
                        Nt = Temp * Xr(VarIndex)
                        context.Groups(.Gr).Ss(Group, VarIndex) = context.Groups(.Gr).Ss(Group, VarIndex) + Nt
                        context.Groups(0).Ss(Group, VarIndex) = context.Groups(0).Ss(Group, VarIndex) + Nt
                    Next VarIndex
                Next Group
            End With
        Next FEnd1
        ' The pooled group divides by N minus the number of groups and each group divides by N-1.
        ' A group of one therefore gives 0/0 in Vc.
        For Ztr = 0 To context.GroupCount
            If Ztr = 0 Then
                Temp = context.Groups(0).N - context.GroupCount
            Else
                Temp = context.Groups(Ztr).N - 1
            End If
            For j1 = 1 To context.VarCount
                For i1 = j1 To context.VarCount
                    context.Groups(Ztr).Vc(j1, i1) = context.Groups(Ztr).Ss(j1, i1) / Temp
                    context.Groups(Ztr).Vc(i1, j1) = context.Groups(Ztr).Vc(j1, i1)
                    context.Groups(Ztr).Ss(i1, j1) = context.Groups(Ztr).Ss(j1, i1)
                Next i1
            Next j1
        Next Ztr
        AppHelpers.Tick()
        ' These run in this order on the filled Groups, each taking Results and the permutation
        ' step also taking the observation list.
        RunTester.ComputeTwoSampleT2(context.VarCount, context.Groups, context.Results)
        RunTester.ComputeNeighbourDifferenceT2(context.VarCount, context.Groups, context.Results)
        RunTester.ComputeProbabilities(context.VarCount, context.Groups, context.Results, context.Options)
        RunTester.ComputePermutationProbability(context, GVal, panel)
    End Sub

    ''' <summary>
    ''' Both texts start as DBNull. Status is 1 when prob is Empty, Null or the -1.7E+308 sentinel,
    ''' 2 when prob is below alpha and 3 otherwise. With alpha 0.05, prob 0.01 gives 2 and prob 0.2
    ''' gives 3. The value argument never affects status.
    ''' </summary>
    Public Sub ClassifyValues(ByRef value As Object, ByRef prob As Object, ByRef valueText As Object, ByRef probText As Object, ByRef alpha As Double, ByRef status As Integer)
        valueText = DBNull.Value
        probText = DBNull.Value
        ' VarType above 1 excludes Empty (0) and Null (1).
        If VarType(value) > 1 Then
            valueText = FormatHelpers.FormatNumber(value, StringTable2.GetText(804723))
        End If
        If VarType(prob) > 1 Then
            probText = FormatHelpers.FormatNumber(prob, StringTable2.GetText(802534))
            If prob = -1.7E+308 Then
                status = 1
            ElseIf prob < alpha Then
                status = 2
            Else
                status = 3
            End If
        Else
            status = 1
        End If
    End Sub

    ''' <summary>
    ''' Same rules as ClassifyValues, but the caller supplies both format strings in place of the
    ''' string-table ones.
    ''' </summary>
    Public Sub ClassifyValuesWithLabels(ByRef value As Object, ByRef prob As Object, ByRef valueText As Object, ByRef probText As Object, ByRef alpha As Double, ByRef status As Integer, ByVal valueFormat As String, ByVal probFormat As String)
        valueText = DBNull.Value
        probText = DBNull.Value
        If VarType(value) > 1 Then
            valueText = FormatHelpers.FormatNumber(value, valueFormat)
        End If
        If VarType(prob) > 1 Then
            probText = FormatHelpers.FormatNumber(prob, probFormat)
            If prob = -1.7E+308 Then
                status = 1
            ElseIf prob < alpha Then
                status = 2
            Else
                status = 3
            End If
        Else
            status = 1
        End If
    End Sub
	
    ''' <summary>
    ''' Both limits are preset to the mean, so returning early for N below 2 or a non-positive sum
    ''' of squares leaves a zero-width interval. StdDev, SE and TAlpha then keep their earlier
    ''' values.
    ''' </summary>
    Public Sub ComputeMeanStatistics(ByRef stats As TestResultTypes.MeanType)

        stats.LCL = stats.Mean
        stats.UCL = stats.Mean
        If stats.N < 2 Then
            Exit Sub
        End If
        If stats.SumSquares <= 0 Then
            Exit Sub
        End If
        ' For N 10 and SumSquares 90, the variance is 10, StdDev is about 3.162 and SE is
        ' sqrt(10/10) = 1. The limits are then Mean plus or minus TAlpha.
        stats.StdDev = Sqrt(stats.SumSquares / (stats.N - 1))
        stats.SE = Sqrt(stats.SumSquares / (stats.N - 1) / stats.N)
        Dim N As Double
        N = stats.N - 1
        ' Degrees of freedom above 500 are capped at 500 before the inverse t lookup.
        If N > 500 Then
            N = 500
        End If
        ' Abs makes TAlpha positive whatever sign the quantile for Alpha/2 carries.
        stats.TAlpha = Abs(MathHelper2.InverseT(stats.Alpha / 2, N))
        stats.LCL = stats.Mean - stats.TAlpha * stats.SE
        stats.UCL = stats.Mean + stats.TAlpha * stats.SE
    End Sub
	
    ''' <summary>
    ''' data(group, item) and counts(group) are 1-based. Slot 0 of each work array holds the totals
    ''' over all groups. DF counts values, so below DF-1 is each group's degrees of freedom. Faccept
    ''' is 3 when FProb is below Alpha and 2 otherwise.
    ''' </summary>
    Public Sub RunBartlettTest(ByRef groupCount As Integer, ByRef data(,) As Double, ByRef counts() As Integer, ByRef result As TestResultTypes.EqualVarianceType)

        Dim J As Integer
        Dim NK As Double
        Dim C, s2pooled(), Si2(), DF(), N(), Temp(), Tmp As Double
        Dim Sur1, Sur2, Sur3 As Double
        Dim Ln, Term1 As Double
        Dim j1 As Integer
        Dim DFSP As Double
        DFSP = groupCount
        ReDim s2pooled(groupCount)
        ReDim Temp(groupCount)
        ReDim Si2(groupCount)
        ReDim DF(groupCount)
        ReDim N(groupCount)
        ReDim s2pooled(groupCount)
        ReDim N(groupCount)
        For j1 = 0 To groupCount
            Temp(j1) = 0
            Si2(j1) = 0
            DF(j1) = 0
        Next j1
        Sur1 = 0
        For j1 = 1 To groupCount
            N(j1) = counts(j1)
            N(0) = N(0) + N(j1)
            For J = 1 To N(j1)
                Temp(j1) = Temp(j1) + data(j1, J)
                DF(j1) = DF(j1) + 1
            Next J
            DF(0) = DF(0) + DF(j1)
            ' Sur1 sums 1/(n-1) over groups with at least two values. For sizes 3 and 4 it is 1/2
            ' + 1/3 = 0.833.
            If DF(j1) > 1 Then
                Sur1 = Sur1 + 1 / (DF(j1) - 1)
            End If
        Next j1
        For j1 = 1 To groupCount
            If DF(j1) > 0 Then
                ' Despite the name, this holds the group mean that the squared deviations below
                ' are taken about.
                s2pooled(j1) = Temp(j1) / DF(j1)
            Else
                s2pooled(j1) = 0
            End If
        Next j1
        For j1 = 1 To groupCount
            For J = 1 To N(j1)
                NK = data(j1, J) - s2pooled(j1)
                Si2(j1) = Si2(j1) + NK * NK
            Next J
            Si2(0) = Si2(0) + Si2(j1)
        Next j1
        Sur2 = 0
        ' Groups with fewer than two values, or zero variance, add nothing to the sum of
        ' (n-1)·ln(variance).
        For j1 = 1 To groupCount
            If DF(j1) > 1 Then
                Tmp = Si2(j1) / (DF(j1) - 1)
                If Tmp > 0 Then
                    Ln = Log(Tmp)
                    Sur2 = Sur2 + (DF(j1) - 1) * Ln
                End If
            End If
        Next j1
        s2pooled(0) = 0
        Term1 = 0
        Sur3 = DF(0) - DFSP
        ' The pooled variance is the total within sum of squares over N-k. When N-k is below 1,
        ' its log term is zero and the statistic becomes -Sur2.
        If Sur3 >= 1 Then
            s2pooled(0) = Si2(0) / Sur3
            Term1 = Log(s2pooled(0))
        Else
            s2pooled(0) = 0
            Term1 = 0
        End If
        Sur3 = (DF(0) - DFSP) * Term1 - Sur2
        ' Correction factor: for sizes 3 and 4, N-k is 5, so C = 1 + (0.833 - 0.2)/3 ≈ 1.211.
        C = 1 + 1 / (3 * (DFSP - 1)) * (Sur1 - 1 / (DF(0) - DFSP))
        If C <> 0 Then
            result.FRatio = Sur3 / C
            result.FProb = 1 - MathHelper2.Evaluate(result.FRatio, DFSP - 1)
            If result.FProb < result.Alpha Then
                result.Faccept = 3
            Else
                result.Faccept = 2
            End If
        Else
            result.FRatio = 0
            result.FProb = 1
            result.Faccept = 2
        End If
    End Sub
	
    ''' <summary>
    ''' Runs a one-way F test on absolute deviations from each group's mean, not on the raw values.
    ''' Faccept starts at 1 and stays 1 on any early exit or when no F can be formed.
    ''' </summary>
    Public Sub RunOneWayAnova(ByRef groupCount As Integer, ByRef data(,) As Double, ByRef counts() As Integer, ByRef result As TestResultTypes.EqualVarianceType)

        Dim N1 As Integer
        Dim J, k As Integer
        Dim Ah As Double
        Dim DF As Double
        Dim MScontrol As Double
        Dim Ns As Integer
        Dim WithinTot As Double
        Dim WVar() As Double
        ReDim WVar(groupCount)
        result.Faccept = 1
        ' counts(0) in the caller's array is overwritten with the total count.
        counts(0) = 0
        WVar(0) = 0
        For J = 1 To groupCount
            ' A group above MAX_GROUP_SIZE ends the routine at once, with the totals only partly
            ' summed.
            If counts(J) > ReportSettings.MAX_GROUP_SIZE Then
                Exit Sub
            ElseIf counts(J) > 0 Then
                counts(0) = counts(0) + counts(J)
                WVar(J) = 0
                For k = 1 To counts(J)
                    WVar(J) = WVar(J) + data(J, k)
                Next k
                WVar(0) = WVar(0) + WVar(J)
                WVar(J) = WVar(J) / counts(J)
            End If
        Next J
        If groupCount < 1 Or counts(0) <= 0 Then
            Exit Sub
        End If
        DF = counts(0)
        WVar(0) = WVar(0) / counts(0)
        Ns = counts(1)
        For J = 2 To groupCount
            If counts(J) > Ns Then
                Ns = counts(J)
            End If
        Next J
        ' It needs more observations than groups, or no within-group degrees of freedom remain.
        If groupCount >= DF Then
            Exit Sub
        End If
        Dim W(,) As Double
        ReDim W(groupCount, Ns)
        Dim Ga() As Double
        ReDim Ga(groupCount)
        For J = 1 To groupCount
            For k = 1 To counts(J)
                ' Ns, the largest group size, sizes W so every group's deviations fit in one row.
                W(J, k) = Abs(data(J, k) - WVar(J))
                Ga(J) = Ga(J) + W(J, k)
            Next k
        Next J
        Ah = 0
        For J = 1 To groupCount
            Ah = Ah + Ga(J)
            Ga(J) = Ga(J) / counts(J)
        Next J
        ' Ah becomes the mean absolute deviation over all observations, the grand mean for the
        ' between-group sum.
        Ah = Ah / DF
        MScontrol = 0
        N1 = 0
        DF = 0
        ' Every group holding values adds to N1 and DF, as it adds to MScontrol and to the
        ' within sum below. Example: sizes 4, 5 and 6 give N1 = 3 and DF =
        ' 15, so the F test uses 2 and 12 degrees of freedom.
        For J = 1 To groupCount
            If counts(J) > 0 Then
                N1 = N1 + 1
                DF = DF + counts(J)
            End If
            MScontrol = MScontrol + counts(J) * (Ga(J) - Ah) * (Ga(J) - Ah)
        Next J
        ' The between-group sum is divided by groupCount-1, while the F lookup below uses N1-1.
        MScontrol = MScontrol / (groupCount - 1)
        WithinTot = 0
        For J = 1 To groupCount
            For k = 1 To counts(J)
                WithinTot = WithinTot + (W(J, k) - Ga(J)) * (W(J, k) - Ga(J))
            Next k
        Next J
        If DF > N1 Then
            WithinTot = WithinTot / (DF - N1)
        End If
        ' No F is formed when the deviations are constant within each group. For groups {1,3} and
        ' {2,6}, the deviations are {1,1} and {2,2}, WithinTot is 0, and Faccept stays 1.
        If (WithinTot > 0 And N1 > 1) Then
            result.FRatio = MScontrol / WithinTot
            result.FProb = 1 - MathHelper2.FProbability(result.FRatio, N1 - 1, DF - N1)
            If result.FProb < result.Alpha Then
                result.Faccept = 3
            Else
                result.Faccept = 2
            End If
        End If
    End Sub
End Module
End Namespace
