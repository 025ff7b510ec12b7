' Computes bootstrap confidence limits for two samples. The two driver routines validate both
' sample sizes and resize the X arrays of M1, M2 and Diff to NB. For each replicate they draw
' fresh resample indices and pass them, with the shared PairedStatistic record, to
' ComputeGroupMeans. Each record then gets a point estimate and open bounds and goes to a limits
' routine; the drivers differ only in using BootstrapRegression.ComputeBootstrapLimits or this
' module's ComputeSummaryLimits. MergeSortedSamples stands apart, interleaving two ascending
' arrays and tagging each merged value with the sample it came from.
Imports BRAVATRO

Namespace Charting
Partial Module BootstrapLimits


    '---------------------------------------------------------------------------------------------------
    '| Procedure: ComputeTwoSampleLimits
    '| Purpose: This subroutine does the actual bootstrap computations
    Public Sub ComputeTwoSampleLimits(ByRef BootType As Network.PairedStatistic, ByRef PanelFrm As PanelFrm)
        '---------------------------------------------------------------------------------------------------

        Dim Total1 As Integer
        Dim Total2 As Integer
        Dim I2() As Integer
        Dim I3() As Integer
        Dim NB As Integer
        Dim K As Integer

        NB = BootType.Bootstrap.NB
        Total1 = CInt(BootType.Sample1.N)
        Total2 = CInt(BootType.Sample2.N)

        ' Either sample empty (or a negative count) leaves the record untouched: no arrays are
        ' resized and no limits are written.
        If (Total1 <= 0) Or _
           (Total2 <= 0) Then
            Exit Sub
        End If

        ' The X arrays get bounds 0..NB while replicates run 1..NB, matching the 1-based loops in
        ' ComputeSummaryLimits.
        ReDim BootType.Bootstrap.T2B.Diff.X(NB)
        ReDim BootType.Bootstrap.T2B.M1.X(NB)
        ReDim BootType.Bootstrap.T2B.M2.X(NB)
        ' The replicate counter is the record field Bootstrap.j rather than a local, so
        ' ComputeGroupMeans can see it through the BootType argument; after the loop it holds NB +
        ' 1.
        For BootType.Bootstrap.j = 1 To NB
            ' Both index sets are drawn once per replicate, before the Redos loop, so every
            ' repetition inside it sees the same I2 and I3.
            AppHelpers.ResampleIndices(Total1, I2)
            AppHelpers.ResampleIndices(Total2, I3)

            For K = 1 To BootType.Bootstrap.Redos
                ComputeGroupMeans(Total1, _
                                  Total2, _
                                  I2, _
                                  I3, _
                                  BootType)
            Next K

            ' A progress note is posted every 100 replicates, so NB = 1000 posts ten notes, the
            ' last at 1000.
            If (BootType.Bootstrap.j Mod 100) = 0 Then
                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(834732) + CStr(BootType.Bootstrap.j))
                AppHelpers.Tick()
            End If

        Next

        ' Math.Abs(-1.7E+308) is simply +1.7E+308, so Min and Max span nearly the whole Double
        ' range and the clamp applied to reflected limits rarely changes anything.
        BootType.Bootstrap.T2B.M1.Value = BootType.Sample1.Mean
        BootType.Bootstrap.T2B.M1.Min = -1.7E+308
        BootType.Bootstrap.T2B.M1.Max = Math.Abs(-1.7E+308)
        BootstrapRegression.ComputeBootstrapLimits(NB, _
                                          BootType.Bootstrap.NAlphas, _
                                          BootType.Bootstrap.Percentiles, _
                                          BootType.Bootstrap.CL_Type, _
                                          BootType.Bootstrap.Alpha, _
                                          BootType.Bootstrap.T2B.M1)
        BootType.Bootstrap.T2B.M2.Value = BootType.Sample2.Mean
        BootType.Bootstrap.T2B.M2.Min = -1.7E+308
        BootType.Bootstrap.T2B.M2.Max = Math.Abs(-1.7E+308)
        BootstrapRegression.ComputeBootstrapLimits(NB, _
                                          BootType.Bootstrap.NAlphas, _
                                          BootType.Bootstrap.Percentiles, _
                                          BootType.Bootstrap.CL_Type, _
                                          BootType.Bootstrap.Alpha, _
                                          BootType.Bootstrap.T2B.M2)
        BootType.Bootstrap.T2B.Diff.Min = -1.7E+308
        BootType.Bootstrap.T2B.Diff.Max = Math.Abs(-1.7E+308)
        ' Diff's point estimate is Sample1 minus Sample2, so its limits describe mean1 - mean2 in
        ' that order.
        BootType.Bootstrap.T2B.Diff.Value = BootType.Sample1.Mean - _
                                     BootType.Sample2.Mean
        BootstrapRegression.ComputeBootstrapLimits(NB, _
                                          BootType.Bootstrap.NAlphas, _
                                          BootType.Bootstrap.Percentiles, _
                                          BootType.Bootstrap.CL_Type, _
                                          BootType.Bootstrap.Alpha, _
                                          BootType.Bootstrap.T2B.Diff)

    End Sub


    '---------------------------------------------------------------------------------------------------
    '| Procedure: ComputeTwoSampleLimitsV2
    '| Purpose: This subroutine does the actual bootstrap computations
    Public Sub ComputeTwoSampleLimitsV2(ByRef BOOT2B As Network.PairedStatistic, _
                                       ByRef PanelFrm As PanelFrm)
        '---------------------------------------------------------------------------------------------------

        Dim Total1 As Integer
        Dim Total2 As Integer
        Dim I2() As Integer
        Dim I3() As Integer
        Dim NB As Integer
        Dim K As Integer

        NB = BOOT2B.Bootstrap.NB
        Total1 = CInt(BOOT2B.Sample1.N)
        Total2 = CInt(BOOT2B.Sample2.N)

        If (Total1 <= 0) Or _
           (Total2 <= 0) Then
            Exit Sub
        End If

        ' The setup and resampling are identical to ComputeTwoSampleLimits; only the limits
        ' routine called afterwards differs.
        ReDim BOOT2B.Bootstrap.T2B.Diff.X(NB)
        ReDim BOOT2B.Bootstrap.T2B.M1.X(NB)
        ReDim BOOT2B.Bootstrap.T2B.M2.X(NB)
        For BOOT2B.Bootstrap.j = 1 To NB
            AppHelpers.ResampleIndices(Total1, I2)
            AppHelpers.ResampleIndices(Total2, I3)

            For K = 1 To BOOT2B.Bootstrap.Redos
                ComputeGroupMeans(Total1, _
                                  Total2, _
                                  I2, _
                                  I3, _
                                  BOOT2B)
            Next K

            If (BOOT2B.Bootstrap.j Mod 100) = 0 Then
                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(834732) + CStr(BOOT2B.Bootstrap.j))
                AppHelpers.Tick()
            End If

        Next

        BOOT2B.Bootstrap.T2B.M1.Value = BOOT2B.Sample1.Mean
        BOOT2B.Bootstrap.T2B.M1.Min = -1.7E+308
        BOOT2B.Bootstrap.T2B.M1.Max = Math.Abs(-1.7E+308)
        ' Percentiles and Alpha land in the parameters ComputeSummaryLimits calls Alp and a, so
        ' Percentiles is passed through to ComputeQuantileDirect and Alpha supplies the alpha
        ' percentages.
        ComputeSummaryLimits(NB, _
                             BOOT2B.Bootstrap.NAlphas, _
                             BOOT2B.Bootstrap.Percentiles, _
                             BOOT2B.Bootstrap.CL_Type, _
                             BOOT2B.Bootstrap.Alpha, _
                             BOOT2B.Bootstrap.T2B.M1)
        BOOT2B.Bootstrap.T2B.M2.Value = BOOT2B.Sample2.Mean
        BOOT2B.Bootstrap.T2B.M2.Min = -1.7E+308
        BOOT2B.Bootstrap.T2B.M2.Max = Math.Abs(-1.7E+308)
        ComputeSummaryLimits(NB, _
                             BOOT2B.Bootstrap.NAlphas, _
                             BOOT2B.Bootstrap.Percentiles, _
                             BOOT2B.Bootstrap.CL_Type, _
                             BOOT2B.Bootstrap.Alpha, _
                             BOOT2B.Bootstrap.T2B.M2)
        BOOT2B.Bootstrap.T2B.Diff.Min = -1.7E+308
        BOOT2B.Bootstrap.T2B.Diff.Max = Math.Abs(-1.7E+308)
        BOOT2B.Bootstrap.T2B.Diff.Value = BOOT2B.Sample1.Mean - _
                                     BOOT2B.Sample2.Mean
        ComputeSummaryLimits(NB, _
                             BOOT2B.Bootstrap.NAlphas, _
                             BOOT2B.Bootstrap.Percentiles, _
                             BOOT2B.Bootstrap.CL_Type, _
                             BOOT2B.Bootstrap.Alpha, _
                             BOOT2B.Bootstrap.T2B.Diff)

    End Sub


    '----------------------------------------------------------------------------
    '| Procedure: MergeSortedSamples
    '| Purpose: This subroutine merges two unique sets of values.
    '---------------------------------------------------------------------------
    Public Sub MergeSortedSamples(ByVal Total1 As Integer, _
                                  ByVal A() As Double, _
                                  ByVal Total2 As Integer, _
                                  ByVal B() As Double, _
                                  ByRef Ntotal As Integer, _
                                  ByRef C() As Double, _
                                  ByRef Ic() As Integer)
        '----------------------------------------------------------------------------

        Dim P As Integer
        Dim Q As Integer
        Dim I As Integer

        ' C and Ic are rebuilt with room for every value, 1-based with slot 0 unused; A and B are
        ' read from slots 1..Total1 and 1..Total2 and must already be ascending.
        Ntotal = Total1 + _
                 Total2
        ReDim C(Ntotal)
        ReDim Ic(Ntotal)

        If Ntotal = 0 Then Exit Sub

        '  CHECK FOR ONE OR THE OTHER ARRAY BEING EMPTY
        If Total1 = 0 Then
            ' With A empty, B is copied straight across with every tag 2; the next block does the
            ' same for A with tag 1.
            For I = 1 To Total2
                C(I) = B(I)
                Ic(I) = 2
            Next I
            Exit Sub
        End If
        If Total2 = 0 Then
            For I = 1 To Total1
                C(I) = A(I)
                Ic(I) = 1
            Next I
            Exit Sub
        End If

        P = 1
        Q = 1
        ' P and Q point at the next unused entry of A and B; once one is exhausted, the first two
        ' branches drain the other.
        For I = 1 To Ntotal
            If P > Total1 Then
                C(I) = B(Q)
                Ic(I) = 2
                Q = Q + 1
            ElseIf Q > Total2 Then
                C(I) = A(P)
                Ic(I) = 1
                P = P + 1
            ElseIf A(P) < B(Q) Then
                C(I) = A(P)
                Ic(I) = 1
                P = P + 1
            ElseIf B(Q) < A(P) Then
                C(I) = B(Q)
                Ic(I) = 2
                Q = Q + 1
            Else
                C(I) = A(P)
                Ic(I) = 1
                P = P + 1
                I = I + 1
                C(I) = B(Q)
                Ic(I) = 2
                Q = Q + 1
            End If
        Next I

    End Sub


    '---------------------------------------------------------------------------------------------------
    '| Procedure: ComputeSummaryLimits
    '| Purpose: This subroutine computes the mean, standard deviation and confidence limits
    '|    of the bootstrap values.
    '---------------------------------------------------------------------------------------------------
    Public Sub ComputeSummaryLimits(ByRef Total As Integer, _
                                    ByRef NAlphas As Integer, _
                                    ByRef Alp As Integer, _
                                    ByRef CL_Type As Integer, _
                                    ByRef a() As Double, _
                                    ByRef BootDetailType As StatisticalRecords.BootDetailType)
        '---------------------------------------------------------------------------------------------------

        Dim Alpha As Double
        Dim I As Integer
        Dim AlphaInt As Integer
        Dim N As Double
        Dim Upper As Double
        Dim Lower As Double
        Dim Iu As Integer
        Dim Il As Integer
        Dim Mean As Double
        Dim Temp1 As Double
        Dim M2 As Double
        Dim X As Double
        Dim Delta As Double

        'COMPUTE THE MEAN.
        N = 0
        Mean = 0
        M2 = 0
        For I = 1 To Total
            X = BootDetailType.X(I)
            If I <= 1 Then
                N = 1
                Mean = X
            Else
                Temp1 = N
                N = N + 1
                X = X - Mean
                Delta = X / N
                Mean = Mean + Delta
                M2 = M2 + (Temp1 * Delta * X)
            End If
        Next I
        BootDetailType.Mean = Mean

        'COMPUTE THE VARIANCE AS 'M2/(n-1)'.
        If N >= 2 Then
            ' S is the sample standard deviation with divisor N - 1; with fewer than two values it
            ' is set to 0 instead.
            BootDetailType.S = System.Math.Sqrt(System.Math.Abs(M2 / (N - 1)))
        Else
            BootDetailType.S = 0
        End If

        '******************************************************************************************************
        '  SORT THE ARRAY.
        RankUtilities.SortValues2(Total, BootDetailType.X)
        '******************************************************************************************************
        AlphaInt = CInt(Total / 2)
        ' LCL and UCL hold one pair per entry of a, indexed 1..NAlphas. The quantiles below read X
        ' after the sort above, while Mean and S were taken before it.
        ReDim BootDetailType.LCL(NAlphas)
        ReDim BootDetailType.UCL(NAlphas)
        For I = 1 To NAlphas

            ' Entries of a are percentages, and an alpha above 0.5 is folded to its complement, so
            ' 5 and 95 both give Alpha = 0.05 and the same two-sided interval.
            Alpha = a(I) / 100

            If Alpha > 0.5 Then
                Alpha = 1 - Alpha
            End If

            ' When 2/N exceeds Alpha, there are too few values, and both limits get the sentinel
            ' -1.7E+308. With N = 20, 2/N = 0.1 > 0.05, so a 5% request is refused, while N = 1000
            ' gives 0.002 and proceeds. With Total = 0, N stays 0 and 2/N is Double infinity, so
            ' every entry gets the sentinel.
            If 2 / N > Alpha Then
                Il = 0
                Iu = 0
                BootDetailType.LCL(I) = -1.7E+308
                BootDetailType.UCL(I) = -1.7E+308
            Else
                ' The limits are taken at Alpha/2 and 1 - Alpha/2, which is 0.025 and 0.975 for
                ' Alpha = 0.05, with Alp passed through unchanged to ComputeQuantileDirect.
                Lower = Percentiles2.ComputeQuantileDirect(Alp, Alpha / 2, Total, BootDetailType.X)
                Upper = Percentiles2.ComputeQuantileDirect(Alp, 1 - Alpha / 2, Total, BootDetailType.X)

                ' CL_Type 0 keeps the percentile limits. Any other value reflects them about
                ' Value, the caller's point estimate rather than the bootstrap Mean computed
                ' above, then clamps each into Min..Max. For Value = 10, Lower = 8 and Upper = 13,
                ' this gives LCL = 7 and UCL = 12.
                If CL_Type = 0 Then
                    BootDetailType.LCL(I) = Lower
                    BootDetailType.UCL(I) = Upper
                Else
                    '          LOWER = Mean - (Upper - Mean)
                    BootDetailType.LCL(I) = 2 * BootDetailType.Value - Upper
                    If BootDetailType.LCL(I) < BootDetailType.Min Then
                        BootDetailType.LCL(I) = BootDetailType.Min
                    End If
                    If BootDetailType.LCL(I) > BootDetailType.Max Then
                        BootDetailType.LCL(I) = BootDetailType.Max
                    End If
                    '          UPPER = Mean - (Lower - Mean)
                    BootDetailType.UCL(I) = 2 * BootDetailType.Value - Lower
                    If BootDetailType.UCL(I) < BootDetailType.Min Then
                        BootDetailType.UCL(I) = BootDetailType.Min
                    End If
                    If BootDetailType.UCL(I) > BootDetailType.Max Then
                        BootDetailType.UCL(I) = BootDetailType.Max
                    End If
                End If
            End If

        Next I

    End Sub


End Module
End Namespace
