' Turns a numeric option m into one row of a results report, from limit rows for means, change and
' slope to summary rows grouped by period, slab and their combinations. Each option runs a setup
' call, WriteDesignHeading or BuildStatusReport, and then a row writer: WriteLimitRow for means,
' WriteLimitRowByIndex with dat.HeartPValue for change and slope, and FormatRow for summaries.
' Some options then add notes through WriteMaxNNotes, WriteSecondaryMaxNNotes or
' WriteExactTestNotes. Values come from dat and, for options 10, 69 and 79, from the bootstrap
' record B. He goes to every call and is the only argument this method assigns.
Option Explicit On

Namespace Charting
    Partial Friend Module ReportWriter3

        ''' <summary>
        ''' Writes one report section chosen by m. Each option first prepares the section, with
        ''' WriteDesignHeading for limit rows and BuildStatusReport for summary rows, and then writes
        ''' its row, so the setup call has to stay ahead of the write. An m with no Case, such as 17
        ''' or 26, only sets FirstSectionTitle. He is ByRef, so that assignment reaches the caller.
        ''' </summary>
        Public Sub FillResult(ByRef m As Integer, ByRef dat As Statistics.AnalysisInput, ByRef B As Network.BootType, ByRef He As PlotData.HeType)

            ' Holds a limit row built from separate fields in cases 10, 66, 69, 72 and 79. Only
            ' one Case runs per call, so limitRow is filled at most once, and only case 10 assigns its
            ' SE.
            Dim limitRow As EquivalenceTests.ConLimType

            ' ID is set to 0 here and never reassigned in this method. Only one limit-row writer
            ' runs per call, so that writer always receives 0. The summary options never pass ID.
            Dim ID As Integer = 0
            ' This is assigned before the Select, so it already holds 1 when WriteDesignHeading or
            ' BuildStatusReport runs, since both receive He.
            He.FirstSectionTitle = 1

            ' Limit-row options call WriteDesignHeading with first argument 0 for means (1 to 10),
            ' 1 for change (61 to 69) and 2 for slope (70 to 79). Summary options pass the same 0,
            ' 1 or 2 as the first argument of BuildStatusReport and the third of FormatRow. The
            ' case labels are not contiguous, and a repeated label would never run, because the
            ' first matching Case wins.
            Select Case m

                'HEARTANALYSISMEAN
                Case 7
                    ' Every limit-row option passes the same three fields after its row value:
                    ' HeartMeanMSDBoot, HeartMeanMSDExact and HeartMeanMSDBootExact. That holds
                    ' here and in the change and slope groups, so only the title and the row value
                    ' vary between them.
                    WriteDesignHeading(0, 1, dat, B, He)
                    ' WriteLimitRow takes no p-value argument. The change and slope options use
                    ' WriteLimitRowByIndex, which adds dat.HeartPValue just before ID.
                    Call WriteLimitRow(StringTable2.GetText(668072), dat.HeartMeanMSD, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 6
                    ' Title 1088408 also heads summary options 12, 24 and 31, each of which pairs
                    ' it with a different FormatRow index (8, 6 and 7).
                    WriteDesignHeading(0, 1, dat, B, He)
                    Call WriteLimitRow(StringTable2.GetText(1088408), dat.HeartMeanHR, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 1
                    ' Option 1 is the only limit-row option whose WriteDesignHeading second
                    ' argument is 0. Every other means, change and slope option passes 1.
                    WriteDesignHeading(0, 0, dat, B, He)
                    Call WriteLimitRow(StringTable2.GetText(572474), dat.HeartMeanConv, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 2
                    WriteDesignHeading(0, 1, dat, B, He)
                    Call WriteLimitRow(StringTable2.GetText(1096276), dat.HeartMeanSigma, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 3
                    WriteDesignHeading(0, 1, dat, B, He)
                    Call WriteLimitRow(StringTable2.GetText(1096311), dat.HeartMeanW2, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 4
                    WriteDesignHeading(0, 1, dat, B, He)
                    Call WriteLimitRow(StringTable2.GetText(1096346), dat.HeartMeanO, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 5
                    WriteDesignHeading(0, 1, dat, B, He)
                    ' Title 668385 returns for change option 63 and for the third option of most
                    ' summary sets from option 115 onward.
                    Call WriteLimitRow(StringTable2.GetText(668385), dat.HeartMeanSlab, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                Case 8
                    WriteDesignHeading(0, 1, dat, B, He)

                    ' Options 8 and 9 read the CI member of a nested field instead of passing a
                    ' field directly. Each then adds a notes call, split the same way as change
                    ' options 67 and 68.
                    Call WriteLimitRow(StringTable2.GetText(668061), dat.HeartMean.CI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                    ' This runs after WriteLimitRow, so the notes are produced after the row
                    ' itself. Option 67 repeats this pairing for the change group.
                    Call WriteMaxNNotes(dat, He)

                Case 9
                    WriteDesignHeading(0, 1, dat, B, He)

                    Call WriteLimitRow(StringTable2.GetText(1096381), dat.HeartLogMeanO.CI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)

                    ' Option 9 pairs the HeartLogMeanO row with WriteSecondaryMaxNNotes rather
                    ' than WriteMaxNNotes. Option 68 does the same with HeartLogDifMeanO.
                    Call WriteSecondaryMaxNNotes(dat, He)

                Case 10
                    ' With B.Active = 0 this option writes nothing, not even the WriteDesignHeading
                    ' setup, because the Then branch is empty.
                    If B.Active = 0 Then
                    Else
                        ' The row comes straight from B.P2B.D with no transformation, and element
                        ' 1 of LCL and UCL supplies the limits. Options 69 and 79 read element 1
                        ' of the same arrays from other members of P2B and exponentiate them.
                        limitRow.Value = B.P2B.D.Value
                        limitRow.SE = B.P2B.D.S
                        limitRow.Lower = B.P2B.D.LCL(1)
                        limitRow.Upper = B.P2B.D.UCL(1)

                        ' WriteDesignHeading does not receive limitRow, so filling the limits
                        ' before or after the heading gives the same result. What matters is that
                        ' both steps come before WriteLimitRow.
                        WriteDesignHeading(0, 1, dat, B, He)
                        ' Title 668189 heads options 10, 69 and 79, the three rows built from B.
                        ' Each of them writes its row only when B.Active is nonzero.
                        Call WriteLimitRow(StringTable2.GetText(668189), limitRow, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, ID, He)
                    End If

                    'HEARTANALYSISCHANGE

                Case 61
                    ' Change options 61 to 69 all send dat.HeartPValue to WriteLimitRowByIndex, as
                    ' the slope options do, so only the title and the row value vary between them.
                    WriteDesignHeading(1, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(1096311), dat.HeartSlabDifW2, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 62
                    WriteDesignHeading(1, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(1096346), dat.HeartSlabDifO, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 63
                    WriteDesignHeading(1, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(668385), dat.HeartSlabDifSlab, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 64
                    WriteDesignHeading(1, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(670046), dat.HeartSlabDifCI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 65
                    WriteDesignHeading(1, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(1096414), dat.HeartLogSlabDifOCI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 66
                    WriteDesignHeading(1, 1, dat, B, He)
                    ' VB And evaluates both comparisons here. The limits are replaced only when
                    ' HeartStdDev.Value and HeartStdDev.Sig are both exactly 0. For example, Value
                    ' 0 with Sig 0.4 takes the Else branch and keeps DiMSDLCL and DiMSDUCL.
                    If dat.HeartStdDev.Value = 0 And dat.HeartStdDev.Sig = 0 Then
                        ' Both branches write DiMSD as the value, and only Lower and Upper differ.
                        ' Those limits take -1.7E+308, the same constant that option 69 writes to
                        ' all three fields.
                        limitRow.Value = dat.HeartStats.DiMSD
                        limitRow.Lower = -1.7E+308
                        limitRow.Upper = -1.7E+308
                    Else
                        limitRow.Value = dat.HeartStats.DiMSD
                        limitRow.Lower = dat.HeartStats.DiMSDLCL
                        limitRow.Upper = dat.HeartStats.DiMSDUCL
                    End If

                    ' This row carries the same bootstrap, exact and p-value fields as the other
                    ' change rows; only the limits come from limitRow.
                    Call WriteLimitRowByIndex(StringTable2.GetText(670122), limitRow, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 67
                    WriteDesignHeading(1, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(668061), dat.HeartDiffmean.CI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                    ' This uses the same notes call as option 8 and likewise places it after the
                    ' row.
                    Call WriteMaxNNotes(dat, He)
                Case 68

                    WriteDesignHeading(1, 1, dat, B, He)


                    Call WriteLimitRowByIndex(StringTable2.GetText(1096381), dat.HeartLogDifMeanO.CI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                    Call WriteSecondaryMaxNNotes(dat, He)

                Case 69

                    WriteDesignHeading(1, 1, dat, B, He)
                    ' Unlike option 10, this option writes the heading before B.Active is checked.
                    ' With B.Active = 0 it therefore leaves a heading with no row, and option 79
                    ' behaves the same way.
                    If B.Active = 0 Then
                    Else

                        ' Math.Exp is increasing, so this tests LCL(1) <= Value <= UCL(1) on the
                        ' raw values and then writes the exponentials. For example, Value 0 with
                        ' LCL(1) -0.1 and UCL(1) 0.2 gives about 1, 0.905 and 1.221. Value 0.3
                        ' with the same limits falls outside, and all three fields become
                        ' -1.7E+308. A NaN Value fails both comparisons and also takes the Else
                        ' branch.
                        If Math.Exp(B.P2B.r.Value) >= Math.Exp(B.P2B.r.LCL(1)) And Math.Exp(B.P2B.r.Value) <= Math.Exp(B.P2B.r.UCL(1)) Then
                            limitRow.Value = Math.Exp(B.P2B.r.Value)
                            limitRow.Lower = Math.Exp(B.P2B.r.LCL(1))
                            limitRow.Upper = Math.Exp(B.P2B.r.UCL(1))
                        Else
                            limitRow.Value = -1.7E+308
                            limitRow.Lower = -1.7E+308
                            limitRow.Upper = -1.7E+308
                        End If

                        ' This call follows both the in-range and out-of-range branches. An
                        ' out-of-range value therefore still produces a row, filled with
                        ' -1.7E+308.
                        Call WriteLimitRowByIndex(StringTable2.GetText(668189), limitRow, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                    End If

                    'HEARTANALYSISSLOPE

                Case 70
                    ' Slope options 70 to 79 mirror the change group: WriteDesignHeading gets
                    ' first argument 2, and the same writer receives the same p-value field.
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(1096311), dat.HeartSlabSlopeW2, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)
                Case 71
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(1096346), dat.HeartSlabSlopeO, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)
                Case 72
                    WriteDesignHeading(2, 1, dat, B, He)

                    ' Option 72 copies the three HeartStats fields unconditionally, with none of
                    ' the zero check that option 66 applies. Title 670950 appears only in this
                    ' option.
                    limitRow.Value = dat.HeartStats.SlopeMSD
                    limitRow.Lower = dat.HeartStats.SlopeMSDLCL
                    limitRow.Upper = dat.HeartStats.SlopeMSDUCL

                    Call WriteLimitRowByIndex(StringTable2.GetText(670950), limitRow, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 73
                    WriteDesignHeading(2, 1, dat, B, He)

                    ' For options 73 to 78 the row value is a member of dat.HeartStats rather than
                    ' a top-level field of dat.
                    Call WriteLimitRowByIndex(StringTable2.GetText(670985), dat.HeartStats.SlabSlopeSlab, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)
                Case 74
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(671008), dat.HeartStats.SlabSlopeCI, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)
                Case 75
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(668879), dat.HeartStats.SlabSlopeS, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)
                Case 76
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(572386), dat.HeartStats.SlabSlopeSig, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 77
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(671056), dat.HeartStats.SlabSlopeO2, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 78
                    WriteDesignHeading(2, 1, dat, B, He)

                    Call WriteLimitRowByIndex(StringTable2.GetText(670915), dat.HeartStats.SlabSlopeSW, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)

                Case 79
                    WriteDesignHeading(2, 1, dat, B, He)

                    If B.Active = 0 Then
                    Else

                        ' Unlike option 69, there is no range test here: each field is
                        ' exponentiated and written as it is. For example, O.Value 0.693 gives a
                        ' value of about 2.0.
                        limitRow.Value = Math.Exp(B.P2B.O.Value)
                        limitRow.Lower = Math.Exp(B.P2B.O.LCL(1))
                        limitRow.Upper = Math.Exp(B.P2B.O.UCL(1))

                        Call WriteLimitRowByIndex(StringTable2.GetText(668189), limitRow, dat.HeartMeanMSDBoot, dat.HeartMeanMSDExact, dat.HeartMeanMSDBootExact, dat.HeartPValue, ID, He)
                    End If


                    'HEARTPERIODMEANS

                Case 11
                    ' In the period, slab and slab-by-period blocks, the second BuildStatusReport
                    ' argument (2, 0 or 1) stays the same whichever first argument the option
                    ' uses. The blocks from option 147 on change it together with the first
                    ' argument.
                    BuildStatusReport(0, 2, dat, B, He)
                    ' A FormatRow index repeats only with a different third argument: 1 in options
                    ' 11 and 80, 21 in 22 and 81, 2 in 23 and 85, 22 in 29 and 86, 3 in 30 and 90,
                    ' and 23 in 36 and 91. As a result, no two options send the same pair.
                    Call FormatRow(StringTable2.GetText(668072), 1, 0, dat, He)

                Case 12
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1088408), 8, 0, dat, He)

                Case 13
                    BuildStatusReport(0, 2, dat, B, He)
                    ' The titles of options 13, 14, 16, 19, 20 and 21 appear nowhere else in this
                    ' method.
                    Call FormatRow(StringTable2.GetText(1096459), 4, 0, dat, He)

                Case 14
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096490), 5, 0, dat, He)

                Case 15
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668879), 13, 0, dat, He)

                Case 16
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668965), 9, 0, dat, He)

                Case 18
                    BuildStatusReport(0, 2, dat, B, He)
                    ' Options 18, 27 and 34 are the only ones with a negative index (-100, -101
                    ' and -102), and all three use title 668565. The number just before each of
                    ' them (17, 26 and 33) matches no Case.
                    Call FormatRow(StringTable2.GetText(668565), -100, 0, dat, He)

                Case 19
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096531), 18, 0, dat, He)

                Case 20
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096566), 16, 0, dat, He)

                Case 21
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096603), 17, 0, dat, He)

                Case 22
                    BuildStatusReport(0, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670210), 21, 0, dat, He)
                    ' WriteExactTestNotes follows FormatRow in every option whose title is 670210,
                    ' 1096663, 1096698 or 669392, and in no other. Options added with one of these
                    ' titles keep that pairing.
                    Call WriteExactTestNotes(dat, He)
                ' Options 80 and 81 reuse the titles and indexes of options 11 and 22, with first
                ' argument 1 in both calls, and option 81 keeps the exact-test notes.
                Case 80
                    BuildStatusReport(1, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668072), 1, 1, dat, He)
                Case 81
                    BuildStatusReport(1, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670210), 21, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                ' Each first-argument-2 set of the period, slab and slab-by-period blocks writes
                ' three rows, titled 1096634, 668879 and 668061. Their indexes cover 24 to 32,
                ' with each value used once.
                Case 82
                    BuildStatusReport(2, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096634), 24, 2, dat, He)

                Case 83
                    BuildStatusReport(2, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668879), 27, 2, dat, He)

                Case 84
                    BuildStatusReport(2, 2, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668061), 32, 2, dat, He)

                    'HEARTBYBIOSLABS

                Case 23
                    ' This block passes 0 as the second BuildStatusReport argument. It keeps the
                    ' 668072, 1088408, 668879, 668565 and 670210 titles of options 11 to 22 and
                    ' adds 670915, which option 35 and slope option 78 also use.
                    BuildStatusReport(0, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668072), 2, 0, dat, He)

                Case 24
                    BuildStatusReport(0, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1088408), 6, 0, dat, He)

                Case 25
                    BuildStatusReport(0, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668879), 14, 0, dat, He)

                Case 27
                    BuildStatusReport(0, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668565), -101, 0, dat, He)

                Case 28
                    BuildStatusReport(0, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670915), 20, 0, dat, He)

                Case 29
                    BuildStatusReport(0, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670210), 22, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                    'By slabs
                Case 85
                    ' Options 85 and 86 repeat options 23 and 29 with first argument 1, just as
                    ' options 80 and 81 repeat options 11 and 22.
                    BuildStatusReport(1, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668072), 2, 1, dat, He)

                Case 86
                    BuildStatusReport(1, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670210), 22, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 87
                    BuildStatusReport(2, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096634), 25, 2, dat, He)

                Case 88
                    BuildStatusReport(2, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668879), 28, 2, dat, He)

                Case 89
                    BuildStatusReport(2, 0, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668061), 31, 2, dat, He)

                    ' BIOSBYPERIODS
                Case 30
                    ' With second argument 1, options 30 to 36 match options 23 to 29 title for
                    ' title. They use indexes 3, 7, 15, -102, 19 and 23 in place of 2, 6, 14,
                    ' -101, 20 and 22.
                    BuildStatusReport(0, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668072), 3, 0, dat, He)

                Case 31
                    BuildStatusReport(0, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1088408), 7, 0, dat, He)

                Case 32
                    BuildStatusReport(0, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668879), 15, 0, dat, He)

                Case 34
                    BuildStatusReport(0, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668565), -102, 0, dat, He)

                Case 35
                    BuildStatusReport(0, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670915), 19, 0, dat, He)

                Case 36
                    BuildStatusReport(0, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670210), 23, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)


                    'Bio by periods
                Case 90
                    ' Options 90 and 91 repeat options 30 and 36 with first argument 1, and only
                    ' the second keeps the notes call.
                    BuildStatusReport(1, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668072), 3, 1, dat, He)
                Case 91
                    BuildStatusReport(1, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(670210), 23, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 92
                    BuildStatusReport(2, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096634), 26, 2, dat, He)

                Case 93
                    BuildStatusReport(2, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668879), 29, 2, dat, He)

                Case 94
                    BuildStatusReport(2, 1, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668061), 30, 2, dat, He)

                    'heart difmeans by biolog
                Case 147
                    ' From here on, each block changes its second BuildStatusReport argument with
                    ' the first. Options 147 to 162 pass 4, 6 and 8 for first arguments 0, 1 and
                    ' 2.
                    BuildStatusReport(0, 4, dat, B, He)
                    ' These sets open with titles 1096311, 1096346 and 668385, the titles of
                    ' change options 61 to 63. The first-argument-0 and first-argument-1 sets
                    ' close with the three note-bearing titles 1096663, 1096698 and 669392.
                    Call FormatRow(StringTable2.GetText(1096311), 137, 0, dat, He)

                Case 148
                    BuildStatusReport(0, 4, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 150, 0, dat, He)

                Case 149
                    BuildStatusReport(0, 4, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 156, 0, dat, He)

                Case 150
                    BuildStatusReport(0, 4, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 139, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 151
                    BuildStatusReport(0, 4, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 165, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 152
                    BuildStatusReport(0, 4, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 166, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                    'heart difmeans by biolog
                Case 153
                    BuildStatusReport(1, 6, dat, B, He)
                    ' Option 153 passes index 153, but option 154 passes 138. The index is a
                    ' separate literal in each option and is not derived from the option number.
                    Call FormatRow(StringTable2.GetText(1096311), 153, 1, dat, He)
                Case 154
                    BuildStatusReport(1, 6, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 138, 1, dat, He)
                Case 155
                    BuildStatusReport(1, 6, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 159, 1, dat, He)
                Case 156
                    BuildStatusReport(1, 6, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 167, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 157
                    BuildStatusReport(1, 6, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 140, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 158
                    BuildStatusReport(1, 6, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 168, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 159
                    ' With first argument 2 only four options exist, since the 668385 and 669392
                    ' titles have no option here. The same holds for every later first-argument-2
                    ' set.
                    BuildStatusReport(2, 8, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 183, 2, dat, He)
                Case 160
                    BuildStatusReport(2, 8, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 184, 2, dat, He)
                Case 161
                    BuildStatusReport(2, 8, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 193, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 162
                    BuildStatusReport(2, 8, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 194, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)


                    'heart difmeans by periods
                Case 163
                    ' This block uses second arguments 5, 7 and 9, one more than the block before
                    ' it. Its indexes 133, 151, 157, 135, 161 and 162 fall between those of
                    ' options 147 to 152.
                    BuildStatusReport(0, 5, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 133, 0, dat, He)

                Case 164
                    BuildStatusReport(0, 5, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 151, 0, dat, He)

                Case 165
                    BuildStatusReport(0, 5, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 157, 0, dat, He)

                Case 166
                    BuildStatusReport(0, 5, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 135, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 167
                    BuildStatusReport(0, 5, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 161, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 168
                    BuildStatusReport(0, 5, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 162, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                    'heart difmeans by periods
                Case 169
                    BuildStatusReport(1, 7, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 154, 1, dat, He)
                Case 170
                    BuildStatusReport(1, 7, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 134, 1, dat, He)
                Case 171
                    BuildStatusReport(1, 7, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 160, 1, dat, He)
                Case 172
                    BuildStatusReport(1, 7, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 163, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 173
                    BuildStatusReport(1, 7, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 136, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 174
                    BuildStatusReport(1, 7, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 164, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)


                    'heart difmeans by periods
                Case 175
                    ' Options 175 to 178 take second argument 9 and indexes 185, 186, 195 and 196,
                    ' next to the 183, 184, 193 and 194 of options 159 to 162.
                    BuildStatusReport(2, 9, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 185, 2, dat, He)
                Case 176
                    BuildStatusReport(2, 9, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 186, 2, dat, He)
                Case 177
                    BuildStatusReport(2, 9, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 195, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 178
                    BuildStatusReport(2, 9, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 196, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                    ' difference + slope in a period

                Case 115
                    ' Options 115 to 146 repeat the pattern of options 147 to 178, with second
                    ' arguments 10, 12 and 14 and then 11, 13 and 15 for first arguments 0, 1 and
                    ' 2.
                    BuildStatusReport(0, 10, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 37, 0, dat, He)
                Case 116
                    BuildStatusReport(0, 10, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 50, 0, dat, He)
                Case 117
                    BuildStatusReport(0, 10, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 56, 0, dat, He)

                Case 118
                    BuildStatusReport(0, 10, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 39, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 119
                    BuildStatusReport(0, 10, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 65, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 120
                    BuildStatusReport(0, 10, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 66, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 121
                    BuildStatusReport(1, 12, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 53, 1, dat, He)
                Case 122
                    BuildStatusReport(1, 12, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 38, 1, dat, He)
                Case 123
                    BuildStatusReport(1, 12, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 59, 1, dat, He)
                Case 124
                    BuildStatusReport(1, 12, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 67, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)
                Case 125
                    BuildStatusReport(1, 12, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 40, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 126
                    BuildStatusReport(1, 12, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 68, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 127
                    ' Indexes 83, 84, 93 and 94 here line up with 85, 86, 95 and 96 in options 143
                    ' to 146, which use the same four titles in the same order.
                    BuildStatusReport(2, 14, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 83, 2, dat, He)
                Case 128
                    BuildStatusReport(2, 14, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 84, 2, dat, He)

                Case 129
                    BuildStatusReport(2, 14, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 93, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 130
                    BuildStatusReport(2, 14, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 94, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 131
                    ' This block has second argument 11. Its indexes 33, 51, 57, 35, 61 and 62 sit
                    ' next to the 37, 50, 56, 39, 65 and 66 of options 115 to 120.
                    BuildStatusReport(0, 11, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 33, 0, dat, He)
                Case 132
                    BuildStatusReport(0, 11, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 51, 0, dat, He)
                Case 133
                    BuildStatusReport(0, 11, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 57, 0, dat, He)
                Case 134
                    BuildStatusReport(0, 11, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 35, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 135
                    BuildStatusReport(0, 11, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 61, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 136
                    BuildStatusReport(0, 11, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 62, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 137
                    BuildStatusReport(1, 13, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 54, 1, dat, He)
                Case 138
                    BuildStatusReport(1, 13, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 34, 1, dat, He)
                Case 139
                    BuildStatusReport(1, 13, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 60, 1, dat, He)
                Case 140
                    BuildStatusReport(1, 13, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 63, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 141
                    BuildStatusReport(1, 13, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 36, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 142
                    BuildStatusReport(1, 13, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 64, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 143
                    BuildStatusReport(2, 15, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 85, 2, dat, He)
                Case 144
                    BuildStatusReport(2, 15, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 86, 2, dat, He)
                Case 145
                    BuildStatusReport(2, 15, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 95, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 146
                    BuildStatusReport(2, 15, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 96, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 37
                    ' Options 37 to 42 and 105 to 114 take second arguments 16, 17 and 18, rising
                    ' by one step at a time, unlike the two-step sequences in the blocks above.
                    BuildStatusReport(0, 16, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 41, 0, dat, He)
                Case 38
                    BuildStatusReport(0, 16, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 49, 0, dat, He)
                Case 39
                    BuildStatusReport(0, 16, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 55, 0, dat, He)
                Case 40
                    BuildStatusReport(0, 16, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 43, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 41
                    BuildStatusReport(0, 16, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 69, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 42
                    BuildStatusReport(0, 16, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 70, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 105
                    BuildStatusReport(1, 17, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 52, 1, dat, He)
                Case 106
                    BuildStatusReport(1, 17, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 42, 1, dat, He)
                Case 107
                    BuildStatusReport(1, 17, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 58, 1, dat, He)
                Case 108
                    BuildStatusReport(1, 17, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 71, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 109
                    BuildStatusReport(1, 17, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 44, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 110
                    BuildStatusReport(1, 17, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 72, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 111
                    BuildStatusReport(2, 18, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 81, 2, dat, He)
                Case 112
                    BuildStatusReport(2, 18, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 82, 2, dat, He)
                Case 113
                    BuildStatusReport(2, 18, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 91, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 114
                    BuildStatusReport(2, 18, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 92, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)


                Case 55
                    ' The last sets use second arguments 19, 20 and 21. Between them, options 55
                    ' to 60, 95 to 100 and 101 to 104 carry indexes 45 to 48, 73 to 80 and 87 to
                    ' 90.
                    BuildStatusReport(0, 19, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 45, 0, dat, He)
                Case 56
                    BuildStatusReport(0, 19, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 73, 0, dat, He)
                Case 57
                    BuildStatusReport(0, 19, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 74, 0, dat, He)
                Case 58
                    BuildStatusReport(0, 19, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 47, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 59
                    BuildStatusReport(0, 19, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 75, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 60
                    BuildStatusReport(0, 19, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 76, 0, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 95
                    BuildStatusReport(1, 20, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 77, 1, dat, He)
                Case 96
                    BuildStatusReport(1, 20, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 46, 1, dat, He)
                Case 97
                    BuildStatusReport(1, 20, dat, B, He)
                    Call FormatRow(StringTable2.GetText(668385), 78, 1, dat, He)
                Case 98
                    BuildStatusReport(1, 20, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 79, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 99
                    BuildStatusReport(1, 20, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 48, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 100
                    BuildStatusReport(1, 20, dat, B, He)
                    Call FormatRow(StringTable2.GetText(669392), 80, 1, dat, He)
                    Call WriteExactTestNotes(dat, He)

                Case 101
                    BuildStatusReport(2, 21, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096311), 87, 2, dat, He)
                Case 102
                    BuildStatusReport(2, 21, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096346), 88, 2, dat, He)
                Case 103
                    BuildStatusReport(2, 21, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096663), 89, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

                ' Like every four-option first-argument-2 set from option 101 on, this set ends
                ' with title 1096698 followed by the exact-test notes.
                Case 104
                    BuildStatusReport(2, 21, dat, B, He)
                    Call FormatRow(StringTable2.GetText(1096698), 90, 2, dat, He)
                    Call WriteExactTestNotes(dat, He)

            End Select
        End Sub

    End Module
End Namespace
