' Builds one grid section of a report and prints it. BuildSection first prepares Printout through
' MatrixPrinter.InitPrinter, then chooses a section by Layout. Each case registers the section
' with ReportPrinter, sets its title, and fixes the row count (ColumnCount), the column count
' (ColumnCount2) and their orderings, either through helper routines or inline. The title always
' goes to the notes box. The grid is filled and printed only when EnteredCount is positive.
Namespace Charting
Partial Friend NotInheritable Class GridBuilder
    Dim Cells As Object(,)
    Dim Printout As MatrixPrinter.MatPrintType
    Dim Layout As Integer
    Dim HeaderCount As Integer
    Dim Suffix As String
    ''' <summary>
    ''' Order matters here: the Select Case must set ColumnCount and ColumnCount2 before they are
    ''' read for ReportStyle, NumRows and NumColumns. A Layout outside 1 to 12 matches no case, so
    ''' both counts keep whatever values they already held.
    ''' </summary>
    Private Sub BuildSection()
        Call MatrixPrinter.InitPrinter(Printout)

        Select Case Layout
            Case 1
                ' Both numbers passed to AddSection rise by one per layout, from 98 and 32 for
                ' layout 1 to 109 and 43 for layout 12. The second number matches the
                ' SectionTitles index used on the next line.
                ReportPrinter.AddSection(98, 32, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(32)
                Call LoadOrdering()
            Case 2
                ReportPrinter.AddSection(99, 33, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(33)
                Call LoadOrdering()
            Case 3
                ReportPrinter.AddSection(100, 34, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(34)
                ' Layouts 3, 7 and 8 take one row more than EnteredCount and use the shifted
                ' ordering. Layouts 4 and 5 take exactly EnteredCount rows.
                ColumnCount2 = WideColumns
                ColumnCount = EnteredCount + 1
                Call InitializeShiftedOrdering()
            Case 4
                ReportPrinter.AddSection(101, 35, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(35)
                ColumnCount2 = WideColumns
                ColumnCount = EnteredCount
                Call InitializeOrdering()
            Case 5
                ReportPrinter.AddSection(102, 36, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(36)
                ColumnCount2 = WideColumns
                ColumnCount = EnteredCount
                Call InitializeOrdering()
            Case 6
                ReportPrinter.AddSection(103, 37, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(37)
                Call ResizeAndInitialize()
            Case 7
                ReportPrinter.AddSection(104, 38, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(38)
                ColumnCount2 = MaxIndex
                ColumnCount = EnteredCount + 1
                Call InitializeShiftedOrdering()
            Case 8
                ReportPrinter.AddSection(105, 39, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(39)
                ColumnCount2 = MaxIndex
                ColumnCount = EnteredCount + 1
                Call InitializeShiftedOrdering()
            Case 9
                ReportPrinter.AddSection(106, 40, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(40)
                Call LoadOrdering()
            Case 10
                ReportPrinter.AddSection(107, 41, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(41)
                ColumnCount2 = WideColumns
                ColumnCount = MaxIndex
                ' Layout 10 builds identity orderings inline: Buffer holds 1 to MaxIndex for rows
                ' and ColumnMap holds 1 to WideColumns for columns. Element 0 of each array is
                ' left at its default because both loops start at 1.
                ReDim Buffer(ColumnCount)
                ReDim ColumnMap(ColumnCount2)
                For ColumnIndex = 1 To ColumnCount2
                    ColumnMap(ColumnIndex) = ColumnIndex
                Next
                For ColumnCursor = 1 To ColumnCount
                    Buffer(ColumnCursor) = ColumnCursor
                Next
            Case 11
                ReportPrinter.AddSection(108, 42, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(42)
                Call ResizeAndInitialize()
            Case 12
                ReportPrinter.AddSection(109, 43, PageCounter, SectionLists)
                Printout.SectionTitle = SectionTitles(43) + StringTable2.GetText(50052) + Suffix
                ' Layout 12 adds one slot. For example, with MaxIndex = 4, ColumnCount2 is 5 and
                ' ColumnMap becomes 1, 2, 3, 4, 0. Buffer copies this, so the last row and the
                ' last column both map to 0.
                ColumnCount2 = MaxIndex + 1
                ColumnCount = ColumnCount2
                ReDim Buffer(ColumnCount)
                ReDim ColumnMap(ColumnCount2)
                For ColumnIndex = 1 To ColumnCount2
                    If ColumnIndex < ColumnCount2 Then
                        ColumnMap(ColumnIndex) = ColumnIndex
                    Else
                        ColumnMap(ColumnIndex) = 0
                    End If
                    Buffer(ColumnIndex) = ColumnMap(ColumnIndex)
                Next
        End Select

        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Printout.SectionTitle)
        ' The grid is filled and printed only when EnteredCount is positive.
        If EnteredCount > 0 Then
            Call FillGrid()
        End If

        ' The style number is 8 plus the row count, so 12 rows give style 20.
        ReportSettings.LayoutSettings.ReportStyle = 8 + ColumnCount
        Printout.SkipTotal = 1
        Printout.Page = PageType.PageTitle

        Printout.Dbl = DoubleSpacing

        ' Any HeaderCount other than 2, including 0, gives a single header row.
        If HeaderCount = 2 Then
            Printout.NumHeaders = 2
        Else
            Printout.NumHeaders = 1
        End If

        Printout.BoldHeaders = -1
        Printout.UnderlineHeaders = -1
        Printout.NumRows = ColumnCount
        Printout.NumColumns = ColumnCount2
        ' The row limit comes from the layout settings, while the column limit is fixed at 5.
        Printout.MaxRows = ReportSettings.LayoutSettings.MaxCount
        Printout.MaxColumns = 5

        Printout.LabelRuler = Rulers(7)
        Printout.DataRuler = Rulers(7)
        Printout.RowsPerCell = 1
        Printout.UnderlineNextToLast = 0

        ' This repeats the test made before FillGrid. An empty section therefore records its title
        ' and printer settings but prints no matrix.
        If (EnteredCount > 0) Then
            Call MatrixPrinter.PrintMatrix(Printout, Cells, PageType)
        End If
    End Sub
End Class
End Namespace
