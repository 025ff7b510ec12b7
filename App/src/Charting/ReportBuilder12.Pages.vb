' Builds the report's front page, detail sheet and data-row pages into ReportBlock through
' ReportPrinter. Each page follows the same order: set ReportStyle and TitleRuler, call
' PrintReport, apply a ruler, write a title, then write cells and Commit. The pages share _size,
' _slotCount, _rulers, _messageTexts and the number format in IntOption91. WriteDataRows calls
' WriteColumnHeaders whenever its per-page row counter is zero, so headers repeat on each page.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    Private Sub WriteFrontPage()

        ' When IntOption101 is 2 the front page is skipped entirely and no section is added to
        ' SectionListArray.
        If IntOption101 = 2 Then Exit Sub

        Dim PI As Integer
        Dim PD As Integer

        PI = 93
        PD = 74
        ReportPrinter.AddSection(PI, PD, IntOption110, SectionListArray)
        ' The style rises with the item count, so _size 3 gives style 10.
        ReportSettings.LayoutSettings.ReportStyle = 7 + _size
        ReportBlock.TitleRuler = _rulers(6)
        ' TitleRuler and ReportStyle must be set before PrintReport starts the page, as in every
        ' page method here.
        ReportPrinter.PrintReport(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ReportBlock.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_messageTexts(74), 0, ReportBlock)

        ReportPrinter.ApplyTabsToSelection(_rulers(11), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 0)
        ReportPrinter.WriteCell("", 0, _messageTexts(3), 0, _messageTexts(93), 0, ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ReportPrinter.WriteCell(_messageTexts(77), 0, _messageTexts(76), 0, _messageTexts(78), 0, ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 0, 0)

        ' One row per item. IntOption38 is a field, so after the loop it holds _size + 1.
        For IntOption38 = 1 To _size
            ' A count of 1 or less is written as text with two suffixes appended, so 1 becomes "1"
            ' plus the suffix text. Larger counts are passed as the integer itself.
            If IntArray17(IntOption38) <= 1 Then
                ReportPrinter.WriteCell(TextArray10(IntArray12(IntOption38)), 0, Format(IntArray17(IntOption38), "") & StringTable2.GetText(50052) & _messageTexts(13), 0, SeriesArray12(IntOption38), IntOption91, ReportBlock)
            Else
                ReportPrinter.WriteCell(TextArray10(IntArray12(IntOption38)), 0, IntArray17(IntOption38), 0, SeriesArray12(IntOption38), IntOption91, ReportBlock)
            End If
        Next
        ' This Commit closes the item table before ruler 12 is applied for the three summary
        ' lines.
        ReportPrinter.Commit(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(12), ReportBlock)
        ReportPrinter.WriteCell(_messageTexts(79), 0, RealOption13, IntOption91, ReportBlock)
        ReportPrinter.WriteCell(_messageTexts(80), 0, RealOption17, IntOption91, ReportBlock)
        ReportPrinter.WriteCell(_messageTexts(81), 0, RealOption75, IntOption91, ReportBlock)
        ReportPrinter.Commit(ReportBlock)

    End Sub


    Private Sub WriteDetailSheet()

        BuildLookupTable()

        ' The style is fixed at 23 here, unlike the front page, where it depends on _size.
        ReportSettings.LayoutSettings.ReportStyle = 23
        ReportBlock.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ReportBlock.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_messageTexts(31), 0, ReportBlock)
        ReportPrinter.AddSection(94, 31, IntOption110, SectionListArray)
        ReportPrinter.SetPosition(ReportBlock, 0, 0)
        ReportPrinter.ApplyTabsToSelection(_rulers(3), ReportBlock)

        ' The first two cells split IntOption72 into the part outside _keptTermCount and
        ' _keptTermCount itself, so together they add up to IntOption72.
        ReportPrinter.WriteCell(_messageTexts(32), 0, CStr(Me.IntOption72 - _keptTermCount), IntOption91, ReportBlock)
        ReportPrinter.WriteCell(_messageTexts(33), 0, CStr(_keptTermCount), IntOption91, ReportBlock)
        ReportPrinter.WriteCell(_messageTexts(34), 0, FormatHelpers.FormatNumber(Me.RealOption74, StringTable2.GetText(802534)), IntOption91, ReportBlock)
        ReportPrinter.WriteCell(_messageTexts(35), 0, FormatHelpers.FormatNumber(Me._rSquared, StringTable2.GetText(802534)), IntOption91, ReportBlock)
        ReportPrinter.Commit(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(4), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ReportBlock.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_messageTexts(36), 0, ReportBlock)

        ' Writes one column heading per item, up to six. Any _size above 5 falls to Case Else,
        ' which writes all six.
        Select Case _size
            Case 1
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(2624), 0, ReportBlock)
            Case 2
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(2624), 0, StringTable2.GetText(2604), 0, ReportBlock)
            Case 3
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(2624), 0, StringTable2.GetText(2604), 0, StringTable2.GetText(2584), 0, ReportBlock)
            Case 4
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(2624), 0, StringTable2.GetText(2604), 0, StringTable2.GetText(2584), 0, StringTable2.GetText(2547), 0, ReportBlock)
            Case 5
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(2624), 0, StringTable2.GetText(2604), 0, StringTable2.GetText(2584), 0, StringTable2.GetText(2547), 0, StringTable2.GetText(276859), 0, ReportBlock)
            Case Else
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(2624), 0, StringTable2.GetText(2604), 0, StringTable2.GetText(2584), 0, StringTable2.GetText(2547), 0, StringTable2.GetText(276859), 0, StringTable2.GetText(171800), 0, ReportBlock)
        End Select
        ReportPrinter.SetPosition(ReportBlock, 0, 0)

        ' IntOption55 counts through every cell of the triangle below and picks the 3-character
        ' field in the code string, so it must start at zero.
        Me.IntOption55 = 0
        ' TextArray01 is passed here and read as a label lookup inside the loop.
        Me.IntOption01 = LineParser.GetColumnCount(ReportSettings.ColumnHeaders(199), StringTable2.GetText(76844), TextArray01)

        For _rowIndex = 1 To _size
            ' Indices 1 to 7 are used: 1 is the row label and 2 to 7 hold the six columns. Index 0
            ' is unused.
            ObjectArray03 = New Object(7) {}
            ' Chr(64 + 1) is "A", so rows are lettered A, B, C and so on.
            ObjectArray03(1) = Chr(64 + _rowIndex)
            If _rowIndex <= _size Then
                ObjectArray03(1) = ObjectArray03(1) + StringTable2.GetText(50052) & TextArray07(_rowIndex)
            End If
            ' Row r fills columns r to 6, giving an upper triangle. The counter advances by 7 - r
            ' for each row whatever _size is, so row 2 starts at counter 7 and reads characters 19
            ' to 21.
            For IntOption53 = _rowIndex To 6
                Me.IntOption55 = Me.IntOption55 + 1
                ' Columns past _size are left blank, but the counter above still advances, so
                ' field positions stay fixed.
                If _rowIndex <= _size And IntOption53 <= _size Then
                    Me.IntOption103 = Val(Microsoft.VisualBasic.Mid(StringTable2.GetText(1174222), (Me.IntOption55 * 3) - 2, 3))
                    ' Codes 44 to 49 print the stored value plus one as a number. Any other code
                    ' uses value plus one as an index into TextArray01.
                    Select Case Me.IntOption103
                        Case 44 To 49
                            ObjectArray03(IntOption53 + 1) = CStr(GraphItemArray(Me.IntOption103).Values(0) + 1)

                        Case Else
                            ObjectArray03(IntOption53 + 1) = TextArray01(GraphItemArray(Me.IntOption103).Values(0) + 1)

                    End Select
                Else
                    ObjectArray03(IntOption53 + 1) = ""
                End If
            Next
            ' Columns before the row's own index stay Nothing. For example, row 2 never sets
            ' ObjectArray03(2).
            ReportPrinter.WriteCell(ObjectArray03(1), 0, ObjectArray03(2), 0, ObjectArray03(3), 0, ObjectArray03(4), 0, ObjectArray03(5), 0, ObjectArray03(6), 0, ObjectArray03(7), 0, ReportBlock)
        Next

        ReportPrinter.ApplyTabsToSelection(_rulers(5), ReportBlock)
        ReportPrinter.Commit(ReportBlock)

        ' The notes below alternate between two prefixes from the string table before each message
        ' text.
        ReportPrinter.WriteCell(_messageTexts(37), 0, ReportBlock)
        ReportPrinter.WriteCell(StringTable2.GetText(271949) & _messageTexts(38), 0, ReportBlock)
        ReportPrinter.WriteCell(StringTable2.GetText(508675) & _messageTexts(39) & _messageTexts(40), 0, ReportBlock)
        ReportPrinter.WriteCell(StringTable2.GetText(271949) & _messageTexts(41), 0, ReportBlock)
        ReportPrinter.WriteCell(StringTable2.GetText(508675) & _messageTexts(42), 0, ReportBlock)
        ReportPrinter.WriteCell(StringTable2.GetText(271949) & _messageTexts(43), 0, ReportBlock)
        ReportPrinter.Commit(ReportBlock)

    End Sub


    ''' <summary>
    ''' Writes one line for each row from 1 to _slotCount and repeats the column headers whenever
    ''' the rows on a page reach MaxCount.
    ''' </summary>
    Private Sub WriteDataRows()

        Dim PI As Integer
        Dim PD As Integer

        PI = 88
        PD = 6
        ' The section is registered once, however many pages the rows take.
        ReportPrinter.AddSection(PI, PD, IntOption110, SectionListArray)
        ' IntOption18 counts rows on the current page, and zero triggers new headers.
        Me.IntOption18 = 0
        ReportBlock.FirstSectionTitle = 1
        ' IntOption103 is a field that WriteDetailSheet also sets, so its value after this loop is
        ' _slotCount + 1.
        For IntOption103 = 1 To _slotCount
            If Me.IntOption18 = 0 Then Call WriteColumnHeaders()
            Me.IntOption18 = Me.IntOption18 + 1
            ReportPrinter.WriteCell(TextArray07(IntOption103), 0, RealOption27, IntOption91, _slotMeans(IntOption103), IntOption91, _slotMinimums(IntOption103), IntOption91, _slotMaximums(IntOption103), IntOption91, ReportBlock)
            ' The reset happens only while rows remain, so no header page follows the last row.
            ' With MaxCount 20 and 40 slots, headers are written before rows 1 and 21.
            If IntOption103 < _slotCount And IntOption18 >= ReportSettings.LayoutSettings.MaxCount Then IntOption18 = 0
        Next
        ReportPrinter.Commit(ReportBlock)


    End Sub

    ''' <summary>
    ''' Starts a new report page with its title and column headings. The style depends on
    ''' _slotCount.
    ''' </summary>
    Private Sub WriteColumnHeaders()

        ' For example, 3 slots gives style 7.
        ReportSettings.LayoutSettings.ReportStyle = 4 + _slotCount
        ' Called once for each page started.
        AppHelpers.Tick()

        ReportBlock.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ReportPrinter.WriteTitle(_messageTexts(6), 0, ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(6), ReportBlock)

        ' Five headings, matching the five values written per row in WriteDataRows.
        ReportPrinter.WriteCell(_messageTexts(7), 0, _messageTexts(5), 0, _messageTexts(4), 0, _messageTexts(2), 0, _messageTexts(3), 0, ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 0, 0)

    End Sub


End Class
End Namespace
