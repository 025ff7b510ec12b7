' Builds three variable control charts (cusum, range or standard deviation, and EWMA range) from
' the per-observation values in _points and the settings in _parameters. Each builder exits early
' when no observations are counted, fills a 1-based array of ten plot-line buffers one observation
' at a time, fills the axis and title label substitutes from StringTable2, then passes everything
' to AxisLayoutModule.EditQCPlot with its own plot kind. All three loop with the shared
' _pointIndex field rather than a local variable. Any exception is caught and stored as text in
' _errorMessage, so a failure skips the final EditQCPlot call instead of propagating.
Namespace Charting

    Partial Friend NotInheritable Class ControlChartBuilder

#Region "QC Variable Control Charts"

#Region "Cusum Chart"
        'Draws the cusum plot with decision limits at h and minus h
        Private Sub BuildCusumChart()
            If _parameters.obscount < 1 Then Exit Sub ' Do not generate the plot if no observations has been counted

            Dim obsunder As Integer
            Dim obsover As Integer
            Dim LabelData As ChartStructures.LabelSubstitutesType
            Dim temp6 As Boolean
            Dim temp7 As Boolean

            Try
                ' Ten line buffers, each reset before use. In this chart, index 1 receives the
                ' plotted cusum points and index 4 receives the plus and minus h band; only
                ' Groups(1) of each buffer is filled.
                Dim PLines(9) As AxisLayoutModule.QCPlotLineDataType

                For I As Integer = 0 To 9
                    PLines(I).Reset(1)
                Next I

                ' A pair of integer codes passed unchanged to EditQCPlot; each chart in this file
                ' uses its own consecutive pair (76/77, 80/81, 84/85).
                obsunder = 76
                obsover = 77

                ' Because the loop variable is the _pointIndex field, it holds obscount + 1 once
                ' the loop ends normally, and other members of the class see that value.
                For _pointIndex = 1 To _parameters.obscount
                    ' A sum is flagged only when it lies strictly outside the band; with CusumH =
                    ' 5, a Lower of -6 is flagged but a Lower of exactly 5 or -5 is not.
                    temp6 = (_points(_pointIndex).Cusum.Lower > _parameters.CusumH) Or (_points(_pointIndex).Cusum.Lower < -_parameters.CusumH)
                    temp7 = (_points(_pointIndex).Cusum.Upper > _parameters.CusumH) Or (_points(_pointIndex).Cusum.Upper < -_parameters.CusumH)
                    Call AxisLayoutModule.QcCusumPlot(_pointIndex, _points(_pointIndex).Cusum.Lower, _points(_pointIndex).Cusum.Upper, temp6, temp7, PLines(1).Groups(1), AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                Next

                'Now draw horizontal axes at h and minus h
                Call AxisLayoutModule.AddPoint(1, -_parameters.CusumH, _parameters.CusumH, PLines(4).Groups(1))
                ' The band is two points at x = 1 and x = obscount, each carrying -h as its low
                ' value and h as its high value. With a single observation, both points fall on
                ' the same x.
                Call AxisLayoutModule.AddPoint(_parameters.obscount, -_parameters.CusumH, _parameters.CusumH, PLines(4).Groups(1))
                ' The y range is padded one unit beyond the decision limits so the band is not
                ' drawn on the edge; for example, h = 4 gives -5 to 5.
                PLines(4).Groups(1).YMinMax.Min = -_parameters.CusumH - 1
                PLines(4).Groups(1).YMinMax.Max = _parameters.CusumH + 1

                ' The x axis uses the unit text of the label variable when one is set, and fixed
                ' text otherwise. The title is the y text followed by a fixed suffix.
                LabelData.Y = StringTable2.GetText(874502)
                If (_parameters.LabelVar > 0) Then
                    LabelData.X = Units(Gap)
                Else
                    LabelData.X = StringTable2.GetText(83544)
                End If
                LabelData.T = LabelData.Y + StringTable2.GetText(358464)
                LabelData.G = StringTable2.GetText(24170)
                LabelData.XVarDataType = _parameters.LabelVarDataType

                Call AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.CusumChart, _parameters.obscount, PLines, LabelData, obsunder, obsover, SectionIndices(StartColumn), Keywords, Cursor, Template, ItemRecords, _panel, 0)
            Catch ex As Exception
                ' Because EditQCPlot is the last step in the Try block, an exception anywhere
                ' above it means no plot is produced and only this message is left.
                _errorMessage = StringTable2.GetText(874531)
            End Try
        End Sub

#End Region

