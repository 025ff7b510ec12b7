Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder

    ''' <summary>
    ''' Writes the heading, the R row, then one row per model term. Uses the ErrorMeanSquare and
    ''' _sampleCount values that ComputeSection leaves behind.
    ''' </summary>
    Private Sub WriteReport()

        'Set counters:
        ReportSettings.LayoutSettings.ReportStyle = 12

        ReportPrinter.SetPosition(Report, 1, 1)

        'Set other values:
        Report.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_labels(5) & Factors(1).VarName, 0, Report)
        'Write row heading to sheet label
        ReportPrinter.AddSection(1, 5, _sectionIndex, Sections)
        'Write the previously defined line to the sheet
        ReportPrinter.Commit(Report)

        ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)
        ReportPrinter.SetPosition(Report, 0, 0)
        ReportPrinter.SetPosition(Report, 1, 1)
        ReportPrinter.ApplyTabsToSelection(_rulers(4), Report)

        ReportPrinter.WriteCell(StringTable2.GetText(529864), 0, StringTable2.GetText(529864), 0, "", 0, "", 0, StringTable2.GetText(756746), 0, StringTable2.GetText(127550), 0, Report)
        ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, StringTable2.GetText(64941), 0, StringTable2.GetText(910130), 0, StringTable2.GetText(910143), 0, StringTable2.GetText(713192), 0, StringTable2.GetText(267634), 0, Report)
        ReportPrinter.SetPosition(Report, 0, 0)

        ' The guard keeps a zero sample count from dividing by zero. For example, ErrorMeanSquare 8 and 2
        ' samples give a Scale of 2.
        If (_sampleCount > 0) Then
            Scale = Math.Sqrt(ErrorMeanSquare / _sampleCount)
        Else
            Scale = 0#
        End If
        ReportPrinter.WriteCell(StringTable2.GetText(5584), 0, StringTable2.GetText(910156), 0, "", 0, "", 0, FormatHelpers.FormatNumber(GrandMean, NumberFormat), Alignment, FormatHelpers.FormatNumber(Scale, NumberFormat), Alignment, Report)

        If (ErrorMeanSquare > 0) Then
            ' Every term row shares this one deviation. For example, ErrorMeanSquare 8 and 8 samples give
            ' sqrt(4*8/8) = 2.
            Scale = Math.Sqrt(4 * ErrorMeanSquare / _sampleCount)
        Else
            Scale = 0#
        End If

        For FirstRank = 1 To ItemCount
            NormalizeItem()

            ReportPrinter.WriteCell(CStr(FirstRank), 0, Caption2, 0, FormatHelpers.FormatNumber(MinusMeans(FirstRank), NumberFormat), Alignment, FormatHelpers.FormatNumber(PlusMeans(FirstRank), NumberFormat), Alignment, FormatHelpers.FormatNumber(EffectEstimates(FirstRank), NumberFormat), Alignment, FormatHelpers.FormatNumber(Scale, NumberFormat), Alignment, Report)
        Next
        'Generate the line below the bottom of the table:
        ReportPrinter.Commit(Report)

    End Sub

    Private Sub NormalizeItem()

        Caption2 = Descriptions2(FirstRank)
        Padding = InStr(Caption2, StringTable2.GetText(181242))
        ' The caption is cut only when the marker appears after the first character. A marker at
        ' position 1, or no marker, leaves it whole.
        If (Padding > 1) Then
            Caption2 = Left(Caption2, Padding - 1)
        End If
        ' check to see if this is a one letter variable
        If (Len(Caption2) = 1) Then
            ' This maps "A" to 1, "B" to 2, and so on. Other characters give values outside the
            ' range checked next.
            Alignment2 = Asc(Caption2) - 64        ' 65 = A
            If (Alignment2 > 0 And Alignment2 < ReportSettings.SortColumnIndex) Then
                Caption2 = Caption2 & StringTable2.GetText(49368) & ColumnFactors(Alignment2).VarName & StringTable2.GetText(36886)
            End If
        End If
        'note that FirstRank = current column(variable) being checked
        If (DroppedCount > 0) Then
            ' The loop stops at the first match, so a term listed twice is still marked only once.
            For Padding = 1 To DroppedCount
                If (OrderIndices(Padding) = FirstRank) Then
                    Caption2 = Caption2 & StringTable2.GetText(181313)
                    Exit For
                End If ' variable was omitted from the model
            Next
        End If

    End Sub

    Private Sub ComputeSection()
        'Check to see if any variables were removed from the model

        DroppedCount = 0
        ' An empty list means no terms were dropped, so DroppedCount stays 0.
        If (Len(ExportName) > 0) Then
            'Need to translate these items to model variables
            ExportName = UCase(ExportName)
            ' Several separator texts become one before the split, so each entry arrives as its
            ' own field.
            ExportName = FormatHelpers.ReplaceAllOccurrences(1, ExportName, StringTable2.GetText(181242), StringTable2.GetText(50052))
            ExportName = FormatHelpers.ReplaceAllOccurrences(1, ExportName, StringTable2.GetText(37146), StringTable2.GetText(50052))
            ExportName = FormatHelpers.ReplaceAllOccurrences(1, ExportName, StringTable2.GetText(76844), StringTable2.GetText(50052))
            ExportName = FormatHelpers.ReplaceAllOccurrences(1, ExportName, ValueModule.DefaultCode, StringTable2.GetText(50052))
            ReDim Names(1)
            ColorIndex = LineParser.SplitFields(ExportName, Names)
            ReDim OrderIndices(ItemCount + 5000) 'Keep track of which were removed
            DroppedCount = 0
            AppHelpers.Tick()
            For Padding = 1 To ColorIndex
                TermNumber = MathHelper.ParseIntegerPart(Names(Padding))
                ' An out-of-range entry stops here with a message in _errorMessage. The variance
                ' step below is then skipped.
                If (TermNumber < 1 Or TermNumber > ItemCount) Then
                    _errorMessage = StringTable2.GetText(910177) & Names(Padding) & StringTable2.GetText(910204)
                    Exit Sub
                Else
                    DroppedCount = DroppedCount + 1
                    OrderIndices(DroppedCount) = CInt(TermNumber)
                End If
            Next
        End If

        'calculate error degrees of freedom (uses knowledge of number parameters in Reduced model)
        DroppedTermsSS = 0#
        If (DroppedCount > 0) Then
            For FirstRank = 1 To DroppedCount
                ' Each term adds n/4 times its value squared. For example, 16 samples and a value
                ' of 0.5 add 1.
                DroppedTermsSS = DroppedTermsSS + _sampleCount / 4 * EffectEstimates(OrderIndices(FirstRank)) * EffectEstimates(OrderIndices(FirstRank))
            Next
        End If
        ' Error degrees of freedom are samples minus terms minus one. For example, 16 samples and
        ' 7 terms give 8.
        ErrorDf = _sampleCount - (ItemCount + 1)
        If (ErrorDf = 0) Then ErrorMeanSquare = 0#
        If (EnteredErrorVariance > 0) Then
            'use this variance instead of calculating it from the data
            ErrorMeanSquare = EnteredErrorVariance
            ' The degrees of freedom are taken as the absolute value of the stored cell, rounded
            ' by CInt.
            ErrorDf = CInt(Math.Abs(MathHelper.ReadDouble(PlotCells(131).Values(0))))
        Else
            If (DroppedCount > 0) Then
                ' This pools the dropped terms into the error. For example, (2*8 + 6) / (8 + 2) =
                ' 2.2.
                ErrorMeanSquare = ErrorMeanSquare * ErrorDf + DroppedTermsSS
                ErrorDf = ErrorDf + DroppedCount
                ErrorMeanSquare = ErrorMeanSquare / ErrorDf
            End If
        End If
    End Sub

End Class
End Namespace
