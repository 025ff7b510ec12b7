' Writes a report's selected sections in ten fixed groups, each built from one block of option
' flags. For every group the method clears _options.pagestart and stores the group's flags in the
' shared _offsets field. It then derives _options.PR00 from them and calls
' Charting.ReportWriter3.FillResult once per nonzero flag, using a fixed number for that flag and
' passing the same _options, _bootOptions and _heReport each time. After a group's calls,
' Charting.ReportPrinter.EndPage runs only when pagestart reads 1. Group order and call order
' inside each group are fixed here, so the flag values decide only which calls happen, never their
' sequence.
Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014
#Region " Generated Code "

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its effects are the FillResult and EndPage calls
    ''' plus the values it leaves in _options.pagestart, _options.PR00 and _offsets. On return,
    ''' _offsets holds the last group's four flags.
    ''' </summary>
    Private Sub ComputeScores()

        ' Fixed base added to every group's PR00; changing it shifts PR00 for all ten groups at
        ' once.
        Dim headerLines As Integer = 8
        _options.pagestart = 0
        Dim lnumber As Integer
        ' New Integer(9) sets the upper bound to 9, giving ten elements, one per flag tested below
        ' and in the same order. Each later group replaces the field wholesale rather than
        ' appending, so DimLen here sees only this group's flags.
        _offsets = New Integer(9) {_options.PasteResults, _options.ResultsReport, _options.ReportOptions, _options.Labels_Tab, _options.Title, _options.SubTitle, _options.FirstFooter, _options.SecondFooter, _options.SpecialNotes_Tab, _options.PaperSizeDesc}
        ' Set before any FillResult call, so every line of the section gets the same value. For
        ' example, if DimLen returns 3, PR00 is 11.
        _options.PR00 = headerLines + DimLen(_offsets)
        ' Each flag is tested only against zero, so any nonzero value, negative included, triggers
        ' its call. When every flag in a group is zero, no FillResult call happens, pagestart
        ' stays at the 0 just set, and the group ends without EndPage.
        If _options.PasteResults <> 0 Then
            ' Numbers follow the flag order, not numeric order: with PasteResults and
            ' ReportOptions both nonzero, 76 is written before 70.
            lnumber = 76
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.ResultsReport <> 0 Then
            lnumber = 77
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.ReportOptions <> 0 Then
            lnumber = 70
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Labels_Tab <> 0 Then
            lnumber = 71
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Title <> 0 Then
            lnumber = 72
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.SubTitle <> 0 Then
            lnumber = 73
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.FirstFooter <> 0 Then
            lnumber = 74
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.SecondFooter <> 0 Then
            lnumber = 75
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.SpecialNotes_Tab <> 0 Then
            lnumber = 78
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.PaperSizeDesc <> 0 Then
            lnumber = 79
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        ' Between the reset to 0 and this test, the only calls are FillResult calls given
        ' _options, so a value of 1 here comes from that shared object; any other value, including
        ' 2 or -1, skips EndPage.
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        ' Resetting before each group keeps one group's page state from affecting the next.
        ' Without it, a 1 left by the group above would trigger EndPage below even if all three
        ' flags in this group are zero.
        _options.pagestart = 0
        ' New Integer(2) holds three elements. PR00 is recomputed from them before any of this
        ' group's calls, so these calls never see the previous group's PR00.
        _offsets = New Integer(2) {_options.ReportLanguageDec, _options.DecimalPointDec, _options.ApplyEditFormats}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.ReportLanguageDec <> 0 Then
            lnumber = 82
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.DecimalPointDec <> 0 Then
            lnumber = 83
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.ApplyEditFormats <> 0 Then
            lnumber = 84
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' Same pattern with three label flags, written as 87, 88 and 89 in that order.
        _offsets = New Integer(2) {_options.Labels_Var1_Title_Grp, _options.Labels_Var2_Title_Grp, _options.Labels_Subtitle_Grp}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.Labels_Var1_Title_Grp <> 0 Then
            lnumber = 87
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Labels_Var2_Title_Grp <> 0 Then
            lnumber = 88
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Labels_Subtitle_Grp <> 0 Then
            lnumber = 89
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' Three flags again; if only CIDisplay is nonzero, the group makes exactly one FillResult
        ' call, with 93, and EndPage depends on what that single call leaves in pagestart.
        _offsets = New Integer(2) {_options.ConditionsTitle, _options.CIDisplay, _options.PresentPValue}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.ConditionsTitle <> 0 Then
            lnumber = 92
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.CIDisplay <> 0 Then
            lnumber = 93
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.PresentPValue <> 0 Then
            lnumber = 94
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' New Integer(3) holds four elements; from here on, every group tests four flags, and PR00
        ' is 8 plus DimLen of those four.
        _offsets = New Integer(3) {_options.Summ_Label, _options.Summ_Pvalue, _options.Summ_Test, _options.Summ_Interpretation}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.Summ_Label <> 0 Then
            lnumber = 159
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Summ_Pvalue <> 0 Then
            lnumber = 160
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Summ_Test <> 0 Then
            lnumber = 161
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Summ_Interpretation <> 0 Then
            lnumber = 162
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' Numbers 175 to 178 are written in the order Instructions, Assumptions, Pvalue, Results,
        ' which matches the array order.
        _offsets = New Integer(3) {_options.Test_Instructions, _options.Test_Assumptions, _options.Test_Pvalue, _options.Test_Results}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.Test_Instructions <> 0 Then
            lnumber = 175
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Test_Assumptions <> 0 Then
            lnumber = 176
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Test_Pvalue <> 0 Then
            lnumber = 177
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Test_Results <> 0 Then
            lnumber = 178
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' This group's numbers, 127 to 130, are lower than those of the two groups before it.
        ' Report order is therefore set by this method's group order, not by the numbers, so
        ' moving a block here moves its output.
        _offsets = New Integer(3) {_options.CI_Instructions, _options.CI_Assumptions, _options.CI_Method, _options.CI_Results}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.CI_Instructions <> 0 Then
            lnumber = 127
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.CI_Assumptions <> 0 Then
            lnumber = 128
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.CI_Method <> 0 Then
            lnumber = 129
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.CI_Results <> 0 Then
            lnumber = 130
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' Four plot flags mapped to 143 to 146; each is independent, so any subset of the four may
        ' be written.
        _offsets = New Integer(3) {_options.Bargraph_Plot, _options.Pie_Plot, _options.Pareto_Plot, _options.Stackedbargraph_Plot}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.Bargraph_Plot <> 0 Then
            lnumber = 143
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Pie_Plot <> 0 Then
            lnumber = 144
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Pareto_Plot <> 0 Then
            lnumber = 145
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.Stackedbargraph_Plot <> 0 Then
            lnumber = 146
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' Flags mapped to 111 to 114; this group and the next are written after the plots at 143
        ' to 146 despite their lower numbers.
        _offsets = New Integer(3) {_options.MaxDiffprops_Plot, _options.DifferenceInprops_Plot, _options.IndividualProps_Plot, _options.StdErrOfDiff_Plot}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.MaxDiffprops_Plot <> 0 Then
            lnumber = 111
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.DifferenceInprops_Plot <> 0 Then
            lnumber = 112
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.IndividualProps_Plot <> 0 Then
            lnumber = 113
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.StdErrOfDiff_Plot <> 0 Then
            lnumber = 114
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

        _options.pagestart = 0
        ' Last group, mapped to 101 to 104, with the same reset, PR00 and per-flag pattern as the
        ' others.
        _offsets = New Integer(3) {_options.MaxDiffNCPV_Plot, _options.DiffNCPV_Plot, _options.EstdifferenceNCPV_Plot, _options.EstStdErrNCPV_Plot}
        _options.PR00 = headerLines + DimLen(_offsets)
        If _options.MaxDiffNCPV_Plot <> 0 Then
            lnumber = 101
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.DiffNCPV_Plot <> 0 Then
            lnumber = 102
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.EstdifferenceNCPV_Plot <> 0 Then
            lnumber = 103
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        If _options.EstStdErrNCPV_Plot <> 0 Then
            lnumber = 104
            Charting.ReportWriter3.FillResult(lnumber, _options, _bootOptions, _heReport)
        End If
        ' Final check; no reset follows, so pagestart keeps this group's value after the method
        ' returns.
        If _options.pagestart = 1 Then
            Charting.ReportPrinter.EndPage(_heReport)
        End If

    End Sub

#End Region

End Class
End Namespace
