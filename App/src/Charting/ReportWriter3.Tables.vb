' Writes the tabular sections of a report into a PlotData.HeType document through ReportPrinter,
' with the fixed headings fetched from StringTable2 by numeric id. The table routines follow a
' similar sequence: fill a ruler of tab stops chosen by a code, Commit the document, apply the
' ruler, call SetPosition(doc, 1, 1), emit rows with WriteCell, then call SetPosition(doc, 0, 0).
' WriteCell takes alternating text and style arguments followed by the document, so the number of
' pairs in a call sets the number of cells in that row. FormatConstraintLimits adds a single data
' row of numbers formatted by FormatHelpers.FormatNumber, and WriteSummaryRows writes title and
' hypothesis lines before its own table.
Namespace Charting
Partial Module ReportWriter3

    ''' <summary>
    ''' Writes one four-cell row only when showRow is nonzero; a zero value writes nothing. Value,
    ''' Lower and Upper all go through the same valueFormat string.
    ''' </summary>
    Public Sub FormatConstraintLimits(ByRef showRow As Integer, ByRef mode As Integer, ByRef label As String, ByRef limits As EquivalenceTests.ConLimType, ByRef valueFormat As String, ByRef cellStyle As Integer, ByRef doc As PlotData.HeType)
        If showRow <> 0 Then
            Dim cells(6)
            cells(1) = label
            cells(2) = FormatHelpers.FormatNumber(limits.Value, valueFormat)
            cells(3) = FormatHelpers.FormatNumber(limits.Lower, valueFormat)
            cells(4) = FormatHelpers.FormatNumber(limits.Upper, valueFormat)
            ' The label and Value cells get style 0, while Lower and Upper get cellStyle, so a
            ' caller can style the two limits apart from the point value.
            ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, cells(3), cellStyle, cells(4), cellStyle, doc)
        End If
    End Sub
    ''' <summary>
    ''' Writes a table heading: one three-cell line on headerRuler, then two six-cell rows on
    ''' bodyRuler. A layout outside 0 to 2 leaves both rulers at their default value, and a testKind
    ''' outside 0 to 2 writes the first line but no heading rows.
    ''' </summary>
    Private Sub WriteRulerTable(ByVal testKind As Integer, ByVal layout As Integer, ByVal tableIndex As Integer, ByVal title As String, ByRef doc As PlotData.HeType)
        Dim headerRuler, bodyRuler As PlotData.RulerType
        Select Case layout
            Case 0
                ' Each call passes seven ascending stop positions ending at 7.0, then seven more
                ' values, the first 0 and the rest 1.
                ReportPrinter.SetTabStops(headerRuler, 7, 0.5, 4.5, 6.5, 6.7, 6.8, 6.9, 7.0, 0, 1, 1, 1, 1, 1, 1)
                ReportPrinter.SetTabStops(bodyRuler, 7, 0.5, 2.5, 3.4, 4.5, 5.5, 6.5, 7.0, 0, 1, 1, 1, 1, 1, 1)
            Case 1
                ' Layouts 1 and 2 set identical stops. In this header ruler the last four
                ' positions all equal 7.0, leaving four distinct stops, while the body ruler keeps
                ' seven.
                ReportPrinter.SetTabStops(headerRuler, 7, 0.5, 4.9, 6.9, 7.0, 7.0, 7.0, 7.0, 0, 1, 1, 1, 1, 1, 1)
                ReportPrinter.SetTabStops(bodyRuler, 7, 0.5, 3.1, 3.9, 4.9, 5.9, 6.9, 7.0, 0, 1, 1, 1, 1, 1, 1)
            Case 2
                ReportPrinter.SetTabStops(headerRuler, 7, 0.5, 4.9, 6.9, 7.0, 7.0, 7.0, 7.0, 0, 1, 1, 1, 1, 1, 1)
                ReportPrinter.SetTabStops(bodyRuler, 7, 0.5, 3.1, 3.9, 4.9, 5.9, 6.9, 7.0, 0, 1, 1, 1, 1, 1, 1)
        End Select
        ' Commit comes before ApplyTabsToSelection in each table routine here; keep that order
        ' when adding a table.
        ReportPrinter.Commit(doc)
        ReportPrinter.ApplyTabsToSelection(headerRuler, doc)
        ReportPrinter.SetPosition(doc, 1, 1)
        ' The first cell is empty, so the fixed text starts in the second cell, and the caller's
        ' title is joined to a fixed suffix in the third.
        ReportPrinter.WriteCell("", 0,
                                     StringTable2.GetText(752713), 0,
                                     title & StringTable2.GetText(1094080), 0, doc)
        ' Switching to bodyRuler before the heading rows gives the header line and the body rows
        ' different stops within one table.
        ReportPrinter.ApplyTabsToSelection(bodyRuler, doc)
        ' Within each case the two rows differ from the other cases only in their fourth cell.
        ' WriteChannelTable writes the same rows for testKind 1 and 2.
        Select Case testKind
            Case 0
                ReportPrinter.WriteCell(StringTable2.GetText(1094121), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530911), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, doc)
                ReportPrinter.WriteCell(StringTable2.GetText(1094152), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1094183), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, doc)
            Case 1
                ReportPrinter.WriteCell(StringTable2.GetText(1094121), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(1094204), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, doc)
                ReportPrinter.WriteCell(StringTable2.GetText(1094152), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1094219), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, doc)
            Case 2
                ReportPrinter.WriteCell(StringTable2.GetText(1094121), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(372225), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, doc)
                ReportPrinter.WriteCell(StringTable2.GetText(1094152), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1094234), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, doc)
        End Select
        ' Returning to (0, 0) matches the state WriteSummaryRows sets at its start.
        ReportPrinter.SetPosition(doc, 0, 0)
    End Sub

    ''' <summary>
    ''' Writes a heading for a channel table, using input.Ruler rather than a local ruler, with the
    ''' row content chosen by testKind.
    ''' </summary>
    Private Sub WriteChannelTable(ByVal testKind As Integer, ByVal layout As Integer, ByRef input As Statistics.AnalysisInput, ByRef doc As PlotData.HeType)
        Dim widths() As Double
        Select Case layout
            Case 0
                widths = {0, 0.5, 2, 1.1, 0.7, 1.1, 1.1, 1.1, 0.5, 0.6}
                ' Unlike layouts 1 and 2, layout 0 builds the ruler from a list of ten widths
                ' through ApplyPresetTabs instead of passing explicit positions.
                ReportPrinter.ApplyPresetTabs(0, widths, input.Ruler)
            Case 1
                ReportPrinter.SetTabStops(input.Ruler, 7, 0.5, 3.1, 3.9, 4.9, 5.9, 6.9, 7.0, 0, 1, 1, 1, 1, 1, 1)
            Case 2
                ReportPrinter.SetTabStops(input.Ruler, 7, 0.5, 3.1, 3.9, 4.9, 5.9, 6.9, 7.0, 0, 1, 1, 1, 1, 1, 1)
        End Select

        ReportPrinter.Commit(doc)
        ReportPrinter.ApplyTabsToSelection(input.Ruler, doc)
        ReportPrinter.SetPosition(doc, 1, 1)

        Select Case testKind
            Case 0
                ' Case 0 writes three seven-cell rows that mix fixed text with the caller's
                ' UnitLabel, ChannelName, GroupLabel, ResponseLabel and FactorLabel. UnitLabel is
                ' appended to two fixed headings in the first row.
                ReportPrinter.WriteCell(StringTable2.GetText(508675), 0, StringTable2.GetText(1094255), 0, StringTable2.GetText(1094255), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(355198), 0, StringTable2.GetText(476727) & input.UnitLabel, 0, StringTable2.GetText(476798) & input.UnitLabel, 0, doc)
                ReportPrinter.WriteCell(StringTable2.GetText(508675), 0, input.ChannelName, 0, input.ChannelName, 0, StringTable2.GetText(752713), 0, input.ChannelName, 0, StringTable2.GetText(1094272), 0, StringTable2.GetText(1094272), 0, doc)
                ReportPrinter.WriteCell(input.GroupLabel, 0, input.ResponseLabel, 0, input.FactorLabel, 0, StringTable2.GetText(1094299), 0, input.ResponseLabel, 0, StringTable2.GetText(530911), 0, StringTable2.GetText(530911), 0, doc)
            Case 1
                ' Cases 1 and 2 write the same two six-cell rows as WriteRulerTable and read none
                ' of the fields of input.
                ReportPrinter.WriteCell(StringTable2.GetText(1094121), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(1094204), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, doc)
                ReportPrinter.WriteCell(StringTable2.GetText(1094152), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1094219), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, doc)
            Case 2
                ReportPrinter.WriteCell(StringTable2.GetText(1094121), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(372225), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, doc)
                ReportPrinter.WriteCell(StringTable2.GetText(1094152), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1094234), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, doc)
        End Select
        ReportPrinter.SetPosition(doc, 0, 0)
    End Sub

    ''' <summary>
    ''' Picks a test name from testType and a title from testType and then testKind, a hypothesis
    ''' line from hypothesisKind, and bound texts from boundKind, then writes a three-row table of
    ''' eight cells per row. hypothesisKind is matched against 0, 1, 3 and 4, and boundKind against
    ''' 0, 1 and 3. Any other value, including 2, leaves the matching strings as Nothing when they
    ''' reach WriteCell.
    ''' </summary>
    Private Sub WriteSummaryRows(ByVal testKind As Integer, ByVal hypothesisKind As Integer, ByVal level As Double, ByVal testType As Integer, ByVal boundKind As Integer, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByVal note As String, ByRef doc As PlotData.HeType)
        Dim boundLabel, boundText, hypothesisText, titleText As String
        Dim widths() As Double
        Dim ruler As PlotData.RulerType, testName As String
        ' Resetting to (0, 0) first means the title and hypothesis lines are written in the same
        ' state the other routines leave behind.
        ReportPrinter.SetPosition(doc, 0, 0)
        Select Case testType
            Case 0
                testName = StringTable2.GetText(1085661)
                Select Case testKind
                    Case 0
                        titleText = StringTable2.GetText(1094312)
                    Case 1
                        titleText = StringTable2.GetText(1094367)
                    Case 2
                        titleText = StringTable2.GetText(1094422)
                End Select
            Case 1
                testName = StringTable2.GetText(1086960)
                Select Case testKind
                    Case 0
                        titleText = StringTable2.GetText(1094477)
                    Case 1
                        titleText = StringTable2.GetText(1094540)
                    Case 2
                        titleText = StringTable2.GetText(1094603)
                End Select
            Case 2
                testName = StringTable2.GetText(1088159)
                Select Case testKind
                    Case 0
                        titleText = StringTable2.GetText(1094666)
                    Case 1
                        titleText = StringTable2.GetText(1094729)
                    Case 2
                        titleText = StringTable2.GetText(1094792)
                End Select
        End Select
        ' The title and hypothesis are single-cell lines, written before Commit and before any
        ' ruler is applied.
        ReportPrinter.WriteCell(titleText, 0, doc)
        Select Case hypothesisKind
            Case 0
                hypothesisText = StringTable2.GetText(1094855)
            Case 1
                hypothesisText = StringTable2.GetText(1094932)
            Case 3
                hypothesisText = StringTable2.GetText(1095023)
            Case 4
                hypothesisText = StringTable2.GetText(1095116)
        End Select
        ReportPrinter.WriteCell(hypothesisText, 0, doc)
        ReportPrinter.Commit(doc)
        ' ruler is a local, so preset 2 starts from a default ruler on each call. These ten widths
        ' differ from the preset 0 list in WriteChannelTable.
        widths = {0, 0.5, 1.2, 1.5, 0.7, 0.8, 0.8, 0.7, 0.8, 0.8}
        ReportPrinter.ApplyPresetTabs(2, widths, ruler)
        ReportPrinter.ApplyTabsToSelection(ruler, doc)
        ' Bound kinds 1 and 3 share the same boundText and differ only in boundLabel.
        Select Case boundKind
            Case 0
                boundLabel = StringTable2.GetText(403633)
                boundText = StringTable2.GetText(1009685)
            Case 1
                boundLabel = StringTable2.GetText(423462)
                boundText = StringTable2.GetText(402948)
            Case 3
                boundLabel = StringTable2.GetText(1085613)
                boundText = StringTable2.GetText(402948)
        End Select
        ReportPrinter.SetPosition(doc, 1, 1)
        ' boundLabel lands in the sixth cell of the second row, and testName and boundText in the
        ' fifth and sixth cells of the third row. The test-specific text therefore fills the lower
        ' part of those columns.
        ReportPrinter.WriteCell(StringTable2.GetText(529827), 0,
                                     StringTable2.GetText(256984), 0,
                                     StringTable2.GetText(118599), 0,
                                     StringTable2.GetText(118599), 0,
                                     StringTable2.GetText(271949), 0,
                                     StringTable2.GetText(508675), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(710204), 0, doc)
        ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(402948), 0,
                                     StringTable2.GetText(118599), 0,
                                     StringTable2.GetText(118599), 0,
                                     StringTable2.GetText(271949), 0, boundLabel, 0,
                                     StringTable2.GetText(803040), 0,
                                     StringTable2.GetText(154840), 0, doc)
        ' The caller's note is wrapped between two fixed strings inside the last cell rather than
        ' written as a cell of its own.
        ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(424940), 0,
                                     StringTable2.GetText(1085651), 0,
                                     StringTable2.GetText(1085656), 0,
                                     testName, 0, boundText, 0, StringTable2.GetText(527484), 0, StringTable2.GetText(843270) & note & StringTable2.GetText(269294), 0, doc)
        ReportPrinter.SetPosition(doc, 0, 0)
    End Sub
End Module
End Namespace
