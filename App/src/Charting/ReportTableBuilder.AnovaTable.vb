' Builds a variance analysis table for the report and writes it through ReportPrinter: a title and
' section, an optional horizon line, two header rows, one row per item, then pooled, error and
' total rows and at most one note. WriteAnovaTable reads and overwrites many shared fields of the
' partial class, such as TotalSS, EffectSS, FRatio, PValue and FirstRank. Those fields are
' therefore left holding the values from the last row written. The error mean square, error
' degrees of freedom and sample count must already be set before it runs.
Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder

#Region "6170"

    Private Sub WriteAnovaTable()
        ' TotalSS starts at the residual sum of squares and gains each item's EffectSS in the
        ' loop, so the total row prints residual plus all effect sums of squares.
        TotalSS = ResidualSS
        ' Subtracts n times GrandMean squared from ResponseSumSquares. For example, 100 - 10*3*3 = 10.
        CorrectedTotalSS = ResponseSumSquares - (_sampleCount * GrandMean * GrandMean)
        SavedCorrectedTotal = CorrectedTotalSS
        HighlightIndex = 0
        PooledEffectSS = 0
        Tolerances.PageLayout.ColumnCount = ItemCount + 8
        ReportPrinter.PrintReport(Report)
        With Report
            ' The position is set to (1, 1) for the title and later reset to (0, 0) before the
            ' data rows.
            ReportPrinter.SetPosition(Report, 1, 1)
        End With
        Report.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_labels(6) + ReportSettings.ColumnLabels(LabelIndex), 0, Report)

        ReportPrinter.AddSection(1, 6, _sectionIndex, Sections)
        ReportPrinter.Commit(Report)

        ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)
        If Horizon > 0 Then
            ReportPrinter.WriteCell(ResourceStrings.GetString(910293) & ReportSettings.ColumnLabels(Horizon), 0, Report)
            ReportPrinter.Commit(Report)
        End If
        ReportPrinter.ApplyTabsToSelection(_rulers(3), Report)
        ' The two header rows each hold seven text cells, and each cell is followed by an
        ' alignment value of 0.
        ReportPrinter.WriteCell(ResourceStrings.GetString(529864), 0, ResourceStrings.GetString(529864), 0, "", 0, ResourceStrings.GetString(339307), 0, "", 0, ResourceStrings.GetString(529533), 0, ResourceStrings.GetString(910310), 0, Report)
        ReportPrinter.WriteCell(ResourceStrings.GetString(528569), 0, ResourceStrings.GetString(64941), 0, ResourceStrings.GetString(527415), 0, ResourceStrings.GetString(529570), 0, ResourceStrings.GetString(527570), 0, ResourceStrings.GetString(527484), 0, ResourceStrings.GetString(910337), 0, Report)

        With Report
            ReportPrinter.SetPosition(Report, 0, 0)
        End With
        For FirstRank = 1 To ItemCount
            ActiveFlag = 1
            ' Each effect's sum of squares is n/4 times its estimate squared. With n = 16 and
            ' estimate 2 this is 4 * 4 = 16, which is also its mean square because the numerator
            ' degree of freedom is 1.
            EffectSS = _sampleCount / 4 * EffectEstimates(FirstRank) * EffectEstimates(FirstRank)
            EffectMeanSquare = EffectSS
            TotalSS = TotalSS + EffectSS
            ' Items whose description contains the pooled marker text are also added to
            ' PooledEffectSS, which feeds the pooled row after the loop.
            If InStr(Descriptions2(FirstRank), ResourceStrings.GetString(714283)) > 0 Then PooledEffectSS = PooledEffectSS + EffectSS
            If ErrorMeanSquare > 0 Then
                FDenominator = ErrorMeanSquare
                NumeratorDf = 1
                DenominatorDf = ErrorDf
                ' With zero error degrees of freedom no F-ratio is computed, even when ErrorMeanSquare is
                ' positive.
                If DenominatorDf = 0 Then FDenominator = 0
                If FDenominator > 0 Then
                    ' With EffectMeanSquare 16 and ErrorMeanSquare 4, FRatio is 4, tested on 1 and
                    ' ErrorDf degrees of freedom.
                    FRatio = EffectMeanSquare / FDenominator
                    NumeratorDf = ActiveFlag
                    If FRatio > 0 Then
                        PValue = 1 - MathHelper2.FDistribution(FRatio, NumeratorDf, DenominatorDf)
                    Else
                        ' A non-positive F-ratio is given a p-value of 1 without calling
                        ' FDistribution.
                        PValue = 1
                    End If
                End If
            Else
                ' A non-positive error mean square sets both values to a large negative number, so
                ' the first label branch is taken whenever Tolerances.MinimumWeight exceeds it.
                FRatio = -1.7E+308
                PValue = -1.7E+308
            End If
            NormalizeItem()
            ' The label is chosen by FRatio against MinimumWeight first, and only then by PValue
            ' against Alpha.
            If (FRatio < Tolerances.MinimumWeight) Then
                GroupLabel = ResourceStrings.GetString(806892)
            Else
                If (PValue < Alpha) Then
                    GroupLabel = ResourceStrings.GetString(275725)
                Else
                    GroupLabel = ResourceStrings.GetString(275732)
                End If
            End If
            ReportPrinter.WriteCell(CStr(FirstRank), 0, Caption2, 0, ResourceStrings.GetString(28068), 0, FormatHelpers.FormatNumber(EffectMeanSquare, LeftLabel), Alignment, FormatHelpers.FormatNumber(FRatio, ResourceStrings.GetString(804256)), Alignment, FormatHelpers.FormatNumber(PValue, ResourceStrings.GetString(802534)), Alignment, GroupLabel, 0, Report)
        Next FirstRank
        If Level > 1 Then
            ' EffectSS is reused for the pooled mean square. For example, PooledEffectSS 30 with
            ' Level 4 gives 30 / 3 = 10 on 3 degrees of freedom.
            EffectSS = PooledEffectSS / (Level - 1)
            ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(714283), 0, CStr(Level - 1), 0, FormatHelpers.FormatNumber(EffectSS, LeftLabel), Alignment, Report)
        End If
        ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(267634), 0, CStr(ErrorDf), 0, FormatHelpers.FormatNumber(ErrorMeanSquare, LeftLabel), Alignment, Report)
        ' The total row uses n - 1 degrees of freedom, such as 15 for 16 samples.
        ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(505461), 0, CStr(_sampleCount - 1), 0, FormatHelpers.FormatNumber(TotalSS, LeftLabel), Alignment, Report)

        ReportPrinter.Commit(Report)
        ' At most one note is written, and EnteredErrorVariance takes precedence over DroppedCount.
        If EnteredErrorVariance > 0 Then
            ReportPrinter.WriteCell(ResourceStrings.GetString(910360), 0, Report)
            ReportPrinter.Commit(Report)
        ElseIf DroppedCount > 0 Then
            ReportPrinter.WriteCell(ResourceStrings.GetString(910487), 0, Report)
            ReportPrinter.Commit(Report)
        End If
    End Sub
#End Region

End Class
End Namespace
