' Writes a design summary block into the shared Report. A title and section entry come first, then
' a line of counts. When GeneratorCount is positive, it adds a wrapped list of DefiningWords and a
' line of lettered factors and generator keys. When Horizon is positive, it adds ColumnNames
' ordered by length. Caption2 serves as one scratch buffer that is emptied after each write. Each
' heading sits between SetPosition(Report, 1, 1) and SetPosition(Report, 0, 0), and Commit closes
' each block.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder

    Private Sub WriteDesignSummary()
        ' local statistics
        ReportSettings.LayoutSettings.ReportStyle = 12 + DefiningWordCount
        ' output variables
        ReportPrinter.PrintReport(Report)
        ReportPrinter.SetPosition(Report, 1, 1)
        ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)
        Report.FirstSectionTitle = 1
        ' set sections
        ReportPrinter.WriteTitle(_labels(7), 0, Report)
        ' The second argument matches the _labels index written just before (7 here, then 8 and 9
        ' below), so each section entry pairs with its title.
        ReportPrinter.AddSection(1, 7, _sectionIndex, Sections)
        ReportPrinter.SetPosition(Report, 0, 0)
        ' numbers
        Caption2 = Trim(CStr(ReplicateCount)) + StringTable2.GetText(175667) + CStr(2 ^ GeneratorCount) + StringTable2.GetText(910619) + CStr(FactorCount) + StringTable2.GetText(910652)
        ' With one level the per-level division below is skipped and a fixed text is appended
        ' instead.
        If Level = 1 Then
            Caption2 = Caption2 + StringTable2.GetText(172067)
        Else
            ' The "/" operator on Integers gives a Double, so the per-level count can be
            ' fractional: 50 samples, Level 2 and ReplicateCount 8 print 3.125. Level and ReplicateCount
            ' must be nonzero for a finite figure.
            Caption2 = Caption2 + StringTable2.GetText(510189) + CStr(Level) + StringTable2.GetText(910669) + CStr(_sampleCount / Level / ReplicateCount) + StringTable2.GetText(910692)
        End If
        ReportPrinter.WriteCell(Caption2, 0, Report)
        ' Caption2 is cleared so the next block does not repeat this line.
        Caption2 = ""
        ReportPrinter.Commit(Report)
        ' main effects
        If GeneratorCount > 0 Then
            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(_labels(8), 0, Report)
            ReportPrinter.AddSection(1, 8, _sectionIndex, Sections)
            ReportPrinter.SetPosition(Report, 0, 0)
            ' header line
            Caption2 = StringTable2.GetText(910705)

            For CurrentRank = 1 To DefiningWordCount
                Caption2 = Caption2 + DefiningWords(CurrentRank)
                If CurrentRank < DefiningWordCount Then
                    Caption2 = Caption2 + StringTable2.GetText(519221)
                End If
                ' The length is checked after appending, so a written line can run past 70
                ' characters. If the last word triggers a flush, the write after the loop sends an
                ' empty Caption2.
                If Len(Caption2) > 70 Then
                    ReportPrinter.WriteCell(Caption2, 0, Report)
                    Caption2 = ""
                End If
            Next CurrentRank
            ReportPrinter.WriteCell(Caption2, 0, Report)
            Caption2 = ""
            ReportPrinter.Commit(Report)
            ' covariates
            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(_labels(9), 0, Report)
            ReportPrinter.AddSection(1, 9, _sectionIndex, Sections)
            ReportPrinter.SetPosition(Report, 0, 0)
            ' Values line
            Caption2 = StringTable2.GetText(910714)

            For CurrentRank = 1 To BaseFactorCount
                ' Chr(CurrentRank + 64) letters the factors in order: rank 1 is "A" and rank 2 is
                ' "B".
                Caption2 = Caption2 + Chr(CurrentRank + 64) + StringTable2.GetText(50052)
            Next CurrentRank
            Caption2 = Caption2 + StringTable2.GetText(910771)
            ReportPrinter.WriteCell(Caption2, 0, Report)
            ReportPrinter.WriteCell(StringTable2.GetText(910776), 0, Report)
            ReportPrinter.WriteCell(StringTable2.GetText(910881), 0, Report)
            Caption2 = ""
            For FirstRank = 1 To GeneratorCount
                ' Extra terms continue the lettering after the factors: with BaseFactorCount 3, the first
                ' term is "D". Each key loses its last character, so every key must have at least
                ' one character.
                Caption2 = Caption2 + Chr(BaseFactorCount + 64 + FirstRank) + StringTable2.GetText(180058) + Left(GeneratorWords(FirstRank), Len(GeneratorWords(FirstRank)) - 1) + StringTable2.GetText(50052)
            Next FirstRank
            ' This generator line is written as one cell with no 70-character wrapping.
            ReportPrinter.WriteCell(Caption2, 0, Report)
            ReportPrinter.Commit(Report)
        End If
        ' residuals
        If Horizon > 0 Then
            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(910948), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)
            ' values
            If FirstIndex > 0 Then
                ' The array is sized to FirstIndex and filled from index 1, so slot 0 stays
                ' unused.
                ReDim AxisLabels(FirstIndex)
                LegendRows = 0
                For FirstVisible = 1 To FirstIndex
                    AxisLabels(FirstVisible) = ColumnNames(Groups(FirstVisible))
                    ' LegendRows ends as the length of the longest label, which bounds the outer
                    ' loop below.
                    LegendColumns = Len(AxisLabels(FirstVisible))
                    If LegendColumns > LegendRows Then LegendRows = LegendColumns
                Next FirstVisible
                RankUtilities.Resize(FirstIndex, AxisLabels)
                Caption2 = ""
                ' Labels come out grouped by length, shortest first, keeping array order within
                ' each length. For example, "Temp", "pH" and "Flow" print as "pH", "Temp", "Flow".
                ' Empty names never match a rank of 1 or more, so they are left out.
                For FirstRank = 1 To LegendRows
                    For FirstVisible = 1 To FirstIndex
                        If Len(AxisLabels(FirstVisible)) = FirstRank Then Caption2 = Caption2 + AxisLabels(FirstVisible) + StringTable2.GetText(50052)
                    Next FirstVisible
                Next FirstRank
                AxisLabels = Nothing
                ReportPrinter.WriteCell(Caption2, 0, Report)
                Caption2 = ""
            End If
            ' Commit also runs when FirstIndex is 0, so the heading block is always closed.
            ReportPrinter.Commit(Report)
        End If
    End Sub
End Class
End Namespace