#Region "Range Chart"
        'Draws the range or standard deviation plot
        Private Sub BuildRangeChart()
            If _parameters.obscount < 1 Then Exit Sub ' Do not generate the plot if no observations has been counted

            Dim obsunder As Integer
            Dim obsover As Integer
            Dim LabelData As ChartStructures.LabelSubstitutesType
            Dim lineKind As AxisLayoutModule.LineLabelKind

            Try
                Dim PLines(9) As AxisLayoutModule.QCPlotLineDataType

                For I As Integer = 0 To 9
                    PLines(I).Reset(1)
                Next I

                obsunder = 80
                obsover = 81

                'Plot the RBars
                For _pointIndex = 1 To _parameters.obscount
                    ' RangeChart = 0 plots the range, and any other value plots the standard
                    ' deviation. With no primary limits the point flag is always True; otherwise
                    ' the flag is True only when the value is strictly above Rprilimits.Upper or
                    ' strictly below Rprilimits.Lower.
                    If (_parameters.RangeChart = 0) Then
                        If (_parameters.PrimaryFlag = 0) Then
                            Call AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).Range, -1.7E+308, -1.7E+308, True, PLines(1).Groups(1), _points(_pointIndex).Rruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                        Else
                            Call AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).Range, -1.7E+308, -1.7E+308, _points(_pointIndex).Range > _points(_pointIndex).Rprilimits.Upper Or _points(_pointIndex).Range < _points(_pointIndex).Rprilimits.Lower, PLines(1).Groups(1), _points(_pointIndex).Rruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                        End If
                    Else
                        If (_parameters.PrimaryFlag = 0) Then
                            Call AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, PLines(1).Groups(1), _points(_pointIndex).Rruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                        Else
                            Call AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, _points(_pointIndex).StandardDeviation > _points(_pointIndex).Rprilimits.Upper Or _points(_pointIndex).StandardDeviation < _points(_pointIndex).Rprilimits.Lower, PLines(1).Groups(1), _points(_pointIndex).Rruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                        End If
                    End If
                    If (_parameters.PrimaryFlag <> 0) Then
                        Call AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).Rprilimits.Lower, _points(_pointIndex).Rprilimits.Upper, PLines(4).Groups(1))
                    End If
                    If (_parameters.SecondaryFlag <> 0) Then
                        Call AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).RSecLimits.Lower, _points(_pointIndex).RSecLimits.Upper, PLines(5).Groups(1))
                    End If
                    ' For multiples 3, 2 and 1, this adds a band of center plus or minus multiple
                    ' times slope, clamped at zero, to the line whose index is LineLabelKind.First
                    ' and to the two lines after it. The slope is the distance from center to the
                    ' upper primary limit divided by PrimaryMult. For example, center 10, upper 16
                    ' and PrimaryMult 3 give slope 2 and bands 4–16, 6–14 and 8–12. With center 2,
                    ' the lowest band's bottom max(2 - 6, 0) becomes 0. When PrimaryMult is 0 or
                    ' less, the slope is 0 and every band collapses to the center.
                    lineKind = AxisLayoutModule.LineLabelKind.First
                    For PlineCounter As Integer = 3 To 1 Step -1
                        Dim tempslope As Double
                        Dim tempoffset As Double
                        If (_parameters.PrimaryMult > 0) Then
                            ' Segment is indexed through Math.Abs, so a negative segment number
                            ' uses the same center as its positive counterpart.
                            tempslope = (_points(_pointIndex).Rprilimits.Upper - _parameters.rcenter(Math.Abs(_points(_pointIndex).Segment))) / _parameters.PrimaryMult
                        Else
                            tempslope = 0
                        End If
                        tempoffset = MathHelper.Larger(_parameters.rcenter(Math.Abs(_points(_pointIndex).Segment)) + tempslope * PlineCounter, 0)
                        Dim tempbottom As Double
                        tempbottom = MathHelper.Larger(_parameters.rcenter(Math.Abs(_points(_pointIndex).Segment)) + tempslope * -PlineCounter, 0)
                        Call AxisLayoutModule.AddPoint(_pointIndex, tempbottom, tempoffset, PLines(lineKind).Groups(1))
                        lineKind = CType(lineKind + 1, AxisLayoutModule.LineLabelKind)
                    Next PlineCounter
                    Call AxisLayoutModule.AddPoint(_pointIndex, _parameters.rcenter(Math.Abs(_points(_pointIndex).Segment)), PLines(2).Groups(1))
                Next

                'Now draw horizontal axis's 
                Select Case _parameters.CalcRows.Method
                    ' Chooses the row span for the trend line. Methods 0 and 2 use 1 to obscount.
                    ' Method 1 uses the configured ChartRows range. Method 3 uses the last N rows
                    ' before Last; for example, Last = 50 and N = 20 give 30 to 50. Methods 4 and
                    ' 5 use the Row of the first and last point. Any other method leaves _firstRow
                    ' and _lastRow as they were.
                    Case 0
                        _firstRow = 1
                        _lastRow = _parameters.obscount
                    Case 1
                        _firstRow = _parameters.ChartRows.FirstRow
                        _lastRow = _parameters.ChartRows.LastRow
                    Case 2
                        _firstRow = 1
                        _lastRow = _parameters.obscount
                    Case 3
                        _firstRow = _parameters.ChartRows.Last - _parameters.ChartRows.N
                        _lastRow = _parameters.ChartRows.Last
                    Case 4
                        _firstRow = _points(1).Row
                        _lastRow = _points(_parameters.obscount).Row
                    Case 5
                        _firstRow = _points(1).Row
                        _lastRow = _points(_parameters.obscount).Row
                End Select

                Dim Yarray(2) As Double

                Yarray(1) = _parameters.arbar(Math.Abs(_points(1).Segment)) + _parameters.brbar(Math.Abs(_points(1).Segment)) * _firstRow
                Yarray(2) = _parameters.arbar(Math.Abs(_points(_parameters.obscount).Segment)) + _parameters.brbar(Math.Abs(_points(_parameters.obscount).Segment)) * _lastRow
                Call AxisLayoutModule.AddPoint(1, Yarray(1), PLines(3).Groups(1))
                Call AxisLayoutModule.AddPoint(_parameters.obscount, Yarray(2), PLines(3).Groups(1))

                ' The y label follows the same RangeChart switch as the plotted values, so it
                ' names range or standard deviation to match.
                If _parameters.RangeChart = 0 Then
                    LabelData.Y = StringTable2.GetText(874588)
                Else
                    LabelData.Y = StringTable2.GetText(874613)
                End If
                If (_parameters.LabelVar > 0) Then
                    LabelData.X = Units(Gap)
                Else
                    LabelData.X = StringTable2.GetText(83544)
                End If
                LabelData.T = LabelData.Y + StringTable2.GetText(358464)
                LabelData.G = StringTable2.GetText(24170)
                LabelData.XVarDataType = _parameters.LabelVarDataType

                ' The plot kind tells EditQCPlot to treat these lines as the range chart; the
                ' codes and label data differ per chart.
                Call AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.RBarChart, _parameters.obscount, PLines, LabelData, obsunder, obsover, SectionIndices(StartColumn), Keywords, Cursor, Template, ItemRecords, _panel, 0)
            Catch ex As Exception
                _errorMessage = StringTable2.GetText(874672)
            End Try
        End Sub

