' Computes the lag autocorrelations of Residuals about Mean and running Ljung-Box Q values, then
' writes two report tables from them. ComputeCorrelations fills MaxLag, Correlations and
' LjungBoxQ, and both writers read those fields, so it has to run before them.
' WriteCorrelationTable prints the correlations in four interleaved column pairs and then a 2/√n
' bound line. WriteReport prints one row per lag whose lag exceeds MatrixSize, with Q, a p-value
' and a label, restarting its headings when a page fills, and commits the document at the end.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

    Private Sub ComputeCorrelations()
        ' Fewer than four points leave MaxLag, Correlations and LjungBoxQ as they were, because
        ' n−3 must allow at least one lag.
        If SeriesLength < 4 Then Exit Sub
        SampleSize = SeriesLength
        ' MaxLag is n−3 capped at 48, so n=10 gives 7 and n=100 gives 48; keeping every lag at or
        ' below n−3 also keeps the Ljung-Box divisor n−k at 3 or more.
        If (SeriesLength - 3) < 48 Then
            MaxLag = SeriesLength - 3
        Else
            MaxLag = 48
        End If
        ' ReDim without Preserve zeroes both arrays, so the Q accumulation below starts from zero;
        ' index 0 of each is not used.
        ReDim Correlations(MaxLag)
        ReDim LjungBoxQ(MaxLag)
        LagZeroCovariance = 0
        ' The series is 1-based. LagZeroCovariance is the lag-0 autocovariance, with divisor n rather than
        ' n−1.
        For LastIndex = 1 To SeriesLength
            LagZeroCovariance = LagZeroCovariance + _
            ((Residuals(LastIndex) - Mean) ^ 2)
        Next LastIndex
        LagZeroCovariance = LagZeroCovariance / SampleSize
        ' A series whose variance does not exceed the tolerance skips both loops, leaving every
        ' correlation and Q at zero instead of dividing by a near-zero variance.
        If LagZeroCovariance > ReportSettings.Tolerance Then
            For InnerIndex = 1 To MaxLag
                Accumulator = 0
                ' Progress is reported once every five lags.
                If InnerIndex Mod 5 = 0 Then AppHelpers.Tick()
                For LastIndex = 1 To SeriesLength - InnerIndex
                    Accumulator = Accumulator + _
                    ((Residuals(LastIndex) - Mean) _
                    * (Residuals(LastIndex + InnerIndex) - Mean))
                Next LastIndex
                ' The lag-k sum of products uses the same n divisor as lag 0, so the ratio is the
                ' sample autocorrelation r(k).
                Correlations(InnerIndex) = Accumulator / SampleSize / LagZeroCovariance
            Next InnerIndex
            Coefficient = SampleSize * (SampleSize + 2)
            For InnerIndex = 1 To MaxLag
                If InnerIndex Mod 5 = 0 Then AppHelpers.Tick()
                ' Each lag contributes n(n+2)·r(k)²/(n−k).
                LjungBoxTerm = Correlations(InnerIndex) * _
                Coefficient * Correlations(InnerIndex) / (SampleSize - InnerIndex)
                ' Each lag's term is added to its own entry and every later entry, so
                ' LjungBoxQ(m) ends as Q(m) accumulated over lags 1..m.
                For LastIndex = InnerIndex To MaxLag
                    LjungBoxQ(LastIndex) = LjungBoxQ(LastIndex) + _
                    LjungBoxTerm
                Next LastIndex
            Next InnerIndex
        End If
    End Sub

    Private Sub WriteCorrelationTable()
        ReportSettings.LayoutSettings.ReportStyle = CInt(MaxLag / 4)
        ' With n=100 the bound printed at the end is 0.2.
        ConfidenceBound = 2 / Math.Sqrt(SeriesLength)
        ' BlockCount is the row count, MaxLag/4 rounded up; CInt rounds halves to even and can
        ' round down, so the loop raises it, e.g. MaxLag 10 gives CInt(2.5)=2, raised to 3.
        BlockCount = CInt(MaxLag / 4)
        While (BlockCount * 4) < MaxLag
            BlockCount = BlockCount + 1
        End While
        Document.TitleRuler = Rulers(6)
        ReportPrinter.PrintReport(Document)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Document)
        ReportPrinter.SetPosition(Document, 1, 1)
        Document.FirstSectionTitle = 1
        ReportPrinter.WriteTitle( _
        StringTable2.GetText(807366) + Header, _
        0, Document)
        ReportPrinter.AddSection(124, 57, RunLength, Sections)
        ReportPrinter.SetPosition(Document, 0, 0)
        ReportPrinter.ApplyTabsToSelection(Rulers(2), Document)
        ReportPrinter.ApplyTabsToSelection(Rulers(13), Document)
        ReportPrinter.SetPosition(Document, 1, 1)
        ReportPrinter.WriteCell(StringTable2.GetText(735588), _
                                          0, StringTable2.GetText(423529), 0, _
                                          StringTable2.GetText(735588), 0, _
                                          StringTable2.GetText(423529), 0, _
                                          StringTable2.GetText(735588), 0, _
                                          StringTable2.GetText(423529), 0, _
                                          StringTable2.GetText(735588), 0, _
                                          StringTable2.GetText(423529), 0, _
                                          Document)
        ReportPrinter.SetPosition(Document, 0, 0)
        ReportPrinter.ApplyTabsToSelection(Rulers(14), Document)
        For Bucket = 1 To BlockCount
            ' A fresh array for each row keeps positions past MaxLag empty instead of repeating
            ' the previous row's values.
            ReDim Cells(8)
            For InnerIndex = 1 To 4
                ' Lags run down the columns: with MaxLag 7 and two rows, row 1 shows lags 1, 3, 5,
                ' 7 and row 2 shows 2, 4, 6 with its last pair empty.
                Position = Bucket + (InnerIndex - 1) * BlockCount
                If Position <= MaxLag Then
                    Block = 2 * (InnerIndex - 1)
                    Cells(1 + Block) = Position
                    Cells(2 + Block) = FormatHelpers.FormatNumber(Correlations(Position), StringTable2.GetText(802553))
                End If
            Next InnerIndex
            ReportPrinter.WriteCell( _
                    Cells(1), 0, Cells(2), CellWidth, _
                    Cells(3), 0, Cells(4), CellWidth, _
                    Cells(5), 0, Cells(6), CellWidth, _
                    Cells(7), 0, Cells(8), CellWidth, _
                    Document)
        Next Bucket

        ReportPrinter.WriteCell( _
        _labels(58) + StringTable2.GetText(50052) + FormatHelpers.FormatNumber(ConfidenceBound, StringTable2.GetText(802553)), _
        0, Document)

        ReportPrinter.WriteCell("", 0, Document)
    End Sub

    Private Sub WriteReport()
        ReportSettings.LayoutSettings.ReportStyle = MaxLag + 4
        ' Bin 0 means headings are due, so the first printed lag starts with the title and column
        ' headings.
        Bin = 0
        Document.FirstSectionTitle = 1
        For Bucket = 1 To MaxLag
            If Bin = 0 Then
                Document.TitleRuler = Rulers(6)
                ReportPrinter.PrintReport(Document)
                ReportPrinter.ApplyTabsToSelection(Rulers(1), Document)
                ReportPrinter.SetPosition(Document, 1, 1)
                ReportPrinter.WriteTitle( _
                    StringTable2.GetText(807433) + Header, _
                    0, Document)
                ReportPrinter.AddSection(124, 59, RunLength, Sections)
                ReportPrinter.SetPosition(Document, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Rulers(2), Document)
                Bin = 1
                ReportPrinter.ApplyTabsToSelection(Rulers(3), Document)
                ReportPrinter.SetPosition(Document, 1, 1)
                ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(735789), 0, StringTable2.GetText(529533), 0, "", 0, Document)
                ReportPrinter.WriteCell(StringTable2.GetText(735588), 0, _
                      StringTable2.GetText(527415), 0, _
                      StringTable2.GetText(735768), 0, _
                      StringTable2.GetText(527484), 0, _
                      StringTable2.GetText(735812), 0, Document)
                ReportPrinter.SetPosition(Document, 0, 0)
                ReportPrinter.ApplyTabsToSelection(Rulers(3), Document)
            End If
            ReDim Cells(5)
            ' Delta, the lag minus MatrixSize, is printed as the second column and passed to
            ' Evaluate; lags at or below MatrixSize print no row, so MatrixSize 2 starts the table
            ' at lag 3 with Delta 1.
            Delta = Bucket - MatrixSize
            If Delta > 0 Then
                Cells(1) = Bucket
                Cells(2) = Delta
                Cells(3) = FormatHelpers.FormatNumber(LjungBoxQ(Bucket), StringTable2.GetText(804256))
                ' The p-value is one minus what MathHelper2.Evaluate returns for Q and Delta;
                ' below 0.05 selects label 64, otherwise label 65.
                PValue = 1 - MathHelper2.Evaluate(LjungBoxQ(Bucket), Delta)
                Cells(4) = FormatHelpers.FormatNumber(PValue, StringTable2.GetText(802553))
                If PValue < 0.05 Then
                    Cells(5) = _labels(64)
                Else
                    Cells(5) = _labels(65)
                End If
                ReportPrinter.WriteCell( _
                    Cells(1), 0, Cells(2), CellWidth, _
                    Cells(3), CellWidth, _
                    Cells(4), CellWidth, _
                    Cells(5), 0, Document)
                ' When the page's row count reaches its maximum and lags remain, the table is
                ' ended and Bin reset so the next printed lag reprints the title and headings; no
                ' break follows the final lag.
                If ReportSettings.LayoutSettings.CurrentCount = ReportSettings.LayoutSettings.MaxCount And Bucket < MaxLag Then
                    ReportSettings.LayoutSettings.PageIndex = -1
                    Bin = 0
                    ReportPrinter.EndTable(Document)
                End If
            End If
        Next Bucket

        ' The document is committed once, after every row is written.
        ReportPrinter.Commit(Document)
    End Sub

End Class
End Namespace
