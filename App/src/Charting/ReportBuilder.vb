' Builds a text report of a set of contrasts and estimates into the panel's report writer, as up
' to four sections that are switched on by show flags. Run stores the records and panel, loads the
' message strings for the procedure code and sets four tab rulers. RunReport then calls the
' section printers in a fixed order. The printers share several fields: estimates, whose first
' column and first row hold values matched to variables through rowTerms and columnTerms; the
' contrasts, with their coefficients and targets; the label arrays; the formats; and the cells row
' buffer. PrintTermMatrix rewrites estimates in place, so it runs after the printers that read it.
Namespace Charting
Friend NotInheritable Class ReportBuilder

    ''' <summary>
    ''' Column 1 from row 2 down holds the values for the row terms, with row termIndex+1 belonging
    ''' to rowTerms(termIndex). Row 1 from column 2 on holds the values for the column terms in the
    ''' same way. PrintTermMatrix later rotates and negates this array in place.
    ''' </summary>
    Private estimates(,) As Double
    Private coefficient As Double
    Private varIndices() As Integer
    Private variableLabels() As String
    Private columnLabels() As String
    Private printMode As Integer
    Private formats() As String

    Private auxValue As Double
    Private errorMessage As String

    Private panel As BRAVATRO.PanelFrm
    Private reportWriter As PlotData.HeType
    Private groupIndices() As Integer
    ''' <summary>
    ''' Variable numbers of the row terms, 1-based up to rowTermCount. A number above validRowsCount
    ''' has no variable label and is printed as a prefixed extra term.
    ''' </summary>
    Private rowTerms() As Integer
    ''' <summary>
    ''' Variable numbers of the column terms, 1-based up to validRowsCount. PrintTermMatrix gives
    ''' numbers above validRowsCount+groupOneCount+groupTwoCount a different prefix from those just
    ''' above validRowsCount.
    ''' </summary>
    Private columnTerms() As Integer
    ''' <summary>
    ''' Rows written since the last table header. Reaching LayoutSettings.MaxCount ends the table,
    ''' and resetting this to 0 makes the next row reprint the headers.
    ''' </summary>
    Private titleRowCount As Integer
    Private termCount As Integer
    ''' <summary>
    ''' Indexed 1 to contrastCount. Each entry carries per-variable Coefficients, a Target, a
    ''' Direction code and an obsIndex label.
    ''' </summary>
    Private contrasts() As Context.DataRecord2
    Private extraIndices() As Integer
    Private rowTermCount As Integer
    Private groupOneCount As Integer
    Private groupTwoCount As Integer
    Private factorCount As Integer
    Private levelCount As Integer
    Private blockCount As Integer
    Private covariateCount As Integer
    Private weights() As Double
    Private loopLimit As Integer
    Private matWriter As MatrixPrinter.MatPrintType

    'Rpt_Psite_08
    Private validRowsCount As Integer
    Private startRow As Integer
    Private endRow As Integer
    Private recordCount As Integer
    Private contrastCount As Integer
    Private missingCount As Integer
    Private maxObsIndex As Integer
    Private dataRecords() As PlotData.VariableInfo
    Private pageCount As Integer
    ''' <summary>
    ''' Set to 1 by PrintContrasts, so coefficients of exactly +1 or -1 are printed without a
    ''' number.
    ''' </summary>
    Private unitValue As Double
    ''' <summary>
    ''' Row buffer rebuilt with New Object(5) for each printed row. Slots 1 to 5 are the five
    ''' columns, and slot 0 stays unused.
    ''' </summary>
    Private cells() As Object
    Private total As Double
    Private rowEstimates() As Double
    Private sortOrder() As Integer
    ''' <summary>
    ''' Only 1 and -1 add a closing line after the estimates table; any other value adds nothing.
    ''' </summary>
    Private resultSign As Integer
    Private alpha As Double
    Private decimals As Integer
    Private rowLabels() As String
    Private labelWidth As Integer
    Private messages() As String
    Private messageCount As Integer
    Private rulers() As PlotData.RulerType
    Private sectionIndices() As Integer
    Private sectionCount As Integer
    Private sectionList() As PlotData.SectionListType
    Private showContrasts As Integer
    Private showTermMatrix As Integer
    Private showCoefMatrix As Integer
    Private showEstimates As Integer
    Private needsExtra As Integer
    Private gradientScaled As String
    Private scaleFactors() As Double
    Private tableSettings As PlotData.AnalysisRow
    Private tableCount As Integer
    Private notes() As String

    Private valueRecords() As ValueModule.ValueType
    Private labelsExtra() As String

    'Temp Variables
    Private rawValues() As Object
    Private tempValues() As Object

    ''' <summary>
    ''' Each section prints only when its flag is nonzero, and the page index is reset first. The
    ''' order matters: PrintTermMatrix shifts and negates estimates in place, so PrintEstimates and
    ''' PrintContrasts, which read the unmodified first row and column, must run before it.
    ''' </summary>
    Private Sub RunReport()

        reportWriter.PageTitle.Title = messages(1)
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, messages(2))

        '----------------------------------------------------------
        ReportSettings.LayoutSettings.PageIndex = 0

        If showCoefMatrix <> 0 Then PrintCoefMatrix()
        If showEstimates <> 0 Then PrintEstimates()
        If showContrasts <> 0 Then PrintContrasts()
        If showTermMatrix <> 0 Then PrintTermMatrix()

    End Sub

    ''' <summary>
    ''' Writes one row per variable from 1 to validRowsCount: its label, its row-term estimate, its
    ''' coefficient in contrast groupIndices(1), its column-term estimate, and a status text that
    ''' changes when a row term matches. Variables with no matching term keep zeros. The running
    ''' total adds estimate times coefficient only for variables matched by a row term; for example,
    ''' estimate 2.0 with coefficient 3 adds 6.
    ''' </summary>
    Private Sub PrintEstimates()

        Dim varIndex, termIndex As Integer

        ReportSettings.LayoutSettings.ReportStyle = 3 + validRowsCount
        titleRowCount = 0
        total = 0#
        reportWriter.FirstSectionTitle = 1

        For varIndex = 1 To validRowsCount

            ' The table header is written whenever titleRowCount is 0, which happens on the first
            ' row and after each table break.
            If titleRowCount = 0 Then

                RichTextHelper.AppendNote(panel.RichTextBox_Notes, messages(2))

                reportWriter.TitleRuler = rulers(2)
                ReportPrinter.PrintReport(reportWriter)
                ReportPrinter.ApplyTabsToSelection(rulers(2), reportWriter)
                ReportPrinter.SetPosition(reportWriter, 1, 1)
                ReportPrinter.WriteTitle(messages(12), 0, reportWriter)
                ReportPrinter.SetPosition(reportWriter, 1, 0)
                ReportPrinter.WriteCell("", 0, messages(13), 0, messages(14), 0, messages(15), 0, reportWriter)

                ReportPrinter.SetPosition(reportWriter, 1, 1)
                ReportPrinter.WriteCell(messages(16), 0, messages(17), 0, messages(18), 0, messages(18), 0, messages(19), 0, reportWriter)

                ReportPrinter.SetPosition(reportWriter, 0, 0)

            End If

            titleRowCount = titleRowCount + 1
            cells = New Object(5) {}

            cells(1) = variableLabels(varIndex)
            cells(2) = 0
            cells(3) = contrasts(groupIndices(1)).Coefficients(varIndex)
            cells(4) = 0
            cells(5) = StringTable2.GetText(1006028)

            ' The search runs to the larger list length so that both rowTerms (1 to rowTermCount)
            ' and columnTerms (1 to validRowsCount) are scanned, each check guarded by its own
            ' bound. For example, rowTermCount 5 and validRowsCount 3 scan five positions, and
            ' columnTerms is checked only in the first three.
            loopLimit = validRowsCount
            If rowTermCount > validRowsCount Then loopLimit = rowTermCount

            For termIndex = 1 To loopLimit

                ' The loop exits at the first match in either list. At any one position, a
                ' row-term match is checked before a column-term match.
                If termIndex <= rowTermCount Then
                    If rowTerms(termIndex) = varIndex Then
                        cells(5) = StringTable2.GetText(1006047)
                        cells(2) = estimates(termIndex + 1, 1)
                        ' Only variables matched by a row term contribute to the total.
                        total = total + cells(2) * cells(3)
                        Exit For
                    End If
                End If

                If termIndex <= validRowsCount Then
                    If columnTerms(termIndex) = varIndex Then
                        cells(4) = estimates(1, termIndex + 1)
                        Exit For
                    End If
                End If

            Next termIndex

            ReportPrinter.WriteCell(cells(1), 0, FormatHelpers.FormatNumber(cells(2), formats(2)), printMode, FormatHelpers.FormatNumber(cells(3), formats(2)), printMode, FormatHelpers.FormatNumber(cells(4), formats(2)), printMode, cells(5), 0, reportWriter)

            ' The table breaks after MaxCount rows, but not after the last variable, so no
            ' header-only table is started.
            If titleRowCount = ReportSettings.LayoutSettings.MaxCount And varIndex < validRowsCount Then
                titleRowCount = 0
                ReportPrinter.EndTable(reportWriter)
            End If
        Next varIndex

        ReportPrinter.WriteCell(StringTable2.GetText(1006058), 0, FormatHelpers.FormatNumber(total, formats(2)), printMode, reportWriter)

        If resultSign = 1 Then
            ReportPrinter.WriteCell(messages(20), 0, reportWriter)
        ElseIf resultSign = -1 Then
            ReportPrinter.WriteCell(messages(21), 0, reportWriter)
        End If
        ReportPrinter.Commit(reportWriter)
    End Sub

    ''' <summary>
    ''' First copies each variable's row-term estimate from column 1 of estimates into rowEstimates.
    ''' Then, for each contrast with a positive Direction, it writes the obsIndex, a direction text,
    ''' the Target, the sum of coefficient times rowEstimates, and a readable expression of the
    ''' nonzero coefficients. Contrasts with Direction 0 or less are skipped and do not count toward
    ''' a table break.
    ''' </summary>
    Private Sub PrintContrasts()

        Dim varIndex, termIndex As Integer
        Dim contrastIndex As Integer
        Dim sum As Double

        unitValue = 1R

        ReportSettings.LayoutSettings.ReportStyle = 3 + contrastCount
        titleRowCount = 0
        total = 0.0#
        ' Sized 0 to validRowsCount. Entries stay 0 for variables absent from rowTerms, so those
        ' variables add nothing to a contrast's value.
        rowEstimates = New Double(validRowsCount) {}

        For varIndex = 1 To validRowsCount
            For termIndex = 1 To rowTermCount
                If rowTerms(termIndex) = varIndex Then
                    rowEstimates(varIndex) = estimates(termIndex + 1, 1)
                    Exit For
                End If
            Next termIndex
        Next varIndex

        reportWriter.FirstSectionTitle = 1

        For contrastIndex = 1 To contrastCount
            If contrasts(contrastIndex).Direction > 0 Then

                If titleRowCount = 0 Then

                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, messages(2))

                    reportWriter.TitleRuler = rulers(3)

                    ReportPrinter.PrintReport(reportWriter)
                    ReportPrinter.ApplyTabsToSelection(rulers(3), reportWriter)
                    ReportPrinter.SetPosition(reportWriter, 1, 1)
                    ReportPrinter.WriteTitle(messages(22), 0, reportWriter)
                    ReportPrinter.SetPosition(reportWriter, 1, 0)
                    ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, "", 0, "", 0, messages(13), 0, "", 0, reportWriter)
                    ReportPrinter.SetPosition(reportWriter, 1, 1)

                    ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, StringTable2.GetText(290665), 0, StringTable2.GetText(1006021), 0, StringTable2.GetText(1006021), 0, messages(23), 0, reportWriter)

                    ReportPrinter.SetPosition(reportWriter, 0, 0)

                End If

                titleRowCount = titleRowCount + 1
                cells = New Object(5) {}

                sum = 0.0#
                cells(5) = ""

                For varIndex = 1 To validRowsCount

                cells(1) = contrasts(contrastIndex).obsIndex
                coefficient = contrasts(contrastIndex).Coefficients(varIndex)
                sum = sum + coefficient * rowEstimates(varIndex)

                ' The first nonzero term is written without a joining text. Later terms are joined
                ' by GetText(181242) for positive and GetText(171998) for negative coefficients,
                ' with the sign folded into the joiner. Coefficients of exactly ±1 omit the
                ' number, and others print as Single. For example, labels X, Y, Z with
                ' coefficients 1, -1, 0.5 give "X", then GetText(171998) & "Y", then
                ' GetText(181242) & "0.5Z".
                If coefficient <> 0.0# Then

                    If Len(cells(5)) > 0 Then

                        If coefficient = unitValue Then

                        cells(5) = cells(5) & StringTable2.GetText(181242) & variableLabels(varIndex)

                        ElseIf coefficient = -unitValue Then

                            cells(5) = cells(5) & StringTable2.GetText(171998) & variableLabels(varIndex)

                        ElseIf coefficient < 0.0# Then

                            cells(5) = cells(5) & StringTable2.GetText(171998) & CSng(Math.Abs(coefficient)) & variableLabels(varIndex)

                    Else
                            cells(5) = cells(5) & StringTable2.GetText(181242) & CSng(coefficient) & variableLabels(varIndex)

                        End If

                    Else
                        If coefficient = unitValue Then

                            cells(5) = variableLabels(varIndex)

                        ElseIf coefficient = -unitValue Then

                            cells(5) = StringTable2.GetText(171998) & variableLabels(varIndex)

                        Else
                            ' cells(5) is still empty at this point, so this writes the bare
                            ' coefficient followed by the label.
                            cells(5) = cells(5) & CSng(coefficient) & variableLabels(varIndex)
                        End If
                    End If

                End If
                Next varIndex

                ' The expression text is cut to its first 40 characters.
                If Len(cells(5)) > 40 Then cells(5) = Left(cells(5), 40)

                ' Direction codes 1 and 2 each have their own text; any other positive code shares
                ' a single text.
                Select Case contrasts(contrastIndex).Direction
                    Case 1
                        cells(2) = StringTable2.GetText(185432)
                    Case 2
                        cells(2) = StringTable2.GetText(185437)
                    Case Else
                        cells(2) = StringTable2.GetText(180058)
                End Select

                cells(3) = contrasts(contrastIndex).Target
                cells(4) = sum

                ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, FormatHelpers.FormatNumber(cells(3), formats(3)), printMode, FormatHelpers.FormatNumber(cells(4), formats(3)), printMode, cells(5), 0, reportWriter)

                If titleRowCount = ReportSettings.LayoutSettings.MaxCount And contrastIndex < contrastCount Then
                    titleRowCount = 0
                    ReportPrinter.EndTable(reportWriter)
                End If
            End If
        Next contrastIndex

        ReportPrinter.Commit(reportWriter)

    End Sub

    ''' <summary>
    ''' Prints every contrast, whatever its Direction, as one matrix row: its coefficients for
    ''' variables 1 to validRowsCount, followed by its Target in column validRowsCount+1. Ruler 4 is
    ''' used, with at most six columns per block. Each row label is the trimmed obsIndex plus a
    ''' suffix chosen by Direction, with separate suffixes for 0 to 3 and one for any other code.
    ''' </summary>
    Private Sub PrintCoefMatrix()

        Dim matrix(,) As Double
        Dim varIndex, rowIndex, termIndex As Integer

        'Print Matrix
        MatrixPrinter.InitPrinter(matWriter)
        matWriter.Page = reportWriter.PageTitle

        'Print Title A
        ReportPrinter.AddSection(4, 4, sectionCount, sectionList)

        matWriter.SectionTitle = messages(4)
        matWriter.Dbl = printMode
        matWriter.NumHeaders = 1
        matWriter.BoldHeaders = -1
        matWriter.UnderlineHeaders = 0
        matWriter.CornerText1 = StringTable2.GetText(505454)
        matWriter.MaxRows = ReportSettings.LayoutSettings.MaxCount
        matWriter.MaxColumns = 6
        matWriter.LabelRuler = rulers(4)
        matWriter.DataRuler = rulers(4)

        ReportSettings.LayoutSettings.ReportStyle = 4 + rowTermCount

        For varIndex = 1 To 6
            matWriter.ColFormat(varIndex) = formats(1)
        Next varIndex
        matWriter.MatFormat = 1
        matWriter.NumColumns = validRowsCount + 1
        matWriter.NumRows = contrastCount

        rowLabels = New String(contrastCount) {}    'Group Labels
        ' Sized to the larger of validRowsCount+1 and rowTermCount+1, though only slots 1 to
        ' validRowsCount+1 are filled here.
        If validRowsCount > rowTermCount Then
            columnLabels = New String(validRowsCount + 1) {}
        Else
            columnLabels = New String(rowTermCount + 1) {}
        End If

        For varIndex = 1 To contrastCount
            Select Case contrasts(varIndex).Direction
                Case 1
                    gradientScaled = StringTable2.GetText(1006075)
                Case 2
                    gradientScaled = StringTable2.GetText(1006082)
                Case 3
                    gradientScaled = StringTable2.GetText(315915)
                Case 0
                    gradientScaled = StringTable2.GetText(1006089)
                Case Else
                    gradientScaled = StringTable2.GetText(1006104)
            End Select
            rowLabels(varIndex) = Trim(contrasts(varIndex).obsIndex) & gradientScaled
        Next varIndex

        columnLabels(validRowsCount + 1) = StringTable2.GetText(1006021)
        For varIndex = 1 To validRowsCount
            columnLabels(varIndex) = variableLabels(varIndex)
        Next varIndex

        ' Row 0 and column 0 stay 0; the data uses 1-based indices like the other arrays.
        ReDim matrix(contrastCount, validRowsCount + 1)

        For rowIndex = 1 To contrastCount
            For termIndex = 1 To validRowsCount
                matrix(rowIndex, termIndex) = contrasts(rowIndex).Coefficients(termIndex)
            Next termIndex
            matrix(rowIndex, validRowsCount + 1) = contrasts(rowIndex).Target
        Next rowIndex

        MatrixPrinter.PrintMatrixTable(0, matWriter, matrix, rowLabels, columnLabels, variableLabels, reportWriter)

        ReportPrinter.Commit(reportWriter)
        ' Array.Clear sets every element to 0 after printing.
        Array.Clear(matrix, 0, matrix.Length)

    End Sub

    ''' <summary>
    ''' Prints estimates with rows labelled by a fixed first-row text plus the row terms, and
    ''' columns labelled by the column terms plus a final column. Before printing, it reorders and
    ''' negates estimates in place, and those changes remain in the field afterwards.
    ''' </summary>
    Private Sub PrintTermMatrix()

        Dim varIndex As Integer
        Dim shifted As Double
        Dim rowIndex, colIndex, matRow, matCol As Integer

        'Print Matrix
        MatrixPrinter.InitPrinter(matWriter)
        matWriter.Page = reportWriter.PageTitle

        'Print Title A
        ReportPrinter.AddSection(3, 3, sectionCount, sectionList)

        matWriter.SectionTitle = messages(3)
        matWriter.Dbl = printMode
        matWriter.BoldRowLabels = -1
        matWriter.NumHeaders = 1
        matWriter.BoldHeaders = -1
        matWriter.UnderlineHeaders = 0
        matWriter.NumColumns = validRowsCount + 1
        matWriter.MaxRows = ReportSettings.LayoutSettings.MaxCount
        matWriter.MaxColumns = 6
        matWriter.LabelRuler = rulers(4)
        matWriter.DataRuler = rulers(4)
        matWriter.CornerText1 = StringTable2.GetText(527551)

        ReportSettings.LayoutSettings.ReportStyle = 4 + rowTermCount

        For varIndex = 1 To 6
            matWriter.ColFormat(varIndex) = formats(4)
        Next varIndex

        matWriter.MatFormat = 1
        matWriter.NumRows = rowTermCount + 1

        rowLabels = New String(rowTermCount + 1) {}
        columnLabels = New String(validRowsCount + 1) {}

        rowLabels(1) = StringTable2.GetText(447634)
        ' Row termIndex+1 names rowTerms(termIndex). A number above validRowsCount prints as a
        ' prefix plus its offset; for example, 7 with validRowsCount 5 prints the prefix followed
        ' by 2.
        For varIndex = 1 To rowTermCount

            If rowTerms(varIndex) <= validRowsCount Then
                rowLabels(varIndex + 1) = variableLabels(rowTerms(varIndex))
            Else
                rowLabels(varIndex + 1) = StringTable2.GetText(1006121) + CStr(rowTerms(varIndex) - validRowsCount)
            End If

            Next varIndex

        columnLabels(validRowsCount + 1) = StringTable2.GetText(1006021)

        ' Numbers up to validRowsCount name variables. Numbers past the sum
        ' validRowsCount+groupOneCount+groupTwoCount take one prefix plus their offset from that
        ' sum; those in between take another prefix plus their offset from validRowsCount. For
        ' example, with validRowsCount 3 and group counts 2 and 1, 5 prints GetText(1006121)&"2"
        ' and 8 prints GetText(1006132)&"2".
        For varIndex = 1 To validRowsCount
            If columnTerms(varIndex) <= validRowsCount Then
                columnLabels(varIndex) = variableLabels(columnTerms(varIndex))
            ElseIf columnTerms(varIndex) > validRowsCount + groupOneCount + groupTwoCount Then
                columnLabels(varIndex) = StringTable2.GetText(1006132) + CStr(columnTerms(varIndex) - (validRowsCount + groupOneCount + groupTwoCount))
            Else
                columnLabels(varIndex) = StringTable2.GetText(1006121) + CStr(columnTerms(varIndex) - validRowsCount)
            End If
        Next varIndex

        ' Rotates each of rows 1 to rowTermCount+1 left by one, so column 1 moves to column
        ' validRowsCount+1 and the others shift down. For example, with validRowsCount 2, a row
        ' (a, b, c) becomes (b, c, a), which lines up with the last column label.
        For rowIndex = 1 To rowTermCount + 1
            shifted = estimates(rowIndex, 1)
            For colIndex = 1 To validRowsCount
                estimates(rowIndex, colIndex) = estimates(rowIndex, colIndex + 1)
            Next colIndex
            estimates(rowIndex, validRowsCount + 1) = shifted
        Next rowIndex

        ' Negates columns 1 to validRowsCount in rows 2 through rowTermCount+2. Row 1 and the
        ' rotated last column keep their signs.
        For matRow = 2 To rowTermCount + 2
            For matCol = 1 To validRowsCount
                estimates(matRow, matCol) = -estimates(matRow, matCol)
            Next matCol
        Next matRow

        MatrixPrinter.PrintMatrixTable(0, matWriter, estimates, rowLabels, columnLabels, variableLabels, reportWriter)
    End Sub

    ''' <summary>
    ''' Each call gives a ruler the count 7, seven increasing tab positions and then seven further
    ''' values per stop. Ruler 2 serves the estimates table, ruler 3 the contrasts table and ruler 4
    ''' both matrices.
    ''' </summary>
    Private Sub SetRulers()

        ReportPrinter.SetTabStops(rulers(1), 7, 0.5, 2, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 0, 0, 0, 0, 0, 0)

        ReportPrinter.SetTabStops(rulers(2), 7, 0.5, 2.5, 3.75, 5.0#, 6.24, 7.25, 7.5, 0, 1, 1, 1, 1, 1, 1)
        ReportPrinter.SetTabStops(rulers(3), 7, 0.5, 0.9, 2.25, 3.5, 3.7, 6.5, 7, 0, 0, 1, 1, 0, 0, 0)
        ReportPrinter.SetTabStops(rulers(4), 7, 0.5, 2, 3, 4, 5, 6, 6.75, 0, 1, 1, 1, 1, 1, 1)

    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        dataRecords = Records
        panel = Frm
        ' Messages are loaded by ProcIdNum before any printing. The section printers read entries
        ' 1 to 23 of messages.
        LookupTables.RouteByCode(ProcIdNum, messages)
        ' Rulers 1 to 4 (SetRulers sets their stops); nothing else sizes the array.
        ReDim rulers(4)
        SetRulers()
        ' Must come after SetRulers, because every section applies rulers 2 to 4.
        RunReport()
    End Sub
End Class
End Namespace
