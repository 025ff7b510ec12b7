' Writes each point's subgroup mean and its range or standard deviation into result cells, sets
' the report titles, computes per-point control limits for both the x-bar chart and the range or
' sigma chart, and counts points that break run rules. The loops walk points 1 to
' _parameters.obscount in XbarTypes. Abs(Segment) selects the segment row in SigmaTable,
' CenterTable, SubgroupTable and AltCenterTable. The class fields Index, _pointIndex and
' _parameters.Mean are shared state that the loops overwrite as they go. Every 1000th point, a
' loop calls AppHelpers.Tick and appends a progress note to the panel's notes box.
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ChartDataBuilder

#Region " Private Procedure -- UpdateXbarValues "
    Private Sub UpdateXbarValues()
        ' With no cells to fill, this jumps to label 140 and returns without writing a note,
        ' setting _errorFlags(1) or storing any value.
        If _cellTotal = 0 Then GoTo 140

        ' The notes box is read from the panel, appended to, then assigned back to the panel
        ' property; every note in this file uses the same round trip.
        Dim panelForm As BRAVATRO.PanelFrm = _panel
        Dim notesBox As System.Windows.Forms.RichTextBox = panelForm.RichTextBox_Notes
        RichTextHelper.AppendNote(notesBox, _messages(49))
        panelForm.RichTextBox_Notes = notesBox
        ' _errorFlags(1) is set to 1 before any value is stored and is handed to every
        ' StoreResultValue call that follows.
        _errorFlags(1) = 1

        For _xbarIndex = 1 To _parameters.obscount
            ' Progress is reported at every 1000th point, for example 1000, 2000 and 3000, as the
            ' table string followed by the point number.
            If _xbarIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                panelForm = _panel
                notesBox = panelForm.RichTextBox_Notes
                RichTextHelper.AppendNote(notesBox, StringTable2.GetText(268331) & CStr(_xbarIndex))
                panelForm.RichTextBox_Notes = notesBox
            End If

            ' Column 1 of the point's row takes the subgroup mean; column 2 below takes the range
            ' when RangeChart is 0 and the standard deviation for any other value.
            ExportHelpers.StoreResultValue(XbarTypes(_xbarIndex).xbar, 1, 1, XbarTypes(_xbarIndex).Row, _errorFlags, _cellCounts)

            If _parameters.RangeChart = 0 Then
                ExportHelpers.StoreResultValue(XbarTypes(_xbarIndex).Range, 2, 1, XbarTypes(_xbarIndex).Row, _errorFlags, _cellCounts)
            Else
                ExportHelpers.StoreResultValue(XbarTypes(_xbarIndex).StandardDeviation, 2, 1, XbarTypes(_xbarIndex).Row, _errorFlags, _cellCounts)
            End If
        Next

        Return

140:
        Return
    End Sub
#End Region

#Region " Private Procedure -- SetPresentationTitles "
    Private Sub SetPresentationTitles()
        _entryType.PageTitle.Title = _messages(1)
        _entryType.PageTitle.Line1a = _messages(19)
        _entryType.PageTitle.Line1b = _caption
        If _parameters.ReportSubTitle > "" Then
            _entryType.PageTitle.Line2a = _messages(122)
            _entryType.PageTitle.Line2b = _parameters.ReportSubTitle
        End If
        _entryType.PageTitle.Line3a = ""
        _entryType.PageTitle.Line3b = ""
    End Sub
#End Region

