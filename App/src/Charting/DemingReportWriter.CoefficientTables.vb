' Writes the per-group tables of a Deming regression report: a coefficient table header, a table
' of fitted values at each observed X, and a table of predictions at the X values in XPredVals.
' The two table writers follow one pattern. Each bails out when its row count exceeds
' ReportSettings.MaxRows, sets the layout style and section-title flag, and prints a header. It
' then writes one formatted row per point, printing the header again whenever the layout's
' CurrentCount passes MaxCount, and ends with a footnote built from the group's TValue_CI, the DF
' kind and DF. Rows are staged in the shared _rowValues field, which each writer resizes.
Namespace Charting

    Partial Friend NotInheritable Class DemingReportWriter

        ''' <summary>
        ''' Prints the centered title and three header rows of a seven-column table laid out on the
        ''' tab stops of _rulers(5); gr selects the grouping label, and the last subheader cell is
        ''' filled only when Reg_Type is Weighted, otherwise it is left blank.
        ''' </summary>
        Private Sub WriteCoefficientHeader(ByVal gr As Integer)

            Document.TitleRuler = _rulers(1)
            ReportPrinter.PrintReport(Document)
            ' The same ruler is applied before the title and again after it, so the title and the
            ' column rows share these tab stops.
            ReportPrinter.ApplyTabsToSelection(_rulers(5), Document)
            ReportPrinter.SetPosition(Document, 1, 1)

            '-----------------------------------------------------------------------------------
            'Print Centered Title Line
            Dim TitleStr As String = StringTable2.GetText(652676)
            Dim GroupStr As String
            ' A group suffix is only added with two or more grouping levels; with zero or one
            ' level GroupingLabels is never read and the title stands alone.
            If Me._regression.NumGroupingLevels <= 1 Then
                GroupStr = ""
            Else
                GroupStr = StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.FormatLabel(Me._regression.GroupingLabels(gr), False)
            End If
            ReportPrinter.WriteLabel(TitleStr & GroupStr, "", 0, Document)
            ReportPrinter.ApplyTabsToSelection(_rulers(5), Document)
            ' The header rows below are written from this position, and the method ends by setting
            ' the position back to 0, 0.
            ReportPrinter.SetPosition(Document, 1, 0)

            '---------------------------------------------------------------------------------------------------
            'Header Line Top
            ReportPrinter.WriteCell( _
                StringTable2.GetText(271949), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(887232), 0, _
                StringTable2.GetText(887232), 0, _
                StringTable2.GetText(403633), 0, _
                "", 0, _
                Document)

            '---------------------------------------------------------------------------------------------------
            'Header Line Bottom
            ReportPrinter.WriteCell( _
                StringTable2.GetText(271949), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(887800), 0, _
                StringTable2.GetText(887819), 0, _
                StringTable2.GetText(597151), 0, _
                "", 0, _
                Document)

            '---------------------------------------------------------------------------------------------------
            'Subheader Line
            ReportPrinter.WriteCell( _
                StringTable2.GetText(505454), 0, _
                StringTable2.GetText(413408), 0, _
                StringTable2.GetText(413411), 0, _
                StringTable2.GetText(887838), 0, _
                StringTable2.GetText(887857), 0, _
                StringTable2.GetText(887876), 0, _
                If(Me._regression.Reg_Type = DemingModel.RegressionKind.Weighted, StringTable2.GetText(526880), ""), 0, _
                Document)
            '==========================END OF TABLE HEADER=====================================

            ReportPrinter.SetPosition(Document, 0, 0)
        End Sub


        ''' <summary>
        ''' Writes the table of fitted values for every observation of group gr: row id, X,
        ''' predicted Y, its standard error and the lower and upper confidence limits, then a
        ''' footnote stating the t value and degrees of freedom used for the limits.
        ''' </summary>
        Private Sub WriteGroupPredictions(ByVal gr As Integer)
            Dim i As Integer
            With Me._regression.Group(gr)

                ' An oversized group prints nothing at all, with no header, rows or footnote; a
                ' group with N = 0 still gets a header and footnote.
                If .N > ReportSettings.MaxRows Then Exit Sub

                ' Both settings are made before the first header, so every header reprinted inside
                ' the loop sees them too.
                ReportSettings.LayoutSettings.ReportStyle = 10
                Document.FirstSectionTitle = 1                  'Use Section Specific Title Flag Option
                WritePredictionHeader(gr)

                ' ReDim to 6 gives indices 0 to 6 and clears earlier contents; index 0 stays
                ' unused so indices 1 to 6 line up with the six columns.
                ReDim _rowValues(6)
                For i = 1 To .N
                    ' Tested before each row, so a continued block always starts with a fresh
                    ' header and never with an orphan row.
                    If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                        WritePredictionHeader(gr)
                    End If

                    ' The row identifier goes in unformatted, while the five numeric columns each
                    ' use the number format matching their kind, with SD for the standard error.
                    _rowValues(1) = .Row(i)
                    _rowValues(2) = FormatHelpers.FormatNumber(.XData(i), Me._numberFormat.Mean)
                    _rowValues(3) = FormatHelpers.FormatNumber(.YPred_Data(i), Me._numberFormat.Predicted)
                    _rowValues(4) = FormatHelpers.FormatNumber(.YPredSE_Data(i), Me._numberFormat.SD)
                    _rowValues(5) = FormatHelpers.FormatNumber(.YPredLCL_Data(i), Me._numberFormat.Predicted)
                    _rowValues(6) = FormatHelpers.FormatNumber(.YPredUCL_Data(i), Me._numberFormat.Predicted)

                    ReportPrinter.WriteCell( _
                        _rowValues(1), 0, _
                        _rowValues(2), 0, _
                        _rowValues(3), 0, _
                        _rowValues(4), 0, _
                        _rowValues(5), 0, _
                        _rowValues(6), 0, _
                        Document)

                Next i

                ' The row block is committed before the footnote so the footnote is a separate
                ' piece of output.
                ReportPrinter.Commit(Document)

                ' All seven slots 0 to 6 are filled and joined in index order into one line, with
                ' text pieces between the t value, the DF kind text and the DF count.
                Dim S(6) As String

                S(0) = StringTable2.GetText(887054)

                S(1) = FormatHelpers.FormatNumber(.TValue_CI, _numberFormat.TS)
                S(2) = StringTable2.GetText(887167)

                ' The wording of the DF kind follows Deming_DF_Type: one text for Weighted and
                ' another for any other kind.
                If Me._regression.Deming_DF_Type = DemingModel.DfKind.Weighted Then
                    S(3) = StringTable2.GetText(886596)
                Else
                    S(3) = StringTable2.GetText(886589)
                End If


                S(4) = StringTable2.GetText(519221)
                ' DF is printed with CStr rather than a report number format.
                S(5) = CStr(.DF)
                S(6) = StringTable2.GetText(887182)

                ReportPrinter.WriteCell(S(0) & S(1) & S(2) & S(3) & S(4) & S(5) & S(6), 0, Document)
                ' The footnote is committed twice, once to close it and once more after it.
                ReportPrinter.Commit(Document)
                ReportPrinter.Commit(Document)

            End With
        End Sub


        ''' <summary>
        ''' Prints the title and three header rows plus a subheader for the six-column prediction
        ''' tables on the tab stops of _rulers(6). The confidence-limit headings embed the level as
        ''' CStr(100 * (1 - Alpha_CI)), so an Alpha_CI of 0.05 puts 95 between the label strings.
        ''' </summary>
        Private Sub WritePredictionHeader(ByVal gr As Integer)

            Document.TitleRuler = _rulers(1)
            ReportPrinter.PrintReport(Document)
            ReportPrinter.ApplyTabsToSelection(_rulers(6), Document)
            ReportPrinter.SetPosition(Document, 1, 1)

            '-----------------------------------------------------------------------------------
            'Print Centered Title Line
            Dim TitleStr As String = StringTable2.GetText(652695)
            Dim GroupStr As String
            ' Same grouping rule as the coefficient header: the label of group gr is appended only
            ' with more than one grouping level.
            If Me._regression.NumGroupingLevels <= 1 Then
                GroupStr = ""
            Else
                GroupStr = StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.FormatLabel(Me._regression.GroupingLabels(gr), False)
            End If
            ReportPrinter.WriteLabel(TitleStr & GroupStr, "", 0, Document)
            ReportPrinter.ApplyTabsToSelection(_rulers(6), Document)
            ReportPrinter.SetPosition(Document, 1, 0)

            '---------------------------------------------------------------------------------------------------
            'Header Line Top
            ReportPrinter.WriteCell( _
                StringTable2.GetText(271949), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(403633), 0, _
                StringTable2.GetText(887899), 0, _
                StringTable2.GetText(403633), 0, _
                StringTable2.GetText(403633), 0, _
                Document)

            '---------------------------------------------------------------------------------------------------
            'Header Line Bottom
            ReportPrinter.WriteCell( _
                StringTable2.GetText(271949), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(403633), 0, _
                StringTable2.GetText(530848), 0, _
                StringTable2.GetText(476727) & CStr(100.0 * (1.0 - Me._regression.Alpha_CI)) & StringTable2.GetText(29083), 0, _
                StringTable2.GetText(476798) & CStr(100.0 * (1.0 - Me._regression.Alpha_CI)) & StringTable2.GetText(29083), 0, _
                Document)

            '---------------------------------------------------------------------------------------------------
            'Header Line 3
            ReportPrinter.WriteCell( _
                StringTable2.GetText(271949), 0, _
                StringTable2.GetText(50052), 0, _
                StringTable2.GetText(597151), 0, _
                StringTable2.GetText(530890), 0, _
                StringTable2.GetText(759378), 0, _
                StringTable2.GetText(759378), 0, _
                Document)

            '---------------------------------------------------------------------------------------------------
            'Subheader Line
            ReportPrinter.WriteCell( _
                StringTable2.GetText(505454), 0, _
                StringTable2.GetText(413408), 0, _
                StringTable2.GetText(887876), 0, _
                StringTable2.GetText(887920), 0, _
                StringTable2.GetText(887941), 0, _
                StringTable2.GetText(887941), 0, _
                Document)

            '==========================END OF TABLE HEADER=====================================

            ReportPrinter.SetPosition(Document, 0, 0)
        End Sub


        ''' <summary>
        ''' Writes predictions for group gr at each X in the regression-wide XPredVals list: X,
        ''' predicted Y, standard error and both confidence limits, followed by the same t value and
        ''' DF footnote as the fitted-value table. Headers here come from WriteGroupHeader.
        ''' </summary>
        Private Sub WriteXPredictions(ByVal gr As Integer)
            Dim i As Integer
            With Me._regression.Group(gr)

                ' The limit is tested against NumXPredVals, which is the same for every group, so
                ' either all groups get this table or none do.
                If Me._regression.NumXPredVals > ReportSettings.MaxRows Then Exit Sub

                ReportSettings.LayoutSettings.ReportStyle = 10
                Document.FirstSectionTitle = 1                  'Use Section Specific Title Flag Option
                WriteGroupHeader(gr)

                ' Five columns, so index 0 is again unused and indices 1 to 5 are filled per row.
                ReDim _rowValues(5)
                For i = 1 To Me._regression.NumXPredVals
                    ' Headers are repeated mid-table by the same CurrentCount and MaxCount test as
                    ' the fitted-value table.
                    If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                        WriteGroupHeader(gr)
                    End If

                    ' The X column comes from the regression's shared list, while the prediction
                    ' columns come from the group's arrays at the same index i, so those arrays
                    ' must hold at least NumXPredVals entries.
                    _rowValues(1) = FormatHelpers.FormatNumber(Me._regression.XPredVals(i), Me._numberFormat.Mean)
                    _rowValues(2) = FormatHelpers.FormatNumber(.YPred_X(i), Me._numberFormat.Predicted)
                    _rowValues(3) = FormatHelpers.FormatNumber(.YPredSE_X(i), Me._numberFormat.SD)
                    _rowValues(4) = FormatHelpers.FormatNumber(.YPredLCL_X(i), Me._numberFormat.Predicted)
                    _rowValues(5) = FormatHelpers.FormatNumber(.YPredUCL_X(i), Me._numberFormat.Predicted)

                    ReportPrinter.WriteCell( _
                        _rowValues(1), 0, _
                        _rowValues(2), 0, _
                        _rowValues(3), 0, _
                        _rowValues(4), 0, _
                        _rowValues(5), 0, _
                        Document)

                Next i

                ' The rows are committed before the footnote is built, matching the order in the
                ' fitted-value table.
                ReportPrinter.Commit(Document)

                Dim S(6) As String

                S(0) = StringTable2.GetText(887054)

                S(1) = FormatHelpers.FormatNumber(.TValue_CI, _numberFormat.TS)
                S(2) = StringTable2.GetText(887167)

                ' Chooses between the same two DF texts as the fitted-value footnote, depending on
                ' Deming_DF_Type.
                If Me._regression.Deming_DF_Type = DemingModel.DfKind.Weighted Then
                    S(3) = StringTable2.GetText(886596)
                Else
                    S(3) = StringTable2.GetText(886589)
                End If


                S(4) = StringTable2.GetText(519221)
                S(5) = CStr(.DF)
                S(6) = StringTable2.GetText(887182)

                ' The seven pieces are joined into a single cell, then committed twice as in the
                ' fitted-value table.
                ReportPrinter.WriteCell(S(0) & S(1) & S(2) & S(3) & S(4) & S(5) & S(6), 0, Document)
                ReportPrinter.Commit(Document)
                ReportPrinter.Commit(Document)

            End With
        End Sub


    End Class
End Namespace
