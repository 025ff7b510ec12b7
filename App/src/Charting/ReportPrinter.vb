' Manages the report's output windows and writes report lines into their text control while
' counting lines per page. OpenOutputForm takes a free slot in OutputForms and, once the form is
' shown, ConfigureOutputForm lays out the page through ApplyPageSetup and GetDivideFactors and,
' for EditorHost, works out LayoutSettings.MaxCount, the lines a page holds. The writers (Commit,
' WriteText, WriteLabel and the block-end subs) append lines and raise
' LayoutSettings.CurrentCount, and CheckPageEnd starts the count over when a page is full.
' ResetOutputForm must come before a run, since it disables the forms and suspends layout, and
' RefreshPageStatus must come after it to undo both and set OutputReady again.
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Resources
Imports TXTextControl

Namespace Charting
Partial Module ReportPrinter

    ''' <summary>
    ''' Returns the OutputForms slot the new form went into, or 0 after the full-slots message,
    ''' since Exit Function leaves the Integer at its default. With d True the user is asked for a
    ''' file first, and the form is shown and configured only if FileOpen succeeds.
    ''' </summary>
    Function OpenOutputForm(ByVal d As Boolean) As Integer
        Dim e As Boolean = False
        Dim g As Boolean = True
        Dim h As Integer = 1
        Dim i As Integer
        ' The search starts at slot 1, so 0 is never a slot this loop can return.
        For j As Integer = h To MaxOutputForms
            If OutputForms(j) Is Nothing Then
                i = j
                g = False
                Exit For
            End If
        Next
        ' g is still True only when slots 1 to MaxOutputForms all hold a form.
        If g Then
            MsgBox(StringTable2.GetText(508371), MsgBoxStyle.Exclamation, StringTable2.GetText(508607))
            Exit Function
        End If
        OutputForms(i) = New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, i)
        With OutputForms(i)
            .StartOutputFrm()
            .ProcNotRunning = True
            ' When opening a file fails, the form is hidden, closed and disposed instead of shown.
            If d Then
                e = .FileOpen("", False)
                If e Then
                    .ShowOutputFrm()
                    ConfigureOutputForm(OutputForms(i))
                Else
                    .Hide()
                    .Close()
                    .Dispose()
                End If
            Else
                .ShowOutputFrm()
                ConfigureOutputForm(OutputForms(i))
            End If
        End With
        Return i
    End Function

    ''' <summary>
    ''' Gives the width (e) and height (g) divide factors for a view mode d, picked by PaperType and
    ''' orientation and scaled by PlatformFlags.ScaleFactor. Both are ByRef: for mode 0 both are
    ''' set, for any other mode only e is, and g keeps the caller's value. Example: PageLayout
    ''' portrait with ScaleFactor 2 gives e = 0.194 and g = 0.252614.
    ''' </summary>
    Sub GetDivideFactors(ByVal d As Integer, ByRef e As Double, ByRef g As Double)
        If d = 0 Then
            Select Case PaperType
                Case ReportPrinter.ViewKind.Draft
                    If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                        e = 0.1 * PlatformFlags.ScaleFactor
                        g = 0.151136 * PlatformFlags.ScaleFactor
                    Else
                        e = 0.15644 * PlatformFlags.ScaleFactor
                        g = 0.09375 * PlatformFlags.ScaleFactor
                    End If
                Case ViewKind.PageLayout
                    If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                        e = 0.097 * PlatformFlags.ScaleFactor
                        g = 0.126307 * PlatformFlags.ScaleFactor
                    Else
                        e = 0.130739 * PlatformFlags.ScaleFactor
                        g = 0.091544 * PlatformFlags.ScaleFactor
                    End If
                Case Else
                    If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                        e = 0.1 * PlatformFlags.ScaleFactor
                        g = 0.12 * PlatformFlags.ScaleFactor
                    Else
                        e = 0.122917 * PlatformFlags.ScaleFactor
                        g = 0.1 * PlatformFlags.ScaleFactor
                    End If
            End Select
        Else
            ' Nonzero view modes set only the width factor.
            Select Case PaperType
                Case ReportPrinter.ViewKind.Draft
                    If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                        e = 0.086 * PlatformFlags.ScaleFactor
                    Else
                        e = 0.14 * PlatformFlags.ScaleFactor
                    End If
                Case ViewKind.PageLayout
                    If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                        e = 0.083 * PlatformFlags.ScaleFactor
                    Else
                        e = 0.117 * PlatformFlags.ScaleFactor
                    End If
                Case Else
                    If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                        e = 0.086 * PlatformFlags.ScaleFactor
                    Else
                        e = 0.11 * PlatformFlags.ScaleFactor
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Applies the page setup with the report margins, then, only for EditorHost, sets how many
    ''' lines fit on a page and zeroes the line count before the divide factors are written back
    ''' into the form.
    ''' </summary>
    Sub ConfigureOutputForm(ByRef d As BRAVATRO.OutputFrm)
        Dim e As System.Drawing.Font
        Dim g As ChartStructures.FontType
        Dim h As Double

        With d
            ApplyPageSetup(.textControl1)
            With d.textControl1
                If d Is EditorHost Then
                    ' With ReverseOrder 0 the page limit is so large that CheckPageEnd in effect
                    ' never ends a page.
                    If ReverseOrder = 0 Then
                        LayoutSettings.MaxCount = 21474836
                        LayoutSettings.TwipsPerPoint = 0
                    Else
                        ' PageSize is in hundredths of an inch, so h is the text height in inches;
                        ' in landscape the page width takes the place of the height. Example: 850
                        ' by 1100 portrait with top and bottom margins of 50 gives h = (1100 - 50
                        ' - 50) / 100 = 10.
                        If Tolerances.PageOrientation = ReportPrinter.Orientation2.Portrait Then
                            h = (.PageSize.Height - .PageMargins.Top - .PageMargins.Bottom) / 100
                        Else
                            h = (.PageSize.Width - .PageMargins.Top - .PageMargins.Bottom) / 100
                        End If

                        g.Deserialize(TitleFont)
                        e = New System.Drawing.Font(g.FontName, g.Size, FontStyle.Bold, GraphicsUnit.Point)
                        ' The reciprocal of the bold title font's height, converted by
                        ' AppHelpers.ToPageUnits, so that h times it is a count of lines.
                        LayoutSettings.TwipsPerPoint = 1 / AppHelpers.ToPageUnits(e.Height)
                        ' Larger fonts have the factor cut by a band: a 12 point title multiplies
                        ' it by 11/12 and a 22 point title by 19/22. Sizes under 11, or a
                        ' fractional size that falls between two bands such as 15.5, are left as
                        ' they are.
                        If e.Size >= 11 And e.Size <= 15 Then
                            LayoutSettings.TwipsPerPoint = LayoutSettings.TwipsPerPoint * ((e.Size - 1) / e.Size)
                        ElseIf e.Size >= 16 And e.Size <= 20 Then
                            LayoutSettings.TwipsPerPoint = LayoutSettings.TwipsPerPoint * ((e.Size - 2) / e.Size)
                        ElseIf e.Size >= 21 And e.Size <= 25 Then
                            LayoutSettings.TwipsPerPoint = LayoutSettings.TwipsPerPoint * ((e.Size - 3) / e.Size)
                        ElseIf e.Size >= 26 Then
                            LayoutSettings.TwipsPerPoint = LayoutSettings.TwipsPerPoint * ((e.Size - 4) / e.Size)
                        End If
                        e.Dispose()
                        ' One line is kept back, CInt rounds the result, and LineOffset is added
                        ' on top. Example: h = 10 and a factor of 5.5 give 54, then 56 with
                        ' LineOffset 2.
                        LayoutSettings.MaxCount = CInt(h * LayoutSettings.TwipsPerPoint - 1)
                        LayoutSettings.MaxCount = LayoutSettings.MaxCount + LineOffset
                    End If
                    LayoutSettings.CurrentCount = 0
                End If
                ' WidthDivide and HeightDivide are properties passed ByRef, so the factors are
                ' copied back into the form after the call.
                GetDivideFactors(d.ViewMode, d.WidthDivide, d.HeightDivide)

                ' The page fit is applied again once per format change, and the flag is cleared so
                ' later calls skip it.
                If d.PageFormatChanged Then
                    d.SetPageFitState(d.PageFit, True)
                    d.PageFormatChanged = False
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' Page sizes are in hundredths of an inch: 830 by 1170 for PageLayout, 850 by 1400 for Draft,
    ''' and 850 by 1100 otherwise. With e False all four margins are 50; with e True the report
    ''' margins are used.
    ''' </summary>
    Sub ApplyPageSetup(ByRef d As TXTextControl.TextControl, Optional ByVal e As Boolean = True)

        With d
            Select Case PaperType
                Case ViewKind.PageLayout
                    .PageSize = New PageSize(830, 1170)
                Case ViewKind.Draft
                    .PageSize = New PageSize(850, 1400)
                Case Else
                    .PageSize = New PageSize(850, 1100)
            End Select
            If Tolerances.PageOrientation = ReportPrinter.Orientation2.Landscape Then
                .Landscape = True
            Else
                .Landscape = False
            End If

            If e Then
                .PageMargins.Left = 75
                .PageMargins.Right = 10
                .PageMargins.Bottom = 50
                ' The smaller top margin of 30 is used only when some header position is set and
                ' ReverseOrder is nonzero.
                If (HeaderLeft = 0 And HeaderCenter = 0 And HeaderRight = 0) Or ReverseOrder = 0 Then
                    .PageMargins.Top = 50
                Else
                    .PageMargins.Top = 30
                End If
            Else
                .PageMargins = New PageMargins(50, 50, 50, 50)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Prepares EditorHost for a run. With AppendMode 0 the document and outline are cleared each
    ''' time. Otherwise they are cleared only while ClearState is 1, which is then set to 2 so that
    ''' later runs append. Both forms stay disabled and layout stays suspended until
    ''' RefreshPageStatus.
    ''' </summary>
    Sub ResetOutputForm(ByRef d As PlotData.HeType)
        With EditorHost
            .ProcNotRunning = False
            ProcedureForm.ProcNotRunning = False
            .textControl1.AllowUndo = False
            .PageLabel().Visible = False
            .OutlineTree().Visible = False
            If SelectionCache.AppendMode = 0 Then
                .textControl1.SelectAll()
                .textControl1.Selection.Text = ""
                .textControl1.Selection.Bold = False
                Tolerances.LastBold = 0
                .OutlineTree().Nodes.Clear()
                .textControl1.SendToBack()
                .DocumentPanel().Dock = DockStyle.Fill
            Else
                If SelectionCache.ClearState = 1 Then
                    .textControl1.SelectAll()
                    .textControl1.Selection.Text = ""
                    .textControl1.Selection.Bold = False
                    Tolerances.LastBold = 0
                    .OutlineTree().Nodes.Clear()
                    .textControl1.SendToBack()
                    .DocumentPanel().Dock = DockStyle.Fill
                    SelectionCache.ClearState = 2
                End If
            End If
            LayoutSettings.SectionCount = 0
            ' Sets the first-title flags so the next top title and section title take the bookmark
            ' path in WriteLabel.
            d.FirstTopTitle = 1
            d.FirstSectionTitle = 1
            .Enabled = False
            ProcedureForm.Enabled = False
            .textControl1.SuspendLayout()
            OutputReady = False
            RunTimeStamp = DateTime.Now.ToString
        End With
    End Sub

    ''' <summary>
    ''' Ends a run. In Draft view, if the page at index Count of GetPages is empty, it deletes the
    ''' two characters before that page's start. Errors there are swallowed so that the view mode,
    ''' the enabled state and the layout are always restored.
    ''' </summary>
    Sub RefreshPageStatus(Optional ByVal d As Boolean = True)
        With EditorHost
            Dim e = .textControl1.ViewMode
            Try
                .textControl1.ViewMode = ViewMode.Draft
                Dim g As Page = .textControl1.GetPages().Item(.textControl1.GetPages().Count)
                If g.Length = 0 Then
                    .textControl1.Select(g.Start - 2, 2)
                    .textControl1.Selection.Text = ""
                End If
            Catch ex As Exception
            End Try
            .textControl1.ViewMode = e
            .Enabled = True
            ProcedureForm.Enabled = True
            .PageLabel().Visible = True
            .OutlineTree().Visible = True
            .ProcNotRunning = True
            ProcedureForm.ProcNotRunning = True
            .textControl1.ResumeLayout()
            .textControl1.BringToFront()
            .textControl1.Focus()
            ' In append mode the caret stays where the run left it; otherwise it goes to the
            ' document start.
            If SelectionCache.AppendMode = 0 Then .textControl1.InputPosition = New InputPosition(0)
            .PageLabel().Text = StringTable2.GetText(389649) & .textControl1.InputPosition.Page & StringTable2.GetText(268544) & .textControl1.Pages
            ' Lets pending window messages run before the view is refitted.
            Application.DoEvents()
            If RestoreView Then
                .ApplySizeMode(DpiScaler.SizeMode.Fitted)
            End If
            .textControl1.AllowUndo = True
            ' The window is shown only when d is True and HideOutput is False.
            If d Then
                If Not HideOutput Then .ShowOutputFrm()
            End If
            ' Set last, so OutputReady is False for the whole time between ResetOutputForm and
            ' here.
            OutputReady = True
        End With
    End Sub

    Dim _sectionNames() As String
    ''' <summary>
    ''' Fills _sectionNames(1 to i) with the distinct names h(g(j).SectionId) for j from 1 to e, in
    ''' first-seen order, and leaves index 0 empty. Example: names A, B, A, C give A, B, C with i =
    ''' 3. When e is under 1 the previous array is kept. Each name is compared with every name kept
    ''' so far.
    ''' </summary>
    Sub BuildSectionNames(ByRef d As Integer, ByRef e As Integer, ByRef g() As PlotData.SectionListType, ByRef h() As String)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        If e < 1 Then Exit Sub
        ReDim _sectionNames(e)
        i = 1
        _sectionNames(1) = h(g(1).SectionId)
        For j = 2 To e
            k = 0
            For j1 As Integer = 1 To i
                If _sectionNames(j1) = h(g(j).SectionId) Then
                    k = j1
                    Exit For
                End If
            Next
            If k = 0 Then
                i = i + 1
                _sectionNames(i) = h(g(j).SectionId)
            End If
        Next
        ReDim Preserve _sectionNames(i)
    End Sub

    ''' <summary>Who and what the report is for: written at the head of a new page.</summary>
    Public Structure TitleInfoType
        Public Kind As MessageKinds.MessageKind
        Public OnlineName As String
        Public OnlineDate As Double
        Public ProjectNumber As String
    End Structure

    ' The report's page and heading settings.
    Public Const MaxOutputForms As Integer = 10
    ''' <summary>
    ''' Picks the page size in ApplyPageSetup and the factors in GetDivideFactors.
    ''' </summary>
    Public PaperType As ViewKind
    Public TitleInfo As TitleInfoType
    ''' <summary>
    ''' A serialized FontType, read by ConfigureOutputForm to size the lines of a page.
    ''' </summary>
    Public TitleFont As String = ""
    Public TextColorName As String = "Black"
    Public TitleColorName As String = "Black"
    Public CenterTitles As Integer
    Public HeaderLines As String = ""
    Public HeaderLeft As Integer
    Public HeaderCenter As Integer
    Public HeaderRight As Integer
    ''' <summary>
    ''' Added to the computed lines per page.
    ''' </summary>
    Public LineOffset As Integer
    Public ShowTitles As Boolean = True
    Public ShowSubtitle As Integer
    Public ShowRevision As Integer
    Public ShowProjectNumber As Integer
    Public Subtitle As String = ""
    ' The run state: the procedure panel that writes, whether the output is ready, when the run
    ' started, and whether the window is refitted or kept hidden at the end.
    Public ProcedureForm As BRAVATRO.PanelFrm
    Public OutputReady As Boolean
    Public RunTimeStamp As String
    Public RestoreView As Boolean
    Public HideOutput As Boolean

    ''' <summary>
    ''' The cell a plain line of the block is written with: its bold, italics and underline, the
    ''' default font and the text color.
    ''' </summary>
    Private Function BlockCell(ByRef he As PlotData.HeType) As PlotData.Cell3
        ' Font name and size always come from Tolerances.DefaultFont; only the styles come from
        ' he.
        Dim cell As PlotData.Cell3
        cell.Font.Bold = he.Bold
        cell.Font.Italics = he.Italics
        cell.Font.Underline = he.Underline
        cell.Font.FontName = Tolerances.DefaultFont.Font.FontName
        cell.Font.Size = Tolerances.DefaultFont.Font.Size
        cell.Color = System.Drawing.Color.FromName(TextColorName)
        Return cell
    End Function

    ''' <summary>Sets the bold and underline of the lines written next (1, 1 for headings; 0, 0 for rows).</summary>
    Public Sub SetPosition(ByRef he As PlotData.HeType, ByVal bold As Integer, ByVal underline As Integer)
        he.Bold = bold
        he.Underline = underline
    End Sub

    ''' <summary>Ends the line: writes a line break and counts the line.</summary>
    Public Sub Commit(ByRef he As PlotData.HeType)
        ' Each committed line raises the page's line count by one, and CheckPageEnd compares that
        ' count with MaxCount.
        AppendFormattedText(vbCrLf, BlockCell(he), True)
        LayoutSettings.CurrentCount += 1
    End Sub

    ''' <summary>Closes the table of this page: a line break, and the page's line count starts over.</summary>
    Public Sub EndTable(ByRef he As PlotData.HeType)
        AppendFormattedText(vbCrLf, BlockCell(he), True)
        ' Unlike Commit, this starts the count over instead of counting the break.
        LayoutSettings.CurrentCount = 0
    End Sub

    ''' <summary>
    ''' After a row: when the page is full, its line count starts over and the caller's
    ''' headings-written flag is cleared, so the headings are written again on the next page.
    ''' </summary>
    Public Sub CheckPageEnd(ByRef headingsWritten As Integer)
        ' The page ends once the count reaches MaxCount, not only when it goes past it.
        If LayoutSettings.CurrentCount >= LayoutSettings.MaxCount Then
            LayoutSettings.CurrentCount = 0
            headingsWritten = 0
        End If
    End Sub

    ' The ends of the blocks the procedures write: a gap line after a row group, a total or
    ' answer row, a card or a section; EndPage and EndReport close the table.
    Public Sub GapNM(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub OutAnswerRow(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub TotRul(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub PrintCard(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub AddHePage(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub Head_Section(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub HePrintTable(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub PrintSection(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub Format3(ByRef he As PlotData.HeType)
        Commit(he)
    End Sub

    Public Sub EndPage(ByRef he As PlotData.HeType)
        EndTable(he)
    End Sub

    Public Sub EndReport(ByRef he As PlotData.HeType)
        EndTable(he)
    End Sub

    ''' <summary>Writes a value on a line of its own.</summary>
    Public Sub WriteText(ByVal text As Object, ByVal decimals As Integer, ByRef he As PlotData.HeType)
        ' Counts one line, the same as Commit.
        AppendFormattedText(FormatValue(text, decimals) & vbCrLf, BlockCell(he), True)
        LayoutSettings.CurrentCount += 1
    End Sub

    ''' <summary>
    ''' Writes a section heading. While the block's first section title is due (FirstSectionTitle
    ''' 1) and the outline has a report title, it becomes a bookmark under that title, named by
    ''' title (the heading when title is empty).
    ''' </summary>
    Public Sub WriteLabel(ByVal heading As Object, ByVal title As String, ByVal decimals As Integer, ByRef he As PlotData.HeType)
        Dim text As String = FormatValue(heading, decimals)
        If title = "" Then title = text
        ' With no bookmarks in the outline, the first-title path is turned off before insertion.
        If ReportSettings.EditorHost.GetBookmarksTree.Nodes.Count = 0 Then he.FirstSectionTitle = 0
        InsertSectionField(0, text & vbCrLf, title, BlockCell(he), he)
        ' Cleared after every heading, so only the first one of a block takes the first-title path
        ' until ResetOutputForm sets the flag to 1 again.
        he.FirstSectionTitle = 0
        LayoutSettings.CurrentCount += 1
    End Sub

    ''' <summary>Writes a section title: a heading bookmarked under its own text.</summary>
    Public Sub WriteTitle(ByVal title As Object, ByVal decimals As Integer, ByRef he As PlotData.HeType)
        WriteLabel(title, "", decimals, he)
    End Sub

    ''' <summary>Records a section of the report: its kind and the index of its caption.</summary>
    Public Sub AddSection(ByVal sectionType As Integer, ByVal sectionIndex As Integer, ByRef count As Integer, ByRef sections() As PlotData.SectionListType)
        ' The list is 1-based: each call grows it by one, and index 0 stays unused.
        ' LayoutSettings.SectionCount counts every section of the run and is zeroed by
        ' ResetOutputForm.
        count += 1
        ReDim Preserve sections(count)
        sections(count).SectionId = sectionIndex
        LayoutSettings.SectionCount += 1
    End Sub

    ''' <summary>The width of a text in the report's default font, in pixels.</summary>
    Public Function TextWidth(ByVal text As String) As Integer
        ' The font is disposed once the text is measured.
        Using font As New System.Drawing.Font(Tolerances.DefaultFont.Font.FontName, Tolerances.DefaultFont.Font.Size)
            Return System.Windows.Forms.TextRenderer.MeasureText(text, font).Width
        End Using
    End Function

    ''' <summary>The page width in inches.</summary>
    Public Function GetPageWidth() As Double
        With ReportSettings.EditorHost.textControl1
            ' In landscape the page height is the width across. Example: 850 by 1100 landscape
            ' gives 11 inches.
            Return If(.Landscape, .PageSize.Height, .PageSize.Width) / 100
        End With
    End Function

    ''' <summary>The width between the page margins in inches.</summary>
    Public Function GetPageTextWidth() As Double
        With ReportSettings.EditorHost.textControl1
            ' Example: 8.5 inches with the report margins 75 and 10 gives 8.5 - 0.85 = 7.65.
            Return GetPageWidth() - (.PageMargins.Left + .PageMargins.Right) / 100
        End With
    End Function

End Module

End Namespace