#Region " Private Procedure -- ComputeControlLimits "
    Private Sub ComputeControlLimits()
        ' When PrimaryFlag and SecondaryFlag sum to zero no limits are needed, so the whole
        ' routine is skipped, including the final Tick.
        If (_parameters.PrimaryFlag + _parameters.SecondaryFlag) = 0 Then GoTo 200

        ' Seeds the pairs passed to MathHelper.MinMaxLimit at the ends of the Double range:
        ' _upperSigma and _lowerSigma serve the x-bar limits, _rMaximum and _intercept the range
        ' or sigma limits.
        _lowerSigma = -1.7E+308
        _upperSigma = -_lowerSigma
        _intercept = -1.7E+308
        _rMaximum = -_intercept

        For _pointIndex = 1 To _parameters.obscount
            If _pointIndex Mod 1000 = 0 Then
                AppHelpers.Tick()

                Dim panelForm As BRAVATRO.PanelFrm = _panel
                Dim notesBox As System.Windows.Forms.RichTextBox = panelForm.RichTextBox_Notes
                RichTextHelper.AppendNote(notesBox, StringTable2.GetText(268331) & CStr(_pointIndex))
                panelForm.RichTextBox_Notes = notesBox
            End If

            ' Index is a class field, also used as the loop variable in CountRunExceptions; a
            ' negative Segment maps to the same table row as its positive value.
            Index = Abs(XbarTypes(_pointIndex).Segment)
            ' Points with no observations or with segment 0 are skipped and keep whatever limits
            ' they already held; this also keeps Sqrt(Count) from being zero below.
            If (XbarTypes(_pointIndex).Count > 0 And Index > 0) Then
                'REM ****  Get Sigma  *********************************************************
                _plotRatio = SigmaTable(Index, ColumnIndex) / Sqrt(XbarTypes(_pointIndex).Count)
                '

                'REM ****  Get U  *************************************************************
                If (_parameters.FixedMeanInt = 0) Then
                    ' The x-bar center comes from column 1 of CenterTable when FixedMeanInt is 0
                    ' and from column 0 otherwise; Mean(Index) is overwritten further down with
                    ' the range or sigma center, so the x-bar limits must be set before that.
                    _parameters.Mean(Index) = CenterTable(Index, 1)
                Else
                    _parameters.Mean(Index) = CenterTable(Index, 0)
                End If
                '
                'REM ****  Get A  *************************************************************
                If (_parameters.PrimaryFlag = 1) Then
                    ' The standard error times the multiplier: with a sigma of 2, a count of 4 and
                    ' PrimaryMult 3, _plotRatio is 2/2 = 1 and the limits are the center plus and
                    ' minus 3.
                    _driftLimit = _parameters.PrimaryMult * _plotRatio
                    XbarTypes(_pointIndex).XPriLimits.Upper = _parameters.Mean(Index) + _driftLimit
                    XbarTypes(_pointIndex).XPriLimits.Lower = _parameters.Mean(Index) - _driftLimit
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).XPriLimits.Upper, _upperSigma, _lowerSigma)
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).XPriLimits.Lower, _upperSigma, _lowerSigma)
                End If
                If (_parameters.SecondaryFlag = 1) Then
                    _driftLimit = _parameters.SecondaryMult * _plotRatio
                    XbarTypes(_pointIndex).XSecLimits.Upper = _parameters.Mean(Index) + _driftLimit
                    XbarTypes(_pointIndex).XSecLimits.Lower = _parameters.Mean(Index) - _driftLimit
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).XSecLimits.Upper, _upperSigma, _lowerSigma)
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).XSecLimits.Lower, _upperSigma, _lowerSigma)
                End If
                '
                'REM ****  Get UR  ************************************************************
                If (_parameters.RangeChart = 0) Then
                    ' For the range chart, the center comes from SubgroupTable and the width is
                    ' scaled by _d3Constant, taken from _parameters for full-size subgroups and
                    ' recomputed from CoefficientTable for smaller ones.
                    _parameters.Mean(Index) = SubgroupTable(Index, ColumnIndex)
                    If (XbarTypes(_pointIndex).Count = _parameters.MaxCount) Then
                        _d3Constant = _parameters.ThirdMeanConstant
                    Else
                        _d3Constant = MathHelper2.D3Factor(XbarTypes(_pointIndex).Count, CoefficientTable)
                    End If
                    _plotRatio = _d3Constant * SigmaTable(Index, ColumnIndex)
                Else
                    ' For the sigma chart, the multiplier is FirstMeanConstant for full-size
                    ' subgroups, otherwise F1Factor computed from the count and its C4Factor; the
                    ' center is taken from AltCenterTable.
                    If (XbarTypes(_pointIndex).Count = _parameters.MaxCount) Then
                        UpperCenterTerm = _parameters.FirstMeanConstant
                    Else
                        CenterSigmaTerm = MathHelper2.C4Factor(XbarTypes(_pointIndex).Count)
                        UpperCenterTerm = MathHelper2.F1Factor(XbarTypes(_pointIndex).Count, CenterSigmaTerm)
                    End If
                    _parameters.Mean(Index) = AltCenterTable(Index, ColumnIndex)
                    _plotRatio = UpperCenterTerm * SigmaTable(Index, ColumnIndex)
                End If
                '
                If (_parameters.PrimaryFlag = 1) Then
                    _driftLimit = _parameters.PrimaryMult * _plotRatio
                    XbarTypes(_pointIndex).Rprilimits.Upper = _parameters.Mean(Index) + _driftLimit
                    ' The lower limit is floored at zero: a center of 4 with a _driftLimit of 6
                    ' gives limits of 0 and 10.
                    If (_parameters.Mean(Index) - _driftLimit < 0) Then
                        XbarTypes(_pointIndex).Rprilimits.Lower = 0
                    Else
                        XbarTypes(_pointIndex).Rprilimits.Lower = _parameters.Mean(Index) - _driftLimit
                    End If
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).Rprilimits.Upper, _rMaximum, _intercept)
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).Rprilimits.Lower, _rMaximum, _intercept)
                End If
                '
                'REM ****  Get A  *************************************************************
                If (_parameters.SecondaryFlag = 1) Then
                    _driftLimit = _parameters.SecondaryMult * _plotRatio
                    XbarTypes(_pointIndex).RSecLimits.Upper = _parameters.Mean(Index) + _driftLimit
                    If _parameters.Mean(Index) - _driftLimit < 0 Then
                        XbarTypes(_pointIndex).RSecLimits.Lower = 0
                    Else
                        XbarTypes(_pointIndex).RSecLimits.Lower = _parameters.Mean(Index) - _driftLimit
                    End If
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).RSecLimits.Upper, _rMaximum, _intercept)
                    MathHelper.MinMaxLimit(XbarTypes(_pointIndex).RSecLimits.Lower, _rMaximum, _intercept)
                End If
                'REM ****  End XBAR Limit Calculations  ***************************************
            End If
        Next

        AppHelpers.Tick()
