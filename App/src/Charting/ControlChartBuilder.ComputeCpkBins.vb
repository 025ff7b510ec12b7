' Computes process-capability statistics for each phase from the stored points. Mean and sigma
' come from MeanTable and CorrelationMatrix. Each usable value of each usable point in the phase
' is then checked against the spec limits, saved into CapturedValues and tallied into a z-score
' histogram. The captured values are sorted for normality tests, the tallies become percentages
' and seven bins in data units, and the spec limits yield z-scores, Cpk, Cp and their confidence
' bounds. All results land in phase-indexed arrays of _parameters, while CapturedValues is shared
' scratch refilled from index 1 for every phase.
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder

    ''' <summary>
    ''' Phases run from 1 to EndColumn, and each phase reads only points whose Segment equals it.
    ''' </summary>
    Private Sub ComputeCpkBins()
        Dim useItem As Boolean
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(135))
        For Phase = 1 To EndColumn
            If _parameters.FixedMeanInt = 0 Then
                _parameters.Mean(Phase) = MeanTable(Phase, 1) 'current sample mean
            Else
                _parameters.Mean(Phase) = MeanTable(Phase, 0) 'fixed input mean
            End If
            _parameters.Sigma(Phase) = CorrelationMatrix(Phase, Mode) 'Sigma Type
            _parameters.PrcntUs(Phase) = 0 : _parameters.PrcntLs(Phase) = 0
            ' The 3-sigma limits are left untouched when sigma is not positive, while the 4-sigma
            ' limits below are always written and collapse onto the mean when sigma is 0.
            If _parameters.Sigma(Phase) > 0 Then
                _parameters.cl3Lower(Phase) = _parameters.Mean(Phase) - 3 * _parameters.Sigma(Phase)  '3 sigma limits
                _parameters.cl3upper(Phase) = _parameters.Mean(Phase) + 3 * _parameters.Sigma(Phase)  '3 sigma limits
            End If
            _parameters.cl4lower(Phase) = _parameters.Mean(Phase) - 4 * _parameters.Sigma(Phase)  '4 sigma limits
            _parameters.cl4upper(Phase) = _parameters.Mean(Phase) + 4 * _parameters.Sigma(Phase)  '4 Sigma limits
            _parameters.capcount(Phase) = 0
            ' GridLines counts the values captured for this phase and is the fill index into
            ' CapturedValues, which keeps its grown size across phases.
            GridLines = 0
            'Sigma histogram
            For _pointIndex = 1 To _parameters.obscount
                ' The modulus tests the overall point index, so a progress note appears every 1000
                ' points scanned, whether or not they belong to this phase.
                If _pointIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                End If
                If _points(_pointIndex).Segment <> Phase Then
                    Continue For
                End If
                ' With UseRuns on, a point flagged by a nonzero Xruns, or by Rruns when Xruns is
                ' 0, is left out; points with a Count of 0 or less are always left out.
                If _parameters.UseRuns = 0 Then
                    Buckets = 0
                Else
                    Buckets = _points(_pointIndex).Xruns
                    If Buckets = 0 Then Buckets = _points(_pointIndex).Rruns
                End If
                If (_points(_pointIndex).Count <= 0) Or (Buckets <> 0) Then
                    Continue For
                End If
                ' InputType 0 resizes EnabledFlags to SubgroupSize and passes it with RowValues to
                ' CollectMissingFlags, and the loop below reads both by position; other input
                ' types reach RowValues through SampleValues(LineIndex).VarNo.
                If _parameters.InputType = 0 Then
                    ReDim EnabledFlags(_parameters.SubgroupSize)
                    ExportHelpers.CollectMissingFlags(_points(_pointIndex).Row, _parameters.SubgroupSize, GridCells, EnabledFlags, RowValues, Flags)
                Else
                    ExportHelpers.ApplyRowValues(_points(_pointIndex).Row, _parameters.NumVars, SampleValues, RowValues, Flags)
                End If
                For LineIndex = 1 To _parameters.NumVars
                    If _parameters.InputType = 0 Then
                        CurrentValue = CDbl(RowValues(LineIndex))
                        useItem = EnabledFlags(LineIndex)
                    Else
                        CurrentValue = CDbl(RowValues(SampleValues(LineIndex).VarNo))
                        If CurrentValue > -1.7E+308 Then
                            useItem = False
                        Else
                            useItem = True
                        End If
                    End If
                    ' A True useItem skips the value: for InputType 0 that is a True EnabledFlags
                    ' entry, otherwise a value at or below -1.7E+308.
                    If useItem Then
                        Continue For
                    End If
                    ' Values above UpperSpec are counted only when UpperSpecFlag is exactly -1,
                    ' while any nonzero LowerSpecFlag enables the lower count.
                    If _parameters.UpperSpecFlag = -1 Then
                        If CurrentValue > _parameters.UpperSpec Then
                            _parameters.PrcntUs(Phase) = _parameters.PrcntUs(Phase) + 1 ' counts greater than upper spec
                        End If
                    End If
                    If _parameters.LowerSpecFlag <> 0 Then
                        If CurrentValue < _parameters.LowerSpec Then
                            _parameters.PrcntLs(Phase) = _parameters.PrcntLs(Phase) + 1
                        End If
                    End If
                    GridLines = GridLines + 1
                    ' Storage grows in steps of 100 with ReDim Preserve, so earlier captured
                    ' values survive the resize.
                    If GridLines > Capacity2 Then
                        Capacity2 = Capacity2 + 100 'increment the storage area by 100
                        ReDim Preserve CapturedValues(Capacity2)
                    End If
                    CapturedValues(GridLines) = CurrentValue 'save the values for percentile limits
                    _parameters.capcount(Phase) = _parameters.capcount(Phase) + 1
                    ' Wavelength is the value's z-score; with zero sigma every value lands in the
                    ' centre bucket.
                    If _parameters.Sigma(Phase) > 0 Then
                        Wavelength = (CurrentValue - _parameters.Mean(Phase)) / _parameters.Sigma(Phase)
                    Else
                        Wavelength = 0
                    End If
                    ' Bucket is floor(z + 5.5) clamped to 2..8, so bucket 5 holds z in [-0.5,
                    ' 0.5); z = 1.2 gives Int(670) \ 100 = 6 and z = -0.6 gives 490 \ 100 = 4,
                    ' while buckets 2 and 8 take everything beyond 2.5 sigma.
                    Bucket = (Int(Wavelength * 100 + 550)) \ 100
                    If Bucket < 2 Then
                        Bucket = 2
                    ElseIf Bucket > 8 Then
                        Bucket = 8
                    End If
                    _parameters.Freq(Phase, Bucket) = _parameters.Freq(Phase, Bucket) + 1
                Next LineIndex
            Next _pointIndex
            ' Sorting comes before the Shapiro-Wilk and skewness calls, which receive the sorted
            ' array; they run only with more than 2 and at least 8 values respectively.
            If GridLines > 2 Then
                RankUtilities.SortValues2(GridLines, CapturedValues)
                ShapiroWilkHelper.ComputeShapiroWilk(GridLines, CapturedValues, ShapiroW, ShapiroProb, LabelIndex)
            End If
            If GridLines >= 8 Then ShapiroWilkHelper.ComputeSkewnessTest(GridLines, CapturedValues, 2, ScratchA, Height, LabelIndex)
            AppHelpers.Tick()
            ' Counts become percentages of capcount, e.g. 3 values above UpperSpec out of 60
            ' captured gives 5; with nothing captured the raw zero counts stand and no bins are
            ' built.
            If _parameters.capcount(Phase) > 0 Then
                _parameters.PrcntUs(Phase) = (_parameters.PrcntUs(Phase) / (_parameters.capcount(Phase))) * 100
                _parameters.PrcntLs(Phase) = (_parameters.PrcntLs(Phase) / (_parameters.capcount(Phase))) * 100
                Ratio = 0
                ' Buckets 2..8 map to bins 1..7; inner bins take their z edges from
                ' Harmonics(Bucket - 1) and Harmonics(Bucket), scaled by sigma and shifted by the
                ' mean, and Ratio totals the counts.
                For Bucket = 2 To 8
                    BinIndex = Bucket - 1
                    If Bucket = 2 Then
                        BinBoundary = -2.5 * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                        _parameters.bin(Phase, BinIndex).Lower = BinBoundary
                    ElseIf Bucket = 8 Then
                        BinBoundary = 2.5 * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                        _parameters.bin(Phase, BinIndex).Upper = BinBoundary
                    Else
                        Omega = Harmonics(Bucket - 1)
                        Kappa = Harmonics(Bucket)
                        BinBoundary = Omega * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                        BinUpperBoundary = Kappa * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                        _parameters.bin(Phase, BinIndex).Lower = BinBoundary
                        _parameters.bin(Phase, BinIndex).Upper = BinUpperBoundary
                    End If
                    Ratio = Ratio + _parameters.Freq(Phase, Bucket)
                    _parameters.bincount(Phase, BinIndex) = _parameters.Freq(Phase, Bucket)
                Next Bucket
                ' The open inner edges of bins 1 and 7 are copied from their neighbours, so
                ' adjacent bins share boundaries.
                _parameters.bin(Phase, 1).Upper = _parameters.bin(Phase, 2).Lower
                _parameters.bin(Phase, 7).Lower = _parameters.bin(Phase, 6).Upper
            End If
            AppHelpers.Tick()
            ' Everything below needs a positive sigma; with sigma 0 the z-scores and indices keep
            ' whatever values they already held.
            If _parameters.Sigma(Phase) > 0 Then
                If _parameters.LowerSpecFlag <> 0 Then
                    ' Example: mean 10, sigma 1, LowerSpec 7 and UpperSpec 14 give zlower -3 and
                    ' cpk1 1, and zupper 4 and cpk2 about 1.33.
                    _parameters.zlower(Phase) = (_parameters.LowerSpec - _parameters.Mean(Phase)) / _parameters.Sigma(Phase)
                    _parameters.cpk1(Phase) = (-(_parameters.zlower(Phase))) / 3
                End If
                If _parameters.UpperSpecFlag <> 0 Then
                    _parameters.zupper(Phase) = (_parameters.UpperSpec - _parameters.Mean(Phase)) / _parameters.Sigma(Phase)
                    _parameters.cpk2(Phase) = (_parameters.zupper(Phase)) / 3
                End If
                If _parameters.TargetFlag <> 0 Then
                    _parameters.ztarget(Phase) = (_parameters.Target - _parameters.Mean(Phase)) / _parameters.Sigma(Phase)
                End If
                ' Cpk is set only when a flag is exactly -1: it takes the smaller of cpk1 and cpk2
                ' when both flags are -1, otherwise the side whose flag is -1, so the example
                ' gives Cpk 1.
                If _parameters.LowerSpecFlag = -1 Or _parameters.UpperSpecFlag = -1 Then
                    If _parameters.LowerSpecFlag = -1 Then
                        If _parameters.UpperSpecFlag = -1 Then
                            If _parameters.cpk1(Phase) < _parameters.cpk2(Phase) Then
                                _parameters.cpk(Phase) = _parameters.cpk1(Phase)
                            Else
                                _parameters.cpk(Phase) = _parameters.cpk2(Phase)
                            End If
                        Else
                            _parameters.cpk(Phase) = _parameters.cpk1(Phase)
                        End If
                    Else
                        _parameters.cpk(Phase) = _parameters.cpk2(Phase)
                    End If
                    ' DegreesOfFreedom is capcount - 1; Abs keeps the root real when
                    ' DegreesOfFreedom - 2 is negative, and adding to cpkLower while subtracting
                    ' from cpkUpper centres the bounds on cpk, with the sign of StepSize deciding
                    ' which is lower.
                    If _parameters.capcount(Phase) > 1 Then
                        DegreesOfFreedom = _parameters.capcount(Phase) - 1
                        CpkSpread = CDbl(((_parameters.cpk(Phase) * _parameters.cpk(Phase)) / (2 * (DegreesOfFreedom - 2))) * (1 + (6 / DegreesOfFreedom)))
                        CpkSpread = CpkSpread + DegreesOfFreedom / (9 * (DegreesOfFreedom - 2)) / _parameters.capcount(Phase)
                        StepSize = MathHelper2.NormalQuantile(Alpha / 2)
                        CpkSpread = StepSize * Math.Sqrt(Math.Abs(CpkSpread))
                        _parameters.cpkLower(Phase) = _parameters.cpk(Phase) + CpkSpread
                        _parameters.cpkUpper(Phase) = _parameters.cpk(Phase) - CpkSpread
                    End If
                End If
                If _parameters.LowerSpecFlag = -1 And _parameters.UpperSpecFlag = -1 Then
                    ' Cp is the spec width over 6 sigma, so the example gives 7 / 6, about 1.17;
                    ' its bounds scale Cp by the root of each chi-square quantile over
                    ' DegreesOfFreedom.
                    _parameters.CpValues(Phase) = (_parameters.zupper(Phase) - _parameters.zlower(Phase)) / 6
                    If _parameters.capcount(Phase) > 1 Then
                        DegreesOfFreedom = _parameters.capcount(Phase) - 1
                        ChiLower = MathHelper2.InverseChiSquare(Alpha / 2, _parameters.capcount(Phase) - 1)
                        ChiUpper = MathHelper2.InverseChiSquare(1 - Alpha / 2, _parameters.capcount(Phase) - 1)
                        _parameters.cpLower(Phase) = _parameters.CpValues(Phase) * Math.Sqrt(Math.Abs(ChiLower / DegreesOfFreedom))
                        _parameters.cpUpper(Phase) = _parameters.CpValues(Phase) * Math.Sqrt(Math.Abs(ChiUpper / DegreesOfFreedom))
                    End If
                End If
            End If
            AppHelpers.Tick()
        Next Phase
    End Sub
End Class

End Namespace
