' Resolves which data rows a control-chart calculation uses, tests rows against those spans, and
' evaluates subgroup statistics for one segment: a least-squares trend line, seven run-rule
' signals with EWMA and moving-average limits, and the report section listing subgroups the run
' rules flagged. ComputeRowRange fills First/Last and the 1-based rFirst/RLast segment arrays,
' which RowInSegments later reads. EvaluateRunRules carries EWMA state in QcParm (EwmaFirstFlag,
' yLastHold, Newma, NewmaR) from one call to the next, so it must run over a segment's subgroups
' in increasing n. The value -1.7E+308 marks a subgroup statistic with no value in the trend and
' run-rule steps.
Imports BRAVATRO

Namespace Charting
    Module ControlChartHelpers

        ''' <summary>
        ''' Turns RowRange.Method into a span clipped to 1..nRows. Method 0 or any unknown code
        ''' gives all rows. Method 1 uses FirstRow..LastRow, swapped if reversed. Method 2 gives the
        ''' first N rows, Method 3 the last N, and Method 4 parses a row list into several segments.
        ''' For example, Method 3 with nRows = 100 and N = 30 gives 71..100. With N = 150 the start
        ''' would be -49, so it is clipped to 1.
        ''' </summary>
        Public Sub ComputeRowRange(ByRef nRows As Integer, ByRef RowRange As RowRangeType)
            ' New Integer(1) gives slots 0 and 1, and slot 1 holds the single segment. In the
            ' row-list case, rFirst/RLast are read up to NumSegments after ParseBoundPairs
            ' returns, so by then they must hold that many slots.
            RowRange.NumSegments = 1
            RowRange.rFirst = New Integer(1) {}
            RowRange.RLast = New Integer(1) {}
            Select Case RowRange.Method
                Case 0
                    RowRange.First = 1
                    RowRange.Last = nRows
                Case 1
                    ' Reversed bounds are swapped before clipping, so FirstRow 50 with LastRow 10
                    ' gives rows 10..50.
                    If RowRange.FirstRow <= RowRange.LastRow Then
                        RowRange.First = RowRange.FirstRow
                        RowRange.Last = RowRange.LastRow
                    Else
                        RowRange.First = RowRange.LastRow
                        RowRange.Last = RowRange.FirstRow
                    End If
                    If RowRange.First < 1 Then
                        RowRange.First = 1
                    End If
                    If RowRange.Last > nRows Then
                        RowRange.Last = nRows
                    End If
                Case 2
                    RowRange.First = 1
                    RowRange.Last = RowRange.N
                    If RowRange.Last > nRows Then
                        RowRange.Last = nRows
                    End If
                Case 3
                    RowRange.Last = nRows
                    RowRange.First = nRows - RowRange.N + 1
                    If RowRange.First < 1 Then
                        RowRange.First = 1
                    End If
                Case 4
                    ' An empty row list stops here with error 32004, before any parsing.
                    If Len(RowRange.rowList) < 1 Then
                        Error 32004
                    End If
                    Dim seg As Integer
                    ' ParseBoundPairs returns the segment count and leaves each segment's bounds
                    ' in rFirst(seg)/RLast(seg). nRows is passed to it as trimmed text.
                    RowRange.NumSegments = ParserHelpers.ParseBoundPairs(RowRange.rowList, RowRange.rFirst, RowRange.RLast, StringTable2.GetText(822528), Trim(CStr(nRows)))
                    ' First/Last become the envelope of all segments. Segments 20..30 and 5..10
                    ' give First 5 and Last 30, even though rows 11..19 lie in no segment.
                    RowRange.First = RowRange.rFirst(1)
                    RowRange.Last = RowRange.RLast(1)
                    For seg = 2 To RowRange.NumSegments
                        If RowRange.First > RowRange.rFirst(seg) Then
                            RowRange.First = RowRange.rFirst(seg)
                        End If
                        If RowRange.Last < RowRange.RLast(seg) Then
                            RowRange.Last = RowRange.RLast(seg)
                        End If
                    Next
                Case Else
                    RowRange.First = 1
                    RowRange.Last = nRows
            End Select
            ' For every method except the row list, the single span is mirrored into slot 1, so
            ' callers can always walk segments 1..NumSegments the same way.
            If RowRange.Method <> 4 Then
                RowRange.rFirst(1) = RowRange.First
                RowRange.RLast(1) = RowRange.Last
            End If
        End Sub

        ''' <summary>
        ''' The same for a calculation or chart row range (RowRangeExtType): its keep and remove
        ''' settings stay as they are.
        ''' </summary>
        Public Sub ComputeRowRange(ByRef nRows As Integer, ByRef RowRange As RowRangeExtType)
            ' Copies only the fields the other overload reads into a temporary RowRangeType, runs
            ' it, then copies the results back. Array assignment copies the reference, so RowRange
            ' ends up sharing the rFirst/RLast arrays built for the temporary.
            Dim r As New RowRangeType
            r.Method = RowRange.Method
            r.FirstRow = RowRange.FirstRow
            r.LastRow = RowRange.LastRow
            r.N = RowRange.N
            r.rowList = RowRange.rowList
            ComputeRowRange(nRows, r)
            RowRange.First = r.First
            RowRange.Last = r.Last
            RowRange.NumSegments = r.NumSegments
            RowRange.rFirst = r.rFirst
            RowRange.RLast = r.RLast
        End Sub

        ''' <summary>
        ''' The inner edges (in sigma units) of the capability bins 2 to 7, in slots 2 to 7: the
        ''' capability steps count a value into bin Int(z * 100 + 550) \ 100, so bin k holds z from
        ''' k - 5.5 to k - 4.5.
        ''' </summary>
        Public Function CapabilityBinEdges() As Double()
            ' Slot k is the upper edge of bin k. For example, z = 0.3 gives Int(580) \ 100 = 5,
            ' and slot 5 holds 0.5. Slots 0 and 1 hold zeros and carry no edge.
            Return New Double() {0, 0, -2.5, -1.5, -0.5, 0.5, 1.5, 2.5}
        End Function

        ''' <summary>
        ''' True when row lies in a segment of the calculation rows or of the chart rows (set by
        ''' ComputeRowRange): the rows between the segments of a row list are not read. Once the
        ''' subgroup steps have kept the data-row spans in rFirstHold/RLastHold (and turned rFirst/RLast
        ''' into subgroup numbers), the kept spans are the ones a data row is checked against.
        ''' </summary>
        Public Function RowInUse(ByVal row As Integer, ByRef p As QCXbarParmsType) As Boolean
            ' OrElse skips the chart rows once the row is found in the calculation rows.
            Return RowInSegments(row, p.CalcRows) OrElse RowInSegments(row, p.ChartRows)
        End Function

        ''' <summary>
        ''' If(a, b) takes the Hold arrays whenever they exist, so the kept data-row spans win over
        ''' rFirst/RLast. With no arrays at all, only the First..Last envelope is tested. Segments
        ''' 1..10 and 21..30 reject row 15, even though the envelope is 1..30.
        ''' </summary>
        Private Function RowInSegments(ByVal row As Integer, ByRef r As RowRangeExtType) As Boolean
            Dim firsts() As Integer = If(r.rFirstHold, r.rFirst)
            Dim lasts() As Integer = If(r.RLastHold, r.RLast)
            If firsts Is Nothing Then Return row >= r.First And row <= r.Last
            For seg As Integer = 1 To r.NumSegments
                If row >= firsts(seg) And row <= lasts(seg) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The exceptions section of a control-chart report for segment seg: each subgroup flagged
        ''' by a run rule (Xruns or Rruns) with its row, mean, range or SD and label, the table heading again
        ''' after every MaxCount lines; with no exceptions one page saying so. FirstRows/LastRows
        ''' are the segments' row spans, PointLabels the subgroup labels, Decimals the digits of the
        ''' values. (The procedures' own copies of this step are not in the files; ChartData's
        ''' WriteExceptionReport is the one that is.)
        ''' </summary>
        Public Sub WriteRunExceptions(ByVal seg As Integer, ByRef p As QCXbarParmsType, ByRef Xbars() As Xbartype, ByRef FirstRows() As Integer, ByRef LastRows() As Integer, ByRef PointLabels() As String, ByRef Messages() As String, ByRef Rulers() As PlotData.RulerType, ByRef SectionCount As Integer, ByRef SectionList() As PlotData.SectionListType, ByVal Decimals As Integer, ByRef He As PlotData.HeType, ByVal Panel As PanelFrm)
            Dim lines As Integer = 0
            Dim cells() As Object
            ' Opens report section 28 and echoes Messages(28) to the panel's notes before any
            ' output.
            ReportPrinter.AddSection(128, 28, SectionCount, SectionList)
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(28))
            ' The report style is 3 when there are no exceptions and rises by one for each
            ' exception counted in p.NumExceptions.
            ReportSettings.LayoutSettings.ReportStyle = 3 + p.NumExceptions
            ' With no exceptions, one page with a heading and a single message cell is written,
            ' and the subgroup loop never runs.
            If p.NumExceptions = 0 Then
                He.TitleRuler = Rulers(6)
                ReportPrinter.PrintReport(He)
                AppHelpers.Tick()
                ReportPrinter.ApplyTabsToSelection(Rulers(1), He)
                ReportPrinter.SetPosition(He, 1, 1)
                He.FirstSectionTitle = 1
                ReportPrinter.WriteLabel(StringTable2.GetText(823436), StringTable2.GetText(823436), 0, He)
                ReportPrinter.ApplyTabsToSelection(Rulers(4), He)
                ReportPrinter.Commit(He)
                ReportPrinter.SetPosition(He, 0, 0)
                ReportPrinter.WriteCell(StringTable2.GetText(875690), 0, He)
                ReportPrinter.Commit(He)
                Exit Sub
            End If
            For n As Integer = 1 To p.obscount
                ' Segments are compared by absolute value, so subgroups stored with a negative
                ' segment number still belong to seg here.
                If seg = Math.Abs(Xbars(n).Segment) Then
                    If Xbars(n).Xruns <> 0 Or Xbars(n).Rruns <> 0 Then
                        ' The title and the two header rows are written at the start of every
                        ' block. After each EndTable, lines is 0 again, so the next flagged
                        ' subgroup repeats the heading.
                        If lines = 0 Then
                            He.TitleRuler = Rulers(6)
                            ReportPrinter.PrintReport(He)
                            AppHelpers.Tick()
                            ReportPrinter.ApplyTabsToSelection(Rulers(1), He)
                            ReportPrinter.SetPosition(He, 1, 1)
                            ' The title appends the segment's row span, from FirstRows(seg) to
                            ' LastRows(seg), to the section message.
                            Dim rowsText As String = StringTable2.GetText(874177) & FirstRows(seg) & StringTable2.GetText(819697) & LastRows(seg)
                            He.FirstSectionTitle = 1
                            ReportPrinter.WriteLabel(Messages(28) & rowsText, Messages(28) & rowsText, 0, He)
                            ReportPrinter.ApplyTabsToSelection(Rulers(4), He)
                            Dim spreadLabel As String
                            If p.RangeChart = 0 Then
                                spreadLabel = StringTable2.GetText(179036)
                            Else
                                spreadLabel = StringTable2.GetText(413402)
                            End If
                            ' Two header rows of five columns. The spread column is labelled by
                            ' RangeChart: 0 means range, anything else means standard deviation.
                            ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(83544), 0, "", 0, He)
                            ReportPrinter.WriteCell(StringTable2.GetText(83544), 0, StringTable2.GetText(339307), 0, spreadLabel, 0, StringTable2.GetText(260853), 0, StringTable2.GetText(789419), 0, He)
                            ReportPrinter.SetPosition(He, 0, 0)
                        End If
                        lines = lines + 1
                        ' ReDim without Preserve gives fresh Nothing slots. So when only Rruns is
                        ' set, cells(5) stays Nothing and the rule column prints empty. Slot 0 is
                        ' unused.
                        ReDim cells(6)
                        cells(1) = Xbars(n).Row
                        cells(2) = Xbars(n).xbar
                        If p.RangeChart = 0 Then
                            cells(3) = Xbars(n).Range
                        Else
                            cells(3) = Xbars(n).StandardDeviation
                        End If
                        cells(4) = PointLabels(n)
                        If Xbars(n).Xruns <> 0 Then
                            ' Messages(10 + |Xruns|) picks the message for the rule number. The
                            ' sign of Xruns, which gives the side, is dropped.
                            cells(5) = StringTable2.GetText(875811) & Messages(10 + Math.Abs(Xbars(n).Xruns))
                        End If
                        ReportPrinter.WriteCell(cells(1), 0, cells(2), Decimals, cells(3), Decimals, cells(4), 0, cells(5), 0, He)
                    End If
                End If
                ' This test runs for every n, flagged or not. The table is closed when a block
                ' reaches MaxCount lines or the last subgroup is reached.
                If lines = ReportSettings.LayoutSettings.MaxCount Or n = p.obscount Then
                    lines = 0
                    ReportPrinter.EndTable(He)
                End If
            Next
            ReportPrinter.Commit(He)
        End Sub

        ''' <summary>
        ''' Fits value = Intercept + Slope * Row by least squares over segment seg, in two passes:
        ''' first the means, then the centred sums. The value is xbar for ChartType 1, SSTotal for
        ''' 99, and otherwise range or SD according to RangeChart. Unlike the other steps, Segment
        ''' must equal seg exactly, so negative-segment subgroups are left out. For example, rows 1,
        ''' 2, 3 with values 2, 4, 6 give means 2 and 4, sxx = 2 and sxy = 4, hence Slope 2 and
        ''' Intercept 0.
        ''' </summary>
        Public Sub ComputeRegressionLine(ByRef seg As Integer, ByRef nxbars As Integer, ByRef ChartType As Integer, ByRef RangeChart As Integer, ByRef Xbars() As Xbartype, ByRef Intercept As Double, ByRef Slope As Double, ByRef PanelFrm As PanelFrm)
            Dim count, x As Integer
            Dim rangeValue As Double
            Dim meanRow As Double = 0
            Dim sxx, sxy As Double
            Dim meanValue As Double = 0
            sxx = 0
            sxy = 0
            Dim syy As Double = 0
            count = 0
            Dim dx, value As Double
            For x = 1 To nxbars
                ' Every 1000 subgroups, yields with Tick and writes the progress count to the
                ' notes.
                If x Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(x))
                End If
                If Xbars(x).Segment = seg Then
                    If ChartType = 1 Then
                        value = Xbars(x).xbar
                    ElseIf ChartType = 99 Then
                        value = Xbars(x).SSTotal
                    Else
                        If RangeChart = 0 Then
                            rangeValue = Xbars(x).Range
                        Else
                            rangeValue = Xbars(x).StandardDeviation
                        End If
                        value = rangeValue
                    End If
                    ' A point counts only if its subgroup has data (Count > 0, except for SSTotal
                    ' charts) and its value is not the -1.7E+308 marker. The second pass applies
                    ' the same test, so both passes see the same points.
                    If (Xbars(x).Count > 0 Or ChartType = 99) And Not (value = -1.7E+308) Then
                        meanRow += Xbars(x).Row
                        meanValue += value
                        count = count + 1
                    End If
                End If
            Next
            ' Fewer than two usable points cannot define a slope, so a zero line is returned.
            If count < 2 Then
                Intercept = 0
                Slope = 0
                Exit Sub
            End If
            AppHelpers.Tick()
            meanRow /= count
            meanValue /= count
            For x = 1 To nxbars
                If x Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(x))
                End If
                If Xbars(x).Segment = seg Then
                    Select Case ChartType
                        Case 1
                            value = Xbars(x).xbar
                        Case 99
                            value = Xbars(x).SSTotal
                        Case Else
                            If RangeChart = 0 Then
                                value = Xbars(x).Range
                            Else
                                value = Xbars(x).StandardDeviation
                            End If
                    End Select
                    ' Sums are taken about the means, and the same filter as the first pass
                    ' decides which points count.
                    If (Xbars(x).Count > 0 Or ChartType = 99) And Not (value = -1.7E+308) Then
                        dx = Xbars(x).Row - meanRow
                        value -= meanValue
                        sxx += dx * dx
                        sxy += dx * value
                        syy += value * value
                    End If
                End If
            Next
            AppHelpers.Tick()
            ' sxx is 0 when all usable points share one Row. The fit then falls back to a flat
            ' line at the mean value.
            If sxx > 0 Then
                Slope = sxy / sxx
                Intercept = meanValue - Slope * meanRow
            Else
                Intercept = meanValue
                Slope = 0
            End If
        End Sub

        ''' <summary>
        ''' Sets SignalArray(1..7) to +1 (high side), -1 (low side) or 0 for seven run rules tested
        ''' at subgroup n. It also fills n's EWMA and moving-average values and limits. Every window
        ''' looks back from n only, so signals depend on earlier subgroups having been evaluated
        ''' first.
        ''' </summary>
        Public Sub EvaluateRunRules(ByRef seg As Integer, ByRef n As Integer, ByRef col As Integer, ByRef QcParm As QCXbarParmsType, ByRef CenterLines(,) As Double, ByRef Sigmas(,) As Double, ByRef RangeCenters(,) As Double, ByRef SdCenters(,) As Double, ByRef Xbars() As Xbartype, ByRef SignalArray() As Integer, ByRef PanelFrm As PanelFrm)
            ' ReDim clears every signal on each call. A subgroup with Count 0 returns with all
            ' zeros, and its EWMA and moving-average fields are not touched.
            ReDim SignalArray(7)
            If Xbars(n).Count = 0 Then
                Exit Sub
            End If
            Dim lower3, upper3, lower2, upper2, center, lower1, maCount, upper1 As Double
            Dim k, maIndex, idx As Integer
            Dim maHalfWidth As Double
            Dim j As Integer
            Dim sigma As Double
            ' For an xbar chart, sigma is that of a subgroup mean. Sigmas(seg, col) = 2 with Count
            ' = 4 gives 1, so the zones are center ±1, ±2 and ±3. FixedMeanInt picks column 0 or
            ' column 1 of CenterLines.
            If QcParm.ChartType = 1 Then
                If Xbars(n).Count = 1 Then
                    sigma = Sigmas(seg, col)
                Else
                    sigma = Sigmas(seg, col) / Math.Sqrt(Xbars(n).Count)
                End If
                If QcParm.FixedMeanInt = 0 Then
                    center = CenterLines(seg, 1)
                Else
                    center = CenterLines(seg, 0)
                End If
            ElseIf QcParm.RangeChart = 0 Then
                center = RangeCenters(seg, col)
                sigma = Sigmas(seg, col) * QcParm.ThirdMeanConstant
            Else
                center = SdCenters(seg, col)
                sigma = Sigmas(seg, col) * QcParm.FirstMeanConstant
            End If
            upper1 = center + sigma
            lower1 = center - sigma
            upper2 = center + sigma + sigma
            lower2 = center - sigma - sigma
            upper3 = center + sigma + sigma + sigma
            lower3 = center - sigma - sigma - sigma
            Dim below, above As Integer
            Dim value, prevValue As Double
            ' Rule 1: the current point lies beyond 3 sigma on either side.
            If QcParm.ChartType = 1 Then
                If Xbars(n).xbar > upper3 Then
                    SignalArray(1) = 1
                End If
                If Xbars(n).xbar < lower3 Then
                    SignalArray(1) = -1
                End If
                If QcParm.ShowEwmaXbar <> 0 Then
                    ' The first EWMA point is seeded from the centre line. Later points chain from
                    ' yLastHold, the previous EWMA value. EwmaFirstFlag and Newma are only ever
                    ' raised here, so they must be reset before a new series.
                    If QcParm.EwmaFirstFlag = 0 Then
                        QcParm.EwmaFirstFlag = 1
                        Xbars(n).Ewmaxbar = Xbars(n).xbar * QcParm.Ewma + (1 - QcParm.Ewma) * center
                    Else
                        Xbars(n).Ewmaxbar = Xbars(n).xbar * QcParm.Ewma + (1 - QcParm.Ewma) * QcParm.yLastHold
                    End If
                    ' Each EWMA value and its limits are passed to MathHelper.UpdateMinMax with
                    ' the xewmamin/xewmamax pair.
                    MathHelper.UpdateMinMax(Xbars(n).Ewmaxbar, QcParm.xewmamin, QcParm.xewmamax)
                    QcParm.Newma = QcParm.Newma + 1
                    ' The half-width is PrimaryMult * sigma * Sqrt(EwmaFactor * (1 - (1 - Ewma)^(2
                    ' * Newma + 2))). For example, Ewma 0.2 with Newma 1 gives the factor 1 -
                    ' 0.8^4 = 0.5904. The term tends to EwmaFactor as Newma grows, so the limits
                    ' widen toward a steady width.
                    QcParm.EwmaAdjustment = Math.Sqrt(QcParm.EwmaFactor * (1 - (1 - QcParm.Ewma) ^ (2 * QcParm.Newma + 2)))
                    QcParm.EwmaAdjustment = QcParm.EwmaAdjustment * sigma * QcParm.PrimaryMult
                    Xbars(n).ExLimits.Lower = center - QcParm.EwmaAdjustment
                    Xbars(n).ExLimits.Upper = center + QcParm.EwmaAdjustment
                    MathHelper.UpdateMinMax(Xbars(n).ExLimits.Upper, QcParm.xewmamin, QcParm.xewmamax)
                    MathHelper.UpdateMinMax(Xbars(n).ExLimits.Lower, QcParm.xewmamin, QcParm.xewmamax)
                    QcParm.yLastHold = Xbars(n).Ewmaxbar
                End If
                If QcParm.ShowMA <> 0 Then
                    ' Averages up to MaWidth subgroups ending at n that share the segment.
                    ' Subgroups are picked by segment alone, with no Count test. At n = 2 with
                    ' MaWidth 4, only subgroups 2 and 1 exist, so maCount is 2.
                    maCount = 0
                    Dim maSum As Double = 0
                    For j = 1 To QcParm.MaWidth
                        maIndex = n - j + 1
                        If maIndex > 0 Then
                            If Math.Abs(Xbars(maIndex).Segment) = seg Then
                                maCount += 1
                                maSum += Xbars(maIndex).xbar
                            End If
                        End If
                    Next
                    If maCount > 0 Then
                        Xbars(n).MovingAverage = maSum / maCount
                        MathHelper.UpdateMinMax(Xbars(n).MovingAverage, QcParm.MAmin, QcParm.MAmax)
                        QcParm.Nma = QcParm.Nma + 1
                        ' Limits narrow with the number averaged. With sigma 1, PrimaryMult 3 and
                        ' maCount 2, the half-width is 3 / 1.414, about 2.12.
                        maHalfWidth = sigma * QcParm.PrimaryMult / Math.Sqrt(maCount)
                        Xbars(n).MaLimits.Lower = center - maHalfWidth
                        Xbars(n).MaLimits.Upper = center + maHalfWidth
                        MathHelper.UpdateMinMax(Xbars(n).MaLimits.Upper, QcParm.MAmin, QcParm.MAmax)
                        MathHelper.UpdateMinMax(Xbars(n).MaLimits.Lower, QcParm.MAmin, QcParm.MAmax)
                    End If
                End If
            Else
                If QcParm.RangeChart = 0 Then
                    value = Xbars(n).Range
                Else
                    value = Xbars(n).StandardDeviation
                End If
                ' A negative value, including the -1.7E+308 marker, skips rule 1 and the range
                ' EWMA for this subgroup.
                If value >= 0 Then
                    If value > upper3 Then
                        SignalArray(1) = 1
                    End If
                    If value < lower3 Then
                        SignalArray(1) = -1
                    End If
                    If QcParm.ShowEwmaR <> 0 Then
                        QcParm.NewmaR = QcParm.NewmaR + 1
                        ' The range EWMA uses the same EwmaFirstFlag and yLastHold as the xbar
                        ' EWMA, with NewmaR counted before the limit is computed.
                        If QcParm.EwmaFirstFlag = 0 Then
                            QcParm.EwmaFirstFlag = 1
                            Xbars(n).EwmaRbar = value * QcParm.Ewma + (1 - QcParm.Ewma) * center
                        Else
                            Xbars(n).EwmaRbar = value * QcParm.Ewma + (1 - QcParm.Ewma) * QcParm.yLastHold
                        End If
                        MathHelper.UpdateMinMax(Xbars(n).EwmaRbar, QcParm.REWMAmin, QcParm.REWMAmax)
                        QcParm.EwmaAdjustment = Math.Sqrt(QcParm.EwmaFactor * (1 - (1 - QcParm.Ewma) ^ (2 * QcParm.NewmaR + 2)))
                        QcParm.EwmaAdjustment = QcParm.EwmaAdjustment * sigma * QcParm.PrimaryMult
                        Xbars(n).ErLimits.Lower = center - QcParm.EwmaAdjustment
                        ' The lower limit is floored at 0 because range and SD cannot be negative.
                        If Xbars(n).ErLimits.Lower < 0 Then
                            Xbars(n).ErLimits.Lower = 0
                        End If
                        Xbars(n).ErLimits.Upper = center + QcParm.EwmaAdjustment
                        MathHelper.UpdateMinMax(Xbars(n).ErLimits.Upper, QcParm.REWMAmin, QcParm.REWMAmax)
                        MathHelper.UpdateMinMax(Xbars(n).ErLimits.Lower, QcParm.REWMAmin, QcParm.REWMAmax)
                        QcParm.yLastHold = Xbars(n).EwmaRbar
                    End If
                End If
            End If

            above = 0
            below = 0
            ' Rule 2: at least 2 of the 3 subgroups ending at n lie beyond 2 sigma on the same
            ' side. Subgroups that are empty or in another segment still take a place in the
            ' window but add nothing.
            For k = 0 To 2
                idx = n - k
                If idx >= 1 Then
                    If Xbars(idx).Count > 0 And Math.Abs(Xbars(idx).Segment) = seg Then
                        If QcParm.ChartType = 1 Then
                            If Xbars(idx).xbar > upper2 Then
                                above = above + 1
                            End If
                            If Xbars(idx).xbar < lower2 Then
                                below = below + 1
                            End If
                        Else
                            If QcParm.RangeChart = 0 Then
                                value = Xbars(idx).Range
                            Else
                                value = Xbars(idx).StandardDeviation
                            End If
                            If value > -1.7E+308 Then
                                If value > upper2 Then
                                    above = above + 1
                                End If
                                If value < lower2 Then
                                    below = below + 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            If above >= 2 Then
                SignalArray(2) = 1
            End If
            If below >= 2 Then
                SignalArray(2) = -1
            End If

            above = 0
            below = 0
            ' Rule 3: at least 4 of the last 5 subgroups lie beyond 1 sigma on the same side. The
            ' window works as in rule 2.
            For k = 0 To 4
                idx = n - k
                If idx >= 1 Then
                    If Xbars(idx).Count > 0 And Math.Abs(Xbars(idx).Segment) = seg Then
                        If QcParm.ChartType = 1 Then
                            If Xbars(idx).xbar > upper1 Then
                                above = above + 1
                            End If
                            If Xbars(idx).xbar < lower1 Then
                                below = below + 1
                            End If
                        Else
                            If QcParm.RangeChart = 0 Then
                                value = Xbars(idx).Range
                            Else
                                value = Xbars(idx).StandardDeviation
                            End If
                            If value > -1.7E+308 Then
                                If value > upper1 Then
                                    above = above + 1
                                End If
                                If value < lower1 Then
                                    below = below + 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            If above >= 4 Then
                SignalArray(3) = 1
            End If
            If below >= 4 Then
                SignalArray(3) = -1
            End If

            above = 0
            below = 0
            ' Rule 4: 8 subgroups in a row on one side of the centre. This needs n >= 8. The loop
            ' stops as soon as both sides have appeared. A point exactly on the centre counts for
            ' neither side, as does any skipped subgroup, and either one keeps the count below 8.
            For k = 0 To 7
                If n < 8 Then
                    Exit For
                End If
                idx = n - k
                If idx >= 1 Then
                    If Xbars(idx).Count > 0 And Math.Abs(Xbars(idx).Segment) = seg Then
                        If QcParm.ChartType = 1 Then
                            If Xbars(idx).xbar > center Then
                                above = above + 1
                            End If
                            If Xbars(idx).xbar < center Then
                                below = below + 1
                            End If
                        Else
                            If QcParm.RangeChart = 0 Then
                                value = Xbars(idx).Range
                            Else
                                value = Xbars(idx).StandardDeviation
                            End If
                            If value > -1.7E+308 Then
                                If value > center Then
                                    above = above + 1
                                End If
                                If value < center Then
                                    below = below + 1
                                End If
                            End If
                        End If
                    End If
                End If
                If above > 0 And below > 0 Then
                    Exit For
                End If
            Next
            If above >= 8 Then
                SignalArray(4) = 1
            End If
            If below >= 8 Then
                SignalArray(4) = -1
            End If

            above = 0
            ' Rule 5: 15 subgroups in a row strictly inside 1 sigma, which needs n >= 15. The loop
            ' stops at the first subgroup that fails or is skipped, because the count then falls
            ' behind k + 1. Only +1 is ever set.
            For k = 0 To 14
                If n < 15 Then
                    Exit For
                End If
                idx = n - k
                If idx >= 1 Then
                    If Xbars(idx).Count > 0 And Math.Abs(Xbars(idx).Segment) = seg Then
                        If QcParm.ChartType = 1 Then
                            If Xbars(idx).xbar < upper1 And Xbars(idx).xbar > lower1 Then
                                above = above + 1
                            End If
                        Else
                            If QcParm.RangeChart = 0 Then
                                value = Xbars(idx).Range
                            Else
                                value = Xbars(idx).StandardDeviation
                            End If
                            If value > -1.7E+308 AndAlso (value < upper1 And value > lower1) Then
                                above = above + 1
                            End If
                        End If
                    End If
                End If
                If above <> k + 1 Then
                    Exit For
                End If
            Next
            If above >= 15 Then
                SignalArray(5) = 1
            End If

            above = 0
            ' Rule 6: 8 subgroups in a row outside 1 sigma, on either side and mixed sides
            ' allowed. It stops at the first miss, the same way as rule 5, and only +1 is set.
            For k = 0 To 7
                If n < 8 Then
                    Exit For
                End If
                idx = n - k
                If idx >= 1 Then
                    If Xbars(idx).Count > 0 And Math.Abs(Xbars(idx).Segment) = seg Then
                        If QcParm.ChartType = 1 Then
                            If Xbars(idx).xbar > upper1 Or Xbars(idx).xbar < lower1 Then
                                above = above + 1
                            End If
                        Else
                            If QcParm.RangeChart = 0 Then
                                value = Xbars(idx).Range
                            Else
                                value = Xbars(idx).StandardDeviation
                            End If
                            If value > -1.7E+308 AndAlso (value > upper1 Or value < lower1) Then
                                above = above + 1
                            End If
                        End If
                    End If
                End If
                If above <> k + 1 Then
                    Exit For
                End If
            Next
            If above >= 8 Then
                SignalArray(6) = 1
            End If

            ' Rule 7: six consecutive rises or falls, comparing each of subgroups n-5..n with its
            ' predecessor. This rule tests Count on both subgroups but not Segment, so a
            ' comparison can span a segment boundary.
            If n > 5 Then
                above = 0
                below = 0
                For k = -5 To 0
                    idx = n + k
                    If idx >= 2 AndAlso (Xbars(idx).Count > 0 And Xbars(idx - 1).Count > 0) Then
                        If QcParm.ChartType = 1 Then
                            If Xbars(idx).xbar > Xbars(idx - 1).xbar Then
                                above = above + 1
                            End If
                            If Xbars(idx).xbar < Xbars(idx - 1).xbar Then
                                below = below + 1
                            End If
                        Else
                            If QcParm.RangeChart = 0 Then
                                value = Xbars(idx).Range
                                prevValue = Xbars(idx - 1).Range
                            Else
                                value = Xbars(idx).StandardDeviation
                                prevValue = Xbars(idx - 1).StandardDeviation
                            End If
                            ' Only the current value is checked against the -1.7E+308 marker; the
                            ' previous value is compared as it stands.
                            If value > -1.7E+308 Then
                                If value > prevValue Then
                                    above = above + 1
                                End If
                                If value < prevValue Then
                                    below = below + 1
                                End If
                            End If
                        End If
                    End If
                Next
                If above >= 6 Then
                    SignalArray(7) = 1
                End If
                If below >= 6 Then
                    SignalArray(7) = -1
                End If
            End If
        End Sub

    End Module
End Namespace