200:
    End Sub
#End Region

#Region " Private Procedure -- CountRunExceptions "
    Private Sub CountRunExceptions()
        Dim panelForm As BRAVATRO.PanelFrm = _panel
        Dim notesBox As System.Windows.Forms.RichTextBox = panelForm.RichTextBox_Notes
        RichTextHelper.AppendNote(notesBox, _messages(136))
        panelForm.RichTextBox_Notes = notesBox


        '******  Find Number Of Obs.  ***************************************
        _parameters.NumExceptions = 0
        ' Without run rules, only the first flag in _runFlags is examined; with them, the first
        ' seven are.
        If _parameters.UseRuns = 0 Then
            _maxRuns = 1
        Else
            _maxRuns = 7
        End If
        '****   get count for both charts
        For Index = 1 To SampleCount
            'REM ****  reset variables for ewma charts
            _parameters.EwmaFirstFlag = 0
            ' EWMA state is cleared at the start of each segment so that a segment's EWMA does not
            ' carry values over from the previous one.
            _parameters.Newma = 0
            _parameters.NewmaR = 0
            _parameters.Nma = 0
            'REM ****
            For _pointIndex = 1 To _parameters.obscount
                If _pointIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    panelForm = _panel
                    notesBox = panelForm.RichTextBox_Notes
                    RichTextHelper.AppendNote(notesBox, StringTable2.GetText(268331) & CStr(_pointIndex))
                    panelForm.RichTextBox_Notes = notesBox
                End If
                ' Every segment scans all points and keeps only its own, so the work grows as
                ' SampleCount times obscount.
                If Index <> Abs(XbarTypes(_pointIndex).Segment) Then Continue For

                'REM ****  Capture The Xbars Of Each State For Each State For C4 Etc.  *******
                ControlChartHelpers.EvaluateRunRules(Index, _pointIndex, ColumnIndex, _parameters, CenterTable, SigmaTable, SubgroupTable, AltCenterTable, XbarTypes, _runFlags, _panel)
                '
                For _lineCount = 1 To _maxRuns
                    ' The lowest-numbered set flag wins because of Exit For; its number goes to
                    ' Xruns when ChartType is 1 and to Rruns for any other chart type. Xruns and
                    ' Rruns are not cleared here, so a value set earlier still makes the point
                    ' count as an exception below.
                    If _runFlags(_lineCount) <> 0 Then
                        If _parameters.ChartType = 1 Then
                            XbarTypes(_pointIndex).Xruns = _lineCount
                            Exit For
                        End If
                        XbarTypes(_pointIndex).Rruns = _lineCount
                        Exit For
                    End If
                Next _lineCount
                '  Examine XBAR Chart
                If ((XbarTypes(_pointIndex).Xruns <> 0) Or (XbarTypes(_pointIndex).Rruns <> 0)) Then _parameters.NumExceptions = _parameters.NumExceptions + 1
            Next _pointIndex
            AppHelpers.Tick()
        Next Index
    End Sub
#End Region

End Class
End Namespace
