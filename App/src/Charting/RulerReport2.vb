' Builds a palette of cell, row and column fills and writes header and title blocks into a report
' through ReportPrinter, starting a new page when the lines would not fit. Both writers read
' ReportSettings.LayoutSettings.CurrentCount against MaxCount to decide when to call
' ReportPrinter.PrintReport. Around that call they save ReportSettings.SavedLine and SavedColumn,
' then restore them. After printing they set the position to 1,1, write the title, then set it to
' 0,0 before writing body cells. SortString reorders a list in place using the permutation that
' RankUtilities.OrderMixedStrings returns.
Namespace Charting
Module RulerReport2
    ''' <summary>
    ''' The arrays are used from index 1, because ReDim to a count gives an upper bound equal to
    ''' that count, and slot 0 is left unset.
    ''' </summary>
    Public Structure FillPalette
        Public ColumnCount As Integer
        Public RowCount As Integer
        Public CellCount As Integer
        Public RowFills() As ChartStructures.FillStructure
        Public ColumnFills() As ChartStructures.FillStructure
        Public CellFills() As ChartStructures.FillStructure

        ''' <summary>
        ''' Call this before reading any fill. It fills CellFills 1..70 through Initialize overloads
        ''' chosen by argument shape: none, one to three colors, a style-and-angle form, or a float
        ''' followed by six colors.
        ''' </summary>
        Friend Sub Initialize()
            CellCount = 70
            RowCount = 20
            ColumnCount = 20

            ' ReDim CellFills(70) gives 71 slots, 0..70, so entry 70 is in range and slot 0 stays
            ' empty.
            ReDim CellFills(CellCount)
            ReDim RowFills(RowCount)
            ReDim ColumnFills(ColumnCount)

            CellFills(1).Initialize()

            CellFills(2).Initialize(-8355712)
            CellFills(3).Initialize(-20047)
            CellFills(4).Initialize(-9807)
            CellFills(5).Initialize(-335)
            CellFills(6).Initialize(-4522063)
            CellFills(7).Initialize(-5113089)
            CellFills(8).Initialize(-4673025)
            CellFills(9).Initialize(-1986049)
            CellFills(10).Initialize(-19981)
            CellFills(11).Initialize(-1)
            CellFills(12).Initialize(-12566464)
            CellFills(13).Initialize(-131072)
            CellFills(14).Initialize(-97536)
            CellFills(15).Initialize(-66816)
            CellFills(16).Initialize(-14746112)
            CellFills(17).Initialize(-16715778)
            CellFills(18).Initialize(-15204098)
            CellFills(19).Initialize(-6618882)
            CellFills(20).Initialize(-130857)
            CellFills(21).Initialize(-4210753)
            CellFills(22).Initialize(Color.Black)
            CellFills(23).Initialize(-7602176)
            CellFills(24).Initialize(-7583744)
            CellFills(25).Initialize(-4935168)
            CellFills(26).Initialize(-15692800)
            CellFills(27).Initialize(-16743284)
            CellFills(28).Initialize(-15925108)
            CellFills(29).Initialize(-11140980)
            CellFills(30).Initialize(-7602057)
            ' Entries 33..40 pass the same first values as entries 13..20, each paired with -1 as
            ' a second argument.
            CellFills(31).Initialize(-8421505, -1)
            CellFills(32).Initialize(-16777216, -1)
            CellFills(33).Initialize(-131072, -1)
            CellFills(34).Initialize(-97536, -1)
            CellFills(35).Initialize(-66816, -1)
            CellFills(36).Initialize(-14746112, -1)
            CellFills(37).Initialize(-16715778, -1)
            CellFills(38).Initialize(-15204098, -1)
            CellFills(39).Initialize(-6618882, -1)
            CellFills(40).Initialize(-130857, -1)
            ' Entries 41..50 repeat the first argument of entries 31..40 as a third argument.
            CellFills(41).Initialize(-8421505, -1, -8421505)
            CellFills(42).Initialize(-16777216, -1, -16777216)
            CellFills(43).Initialize(-131072, -1, -131072)
            CellFills(44).Initialize(-97536, -1, -97536)
            CellFills(45).Initialize(-66816, -1, -66816)
            CellFills(46).Initialize(-14746112, -1, -14746112)
            CellFills(47).Initialize(-16715778, -1, -16715778)
            CellFills(48).Initialize(-15204098, -1, -15204098)
            CellFills(49).Initialize(-6618882, -1, -6618882)
            CellFills(50).Initialize(-130857, -1, -130857)
            ' Entries 51..60 prefix the two colors of entries 31..40 with 7, 0, 50 and 50.
            CellFills(51).Initialize(7, 0.0!, 50.0!, 50.0!, -8421505, -1)
            CellFills(52).Initialize(7, 0.0!, 50.0!, 50.0!, -16777216, -1)
            CellFills(53).Initialize(7, 0.0!, 50.0!, 50.0!, -131072, -1)
            CellFills(54).Initialize(7, 0.0!, 50.0!, 50.0!, -97536, -1)
            CellFills(55).Initialize(7, 0.0!, 50.0!, 50.0!, -66816, -1)
            CellFills(56).Initialize(7, 0.0!, 50.0!, 50.0!, -14746112, -1)
            CellFills(57).Initialize(7, 0.0!, 50.0!, 50.0!, -16715778, -1)
            CellFills(58).Initialize(7, 0.0!, 50.0!, 50.0!, -15204098, -1)
            CellFills(59).Initialize(7, 0.0!, 50.0!, 50.0!, -6618882, -1)
            CellFills(60).Initialize(7, 0.0!, 50.0!, 50.0!, -130857, -1)
            ' The six-color entries 61..65 follow a leading 0. Entries 64 and 65 alternate between
            ' two values.
            CellFills(61).Initialize(0.0!, -20047, -9807, -335, -4522063, -4673025, -1986049)
            CellFills(62).Initialize(0.0!, -131072, -97536, -66816, -14746112, -15204098, -6618882)
            CellFills(63).Initialize(0.0!, -7602176, -7583744, -4935168, -15692800, -15925108, -11140980)
            CellFills(64).Initialize(0.0!, -131072, -66816, -131072, -66816, -131072, -66816)
            CellFills(65).Initialize(0.0!, -15204098, -66816, -15204098, -66816, -15204098, -66816)
            ' Entries 66..69 keep the colors of entry 52 but change the first integer and the
            ' angle-like float. Entry 70 swaps the two colors of entry 52.
            CellFills(66).Initialize(2, 0.0!, 50.0!, 50.0!, -16777216, -1)
            CellFills(67).Initialize(2, 45.0!, 50.0!, 50.0!, -16777216, -1)
            CellFills(68).Initialize(0, 90.0!, 50.0!, 50.0!, -16777216, -1)
            CellFills(69).Initialize(0, 45.0!, 50.0!, 50.0!, -16777216, -1)
            CellFills(70).Initialize(7, 0.0!, 50.0!, 50.0!, -1, -16777216)

            Dim index As Integer
            Dim key As String
            Dim section As String

            ' Each key is a text prefix followed by the index digits from Trim$. Row 3 therefore
            ' gets the row prefix plus "3". Both loops read from the same section and hand slots
            ' 1..20 to LoadFill by reference.
            For index = 1 To RowCount
                key = StringTable2.GetText(262569) + Trim$(index)
                section = StringTable2.GetText(532942)
                ColorConversion.LoadFill(section, key, RowFills(index))
            Next

            For index = 1 To ColumnCount
                key = StringTable2.GetText(532636) + Trim$(index)
                section = StringTable2.GetText(532942)
                ColorConversion.LoadFill(section, key, ColumnFills(index))
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' headerLines(0) is the title and 1..lineCount are the body lines. Lines that are blank after
    ''' Trim$ are skipped in both passes, so the counted total matches what is written. On return
    ''' the caller's array is reduced to a single empty slot.
    ''' </summary>
    Public Sub WriteHeaderRows(ByRef lineWidth As Integer, ByRef lineCount As Integer, ByRef headerLines() As String, ByRef he As PlotData.HeType)
        Dim index As Integer
        Dim wrappedCount As Integer
        Dim wrapIndex As Integer
        Dim totalLines As Integer
        Dim wrappedLines() As String

        If lineCount < 1 Then
            Exit Sub
        End If

        totalLines = 0
        ' The first pass only wraps the lines and counts them, so the page decision is made before
        ' anything is written.
        For index = 1 To lineCount
            If Len(Trim$(headerLines(index))) > 0 Then
                FormatHelpers.WrapTextLinesWithContinuation(lineWidth, headerLines(index), wrappedCount, wrappedLines)
                totalLines = totalLines + wrappedCount
            End If
        Next
        ' For example, CurrentCount 50, 8 wrapped lines and MaxCount 55 give 58 > 55, so
        ' PrintReport runs first. It runs with SavedLine and SavedColumn zeroed, and both are
        ' restored afterwards.
        If ReportSettings.LayoutSettings.CurrentCount + totalLines > ReportSettings.LayoutSettings.MaxCount Then
            ReportSettings.LayoutSettings.CurrentCount = ReportSettings.LayoutSettings.MaxCount + totalLines
            Dim savedLine As Integer
            Dim savedColumn As Integer

            savedLine = ReportSettings.SavedLine
            savedColumn = ReportSettings.SavedColumn
            ReportSettings.SavedLine = 0
            ReportSettings.SavedColumn = 0
            ReportPrinter.PrintReport(he)
            ReportSettings.SavedLine = savedLine
            ReportSettings.SavedColumn = savedColumn
        End If
        ReportPrinter.SetPosition(he, 1, 1)
        ReportPrinter.Commit(he)
        ReportPrinter.WriteTitle(headerLines(0), 0, he)
        ReportPrinter.SetPosition(he, 0, 0)
        ' The second pass wraps each line again with the same width, which gives the same pieces
        ' that were counted above.
        For index = 1 To lineCount
            If Len(Trim$(headerLines(index))) > 0 Then
                FormatHelpers.WrapTextLinesWithContinuation(lineWidth, headerLines(index), wrappedCount, wrappedLines)
                For wrapIndex = 1 To wrappedCount
                    ReportPrinter.WriteCell(wrappedLines(wrapIndex), 0, he)
                Next
            End If
        Next
        ReDim headerLines(0)
    End Sub

    ''' <summary>
    ''' A lineCount of 0 clears he.FirstSectionTitle, and a negative count returns without changing
    ''' anything. For sectionHeight 12, ReportStyle becomes 17. Tab stops come from ruler before any
    ''' line is written.
    ''' </summary>
    Public Sub WriteTitleSection(ByRef commitMode As Integer, ByRef title As String, ByRef resetPosition As Integer, ByRef sectionHeight As Integer, ByRef lines() As String, ByRef lineCount As Integer, ByRef titleWritten As Integer, ByRef ruler As PlotData.RulerType, ByRef titleText As String, ByRef he As PlotData.HeType)
        Dim index As Integer
        Dim wrappedCount As Integer
        Dim wrappedLines() As String
        If lineCount <= 0 Then
            If lineCount = 0 Then
                he.FirstSectionTitle = 0
            End If
            Exit Sub
        End If
        ReportSettings.LayoutSettings.ReportStyle = sectionHeight + 5

        If ReportSettings.LayoutSettings.CurrentCount + sectionHeight > ReportSettings.LayoutSettings.MaxCount Then
            titleWritten = 0
        End If
        ReportPrinter.ApplyTabsToSelection(ruler, he)

        ' Because this reset is unconditional, the first loop pass always copies ruler and
        ' titleText into he, runs PrintReport and writes the title.
        titleWritten = 0
        For index = 1 To lineCount
            If titleWritten = 0 Then
                he.TitleRuler = ruler
                he.PageTitle.Line1a = titleText
                Dim savedLine As Integer
                Dim savedColumn As Integer

                savedLine = ReportSettings.SavedLine
                savedColumn = ReportSettings.SavedColumn
                ' Position is zeroed for PrintReport only when resetPosition is nonzero. It is
                ' restored in either case.
                If resetPosition Then
                    ReportSettings.SavedLine = 0
                    ReportSettings.SavedColumn = 0
                End If
                ReportPrinter.PrintReport(he)
                ReportSettings.SavedLine = savedLine
                ReportSettings.SavedColumn = savedColumn
                ReportPrinter.SetPosition(he, 1, 1)
                ' An empty title skips both the Commit and WriteTitle, but the position is still
                ' set to 0,0.
                If Len(title) > 0 Then
                    ReportPrinter.Commit(he)
                    ReportPrinter.WriteTitle(title, 0, he)
                End If
                ReportPrinter.SetPosition(he, 0, 0)
                titleWritten = 1
            End If

            ' The wrap width is fixed at 95 and uses the plain wrapper, not the continuation form.
            ' Empty pieces are not written.
            FormatHelpers.WrapTextLines(95, lines(index), wrappedCount, wrappedLines)
            Dim wrapIndex As Integer
            For wrapIndex = 1 To wrappedCount
                If Len(wrappedLines(wrapIndex)) > 0 Then
                    ReportPrinter.WriteCell(wrappedLines(wrapIndex), 0, he)
                End If
            Next wrapIndex
            ' With commitMode 1, each source line is committed as soon as it is written.
            If commitMode = 1 Then
                ReportPrinter.Commit(he)
            End If
            ' Clearing the entry consumes it in the caller's array, since lines is passed ByRef.
            lines(index) = ""
            ' When fewer than 4 lines of room remain, the next line repeats the page and title
            ' block. For example, CurrentCount 57 and MaxCount 60 give 61 > 60.
            If ReportSettings.LayoutSettings.CurrentCount + 4 > ReportSettings.LayoutSettings.MaxCount Then
                titleWritten = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts values(1..n) in place in the order RankUtilities.OrderMixedStrings gives with the
    ''' same order argument (blanks, then numbers by value, then text), so that the list can be
    ''' merged with another list ordered that way.
    ''' </summary>
    Public Sub SortString(ByVal order As Integer, ByVal n As Integer, ByRef values() As String)
        Dim index() As Integer = Nothing
        ' index(i) comes back as the position in values of the i-th item in sorted order.
        RankUtilities.OrderMixedStrings(order, n, values, index)
        ' The new array has the same upper bound as the old one. Only slots 0..n are filled, and
        ' any slot above n stays Nothing.
        Dim sorted(UBound(values)) As String
        sorted(0) = values(0)
        For i As Integer = 1 To n
            sorted(i) = values(index(i))
        Next i
        ' The caller's variable now refers to the new array rather than the reordered original.
        values = sorted
    End Sub

End Module
End Namespace
