Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder

    '{ Object_Declarations }

    ''' <summary>
    ''' Builds the subgroup-mean chart: raw points, means, primary and secondary limits, three sigma
    ''' zones, the center line, a trend line, and target and specification marks. Any exception is
    ''' caught and only a message is kept, so nothing is drawn when building fails.
    ''' </summary>
    Private Sub BuildXbarPlot()
        ' With no observations, _points(1) and _points(obscount) below would not exist.
        If _parameters.obscount < 1 Then
            Exit Sub
        End If
        Try
            Dim data(9) As AxisLayoutModule.QCPlotLineDataType
            Dim label As ChartStructures.LabelSubstitutesType
            Dim DataBoxLineNum1 As Int32
            Dim DataBoxLineNum2 As Int32
            Dim tmp As Double
            Dim tmpUpper As Double
            Dim tmpLower As Double
            Dim lineKind As AxisLayoutModule.LineLabelKind


            '{ beginning of point value storage}
            For i As Int32 = 0 To 9
                ' All ten slots are initialized, even ones this chart leaves empty, because
                ' EditQCPlot receives the whole array.
                data(i).Reset(1)
            Next i

            ' Each chart kind passes its own pair of line numbers (64/65 here, 68/69 and 72/73 in
            ' the others).
            DataBoxLineNum1 = 64 '{this is the number of the first line of stored points}
            DataBoxLineNum2 = 65 '{ this is the number of the second line of stored points}
            ' _pointIndex is a field, so after this loop it is left at obscount + 1.
            For _pointIndex = 1 To _parameters.obscount
                For j As Int32 = 1 To _points(_pointIndex).NumRawData
                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).RawData(j), data(0).Groups(1))
                Next j

                '{This adds mean, UCL, and LCL}
                If _parameters.PrimaryFlag = 0 Then
                    ' Without primary limits, every mean is passed as flagged (True). The
                    ' -1.7E+308 arguments fill the two value slots this call leaves unset.
                    AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).xbar, -1.7E+308, -1.7E+308, True, data(1).Groups(1), _points(_pointIndex).Xruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                Else
                    ' Or evaluates both comparisons. A mean exactly on a limit is not flagged.
                    AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).xbar, -1.7E+308, -1.7E+308, _points(_pointIndex).xbar > _points(_pointIndex).XPriLimits.Upper Or _points(_pointIndex).xbar < _points(_pointIndex).XPriLimits.Lower, data(1).Groups(1), _points(_pointIndex).Xruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                End If


                If _parameters.PrimaryFlag <> 0 Then '{ if display of limits is wanted}

                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).XPriLimits.Lower, _points(_pointIndex).XPriLimits.Upper, data(4).Groups(1))

                End If
                If _parameters.SecondaryFlag <> 0 Then
                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).XSecLimits.Lower, _points(_pointIndex).XSecLimits.Upper, data(5).Groups(1))
                End If
                ' The zone bands go into three consecutive slots starting at LineLabelKind.First,
                ' widest band first.
                lineKind = AxisLayoutModule.LineLabelKind.First
                For SD As Int32 = 3 To 1 Step -1
                    If _parameters.PrimaryMult > 0 Then
                        ' One sigma is the distance from center to the primary upper limit,
                        ' divided by the multiplier. Example: upper 13, center 10, multiplier 3
                        ' gives sigma 1, so the bands are 7..13, 8..12 and 9..11.
                        tmp = (_points(_pointIndex).XPriLimits.Upper - _parameters.XCenter(Abs(_points(_pointIndex).Segment))) / _parameters.PrimaryMult
                    Else
                        ' A multiplier of zero or less collapses all three bands onto the center
                        ' line and avoids dividing by zero.
                        tmp = 0
                    End If

                    tmpUpper = _parameters.XCenter(Abs(_points(_pointIndex).Segment)) + tmp * SD
                    tmpLower = _parameters.XCenter(Abs(_points(_pointIndex).Segment)) + tmp * -SD
                    AxisLayoutModule.AddPoint(_pointIndex, tmpLower, tmpUpper, data(lineKind).Groups(1))
                    lineKind = CType(lineKind + 1, AxisLayoutModule.LineLabelKind)
                Next
                AxisLayoutModule.AddPoint(_pointIndex, _parameters.XCenter(Abs(_points(_pointIndex).Segment)), data(2).Groups(1)) '{This adds center line}
            Next _pointIndex

            ' There is no Case Else. An unmatched method keeps the row bounds from the previous
            ' build.
            Select Case _parameters.CalcRows.Method
                Case CalcRowsType.AllAsChart
                    _firstRow = 1
                    _lastRow = _parameters.obscount
                Case CalcRowsType.Row
                    _firstRow = _parameters.ChartRows.FirstRow
                    _lastRow = _parameters.ChartRows.LastRow
                Case CalcRowsType.FirstAsChart
                    _firstRow = 1
                    _lastRow = _parameters.obscount
                Case CalcRowsType.N
                    ' Example: Last 50 and N 20 give rows 30 to 50.
                    _firstRow = _parameters.ChartRows.Last - _parameters.ChartRows.N
                    _lastRow = _parameters.ChartRows.Last
                Case CalcRowsType.AllAsDisplay
                    ' The display cases take the row numbers of the first and last stored points.
                    _firstRow = _points(1).Row
                    _lastRow = _points(_parameters.obscount).Row
                Case CalcRowsType.FirstAsDisplay
                    _firstRow = _points(1).Row
                    _lastRow = _points(_parameters.obscount).Row
            End Select
            Dim Yfirst(2) As Double
            ' The trend is a + b * row, using the segment coefficients of the first and last
            ' point. Example: a 10, b 0.5 and rows 1..20 give 10.5 and 20. The results are plotted
            ' at x = 1 and x = obscount, not at the row numbers.
            Yfirst(1) = _parameters.axbar(Abs(_points(1).Segment)) + _parameters.bxbar(Abs(_points(1).Segment)) * _firstRow
            Yfirst(2) = _parameters.axbar(Abs(_points(_parameters.obscount).Segment)) + _parameters.bxbar(Abs(_points(_parameters.obscount).Segment)) * _lastRow
            '{Regression line through center line}
            AxisLayoutModule.AddPoint(1, Yfirst(1), data(3).Groups(1))
            AxisLayoutModule.AddPoint(_parameters.obscount, Yfirst(2), data(3).Groups(1))

            Dim Target(3) As Double
            ' A disabled target or specification limit is sent as -1.7E+308 rather than its stored
            ' value.
            Target(1) = If(_parameters.TargetFlag <> 0, _parameters.Target, -1.7E+308)
            Target(2) = If(_parameters.LowerSpecFlag <> 0, _parameters.LowerSpec, -1.7E+308)
            Target(3) = If(_parameters.UpperSpecFlag <> 0, _parameters.UpperSpec, -1.7E+308)

            '{Target, spec limits at beginning and end fo run for title}
            AxisLayoutModule.AddPoint(1, Target(1), Target(2), Target(3), False, data(9).Groups(1), 0, "")
            AxisLayoutModule.AddPoint(_parameters.obscount, Target(1), Target(2), Target(3), False, data(9).Groups(1), 0, "")

            '{ end of point value storage}


            With label
                .Y = "Mean" '{ label for lines on left side of graph }
                If _parameters.LabelVar > 0 Then
                    ' Units is indexed by Gap, which this class does not set here.
                    .X = Units(Gap) '{ substitute for variable in label }
                Else
                    .X = "this"
                End If
                ' .T is built from .Y, so .Y must be assigned first.
                .T = .Y + " by " '{ label string both variable and substitute }
                .G = "Run " '{ string and label for variable time when used as substitute }
                .XVarDataType = _parameters.LabelVarDataType
            End With

            '{ plot points and lines the basic graph }
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.XbarLayout, _parameters.obscount, data, label, DataBoxLineNum1, DataBoxLineNum2, SectionIndices(StartColumn), Keywords, Cursor, Template, ItemRecords, _panel, 0)

        Catch e As Exception
            ' The exception itself is discarded. Only this text reaches _errorMessage.
            _errorMessage = StringTable2.GetText(874291)

        End Try
    End Sub 'BuildXbarPlot

    ''' <summary>
    ''' Exponentially weighted chart. It has no secondary limits, sigma zones or trend line, so
    ''' slots 3 and 5 to 8 stay empty.
    ''' </summary>
    Private Sub BuildEwmaPlot()
        If _parameters.obscount < 1 Then
            Exit Sub

        End If
        Try
            Dim data(9) As AxisLayoutModule.QCPlotLineDataType
            Dim label As ChartStructures.LabelSubstitutesType
            Dim DataBoxLineNum1 As Int32
            Dim DataBoxLineNum2 As Int32

            '{ beginning of point value storage }
            For i As Int32 = 0 To 9
                data(i).Reset(1)
            Next i

            DataBoxLineNum1 = 68 '{ this is the number of the first line of stored points }
            DataBoxLineNum2 = 69 '{ this is the number of the second line of stored points }
            For _pointIndex = 1 To _parameters.obscount '{ this adds point values }
                For j As Int32 = 1 To _points(_pointIndex).NumRawData
                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).RawData(j), data(0).Groups(1))
                Next j

                '{This adds mean, UCL, and LCL}
                If _parameters.PrimaryFlag = 0 Then
                    AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).Ewmaxbar, -1.7E+308, -1.7E+308, True, data(1).Groups(1), _points(_pointIndex).Xruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                Else
                    AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).Ewmaxbar, -1.7E+308, -1.7E+308, _points(_pointIndex).Ewmaxbar > _points(_pointIndex).ExLimits.Upper Or _points(_pointIndex).Ewmaxbar < _points(_pointIndex).ExLimits.Lower, data(1).Groups(1), _points(_pointIndex).Xruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                End If


                If _parameters.PrimaryFlag <> 0 Then
                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).ExLimits.Lower, _points(_pointIndex).ExLimits.Upper, data(4).Groups(1))
                End If

                ' Segment is used here with Abs, as in the subgroup-mean chart.
                AxisLayoutModule.AddPoint(_pointIndex, _parameters.XCenter(Abs(_points(_pointIndex).Segment)), data(2).Groups(1)) '{This adds center line}

            Next _pointIndex

            '{ end of point value storage }


            Dim f(3) As Double
            f(1) = CType(If(_parameters.TargetFlag <> 0, _parameters.Target, -1.7E+308), Double)
            f(2) = CType(If(_parameters.LowerSpecFlag <> 0, _parameters.LowerSpec, -1.7E+308), Double)
            f(3) = CType(If(_parameters.UpperSpecFlag <> 0, _parameters.UpperSpec, -1.7E+308), Double)

            '{Target, spec limits at beginning and end fo run for title}
            AxisLayoutModule.AddPoint(1, f(1), f(2), f(3), False, data(9).Groups(1), 0, "")

            AxisLayoutModule.AddPoint(_parameters.obscount, f(1), f(2), f(3), False, data(9).Groups(1), 0, "")

            '{ set of labels and substitutes }
            With label
                .Y = "EMA" '{ label for lines on left side of graph }
                If _parameters.LabelVar > 0 Then
                    .X = Units(Gap) '{ substitute for variable in label }
                Else
                    .X = "this"
                End If
                .T = .Y + " by " '{ label string both variable and substitute }
                .G = "Run " '{ string and label for variable time when used as substitute }
                .XVarDataType = _parameters.LabelVarDataType
            End With

            '{ plot points and lines the basic graph }
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.EwmaLayout, _parameters.obscount, data, label, DataBoxLineNum1, DataBoxLineNum2, SectionIndices(StartColumn), Keywords, Cursor, Template, ItemRecords, _panel, 0)

        Catch e As Exception
            _errorMessage = StringTable2.GetText(874348)

        End Try

    End Sub 'BuildEwmaPlot

    ''' <summary>
    ''' Moving-average chart. It has the same layout and the same empty slots as the exponentially
    ''' weighted chart.
    ''' </summary>
    Private Sub BuildMovingAveragePlot()
        If _parameters.obscount < 1 Then
            Exit Sub
        End If
        Try
            Dim data(9) As AxisLayoutModule.QCPlotLineDataType
            Dim label As ChartStructures.LabelSubstitutesType
            Dim DataBoxLineNum1 As Int32
            Dim DataBoxLineNum2 As Int32


            '{ beginning of point value storage }

            For i As Int32 = 0 To 9
                data(i).Reset(1)
            Next i
            DataBoxLineNum1 = 72 '{ this is the number of the first line of stored points }
            DataBoxLineNum2 = 73 '{ this is the number of the second line of stored points }
            For _pointIndex = 1 To _parameters.obscount '{ this adds point values }
                For j As Int32 = 1 To _points(_pointIndex).NumRawData
                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).RawData(j), data(0).Groups(1))
                Next j

                '{This adds mean, UCL, and LCL}
                If _parameters.PrimaryFlag = 0 Then
                    AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).MovingAverage, -1.7E+308, -1.7E+308, True, data(1).Groups(1), _points(_pointIndex).Xruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                Else
                    ' Without primary limits every value is flagged. With them, a value exactly on
                    ' a limit is not flagged.
                    AxisLayoutModule.AddLimitLine(_pointIndex, _points(_pointIndex).MovingAverage, -1.7E+308, -1.7E+308, _points(_pointIndex).MovingAverage > _points(_pointIndex).MaLimits.Upper Or _points(_pointIndex).MovingAverage < _points(_pointIndex).MaLimits.Lower, data(1).Groups(1), _points(_pointIndex).Xruns, AxisLabels(_pointIndex), SeriesNames(_pointIndex))
                End If


                If _parameters.PrimaryFlag <> 0 Then
                    AxisLayoutModule.AddPoint(_pointIndex, _points(_pointIndex).MaLimits.Lower, _points(_pointIndex).MaLimits.Upper, data(4).Groups(1))
                End If

                AxisLayoutModule.AddPoint(_pointIndex, _parameters.XCenter(Abs(_points(_pointIndex).Segment)), data(2).Groups(1)) '{This adds center line}

            Next _pointIndex

            '{ end of point value storage }


            Dim f(3) As Double
            f(1) = CType(If(_parameters.TargetFlag <> 0, _parameters.Target, -1.7E+308), Double)
            f(2) = CType(If(_parameters.LowerSpecFlag <> 0, _parameters.LowerSpec, -1.7E+308), Double)
            f(3) = CType(If(_parameters.UpperSpecFlag <> 0, _parameters.UpperSpec, -1.7E+308), Double)

            '{Target, spec limits at beginning and end fo run for title}
            AxisLayoutModule.AddPoint(1, f(1), f(2), f(3), False, data(9).Groups(1), 0, "")

            AxisLayoutModule.AddPoint(_parameters.obscount, f(1), f(2), f(3), False, data(9).Groups(1), 0, "")


            '{ set of labels and substitutes }
            With label
                .Y = "MA" '{ label for lines on left side of graph }
                If _parameters.LabelVar > 0 Then
                    .X = Units(Gap) '{ substitute for variable in label }
                Else
                    .X = "this"
                End If
                .T = .Y + " by " '{ label string both variable and substitute }
                .G = "Run " '{ string and label for variable time when used as substitute }
                .XVarDataType = _parameters.LabelVarDataType
            End With

            '{ plot points and lines the basic graph }
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.MovingAverageLayout, _parameters.obscount, data, label, DataBoxLineNum1, DataBoxLineNum2, SectionIndices(StartColumn), Keywords, Cursor, Template, ItemRecords, _panel, 0)

        Catch e As Exception
            ' Any failure while building this chart ends with this message and nothing drawn.
            _errorMessage = StringTable2.GetText(874415)

        End Try

    End Sub 'BuildMovingAveragePlot

End Class
End Namespace