#End Region

#Region "EWMA Range Chart"
        'Draws the EWMA range plot
        Private Sub BuildEwmaChart()
            If _parameters.obscount < 1 Then Exit Sub ' Do not generate the plot if no observations has been counted

            Dim obsunder As Integer
            Dim obsover As Integer
            Dim LabelData As ChartStructures.LabelSubstitutesType

            Try
                Dim PLines(9) As AxisLayoutModule.QCPlotLineDataType

                For I As Integer = 0 To 9
                    PLines(I).Reset(1)
                Next I

                obsunder = 84
                obsover = 85

                For _pointIndex = 1 To _parameters.obscount
                    If (_parameters.PrimaryFlag = 0) Then
                        Call AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).EwmaRbar, -1.7E+308, -1.7E+308, True, PLines(1).Groups(1), _points(_pointIndex).Rruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                    Else
                        Call AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).EwmaRbar, -1.7E+308, -1.7E+308, _points(_pointIndex).EwmaRbar > _points(_pointIndex).ErLimits.Upper Or _points(_pointIndex).EwmaRbar < _points(_pointIndex).ErLimits.Lower, PLines(1).Groups(1), _points(_pointIndex).Rruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                    End If
                    If (_parameters.PrimaryFlag <> 0) Then
                        Call AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).ErLimits.Lower, _points(_pointIndex).ErLimits.Upper, PLines(4).Groups(1))
                    End If
                    Call AxisLayoutModule.AddPoint(_pointIndex, _parameters.rcenter(Math.Abs(_points(_pointIndex).Segment)), PLines(2).Groups(1))
                Next

                ' The y label is still chosen by RangeChart, even though the plotted value is
                ' always EwmaRbar.
                If _parameters.RangeChart = 0 Then
                    LabelData.Y = StringTable2.GetText(434112)
                Else
                    LabelData.Y = StringTable2.GetText(874729)
                End If
                If (_parameters.LabelVar > 0) Then
                    LabelData.X = Units(Gap)
                Else
                    LabelData.X = StringTable2.GetText(83544)
                End If
                LabelData.T = LabelData.Y + StringTable2.GetText(358464)
                LabelData.G = StringTable2.GetText(24170)
                LabelData.XVarDataType = _parameters.LabelVarDataType

                Call AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.EwmaRChart, _parameters.obscount, PLines, LabelData, obsunder, obsover, SectionIndices(StartColumn), Keywords, Cursor, Template, ItemRecords, _panel, 0)
            Catch ex As Exception
                ' As in the other builders, an exception records this message and EditQCPlot is
                ' not called.
                _errorMessage = StringTable2.GetText(874750)
            End Try
        End Sub

#End Region

#End Region

    End Class

End Namespace
