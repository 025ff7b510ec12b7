' Computes two-sample comparisons of means and writes bootstrap detail tables.
' ComputeTwoSampleTest fills one ByRef result record with four tests: a pooled-variance t test, a
' z test using caller-supplied deviations, an unequal-variance t test with fractional df, and an F
' test on the ratio of deviations. Each test runs only when its own size and zero-variance guards
' pass, so unmet guards leave those fields as the caller passed them. The two writers build the
' same table of at least five rows and differ only in the row-2 and row-3 labels.
Namespace Charting
Partial Module BootstrapLimits

    '---------------------------------------------------
    '       t-Tests for the Difference Between Two Means 
    '---------------------------------------------------
    Public Sub ComputeTwoSampleTest(ByRef DataSet1 As TestResultTypes.MeanType, ByRef DataSet2 As TestResultTypes.MeanType, ByRef OutputInfo As TestResultTypes.Ttest2TwoMeansType, ByRef TailType As Integer, ByRef Alpha As Double, ByRef Std1 As Double, ByRef Std2 As Double)

        Dim StdDev1Sq As Double, StdDev2Sq As Double, vart As Double
        Dim df1 As Double, df2 As Double

        ' Set before any exit so a skipped run reports 1; only the F test at the end changes it,
        ' to 2 or 3.
        OutputInfo.Faccept = 1

        '-----Must have at least one count in each data set -----
        If DataSet1.N < 1.0# Or DataSet2.N < 1.0# Then
            ' Leaves every other output field as the caller passed it, since OutputInfo is ByRef
            ' and nothing else has been written yet.
            Exit Sub
        End If

        '--------------------------------------------------
        '   Get Estimates for StdDev1 and StdDev2
        '--------------------------------------------------
        Call ComputeMeanStatistics(DataSet1)
        ' These calls come before any read of Mean, SumSquares or StdDev below, and because the
        ' records are ByRef their changes persist to the caller.
        Call ComputeMeanStatistics(DataSet2)

        '--------------------------------------------------
        '----- Calculate Mean Difference-----
        '----- assuming equal variance     -----
        '--------------------------------------------------

        OutputInfo.Equal.Diff = DataSet1.Mean - DataSet2.Mean
        ' The unequal-variance test reads Unequal.Diff, so it must be copied here even when that
        ' test is later skipped.
        OutputInfo.Unequal.Diff = OutputInfo.Equal.Diff

        '--------------------------------------------------
        '-----do the test assuming equal variances -----
        '--------------------------------------------------
        OutputInfo.Equal.df = DataSet1.N + DataSet2.N - 2
        ' With one observation in each set df is 0, and exiting here avoids dividing by it; the z,
        ' unequal and F sections are then skipped too.
        If OutputInfo.Equal.df < 1.0# Then
            Exit Sub
        End If
        ' Pooled variance is the combined SumSquares over df; Math.Abs keeps Sqrt off a negative.
        ' Example: SumSquares 8 and 12, N 5 and 7 give df 10, vart 2, StdDev about 1.414.
        vart = Math.Abs((DataSet1.SumSquares + DataSet2.SumSquares) / OutputInfo.Equal.df)
        OutputInfo.Equal.StdDev = Math.Sqrt(vart)


        ' Scales the pooled variance to the variance of the difference: 2 * (1/5 + 1/7) = 0.686,
        ' so SE is about 0.828.
        vart = vart * (1.0# / DataSet1.N + 1.0# / DataSet2.N)
        OutputInfo.Equal.SE = Math.Sqrt(vart)

        ' SE is zero when both sets have zero SumSquares; the t statistic, probabilities, limits
        ' and power then keep their incoming values.
        If OutputInfo.Equal.SE > 0.0# Then
            ' HypoValue is read but never set in this routine, so the caller supplies the
            ' hypothesised difference.
            OutputInfo.Equal.TValue = (OutputInfo.Equal.Diff - OutputInfo.Equal.HypoValue) / OutputInfo.Equal.SE

            ' tprob is used as a lower-tail probability: doubling it at -|t| gives the two-sided
            ' value, and the upper tail is its complement.
            OutputInfo.Equal.TprobBoth = MathHelper2.tprob(-Math.Abs(OutputInfo.Equal.TValue), OutputInfo.Equal.df) * 2.0#
            OutputInfo.Equal.TprobLower = MathHelper2.tprob(OutputInfo.Equal.TValue, OutputInfo.Equal.df)
            OutputInfo.Equal.TprobUpper = 1.0# - OutputInfo.Equal.TprobLower

            ' Type 0 splits Alpha between two tails; type 1 and any other value use the full
            ' Alpha. Example Alpha 0.05: type 0 looks up tinv(0.025), the others tinv(0.05).
            ' Math.Abs makes the critical value positive, so limits are always Diff plus and minus
            ' TAlpha * SE.
            Select Case TailType
                Case 0
                    OutputInfo.Equal.TAlpha = Math.Abs(MathHelper2.tinv(Alpha / 2.0#, OutputInfo.Equal.df))
                    OutputInfo.Equal.UCL = OutputInfo.Equal.Diff + OutputInfo.Equal.TAlpha * OutputInfo.Equal.SE
                    OutputInfo.Equal.LCL = OutputInfo.Equal.Diff - OutputInfo.Equal.TAlpha * OutputInfo.Equal.SE
                Case 1
                    OutputInfo.Equal.TAlpha = Math.Abs(MathHelper2.tinv(Alpha, OutputInfo.Equal.df))
                    OutputInfo.Equal.UCL = OutputInfo.Equal.Diff + OutputInfo.Equal.TAlpha * OutputInfo.Equal.SE
                    OutputInfo.Equal.LCL = OutputInfo.Equal.Diff - OutputInfo.Equal.TAlpha * OutputInfo.Equal.SE
                Case Else
                    OutputInfo.Equal.TAlpha = Math.Abs(MathHelper2.tinv(Alpha, OutputInfo.Equal.df))
                    OutputInfo.Equal.UCL = OutputInfo.Equal.Diff + OutputInfo.Equal.TAlpha * OutputInfo.Equal.SE
                    OutputInfo.Equal.LCL = OutputInfo.Equal.Diff - OutputInfo.Equal.TAlpha * OutputInfo.Equal.SE
            End Select

            ' Power is always evaluated at fixed 0.05 and 0.01 regardless of Alpha; the first
            ' argument 0, 1, 2 fills Both, Lower and Upper in that order.
            OutputInfo.Equal.Power05.Both = MathHelper2.Equal2Pow(0, OutputInfo.Equal.TValue, OutputInfo.Equal.df, 0.05)
            OutputInfo.Equal.Power05.Lower = MathHelper2.Equal2Pow(1, OutputInfo.Equal.TValue, OutputInfo.Equal.df, 0.05)
            OutputInfo.Equal.Power05.Upper = MathHelper2.Equal2Pow(2, OutputInfo.Equal.TValue, OutputInfo.Equal.df, 0.05)
            OutputInfo.Equal.Power01.Both = MathHelper2.Equal2Pow(0, OutputInfo.Equal.TValue, OutputInfo.Equal.df, 0.01)
            OutputInfo.Equal.Power01.Lower = MathHelper2.Equal2Pow(1, OutputInfo.Equal.TValue, OutputInfo.Equal.df, 0.01)
            OutputInfo.Equal.Power01.Upper = MathHelper2.Equal2Pow(2, OutputInfo.Equal.TValue, OutputInfo.Equal.df, 0.01)
        End If
        '-----Compute a Z-Value Assuming Known Population Values -----
        If DataSet1.N > 1.0# And DataSet2.N > 1.0# And Std1 > 0.0# And Std2 > 0.0# Then
            ' Runs only when each set has more than one count and both Std1 and Std2 are positive;
            ' Diff is recomputed the same way as Equal.Diff.
            OutputInfo.Z.Diff = DataSet1.Mean - DataSet2.Mean
            ' Uses the supplied deviations without pooling. Example: Std1 2 with N 4 and Std2 3
            ' with N 9 give 1 + 1 = 2, SE about 1.414.
            vart = Std1 * Std1 / DataSet1.N + Std2 * Std2 / DataSet2.N
            OutputInfo.Z.SE = Math.Sqrt(vart)

            If OutputInfo.Z.SE > 0.0# Then
                OutputInfo.Z.TValue = (OutputInfo.Z.Diff - OutputInfo.Z.HypoValue) / OutputInfo.Z.SE
                OutputInfo.Z.TprobBoth = MathHelper2.zprob(-Math.Abs(OutputInfo.Z.TValue)) * 2.0#
                OutputInfo.Z.TprobLower = MathHelper2.zprob(OutputInfo.Z.TValue)
                OutputInfo.Z.TprobUpper = 1.0# - OutputInfo.Z.TprobLower

                Select Case TailType
                    Case 0
                        ' Same tail rule as the t test, with the normal inverse in place of tinv
                        ' and no df.
                        OutputInfo.Z.TAlpha = Math.Abs(MathHelper2.InverseNormal(Alpha / 2.0#))
                        OutputInfo.Z.UCL = OutputInfo.Z.Diff + OutputInfo.Z.TAlpha * OutputInfo.Z.SE
                        OutputInfo.Z.LCL = OutputInfo.Z.Diff - OutputInfo.Z.TAlpha * OutputInfo.Z.SE

                    Case 1
                        OutputInfo.Z.TAlpha = Math.Abs(MathHelper2.InverseNormal(Alpha))
                        OutputInfo.Z.UCL = OutputInfo.Z.Diff + OutputInfo.Z.TAlpha * OutputInfo.Z.SE
                        OutputInfo.Z.LCL = OutputInfo.Z.Diff - OutputInfo.Z.TAlpha * OutputInfo.Z.SE
                    Case Else
                        OutputInfo.Z.TAlpha = Math.Abs(MathHelper2.InverseNormal(Alpha))
                        OutputInfo.Z.UCL = OutputInfo.Z.Diff + OutputInfo.Z.TAlpha * OutputInfo.Z.SE
                        OutputInfo.Z.LCL = OutputInfo.Z.Diff - OutputInfo.Z.TAlpha * OutputInfo.Z.SE
                End Select
            End If
        End If
        '--------------------------------------------------
        '-----do the test assuming unequal variances -----
        '--------------------------------------------------
        If DataSet1.N > 1.0# And DataSet2.N > 1.0# Then
            ' SumSquares / (N(N-1)) is the variance of each mean. Example: SumSquares 8, N 5 give
            ' 8/20 = 0.4; SumSquares 12, N 7 give 0.286; vart is 0.686.
            StdDev1Sq = DataSet1.SumSquares / (DataSet1.N * (DataSet1.N - 1.0#))
            StdDev2Sq = DataSet2.SumSquares / (DataSet2.N * (DataSet2.N - 1.0#))
            vart = StdDev1Sq + StdDev2Sq

            ' Unequal.StdDev combines the two per-set variances, which is distinct from the SE on
            ' the next line.
            OutputInfo.Unequal.StdDev = Math.Sqrt(Math.Abs(DataSet1.SumSquares / (DataSet1.N - 1.0#) + DataSet2.SumSquares / (DataSet2.N - 1.0#)))
            OutputInfo.Unequal.SE = Math.Sqrt(vart)
            ' Reuses the variables for the df denominator terms (v/N)^2/(N-1): 0.4^2/4 = 0.04 and
            ' 0.286^2/6 = 0.0136.
            StdDev1Sq = StdDev1Sq * StdDev1Sq / (DataSet1.N - 1.0#)
            StdDev2Sq = StdDev2Sq * StdDev2Sq / (DataSet2.N - 1.0#)
            ' Both sets with zero SumSquares would divide by zero in the df, so all
            ' unequal-variance results are skipped then.
            If StdDev1Sq + StdDev2Sq > 0.0# And OutputInfo.Unequal.SE > 0.0# Then
                ' From the example, 0.686^2 / 0.0536 gives df about 8.77; fractional df are passed
                ' straight to tprob, tinv and Equal2Pow.
                OutputInfo.Unequal.df = vart * vart / (StdDev1Sq + StdDev2Sq)
                OutputInfo.Unequal.TValue = (OutputInfo.Unequal.Diff - OutputInfo.Unequal.HypoValue) / OutputInfo.Unequal.SE
                OutputInfo.Unequal.TprobBoth = MathHelper2.tprob(-Math.Abs(OutputInfo.Unequal.TValue), OutputInfo.Unequal.df) * 2.0#
                OutputInfo.Unequal.TprobLower = MathHelper2.tprob(OutputInfo.Unequal.TValue, OutputInfo.Unequal.df)
                OutputInfo.Unequal.TprobUpper = 1.0# - OutputInfo.Unequal.TprobLower

                Select Case TailType
                    Case 0
                        OutputInfo.Unequal.TAlpha = Math.Abs(MathHelper2.tinv(Alpha / 2.0#, OutputInfo.Unequal.df))
                        OutputInfo.Unequal.UCL = OutputInfo.Unequal.Diff + OutputInfo.Unequal.TAlpha * OutputInfo.Unequal.SE
                        OutputInfo.Unequal.LCL = OutputInfo.Unequal.Diff - OutputInfo.Unequal.TAlpha * OutputInfo.Unequal.SE
                    Case 1
                        OutputInfo.Unequal.TAlpha = Math.Abs(MathHelper2.tinv(Alpha, OutputInfo.Unequal.df))
                        OutputInfo.Unequal.UCL = OutputInfo.Unequal.Diff + OutputInfo.Unequal.TAlpha * OutputInfo.Unequal.SE
                        OutputInfo.Unequal.LCL = OutputInfo.Unequal.Diff - OutputInfo.Unequal.TAlpha * OutputInfo.Unequal.SE
                    Case Else
                        OutputInfo.Unequal.TAlpha = Math.Abs(MathHelper2.tinv(Alpha, OutputInfo.Unequal.df))
                        OutputInfo.Unequal.UCL = OutputInfo.Unequal.Diff + OutputInfo.Unequal.TAlpha * OutputInfo.Unequal.SE
                        OutputInfo.Unequal.LCL = OutputInfo.Unequal.Diff - OutputInfo.Unequal.TAlpha * OutputInfo.Unequal.SE
                End Select
                OutputInfo.Unequal.Power05.Both = MathHelper2.Equal2Pow(0, OutputInfo.Unequal.TValue, OutputInfo.Unequal.df, 0.05)
                OutputInfo.Unequal.Power05.Lower = MathHelper2.Equal2Pow(1, OutputInfo.Unequal.TValue, OutputInfo.Unequal.df, 0.05)
                OutputInfo.Unequal.Power05.Upper = MathHelper2.Equal2Pow(2, OutputInfo.Unequal.TValue, OutputInfo.Unequal.df, 0.05)
                OutputInfo.Unequal.Power01.Both = MathHelper2.Equal2Pow(0, OutputInfo.Unequal.TValue, OutputInfo.Unequal.df, 0.01)
                OutputInfo.Unequal.Power01.Lower = MathHelper2.Equal2Pow(1, OutputInfo.Unequal.TValue, OutputInfo.Unequal.df, 0.01)
                OutputInfo.Unequal.Power01.Upper = MathHelper2.Equal2Pow(2, OutputInfo.Unequal.TValue, OutputInfo.Unequal.df, 0.01)
            End If
        End If
        '-----Run the variance Test -----
        If DataSet1.N > 1.0# And DataSet2.N > 1.0# Then
            ' Default orientation puts set 1 in the numerator; the swap below reverses both df
            ' when set 2 has the larger deviation.
            df1 = DataSet1.N - 1.0#
            df2 = DataSet2.N - 1.0#
            If DataSet1.StdDev > 0.0# And DataSet2.StdDev > 0.0# Then
                ' The larger deviation goes on top so the ratio is at least 1, which the two-sided
                ' probability below depends on.
                If DataSet1.StdDev < DataSet2.StdDev Then
                    OutputInfo.FRatio = DataSet2.StdDev / DataSet1.StdDev
                    df1 = DataSet2.N - 1.0#
                    df2 = DataSet1.N - 1.0#
                Else
                    OutputInfo.FRatio = DataSet1.StdDev / DataSet2.StdDev
                End If
            ElseIf DataSet1.StdDev = 0.0# And DataSet2.StdDev = 0.0# Then
                ' Two zero deviations give 1. Every other case without two positive deviations
                ' falls through to 99999.
                OutputInfo.FRatio = 1.0#
            Else
                OutputInfo.FRatio = 99999.0#
            End If
            ' Squares the deviation ratio into a variance ratio. Example: StdDev 3 and 2 give 1.5,
            ' then 2.25; 99999 becomes about 1e10.
            OutputInfo.FRatio = OutputInfo.FRatio * OutputInfo.FRatio

            ' fprob is used as a cumulative probability, so 2 - 2*fprob is the two-sided value; it
            ' exceeds 1 whenever fprob returns below 0.5, hence the cap.
            OutputInfo.FProb = 2.0# - 2.0# * MathHelper2.fprob(OutputInfo.FRatio, df1, df2)
            If OutputInfo.FProb > 1.0# Then
                OutputInfo.FProb = 1.0#
            End If
            ' Compares against the Equal.Alpha field, which this routine never sets, rather than
            ' the Alpha argument; 3 means below it, 2 means not.
            If OutputInfo.FProb < OutputInfo.Equal.Alpha Then
                OutputInfo.Faccept = 3
            Else
                OutputInfo.Faccept = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the column label, resets the position, then one row per statistic with optional
    ''' interval columns from Alpha, LCL and UCL.
    ''' </summary>
    Public Sub WriteBootDetailReport(ByRef ColLabel As String, ByRef ResultFormat As String, ByRef ResultFormatV As String, ByRef AType As StatisticalRecords.BootDetailType, ByRef NCI As Integer, ByRef Alpha() As Double, ByRef NDecL As Integer, ByRef OT As PlotData.HeType)
        Dim i As Integer, nc As Integer, DD() As Object, Diffs As Double

        'set up header row
        Call ReportPrinter.SetPosition(OT, 1, 1)
        Call ReportPrinter.WriteCell(ColLabel, 0, OT)
        Call ReportPrinter.SetPosition(OT, 0, 0)
        'fill rows of table
        If NCI > 5 Then
            ' Row count is the larger of NCI and 5, so all five statistics print even with fewer
            ' intervals, and extra intervals get rows with blank labels.
            nc = NCI
        Else
            nc = 5
        End If
        For i = 1 To nc
            ' Re-dimensioned each pass so no cell carries over; index 0 is unused, and unfilled
            ' cells stay Nothing.
            ReDim DD(5)
            Select Case i
                Case 1
                    DD(1) = ResourceStrings.GetString(977246)
                    DD(2) = FormatHelpers.FormatNumber(AType.Value, ResultFormatV)
                Case 2
                    DD(1) = ResourceStrings.GetString(977275)
                    DD(2) = FormatHelpers.FormatNumber(AType.Mean, ResultFormatV)
                Case 3
                    DD(1) = ResourceStrings.GetString(977304)
                    ' -1.7E+308 marks a missing value; if either input carries it, the sentinel is
                    ' passed on instead of a meaningless difference. Example: Value 10, Mean 10.4
                    ' give 0.4.
                    If AType.Value <> -1.7E+308 And AType.Mean <> -1.7E+308 Then
                        Diffs = AType.Mean - AType.Value
                    Else
                        Diffs = -1.7E+308
                    End If
                    DD(2) = FormatHelpers.FormatNumber(Diffs, ResultFormatV)
                Case 4
                    If AType.Value <> -1.7E+308 And AType.Mean <> -1.7E+308 Then
                        ' Equals 2*Value - Mean; with Value 10, Mean 10.4 this is 9.6.
                        Diffs = AType.Value - (AType.Mean - AType.Value)
                    Else
                        Diffs = -1.7E+308
                    End If
                    DD(1) = ResourceStrings.GetString(977333)
                    DD(2) = FormatHelpers.FormatNumber(Diffs, ResultFormatV)
                Case 5
                    DD(1) = ResourceStrings.GetString(472351)
                    DD(2) = FormatHelpers.FormatNumber(AType.S, ResultFormatV)
            End Select
            ' Alpha, LCL and UCL are read at indexes 1 to NCI, so each needs an upper bound of at
            ' least NCI.
            If i <= NCI Then
                ' The alpha is formatted with ResultFormat, while all statistics and limits use
                ' ResultFormatV.
                DD(3) = ResourceStrings.GetString(843703) & FormatHelpers.FormatNumber(Alpha(i), ResultFormat)
                DD(4) = FormatHelpers.FormatNumber(AType.LCL(i), ResultFormatV)
                DD(5) = FormatHelpers.FormatNumber(AType.UCL(i), ResultFormatV)
            End If
            ' The label cell gets 0 decimals and the four value cells NDecL.
            Call ReportPrinter.WriteCell(DD(1), 0, DD(2), NDecL, DD(3), NDecL, DD(4), NDecL, DD(5), NDecL, OT)
        Next
    End Sub

    ''' <summary>
    ''' Same layout and sentinel handling as WriteBootDetailReport; only the resource ids for the
    ''' row-2 and row-3 labels differ.
    ''' </summary>
    Public Sub WriteBootDetailTable(ByRef ColLabel As String, ByRef ResultFormat As String, ByRef ResultFormatV As String, ByRef AType As StatisticalRecords.BootDetailType, ByRef NCI As Integer, ByRef Alpha() As Double, ByRef NDecL As Integer, ByRef OT As PlotData.HeType)
        Dim i As Integer, nc As Integer, DD() As Object, Diffs As Double

        'set up header row
        Call ReportPrinter.SetPosition(OT, 1, 1)
        Call ReportPrinter.WriteCell(ColLabel, 0, OT)
        Call ReportPrinter.SetPosition(OT, 0, 0)
        'fill rows of table
        If NCI > 5 Then
            nc = NCI
        Else
            nc = 5
        End If
        For i = 1 To nc
            ReDim DD(5)
            Select Case i
                Case 1
                    DD(1) = ResourceStrings.GetString(977246)
                    DD(2) = FormatHelpers.FormatNumber(AType.Value, ResultFormatV)
                Case 2
                    ' Differs from the report version here and in the next row's label id; the
                    ' values written are the same.
                    DD(1) = ResourceStrings.GetString(1203911)
                    DD(2) = FormatHelpers.FormatNumber(AType.Mean, ResultFormatV)
                Case 3
                    DD(1) = ResourceStrings.GetString(1203962)
                    If AType.Value <> -1.7E+308 And AType.Mean <> -1.7E+308 Then
                        Diffs = AType.Mean - AType.Value
                    Else
                        Diffs = -1.7E+308
                    End If
                    DD(2) = FormatHelpers.FormatNumber(Diffs, ResultFormatV)
                Case 4
                    If AType.Value <> -1.7E+308 And AType.Mean <> -1.7E+308 Then
                        Diffs = AType.Value - (AType.Mean - AType.Value)
                    Else
                        Diffs = -1.7E+308
                    End If
                    DD(1) = ResourceStrings.GetString(977333)
                    DD(2) = FormatHelpers.FormatNumber(Diffs, ResultFormatV)
                Case 5
                    DD(1) = ResourceStrings.GetString(472351)
                    DD(2) = FormatHelpers.FormatNumber(AType.S, ResultFormatV)
            End Select
            If i <= NCI Then
                DD(3) = ResourceStrings.GetString(843703) & FormatHelpers.FormatNumber(Alpha(i), ResultFormat)
                DD(4) = FormatHelpers.FormatNumber(AType.LCL(i), ResultFormatV)
                DD(5) = FormatHelpers.FormatNumber(AType.UCL(i), ResultFormatV)
            End If
            Call ReportPrinter.WriteCell(DD(1), 0, DD(2), NDecL, DD(3), NDecL, DD(4), NDecL, DD(5), NDecL, OT)
        Next

    End Sub

End Module
End Namespace
