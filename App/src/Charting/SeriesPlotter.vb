' Computes and reports the cross-correlation between two variables over a range of lags. Run reads
' the qualifying rows into paired x and y arrays and fills or drops missing values. It then
' centres both series and divides the summed lagged products by the root of their sums of squares.
' The results, indexed by lag plus maxLag, feed a lag chart, a single-series chart, a four-column
' printed table and an optional stored column. The steps share state through class fields rather
' than parameters, so they must run in the order Run calls them: later steps depend on rowCount,
' maxLag and the centred arrays that earlier steps set.
Imports System.Math

Namespace Charting
    Friend NotInheritable Class SeriesPlotter
        Dim colOffset As Integer
        Dim paramIndex As Integer
        Dim rowsPerColumn As Integer
        Dim lagCount As Integer
        Dim termProduct As Double
        Dim plotValue As Double
        Dim reportTitle As String
        Dim errorMessage As String
        Dim colLoop As Integer
        Dim pairCount As Integer
        Dim denominator As Double
        Dim sumSqX As Double
        Dim sumSqY As Double
        Dim meanY As Double
        Dim meanX As Double
        Dim maxY As Double
        Dim minY As Double
        Dim maxX As Double
        Dim minX As Double
        Dim lag As Integer
        Dim nextValue As Double
        Dim prevValue As Double
        ''' <summary>
        ''' Set to 1 + missingOption when any read row has a missing value, so 1, 2 or 3 picks the
        ''' note printed under the table, and 0 prints none.
        ''' </summary>
        Dim missingNote As Integer
        Dim missingCount As Integer
        Dim innerLoop As Integer
        Dim skipObs As Integer
        Dim dropState As Integer
        Dim rowCount As Integer
        Dim seriesPlotFormat As Integer
        Dim sectionCount As Integer
        Dim ccfPlotFormat As Integer
        Dim seriesIndex As Integer
        Dim maxRows As Integer
        Dim displayOption As Integer
        Dim sortOption As Integer
        Dim chartOption As Integer
        Dim yVariableName As String
        Dim yColumn As Integer
        Dim yVariable As Integer
        Dim xVariableName As String
        Dim xColumn As Integer
        Dim xVariable As Integer
        Dim needsExtra As Integer
        Dim storageColumn As Integer
        Dim printMode As Integer
        Dim zeroCount As Integer
        Dim reportOption As Integer
        Dim plotOption As Integer
        Dim graphOption As Integer
        Dim maxLag As Integer
        Dim reportWriter As PlotData.HeType
        Dim rowValues() As Object
        Dim sectionList() As PlotData.SectionListType
        Dim xFactors() As StatisticalTypes.FactorType
        Dim yFactors() As StatisticalTypes.FactorType
        ''' <summary>
        ''' Elements 1 and 2 are tested for a missing x and a missing y after each row is read.
        ''' </summary>
        Dim valueRecords() As ValueModule.ValueType
        Dim rulers() As PlotData.RulerType
        Dim messages() As String
        Dim rawValues() As Object
        ''' <summary>
        ''' 1-based, with entries 1 to rowCount in use; ComputeCorrelations overwrites them in place
        ''' with deviations from the mean.
        ''' </summary>
        Dim xValues() As Double
        ''' <summary>
        ''' Holds 2*maxLag+1 values, and element lag+maxLag is the value at that lag, so for maxLag
        ''' 2, lag -2 is element 0 and lag 2 is element 4.
        ''' </summary>
        Dim correlations() As Double
        Dim auxValues1() As Double
        Dim auxValues2() As Double
        Dim auxValues3() As Double
        Dim seriesLabels() As String
        Dim ccfLabels() As String
        Dim dataRecords() As PlotData.VariableInfo
        Dim panel As BRAVATRO.PanelFrm
        Dim yValues() As Double
        Dim statusCode As Integer
        ''' <summary>
        ''' 0 fills a missing value with the mean of its nearest neighbours, 2 drops the row, and
        ''' any other value carries the nearest earlier value forward.
        ''' </summary>
        Dim missingOption As Integer
        Dim rowIndices() As Integer
        Dim chartIndex1 As Integer
        Dim chartIndex2 As Integer
        Private Sub LoadData()
            ReDim rawValues(ReportSettings.SortColumnIndex)
            rowCount = 0
            ReDim xValues(maxRows)
            ReDim yValues(maxRows)
            ReDim rowIndices(maxRows)
            dropState = 0
            skipObs = 0
            missingNote = 0
            ' Only rows that TryAdvance accepts are read, and rowCount counts the kept rows, so
            ' position i in the arrays is the i-th kept row, not row i.
            For row As Integer = 1 To maxRows
                If ConditionChecker.TryAdvance(row) Then
                    ExportHelpers.ApplyRowValues(row, 2, valueRecords, rawValues, missingCount)
                    If missingCount = 0 Then
                        rowCount = rowCount + 1
                        rowIndices(rowCount) = row
                        xValues(rowCount) = rawValues(xColumn)
                        yValues(rowCount) = rawValues(yColumn)
                    Else
                        missingNote = 1 + missingOption
                        ' Under option 2 a row with any missing value is skipped entirely;
                        ' otherwise the row is kept, and each missing variable gets the -1.7e+308
                        ' marker that the fill pass below looks for.
                        If missingOption <> 2 Then
                            rowCount = rowCount + 1
                            If Not valueRecords(1).IsMissing Then
                                xValues(rowCount) = rawValues(xColumn)
                            Else
                                xValues(rowCount) = -1.7e+308
                                dropState = 1
                            End If
                            If Not valueRecords(2).IsMissing Then
                                yValues(rowCount) = rawValues(yColumn)
                            Else
                                yValues(rowCount) = -1.7e+308
                                skipObs = 1
                            End If
                        End If
                    End If
                End If
            Next
            ' The fill pass runs only when some kept row carries a marker, and it handles y and
            ' then x at each position.
            If dropState = 1 Or skipObs = 1 Then
                For innerLoop = 1 To rowCount
                    If yValues(innerLoop) = -1.7e+308 Then
                        Select Case missingOption
                            Case 0
                                prevValue = -1.7e+308
                                nextValue = -1.7e+308
                                ' Takes the nearest earlier unmarked value for both neighbours;
                                ' because the pass works in place, values filled earlier in this
                                ' loop count as neighbours.
                                For colLoop = innerLoop - 1 To 1 Step -1
                                    If yValues(colLoop) <> -1.7e+308 Then
                                        prevValue = yValues(colLoop)
                                        nextValue = prevValue
                                        Exit For
                                    End If
                                Next
                                ' The nearest later value becomes the next neighbour, and also the
                                ' previous one when nothing earlier exists, so a gap at either
                                ' edge takes the single neighbour available.
                                For colLoop = innerLoop + 1 To rowCount
                                    If yValues(colLoop) <> -1.7e+308 Then
                                        If prevValue = -1.7e+308 Then
                                            prevValue = yValues(colLoop)
                                        End If
                                        nextValue = yValues(colLoop)
                                        Exit For
                                    End If
                                Next
                                If yValues(innerLoop) = -1.7e+308 Then
                                    ' Halving each value before adding keeps the sum within Double
                                    ' range, and two markers give the marker back, so a series
                                    ' with no value left stays marked. For the run 2, gap, gap, 8,
                                    ' the first gap gets (2+8)/2 = 5 and the second gets (5+8)/2 =
                                    ' 6.5.
                                    yValues(innerLoop) = prevValue / 2.0# + nextValue / 2.0#
                                End If
                            Case Else
                                prevValue = -1.7e+308
                                nextValue = -1.7e+308
                                For colLoop = innerLoop - 1 To 1 Step -1
                                    If yValues(colLoop) <> -1.7e+308 Then
                                        prevValue = yValues(colLoop)
                                        nextValue = prevValue
                                        Exit For
                                    End If
                                Next
                                For colLoop = innerLoop + 1 To rowCount
                                    If yValues(colLoop) <> -1.7e+308 Then
                                        If prevValue = -1.7e+308 Then
                                            prevValue = yValues(colLoop)
                                        End If
                                        nextValue = yValues(colLoop)
                                        Exit For
                                    End If
                                Next
                                If yValues(innerLoop) = -1.7e+308 Then
                                    ' Carries the nearest earlier value forward; a leading gap
                                    ' takes the first later value instead.
                                    yValues(innerLoop) = prevValue
                                End If
                        End Select
                    End If
                    If xValues(innerLoop) = -1.7e+308 Then
                        Select Case missingOption
                            Case 0
                                prevValue = -1.7e+308
                                nextValue = -1.7e+308
                                For colLoop = innerLoop - 1 To 1 Step -1
                                    If xValues(colLoop) <> -1.7e+308 Then
                                        prevValue = xValues(colLoop)
                                        nextValue = prevValue
                                        Exit For
                                    End If
                                Next
                                For colLoop = innerLoop + 1 To rowCount
                                    If xValues(colLoop) <> -1.7e+308 Then
                                        If prevValue = -1.7e+308 Then
                                            prevValue = xValues(colLoop)
                                        End If
                                        nextValue = xValues(colLoop)
                                        Exit For
                                    End If
                                Next
                                If xValues(innerLoop) = -1.7e+308 Then
                                    xValues(innerLoop) = prevValue / 2.0# + nextValue / 2.0#
                                End If
                            Case Else
                                prevValue = -1.7e+308
                                nextValue = -1.7e+308
                                For colLoop = innerLoop - 1 To 1 Step -1
                                    If xValues(colLoop) <> -1.7e+308 Then
                                        prevValue = xValues(colLoop)
                                        nextValue = prevValue
                                        Exit For
                                    End If
                                Next
                                For colLoop = innerLoop + 1 To rowCount
                                    If xValues(colLoop) <> -1.7e+308 Then
                                        If prevValue = -1.7e+308 Then
                                            prevValue = xValues(colLoop)
                                        End If
                                        nextValue = xValues(colLoop)
                                        Exit For
                                    End If
                                Next
                                If xValues(innerLoop) = -1.7e+308 Then
                                    xValues(innerLoop) = prevValue
                                End If
                        End Select
                    End If
                Next
            End If
            minX = 1.7e+308
            maxX = -1.7e+308
            minY = 1.7e+308
            maxY = -1.7e+308
            meanX = 0.0#
            meanY = 0.0#
            ' Means and ranges are taken after filling, so filled values count toward them; with
            ' no kept rows the divisions are 0/0 and both means become NaN.
            For innerLoop = 1 To rowCount
                meanY = meanY + yValues(innerLoop)
                meanX = meanX + xValues(innerLoop)
                MathHelper.UpdateMinMax(xValues(innerLoop), minX, maxX)
                MathHelper.UpdateMinMax(yValues(innerLoop), minY, maxY)
            Next
            meanX = meanX / rowCount
            meanY = meanY / rowCount
        End Sub
        Private Sub ComputeCorrelations()
            sumSqY = 0.0#
            sumSqX = 0.0#
            For innerLoop = 1 To rowCount
                ' Centres both series in place, so PlotSeries and any later reader of xValues and
                ' yValues see deviations from the mean, not the values read.
                xValues(innerLoop) = xValues(innerLoop) - meanX
                yValues(innerLoop) = yValues(innerLoop) - meanY
                sumSqY = sumSqY + yValues(innerLoop) * yValues(innerLoop)
                sumSqX = sumSqX + xValues(innerLoop) * xValues(innerLoop)
            Next
            ' The denominator uses the full-length sums of squares for every lag, so wider lags
            ' sum fewer pairs over the same denominator.
            denominator = Sqrt(sumSqY * sumSqX)
            ' Limits the lag so at least 3 pairs remain at the widest lag. For example, 10 rows
            ' and a requested lag of 20 give a lag of 7, with 3 pairs at lag ±7. With fewer than 3
            ' rows, only lag 0 is kept.
            If maxLag > (rowCount - 3) Then maxLag = rowCount - 3
            If maxLag < 0 Then maxLag = 0
            ' ReDim zeroes the array, so when either series is constant and the denominator is 0,
            ' every lag reports 0.
            ReDim correlations(maxLag + maxLag)
            If denominator > 0.0# Then
                For lag = -maxLag To maxLag
                    AppHelpers.Tick()
                    ' Both branches sum y(t)·x(t+lag): a positive lag pairs y with later x, and a
                    ' negative lag pairs y with earlier x. For 5 rows and lag 2 the pairs are
                    ' y1·x3, y2·x4 and y3·x5.
                    If lag >= 0 Then
                        pairCount = rowCount - lag
                        For innerLoop = 1 To pairCount
                            correlations(lag + maxLag) = correlations(lag + maxLag) + yValues(innerLoop) * xValues(innerLoop + lag)
                        Next
                    Else
                        pairCount = rowCount + lag
                        For innerLoop = 1 To pairCount
                            correlations(lag + maxLag) = correlations(lag + maxLag) + xValues(innerLoop) * yValues(innerLoop - lag)
                        Next
                    End If
                    correlations(lag + maxLag) = correlations(lag + maxLag) / denominator
                Next
            End If
        End Sub
        Private Sub PlotCrossCorrelations()
            Dim labels As ChartStructures.LabelSubstitutesType, lines() As ChartStructures.LinePlotLineDataType
            Dim pointCount As Integer
            Try
                ReDim lines(1)
                lines(1).NumGroups = 1
                ReDim lines(1).Groups(1)
                chartIndex1 = 24
                chartIndex2 = 25
                pointCount = 0
                ' Plots one point per lag, with the lag as the horizontal coordinate, so
                ' pointCount ends at 2*maxLag+1.
                For innerLoop = -maxLag To maxLag
                    pointCount = pointCount + 1
                    KMPlotHelpers.AddDataPoint(innerLoop, correlations(innerLoop + maxLag), lines(1).Groups(1))
                Next
                With labels
                    ' The series name is the x name, a joining text and the y name, and the title
                    ' puts the y-axis text in front of it.
                    .M = xVariableName & StringTable2.GetText(292912) & yVariableName
                    .T2 = .M
                    .Y = StringTable2.GetText(356913)
                    .T = .Y & StringTable2.GetText(268544) & .M
                    .X = StringTable2.GetText(735588)
                End With
                KMPlotHelpers.Render(KMPlotHelpers.PlotKind.SingleGroupCentredBounded, pointCount, lines, labels, chartIndex1, chartIndex2, ccfPlotFormat, ccfLabels, dataRecords, panel)
            Catch ex As Exception
                errorMessage = StringTable2.GetText(872205)
            End Try
        End Sub
        Private Sub PlotSeries()
            Dim labels As ChartStructures.LabelSubstitutesType, lines() As ChartStructures.LinePlotLineDataType
            Try
                ReDim lines(1)
                lines(1).NumGroups = 1
                ReDim lines(1).Groups(1)
                chartIndex1 = 28
                chartIndex2 = 29
                ' Points sit at their position among the kept rows; seriesIndex 1 plots x and 2
                ' plots y, both already centred by ComputeCorrelations.
                For innerLoop = 1 To rowCount
                    If seriesIndex = 1 Then
                        plotValue = xValues(innerLoop)
                    ElseIf seriesIndex = 2 Then
                        plotValue = yValues(innerLoop)
                    End If
                    ' Values still carrying the missing marker get no point.
                    If plotValue <> -1.7e+308 Then
                        KMPlotHelpers.AddDataPoint(innerLoop, plotValue, lines(1).Groups(1))
                    End If
                Next
                If seriesIndex = 1 Then
                    labels.Y = xVariableName
                ElseIf seriesIndex = 2 Then
                    labels.Y = yVariableName
                End If
                labels.X = StringTable2.GetText(171937)
                labels.T = StringTable2.GetText(808854) & labels.Y
                KMPlotHelpers.Render(KMPlotHelpers.PlotKind.SingleGroupBounded, rowCount, lines, labels, chartIndex1, chartIndex2, seriesPlotFormat, seriesLabels, dataRecords, panel)
            Catch ex As Exception
                errorMessage = StringTable2.GetText(811407)
            End Try
        End Sub
        Private Sub PrintCorrelationReport()
            ' lagCount is the number of correlations to print, one for each lag from -maxLag to
            ' maxLag.
            lagCount = maxLag + maxLag + 1
            ReportSettings.LayoutSettings.ReportStyle = CInt(lagCount / 4.0#)
            reportWriter.TitleRuler = rulers(6)
            ReportPrinter.PrintReport(reportWriter)
            ReportPrinter.ApplyTabsToSelection(rulers(1), reportWriter)
            ReportPrinter.SetPosition(reportWriter, 1, 1)
            reportWriter.FirstSectionTitle = 1
            ReportPrinter.WriteTitle(messages(12) & StringTable2.GetText(50052) & xVariableName & StringTable2.GetText(292912) & yVariableName, 0, reportWriter)
            ReportPrinter.AddSection(124, 2, sectionCount, sectionList)
            ReportPrinter.SetPosition(reportWriter, 0, 0)
            ReportPrinter.ApplyTabsToSelection(rulers(2), reportWriter)
            ' rowsPerColumn becomes the ceiling of lagCount/4. lagCount is odd, so the quotient
            ' ends in .25 or .75; CInt rounds .75 up, and the loop raises a .25 case by one. For
            ' maxLag 4, lagCount 9 gives CInt(2.25) = 2, which the loop raises to 3.
            rowsPerColumn = CInt(lagCount / 4.0#)
            Do While rowsPerColumn * 4 < lagCount
                rowsPerColumn = rowsPerColumn + 1
            Loop
            ReportPrinter.ApplyTabsToSelection(rulers(3), reportWriter)
            ReportPrinter.SetPosition(reportWriter, 1, 1)
            ' The header line has four column pairs, alternating the texts in messages(3) and
            ' messages(5).
            ReportPrinter.WriteCell(messages(3), 0, messages(5), 0, messages(3), 0, messages(5), 0, messages(3), 0, messages(5), 0, messages(3), 0, messages(5), 0, reportWriter)
            ReportPrinter.SetPosition(reportWriter, 0, 0)
            ReportPrinter.ApplyTabsToSelection(rulers(4), reportWriter)
            ReDim rowValues(8)
            For paramIndex = 1 To rowsPerColumn
                ' Cleared for each line, so an empty cell in the last column does not repeat the
                ' previous line's values.
                ReDim rowValues(8)
                ' Here lag counts the four column pairs, 1 to 4, and it overwrites the value
                ' ComputeCorrelations left in the field.
                For lag = 1 To 4
                    colLoop = rowsPerColumn * (lag - 1) + paramIndex - maxLag - 1
                    If colLoop <= maxLag Then
                        colOffset = 2 * (lag - 1)
                        rowValues(1 + colOffset) = Trim(colLoop)
                        rowValues(2 + colOffset) = FormatHelpers.FormatNumber(correlations(colLoop + maxLag), StringTable2.GetText(802553))
                    End If
                Next
                ReportPrinter.WriteCell(rowValues(1), 0, rowValues(2), printMode, rowValues(3), 0, rowValues(4), printMode, rowValues(5), 0, rowValues(6), printMode, rowValues(7), 0, rowValues(8), printMode, reportWriter)
            Next
            ' Adds the note that matches missingNote, one for each missing option, only when some
            ' row had a gap.
            Select Case missingNote
                Case 1
                    ReportPrinter.Commit(reportWriter)
                    ReportPrinter.WriteCell(StringTable2.GetText(807788), 0, reportWriter)
                Case 2
                    ReportPrinter.Commit(reportWriter)
                    ReportPrinter.WriteCell(StringTable2.GetText(807988), 0, reportWriter)
                Case 3
                    ReportPrinter.Commit(reportWriter)
                    ReportPrinter.WriteCell(StringTable2.GetText(808192), 0, reportWriter)
            End Select
            ReportPrinter.Commit(reportWriter)
            ReportPrinter.Commit(reportWriter)
        End Sub
        Private Sub StoreCorrelations()
            ' Writes nothing unless needsExtra is nonzero and a storage column greater than 0 is
            ' given.
            If needsExtra = 0 Then Exit Sub
            If storageColumn > 0 Then
                colLoop = 0
                ' Lag -maxLag goes to row 1 and each later lag to the next row, 2*maxLag+1 rows in
                ' all.
                For innerLoop = -maxLag To maxLag
                    colLoop = colLoop + 1
                    ExportHelpers.SetCellValue(correlations(innerLoop + maxLag), colLoop, storageColumn)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' Both plotting steps pass dataRecords and panel to the renderer, so both are set
            ' before any step runs.
            dataRecords = Records
            panel = Frm
            ' The report reads rulers by index 1 to 6.
            ReDim rulers(6)
            ' Fills messages from ProcIdNum; the report takes its column headers and title prefix
            ' from it.
            LookupTables.RouteByCode(ProcIdNum, messages)
            LoadData()
            ' Must follow LoadData, which sets rowCount and the means; it also fixes maxLag and
            ' the correlations that the later steps index.
            ComputeCorrelations()
            PlotCrossCorrelations()
            PlotSeries()
            PrintCorrelationReport()
            StoreCorrelations()
        End Sub
    End Class
End Namespace
