' Reads a two-by-two table of counts and the analysis settings from fixed cell rows, checks and
' adjusts them, then runs the statistics routines on the result. LoadInputs copies cell values
' into _options. ComputeProportions derives the working counts, applies the zero-cell adjustment,
' validates counts, Alpha and ES, allocates the hypothesis records, and switches off interval
' methods whose size limit is exceeded. UpdateOutputs then computes table statistics, tests,
' estimates and intervals for the methods still active. The three must run in that order, because
' each reads fields the one before it sets.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

    Private Sub LoadInputs()

        ' Each setting comes from a fixed row index, and the rows do not follow field order (row
        ' 214 feeds Y2, row 216 feeds X1). CInt rounds fractional values to the nearest integer,
        ' with halves going to even.
        _options.N1 = CInt(_cellRows(210).Values(0))
        _options.N2 = CInt(_cellRows(211).Values(0))
        _options.InputValues.X2 = CInt(_cellRows(212).Values(0))
        _options.InputValues.Y2 = CInt(_cellRows(214).Values(0))
        _options.InputValues.Y1 = CInt(_cellRows(215).Values(0))
        _options.InputValues.X1 = CInt(_cellRows(216).Values(0))
        _options.StartRow = CInt(_cellRows(398).Values(0))
        _options.SampleCol = CInt(_cellRows(399).Values(0))
        _options.VariableCol = CInt(_cellRows(400).Values(0))
        _options.SummaryVariable = CInt(_cellRows(401).Values(0))
        _options.SummaryStatistic = CInt(_cellRows(402).Values(0))
        _options.SummaryColumn = CInt(_cellRows(403).Values(0))
        _options.Labels = CInt(_cellRows(404).Values(0))
        _options.CreateOutput = CInt(_cellRows(405).Values(0))
        _options.HypSign = CInt(_cellRows(406).Values(0))
        _options.PooledOption = CInt(_cellRows(407).Values(0))

    End Sub

    Private Sub ComputeProportions()

        ' The working counts are copies, so InputValues keeps the raw counts that TableOfCounts
        ' receives below.
        _options.X1 = _options.InputValues.X1
        _options.X2 = _options.InputValues.X2
        _options.Y2 = _options.InputValues.Y2
        _options.Y1 = _options.InputValues.Y1

        'Zero-cell adjustment
        Select Case _options.ZeroAdjust
            ' Case 1 replaces only zero cells, while case 2 adds ZeroAdd to every cell. With
            ' ZeroAdd = 1 and X1 = 0, Y2 = 4, case 1 gives 1 and 4 and case 2 gives 1 and 5. Any
            ' other ZeroAdjust value leaves the counts unchanged.
            Case 1
                If _options.X1 = 0 Then
                    _options.X1 = _options.ZeroAdd
                End If
                If _options.Y2 = 0 Then
                    _options.Y2 = _options.ZeroAdd
                End If
                If _options.X2 = 0 Then
                    _options.X2 = _options.ZeroAdd
                End If
                If _options.Y1 = 0 Then
                    _options.Y1 = _options.ZeroAdd
                End If
            Case 2
                _options.X1 = _options.X1 + _options.ZeroAdd
                _options.Y2 = _options.Y2 + _options.ZeroAdd
                _options.X2 = _options.X2 + _options.ZeroAdd
                _options.Y1 = _options.Y1 + _options.ZeroAdd
        End Select

        ' The table record's cells: group 1 is X1, Y2 (Measure21, Measure22), group 2 X2, Y1.
        _options.Table.Measure21 = _options.X1
        _options.Table.Measure22 = _options.Y2
        _options.Table.Measure23 = _options.X2
        _options.Table.Measure24 = _options.Y1
        ' ReportWriter3.ComputeTableStatistics reads the same table as A1, A2 (group 1), B1, B2.
        _options.A1 = _options.X1
        _options.A2 = _options.Y2
        _options.B1 = _options.X2
        _options.B2 = _options.Y1
        ' These tables are built from the unadjusted InputValues, not the adjusted counts.
        _options.Pconf.T = TableOfCounts(_options.InputValues)
        _options.Pval.T = TableOfCounts(_options.InputValues)
        _options.Ptest.T = TableOfCounts(_options.InputValues)

        ' The check runs after adjustment. On failure the routine exits before Alpha, Hypotheses
        ' and the method flags are set.
        If _options.X1 < 0 Or _options.X2 < 0 Or _options.Y2 < 0 Or _options.Y1 < 0 Then
            _crossTab.FormError = StringTable2.GetText(756889)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' Group 1 is X1 + Y2 and group 2 is X2 + Y1, and each group needs at least one
        ' observation. For example, X1 = Y2 = 0 fails unless the zero adjustment has raised them.
        If _options.X1 + _options.Y2 < 1 Or _options.X2 + _options.Y1 < 1 Then
            _crossTab.FormError = StringTable2.GetText(1079936)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' Row 5 holds a confidence percentage, so 95 gives Alpha = 0.05. The bootstrap options
        ' store the complement, 0.95.
        _options.Alpha = 1 - MathHelper.ReadDouble(_cellRows(5).Values(0)) / 100
        _options.Options.Alpha = _options.Alpha

        _bootOptions.Alpha(1) = 1 - _options.Alpha

        ' The records of the hypothesis tests HypothesisTests.FillHypothesisResults fills (tests 1
        ' to 96); no other step allocates them.
        ReDim _options.Hypotheses(96)
        _options.HypothesisCount = 96

        'Calculate other statistics
        _options.Ptest.Alpha = _options.Alpha
        _options.Pval.Alpha = _options.Alpha
        _options.Pconf.Alpha = _options.Alpha
        ' Pcon is assigned from Ptest after the Alpha assignments, so it picks up the same Alpha.
        ' Its own Active flag is saved first and restored afterwards, so the assignment does not
        ' change it.
        Dim tempActive As Double = _options.Pcon.Active
        _options.Pcon = _options.Ptest
        _options.Pcon.NumSteps = 7
        _options.Pcon.Active = CInt(tempActive)

        _options.ES = MathHelper.ReadDouble(_cellRows(6).Values(0))
        ' Alpha and ES must both lie strictly between 0 and 1. A confidence of 100 gives Alpha = 0
        ' and is rejected.
        If _options.Alpha <= 0.0# Or _options.Alpha >= 1.0# Or _options.ES <= 0.0# Or _options.ES >= 1.0# Then
            _crossTab.FormError = StringTable2.GetText(894799)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        ' With ES = 0.95, CFmt becomes "95" followed by the suffix text.
        _options.CFmt = Format(100 * _options.ES, "") & StringTable2.GetText(29083)
        _options.ESFmt = FormatHelpers.FormatNumber(_options.ES, StringTable2.GetText(166492))

        ' Turning off an estimate option deactivates its methods, so UpdateOutputs skips them.
        If _options.Calc1Phat = 0 Then
            _options.Pconf.Active = 0
            _options.Pcon.Active = 0
        End If
        If _options.Calc1Val = 0 Then
            _options.Pval.Active = 0
            _options.Ptest.Active = 0
        End If

        ' A total count above a method's MaxN turns that method off and fills its CI fields with
        ' -1.7E+308. For example, counts summing to 501 against a MaxN of 500 switch it off.
        If _options.X1 + _options.Y2 + _options.X2 + _options.Y1 > _options.Pval.MaxN Then
            _options.Pval.Active = 0
            _options.Pval.CI.Lower = -1.7E+308
            _options.Pval.CI.Upper = -1.7E+308
            _options.Pval.CI.SE = -1.7E+308
            _options.Pval.CI.Value = -1.7E+308
        End If

        If _options.X1 + _options.Y2 + _options.X2 + _options.Y1 > _options.Ptest.MaxN Then
            _options.Ptest.Active = 0
            _options.Ptest.CI.Lower = -1.7E+308
            _options.Ptest.CI.Upper = -1.7E+308
            _options.Ptest.CI.SE = -1.7E+308
            _options.Ptest.CI.Value = -1.7E+308
        End If

        If _options.X1 + _options.Y2 + _options.X2 + _options.Y1 > _options.Pconf.MaxN Then
            _options.Pconf.Active = 0
            _options.Pconf.CI.Lower = -1.7E+308
            _options.Pconf.CI.Upper = -1.7E+308
            _options.Pconf.CI.SE = -1.7E+308
            _options.Pconf.CI.Value = -1.7E+308
        End If

        If _options.X1 + _options.Y2 + _options.X2 + _options.Y1 > _options.Pcon.MaxN Then
            _options.Pcon.Active = 0
            _options.Pcon.CI.Lower = -1.7E+308
            _options.Pcon.CI.Upper = -1.7E+308
            _options.Pcon.CI.SE = -1.7E+308
            _options.Pcon.CI.Value = -1.7E+308
        End If

    End Sub

    Private Sub UpdateOutputs()

        ' This relies on ComputeProportions having set A1 to B2 and allocated Hypotheses.
        _options.Calculated = 1
        ReportWriter3.ComputeTableStatistics(_options)
        HypothesisTests.FillHypothesisResults(_options, _panel)
        _options.Table.Measure01 = 1

        ' Or combines the flags bitwise here, so any nonzero flag triggers the test.
        If (_options.CalcTest1 Or _options.CalcTest2 Or _options.CalcTest3) <> 0 Then
            AgreementStatistics.ComputeTwoByTwoTest(TwoByTwoTable())
        End If

        If (_options.Calc2Phat Or _options.Calc1Phat) <> 0 Then
            ReportWriter3.ComputeAllEstimates(TwoByTwoTable())
        End If

        If _options.Pconf.Active <> 0 AndAlso _options.Calc1Phat <> 0 Then
            ReportWriter3.ComputeProfileInterval(_options.Pconf, _panel)
        End If

        If _options.Pval.Active <> 0 AndAlso _options.Calc1Val <> 0 Then
            ReportWriter3.ScanScoreBounds(_options.Pval, _panel)
        End If

        Dim d As Integer
        If _options.Ptest.Active <> 0 AndAlso _options.Calc1Val <> 0 Then
            ' The Ptest value is seeded from TestCI, and d is passed as 0 here and as 1 for Pcon
            ' below.
            _options.Ptest.CI.Value = _options.TestCI.Value
            d = 0
            HypothesisTests.ComputeConfidenceLimits(d, _options.Ptest)
        End If

        If _options.Pcon.Active <> 0 AndAlso _options.Calc1Phat <> 0 Then
            ' Pcon starts from ConCI with the lower limit halved and the upper doubled. For
            ' positive limits this widens the range, so 0.2 to 0.6 becomes 0.1 to 1.2. An upper
            ' limit at or below -2, such as the -1.7E+308 value, is reset to that value rather
            ' than doubled, since doubling would overflow to negative infinity.
            _options.Pcon.CI = _options.ConCI
            _options.Pcon.CI.Lower = _options.Pcon.CI.Lower / 2
            If _options.Pcon.CI.Upper > -2 Then
                _options.Pcon.CI.Upper = _options.Pcon.CI.Upper * 2
            Else
                _options.Pcon.CI.Upper = -1.7E+308
            End If
            d = 1
            HypothesisTests.ComputeConfidenceLimits(d, _options.Pcon)
        End If

        If _bootOptions.Active <> 0 Then
            ReportWriter3.ComputeBootstrapDistributions(_options, _bootOptions, _panel)
        End If

        ' The note is appended after all computations have run.
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(1080049))

    End Sub

End Class

End Namespace
