' Writes the heading block of a report page and single table rows into a rich-text editor control.
' PrintReport uses the page fill counters in LayoutSettings to decide whether a fresh heading is
' needed. If so, it ends the open table and writes the optional project/subtitle row, the header
' lines, the title via AddTitleEntry and up to five title line pairs, then restores the report's
' TitleRuler tabs. AddTitleEntry adds a document target and a navigation tree node only while
' report.FirstTopTitle is 1, and PrintReport clears that flag after each call. WriteFormattedRow
' and WriteStyledRow each emit a tab-separated row ended by a line break.
Imports Charting.ReportSettings
Namespace Charting
Partial Module ReportPrinter
    ''' <summary>
    ''' Writes a heading only when newPage is set; otherwise it just clears FirstTopTitle. The
    ''' report is passed ByRef so that this reset reaches the caller.
    ''' </summary>
    Public Sub PrintReport(ByRef report As PlotData.HeType)
        Dim parts(0) As String
        Dim count As Integer
        Dim printed As Integer = 0
        Dim titleNumber As String
        Dim projectText As String

        ' newPage becomes 1 in three cases: the count is 2 or less, the count plus ReportStyle
        ' reaches MaxCount, or the count is over 90 percent of MaxCount. With MaxCount 50 and
        ' ReportStyle 3, a count of 46 gives 49, which is below 50, but 46/50 = 0.92 triggers the
        ' third rule; a count of 45 gives 48 and exactly 0.9, so no heading is written.
        Dim newPage As Integer = 0
        If LayoutSettings.CurrentCount <= 2 Then
            newPage = 1 'dont do special paging on first 2 pages
        ElseIf LayoutSettings.CurrentCount +
            LayoutSettings.ReportStyle >= LayoutSettings.MaxCount Then
            newPage = 1
        ElseIf LayoutSettings.CurrentCount / LayoutSettings.MaxCount > 0.9 Then
            newPage = 1
        End If
        Dim ruler As New PlotData.RulerType

        Dim startCount As Integer
        ' Both ruler arrays have upper bound 20, which gives 21 slots for SetTabStops to fill.
        ruler.TB = New Integer(20) {}
        ruler.Style = New Integer(20) {}
        If newPage = 1 Then
            ' The open table is ended only when something has already been counted, and PageIndex
            ' is set to -1 before that.
            If LayoutSettings.CurrentCount > 0 Then
                LayoutSettings.PageIndex = -1
                EndTable(report)
            End If
            ' Both counters advance, so either one can supply the title number below.
            LayoutSettings.TitleCount = LayoutSettings.TitleCount + 1
            SelectionCache.TitleCount = SelectionCache.TitleCount + 1
            SetPosition(report, 0, 0)
            report.Size = 10
            Dim width As Double = GetPageWidth()
            SetTabStops(ruler, 1, 12 / 24, width, 0, 1)
            ApplyTabsToSelection(ruler, report)
            ' Top-level selections (Level 0) take their number from LayoutSettings.TitleCount and
            ' nested ones from SelectionCache.TitleCount. The Integer is converted to text on
            ' assignment.
            If SelectionCache.Level = 0 Then
                titleNumber = LayoutSettings.TitleCount
            Else
                titleNumber = SelectionCache.TitleCount
            End If
            projectText = ""
            Dim subtitleText As String = ""
            Dim hasHeader As Boolean
            If ShowProjectNumber <> 0 Then
                projectText = "Project No.: " + TitleInfo.ProjectNumber
                hasHeader = True
            End If
            If ShowSubtitle <> 0 Then
                subtitleText = Subtitle
                hasHeader = True
            End If
            ' The title number goes after any subtitle, joined by a comma: subtitle "Draft" with
            ' number 3 gives "Draft, 3", and no subtitle gives "3". Both flags must be set.
            If ShowRevision And ReverseOrder Then
                subtitleText = subtitleText & If(subtitleText = "", "", ", ") & titleNumber
                hasHeader = True
            End If
            ' The header row is drawn in TitleColorName, then the normal text color is restored
            ' and a blank row follows. LastColor is cleared first, so the color it remembers no
            ' longer stands for the current one.
            If hasHeader Then
                Dim savedColor As String = TextColorName
                TextColorName = TitleColorName
                LastColor = Nothing
                WriteCell(projectText, 0, subtitleText, 0, report)
                TextColorName = savedColor
                WriteCell("", 0, report)
            End If
            SetTabStops(ruler, 2, 12 / 24, 4.25, 0, 2)
            ApplyTabsToSelection(ruler, report)
            report.Size = 10
            SetPosition(report, 1, 1)
            ' startCount is the count after the header row. If the online line, header lines or
            ' title lines below raise CurrentCount, a spacer row is added at the end.
            startCount = LayoutSettings.CurrentCount
            If TitleInfo.Kind = MessageKinds.MessageKind.Online Then
                WriteText("Online: " & TitleInfo.OnlineName & " Online Date: " & System.DateTime.FromOADate(TitleInfo.OnlineDate).ToShortDateString & " ", 0, report)
                Commit(report)
            End If
            ' Centered mode puts each header piece in the second cell and centers the title;
            ' otherwise pieces go in the first cell and the title is left-aligned.
            If CenterTitles = 1 Then
                If Len(HeaderLines) > 0 Then
                    ' HeaderLines is split on "/" into parts, which are read from index 1 to
                    ' count, each piece trimmed.
                    count = LineParser.GetColumnCount(HeaderLines, "/", parts)
                    Dim firstLine As Integer = 1
                    For lineIndex As Integer = firstLine To count
                        WriteCell("", 0, parts(lineIndex).Trim, 0, report)
                    Next
                    Commit(report)
                End If
                AddTitleEntry(True, 0, report.PageTitle.Title, report)
            Else
                If Len(HeaderLines) > 0 Then
                    count = LineParser.GetColumnCount(HeaderLines, "/", parts)
                    Dim firstLine As Integer = 1
                    For lineIndex As Integer = firstLine To count
                        WriteCell(parts(lineIndex).Trim, 0, report)
                    Next
                    Commit(report)
                End If
                AddTitleEntry(False, 0, report.PageTitle.Title, report)
            End If
            SetPosition(report, 0, 0)
            report.Size = 10
            SetTabStops(ruler, 2, 12 / 24, 1.75, 0, 0)
            ApplyTabsToSelection(ruler, report)
            ' printed makes Commit run only once, before the first of the detail lines below;
            ' later lines are written without it.
            If SavedLine <> 0 Then
                If printed = 0 Then Commit(report)
                WriteCell("Project No.: ", 0, ReportLayout.Name(3), 0, report)
                printed = 1
            End If
            If SavedColumn <> 0 Then
                Dim gridForm As BRAVATRO.GridForm
                gridForm = AppContext.ChartFormFactory.ActiveForm()
                If gridForm.Context.StatementActive And gridForm.Context.HasStatement Then
                    If printed = 0 Then Commit(report)
                    WriteCell("Statement Notebook: ", 0, gridForm.Context.FilterStatement.Statement, 0, report)
                    printed = 1
                End If
            End If
            ' Each of the five title pairs is written only if either half is non-empty. It uses
            ' two cells when the b part is set and the a part alone otherwise. Its Bold flag wraps
            ' it in SetPosition(1,1) and back to (0,0).
            If report.PageTitle.Line1a > "" Or report.PageTitle.Line1b > "" Then
                If printed = 0 Then Commit(report)
                printed = 1
                If report.PageTitle.Bold1 Then SetPosition(report, 1, 1)
                If report.PageTitle.Line1b > "" Then
                    WriteCell(report.PageTitle.Line1a, 0, report.PageTitle.Line1b, 0, report)
                Else
                    WriteCell(report.PageTitle.Line1a, 0, report)
                End If
                If report.PageTitle.Bold1 Then SetPosition(report, 0, 0)
            End If
            If report.PageTitle.Line2a > "" Or report.PageTitle.Line2b > "" Then
                If printed = 0 Then Commit(report)
                printed = 1
                If report.PageTitle.Bold2 Then SetPosition(report, 1, 1)
                If report.PageTitle.Line2b > "" Then
                    WriteCell(report.PageTitle.Line2a, 0, report.PageTitle.Line2b, 0, report)
                Else
                    WriteCell(report.PageTitle.Line2a, 0, report)
                End If
                If report.PageTitle.Bold2 Then SetPosition(report, 0, 0)
            End If
            If report.PageTitle.Line3a > "" Or report.PageTitle.Line3b > "" Then
                If printed = 0 Then Commit(report)
                printed = 1
                If report.PageTitle.Bold3 Then SetPosition(report, 1, 1)
                If report.PageTitle.Line3b > "" Then
                    WriteCell(report.PageTitle.Line3a, 0, report.PageTitle.Line3b, 0, report)
                Else
                    WriteCell(report.PageTitle.Line3a, 0, report)
                End If
                If report.PageTitle.Bold3 Then SetPosition(report, 0, 0)
            End If
            If report.PageTitle.Line4a > "" Or report.PageTitle.Line4b > "" Then
                If printed = 0 Then Commit(report)
                printed = 1
                If report.PageTitle.Bold4 Then SetPosition(report, 1, 1)
                If report.PageTitle.Line4b > "" Then
                    WriteCell(report.PageTitle.Line4a, 0, report.PageTitle.Line4b, 0, report)
                Else
                    WriteCell(report.PageTitle.Line4a, 0, report)
                End If
                If report.PageTitle.Bold4 Then SetPosition(report, 0, 0)
            End If
            If report.PageTitle.Line5a > "" Or report.PageTitle.Line5b > "" Then
                If printed = 0 Then Commit(report)
                printed = 1
                If report.PageTitle.Bold5 Then SetPosition(report, 1, 1)
                If report.PageTitle.Line5b > "" Then
                    WriteCell(report.PageTitle.Line5a, 0, report.PageTitle.Line5b, 0, report)
                Else
                    WriteCell(report.PageTitle.Line5a, 0, report)
                End If
                If report.PageTitle.Bold5 Then SetPosition(report, 0, 0)
            End If
            ' A nested selection counts as printed even when its heading is empty, which skips the
            ' blank row of the final check.
            If SelectionCache.Level > 0 Then
                If printed = 0 Then Commit(report)
                printed = 1
                If Len(SelectionCache.Heading) > 0 Then _
                    WriteCell(SelectionCache.Heading, 0, report)
            End If
            If startCount < LayoutSettings.CurrentCount Then
                WriteCell("", 0, report)
            End If
            ' If nothing was printed, a blank row is written instead. The report's own TitleRuler
            ' tabs are then restored for the content that follows.
            If printed = 0 Then WriteCell("", 0, report)
            ApplyTabsToSelection(report.TitleRuler, report)
        End If
        ' This runs on both paths, so only the first call after the caller sets FirstTopTitle to 1
        ' creates a bookmark in AddTitleEntry.
        report.FirstTopTitle = 0
    End Sub
    Public Sub PrintSummaryPage(ByVal report As PlotData.HeType)
        ' The editor's current page count goes into the footer line, with a minimum of 1.
        Dim pageCount As Integer = EditorHost.textControl1.Pages
        If pageCount = 0 Then pageCount = 1
        Dim ruler As New PlotData.RulerType
        SetTabStops(ruler, 7, (12 / 24), 3.5, 4.5, 5, 6, 7, 7.9, 0, 1, 1, 1, 1, 1, 1)
        ' The title is written with the report's TitleRuler; the local ruler is applied only
        ' afterwards, for the page line.
        ApplyTabsToSelection(report.TitleRuler, report)
        SetPosition(report, 1, 1)
        AddTitleEntry(True, 0, report.PageTitle.Title, report)
        SetPosition(report, 0, 0)
        ApplyTabsToSelection(ruler, report)
        ' The page number, fixed text and the current local date-time are joined into the second
        ' cell.
        WriteCell("Page ", 0, pageCount & " of Table of Contents D" & System.DateTime.Now, 0, report)
        Commit(report)
    End Sub
    ''' <summary>
    ''' Writes the title bold and black and records both in LastBold and LastColor. Alignment
    ''' follows the centered argument, and the paragraph is set back to left afterwards. When
    ''' ShowTitles is off, the selection text is set empty instead.
    ''' </summary>
    Public Sub AddTitleEntry(ByVal centered As Boolean, ByVal indent As Long, ByVal title As String, ByVal report As PlotData.HeType)
        Dim titleImage As TXTextControl.Image = New TXTextControl.Image
        Dim bookmark As String
        Dim bookmark1 As String
        Dim createdAt As DateTime = DateTime.Now
        With EditorHost
            .textControl1.Selection.Bold = True
            LastBold = 1
            .textControl1.Selection.ForeColor = Color.Black
            LastColor = Color.Black
            If centered Then
                .textControl1.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Center
            Else
                .textControl1.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Left
            End If
            If ShowTitles Then
                .textControl1.Selection.Text = title
            Else
                .textControl1.Selection.Text = ""
            End If
            .textControl1.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Left
            bookmark = title.Trim
            bookmark1 = Right(bookmark, 7)
            ' While FirstTopTitle is 1, a document target is added for navigation. Its TargetName
            ' joins the trimmed title with a round-trip ("o") timestamp of this call, while its
            ' Name is the plain trimmed title.
            If report.FirstTopTitle = 1 Then
                Dim pos As Integer
                Dim myTarget As New TXTextControl.DocumentTarget("Table of Contents D " & bookmark & createdAt.ToString("o"))
                myTarget.Name = bookmark
                ' The target is inserted one character before the input position, then the
                ' position is restored so later writing continues after the title.
                pos = .textControl1.InputPosition.TextPosition
                .textControl1.InputPosition = New TXTextControl.InputPosition(pos - 1)
                .textControl1.DocumentTargets.Add(myTarget)
                .textControl1.InputPosition = New TXTextControl.InputPosition(pos)
                ' The tree node shows the target name, uses TargetName as its key and keeps the
                ' target's start position in Tag.
                Dim target As TreeNode
                target = New TreeNode
                target.Text = myTarget.Name
                target.Name = myTarget.TargetName
                target.Tag = myTarget.Start
                .GetTargetTree().Nodes.Add(target)
                ' PreviousTargets grows by one per entry: at length 2, ReDim Preserve to upper
                ' bound 2 gives length 3, and the new name goes at index 2.
                If .PreviousTargets Is Nothing Then
                    ReDim .PreviousTargets(0)
                    .PreviousTargets(0) = myTarget.TargetName
                Else
                    ReDim Preserve .PreviousTargets(.PreviousTargets.Length)
                    .PreviousTargets(.PreviousTargets.Length - 1) = myTarget.TargetName
                End If
            End If
        End With

    End Sub
    ''' <summary>
    ''' Writes one row of the table: indices 1 to last-1 are followed by a tab, to the ruler's next
    ''' stop, and the last ends the line. Index 0 is used only when the upper bound is 0.
    ''' </summary>
    Public Sub WriteFormattedRow(ByVal values() As Object, ByVal cells() As PlotData.Cell3, ByVal report As PlotData.HeType)
        ' Each cell is appended on its own with its matching cells(index) format, so fonts and
        ' colors can differ across the row. With upper bound 3, indices 1 and 2 end in tabs and
        ' index 3 ends the line.
        Dim last As Integer = values.GetUpperBound(0)
        Dim itemText As String
        For index As Integer = 1 To last - 1
            itemText = FormatValue(values(index), cells(index)) + vbTab
            Call AppendFormattedText(itemText, cells(index), True)
        Next index
        itemText = FormatValue(values(last), cells(last)) + vbCrLf
        Call AppendFormattedText(itemText, cells(last), True)
    End Sub

    ''' <summary>
    ''' Unlike WriteFormattedRow, this builds the whole row into one string and appends it with a
    ''' single format taken from report.Bold, the default font and TextColorName. The styles array
    ''' only chooses how each value is formatted.
    ''' </summary>
    Public Sub WriteStyledRow(ByVal values() As Object, ByVal styles() As Integer, ByVal report As PlotData.HeType)

        Dim last As Integer
        Dim text As String
        Dim cell As PlotData.Cell3
        cell.Font.Bold = report.Bold
        cell.Font.FontName = DefaultFont.Font.FontName
        cell.Font.Size = DefaultFont.Font.Size
        cell.Color = System.Drawing.Color.FromName(TextColorName)
        last = values.GetUpperBound(0) '9/25/98
        ' text starts as Nothing, which VB string concatenation treats as empty, so the first +=
        ' yields just the first value and its tab.
        For index As Integer = 1 To last - 1
            text += FormatValue(values(index), styles(index)) + vbTab
        Next
        text += FormatValue(values(last), styles(last)) + vbCrLf
        Call AppendFormattedText(text, cell, True)

    End Sub

End Module
End Namespace
