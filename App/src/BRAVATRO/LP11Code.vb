' Builds one report section in Section2 through ReportPrinter, in three parts: a table with one
' row per variable plus an accumulated total, a table of item rows with their weighted sums, and a
' coefficient matrix handed to MatrixPrinter. Run stores the records and the panel, then calls the
' three writers in a fixed order. The writers share the Rows array, the LetN labels, the Frmt
' formats, the Stat* row indices, Style, the CVal row buffer and the GrpCount counter. Both table
' writers page the same way: they print a heading block whenever GrpCount is zero and end the
' table after MaxCount rows, unless the row just written is the last.
Imports Charting

Namespace BRAVATRO
Public NotInheritable Class LP11Code
    Private RowMap As Integer()
    Private ColMap As Integer()
    Private LetN As String()
    Private CColLab As String()
    Private TypeList As Integer()
    Private TitleList As String()
    Private MatD As Integer
    ''' <summary>
    ''' Frmt(1) formats the StatL, StatU and StatSu values, each Min and every matrix column.
    ''' Frmt(2) formats the StatMe values, the weighted sums, each Max and the total.
    ''' </summary>
    Private Frmt As String()
    Private ErrorMessage As String
    Private Panel As PanelFrm
    Private Section2 As PlotData.HeType
    ''' <summary>
    ''' Counts the rows in the current table. Zero means the next row must be preceded by a fresh
    ''' heading block, and both table writers reset it to zero before they start.
    ''' </summary>
    Private GrpCount As Integer
    ''' <summary>
    ''' Entries 1 to ItemM are item rows, each with Response, Values, Min and Max. StatL, StatMe,
    ''' StatU and StatSu are indices into this same array, pointing at rows whose Values(1..StatN)
    ''' hold one figure per variable.
    ''' </summary>
    Private Rows As Context.DataRecord2()
    Private IndexList As Integer()
    ''' <summary>
    ''' A value of 0 or 1 chooses between two sets of title and label texts. Any other value prints
    ''' the data rows with no title or headings.
    ''' </summary>
    Private Style As Integer
    Private ItemM As Integer
    Private StatN As Integer
    Private StatMin As Integer
    Private StatMax As Integer
    Private StatSum As Integer
    Private StatMean As Integer
    Private StatVar As Integer
    Private StatSd As Integer
    Private StatCount As Integer
    Private StatLow As Integer
    Private StatHigh As Integer
    ''' <summary>
    ''' Only the value 1 turns on the extra column for Scored or Scaled. Each column that is on
    ''' takes the next free slot from 4 upward, so with only Scaled on, its values land in column 4.
    ''' </summary>
    Private Scored As Integer
    Private Scaled As Integer
    Private FieldTable As PlotData.VariableInfo()
    Private CVal As Object()
    ''' <summary>
    ''' Running sum built in WriteDecisionVariables and printed only in that method's total row.
    ''' </summary>
    Private ObjectiveTotal As Double
    Private CRowLab As String()
    Private StatL As Integer
    Private StatMe As Integer
    Private StatV As Integer
    Private MessageTable As String()
    Private LabelVal As Integer
    Private RulerStops As PlotData.RulerType()
    Private ColWidths As Integer()
    Private ColOrder As Integer()
    Private StatU As Integer
    Private StatSu As Integer
    Private NumCol As Integer
    Private ColType As PlotData.SectionListType()
    Private PageNum As Integer
    Private LineNum As Integer
    Private ClientName As String
    Private Decimals As Integer
    Private NoteList As String()
    Private ValueList As ValueModule.ValueType()
    Private RowVal As Object()

    Private Sub WriteDecisionVariables()
        Dim I As Integer
        Dim J As Integer
        Dim CurVal As Integer
        Dim Heading(,) As String

        ReportSettings.LayoutSettings.ReportStyle = 5 + StatN
        GrpCount = 0
        ObjectiveTotal = 0
        Section2.FirstSectionTitle = 1
        ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 2.5, 4.0, 5.5, 7, 7.5, 8, 0, 1, 1, 1, 1, 0, 0)
        For I = 1 To StatN
            ' True for the first variable and again after each page break, so every table starts
            ' with its own title and heading rows.
            If (GrpCount = 0) Then
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(711806))
                Section2.TitleRuler = RulerStops(2)
                ReportPrinter.PrintReport(Section2)
                ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                ReportPrinter.SetPosition(Section2, 1, 1)
                ' Optional headings fill columns in the same order as the data cells below, Scored
                ' before Scaled, so each heading sits over its values.
                ReDim Heading(2, 2)
                CurVal = 0
                If (Scored = 1) Then
                    CurVal += 1
                    Heading(1, CurVal) = StringTable2.GetText(83975)
                    Heading(2, CurVal) = StringTable2.GetText(806749)
                End If
                If (Scaled = 1) Then
                    CurVal += 1
                    Heading(1, CurVal) = StringTable2.GetText(84038)
                    Heading(2, CurVal) = StringTable2.GetText(806749)
                End If
                Select Case Style
                    Case 0
                        ReportPrinter.WriteTitle(StringTable2.GetText(1005354), 0, Section2)
                        ReportPrinter.Commit(Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005441), 0, StringTable2.GetText(1005464), 0, Heading(0, 1), 0, Heading(0, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005479), 0, StringTable2.GetText(1005502), 0, Heading(1, 1), 0, Heading(1, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(403011), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(81886), 0, Heading(2, 1), 0, Heading(2, 2), 0, Section2)
                    Case 1
                        ReportPrinter.WriteTitle(StringTable2.GetText(1005517), 0, Section2)
                        ReportPrinter.Commit(Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005441), 0, StringTable2.GetText(1005464), 0, Heading(0, 1), 0, Heading(0, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005479), 0, StringTable2.GetText(1005502), 0, Heading(1, 1), 0, Heading(1, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(403011), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(81901), 0, Heading(2, 1), 0, Heading(2, 2), 0, Section2)
                End Select
                ReportPrinter.SetPosition(Section2, 0, 0)
            End If
            GrpCount += 1
            ' A fresh buffer for each row. Slots 4 and 5 start empty, so an optional column that
            ' is off prints blank.
            CVal = New Object(5) {}
            CVal(1) = LetN(I)
            CVal(2) = FormatHelpers.FormatNumber(Rows(StatL).Values(I), Frmt(1))
            CVal(3) = FormatHelpers.FormatNumber(Rows(StatMe).Values(I), Frmt(2))
            CVal(4) = ""
            CVal(5) = ""
            ' The total is the sum over variables of StatMe times StatL. For example, StatMe
            ' values (2, 3) and StatL values (10, 4) give 20 + 12 = 32.
            ObjectiveTotal = (ObjectiveTotal + (Rows(StatMe).Values(I) * Rows(StatL).Values(I)))
            ' Starting at 3 puts the first optional column that is on into slot 4, matching the
            ' heading positions built above.
            J = 3
            If (Scored = 1) Then
                J += 1
                CVal(J) = FormatHelpers.FormatNumber(Rows(StatU).Values(I), Frmt(1))
            End If
            If (Scaled = 1) Then
                J += 1
                CVal(J) = FormatHelpers.FormatNumber(Rows(StatSu).Values(I), Frmt(1))
            End If
            ReportPrinter.WriteCell(CVal(1), 0, CVal(2), 0, CVal(3), 0, CVal(4), 0, CVal(5), 0, Section2)
            ' With MaxCount 20 and StatN 45, the tables hold 20, 20 and 5 rows. The I < StatN test
            ' means EndTable is never called after the last variable, so the closing rows below
            ' follow the final group directly.
            If ((GrpCount >= ReportSettings.LayoutSettings.MaxCount) And (I < StatN)) Then
                GrpCount = 0
                ReportPrinter.EndTable(Section2)
            End If
        Next I
        ReportPrinter.Commit(Section2)
        Select Case Style
            Case 0
                ' The total row uses ObjectiveTotal as it stands after all StatN variables,
                ' formatted with Frmt(2).
                ReportPrinter.WriteCell(StringTable2.GetText(1005604), 0, "", 0, FormatHelpers.FormatNumber(ObjectiveTotal, Frmt(2)), 0, Section2)
            Case 1
                ReportPrinter.WriteCell(StringTable2.GetText(1005663), 0, "", 0, FormatHelpers.FormatNumber(ObjectiveTotal, Frmt(2)), 0, Section2)
        End Select
        ReportPrinter.Commit(Section2)
        ReportPrinter.WriteCell(StringTable2.GetText(810311) & ClientName, 0, Section2)
        ReportPrinter.Commit(Section2)
    End Sub

    Private Sub WriteConstraintRows()
        Dim I As Integer
        Dim K As Integer
        Dim Sum As Double

        ReportSettings.LayoutSettings.ReportStyle = 3 + ItemM
        GrpCount = 0
        ObjectiveTotal = 0
        Section2.FirstSectionTitle = 1
        ReportPrinter.SetTabStops(RulerStops(3), 7, 0.5, 2.5, 4.0, 5.5, 6, 6.5, 7, 0, 1, 1, 1, 1, 0, 0)
        For I = 1 To ItemM
            ' Rows with Response zero or below are skipped and do not count toward GrpCount, so a
            ' page holds MaxCount printed rows.
            If (Rows(I).Response > 0) Then
                If (GrpCount = 0) Then
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(711806))
                    Section2.TitleRuler = RulerStops(3)
                    ReportPrinter.PrintReport(Section2)
                    ReportPrinter.ApplyTabsToSelection(RulerStops(3), Section2)
                    ReportPrinter.SetPosition(Section2, 1, 1)
                    Select Case Style
                        Case 0
                            ReportPrinter.WriteTitle(StringTable2.GetText(1005722), 0, Section2)
                        Case 1
                            ReportPrinter.WriteTitle(StringTable2.GetText(1005845), 0, Section2)
                    End Select
                    ReportPrinter.Commit(Section2)
                    ReportPrinter.WriteCell(StringTable2.GetText(815035), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1005968), 0, StringTable2.GetText(1005985), 0, Section2)
                    ReportPrinter.WriteCell(StringTable2.GetText(1005996), 0, StringTable2.GetText(1006021), 0, StringTable2.GetText(749789), 0, StringTable2.GetText(318728), 0, Section2)
                    ReportPrinter.SetPosition(Section2, 0, 0)
                End If
                GrpCount += 1
                CVal = New Object(5) {}
                Sum = 0
                ' A weighted sum of the item's Values against the StatMe row. Values (2, 3) with
                ' StatMe values (4, 5) give 8 + 15 = 23.
                For K = 1 To StatN
                    Sum = (Sum + (Rows(I).Values(K) * Rows(StatMe).Values(K)))
                Next K
                ' The label joins the item number, a fixed separator text and the variable name.
                CVal(1) = ((Rows(I).Number.ToString() & StringTable2.GetText(280137)) & Rows(I).Variable)
                CVal(2) = FormatHelpers.FormatNumber(Rows(I).Min, Frmt(1))
                CVal(3) = FormatHelpers.FormatNumber(Sum, Frmt(2))
                CVal(4) = FormatHelpers.FormatNumber(Rows(I).Max, Frmt(2))
                ReportPrinter.WriteCell(CVal(1), 0, CVal(2), 0, CVal(3), 0, CVal(4), 0, Section2)
                ' GrpCount is reset as soon as it reaches MaxCount, so testing for equality breaks
                ' at the same points as >= would.
                If ((GrpCount = ReportSettings.LayoutSettings.MaxCount) And (I < ItemM)) Then
                    GrpCount = 0
                    ReportPrinter.EndTable(Section2)
                End If
            End If
        Next I
        ReportPrinter.Commit(Section2)
    End Sub

    ''' <summary>
    ''' Prints the coefficient matrix, with one row per item whose Response is 1, 2 or 3. This is a
    ''' narrower set than the Response &gt; 0 rows in WriteConstraintRows.
    ''' </summary>
    Private Sub WriteCoefficientMatrix()
        Dim Loc As Integer
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim M As Integer
        Dim N As Integer
        Dim PrintTable As MatrixPrinter.MatPrintType
        Dim CRow As Integer
        Dim CMat(,) As Double
        MatrixPrinter.InitPrinter(PrintTable)
        PrintTable.Page = Section2.PageTitle
        ReportPrinter.SetTabStops(RulerStops(4), 7, 0.5, 2, 3, 4, 5, 6, 6.75, 0, 1, 1, 1, 1, 1, 1)
        ReportPrinter.AddSection(4, 4, NumCol, ColType)
        PrintTable.SectionTitle = StringTable2.GetText(679491)
        PrintTable.Dbl = MatD
        PrintTable.NumHeaders = 1
        PrintTable.BoldHeaders = -1
        PrintTable.UnderlineHeaders = 0
        PrintTable.CornerText1 = StringTable2.GetText(1005996)
        ' MaxColumns is 6, matching the six ColFormat entries filled below.
        PrintTable.MaxRows = ReportSettings.LayoutSettings.MaxCount
        PrintTable.MaxColumns = 6
        PrintTable.LabelRuler = RulerStops(4)
        PrintTable.DataRuler = RulerStops(4)
        ReportSettings.LayoutSettings.ReportStyle = 4 + ItemM
        For I = 1 To 6
            PrintTable.ColFormat(I) = Frmt(1)
        Next I
        PrintTable.MatFormat = 1
        ' One column per variable, plus a trailing column that holds each row's Min.
        PrintTable.NumColumns = StatN + 1
        PrintTable.NumRows = ItemM
        ' Sized to ItemM as an upper bound. Only the first CRow entries receive labels.
        ReDim CRowLab(ItemM)
        ReDim CColLab(StatN + 1)
        CRow = 0
        ' The first pass counts and labels the kept rows, so NumRows and CMat match that count.
        ' With responses 1, 0, 2, 4, 3, items 1, 3 and 5 become matrix rows 1, 2 and 3.
        For J = 1 To ItemM
            Select Case Rows(J).Response
                Case 1, 2, 3
                    CRow += 1
                    CRowLab(CRow) = ((Rows(J).Family & StringTable2.GetText(280137)) & Rows(J).Variable)
            End Select
        Next J
        PrintTable.NumRows = CRow
        CColLab(StatN + 1) = StringTable2.GetText(1006021)
        For K = 1 To StatN
            CColLab(K) = LetN(K)
        Next K
        ReDim CMat(CRow, StatN + 1)
        ' The second pass uses the same Response test, so matrix row k lines up with label k from
        ' the first pass.
        CRow = 0
        For N = 1 To ItemM
            With Rows(N)
                Select Case .Response
                    Case 1, 2, 3
                        CRow += 1
                        ' Min goes in column StatN + 1, under the label set for that column above.
                        CMat(CRow, StatN + 1) = .Min
                        For M = 1 To StatN
                            CMat(CRow, M) = .Values(M)
                        Next M
                End Select
            End With
        Next N
        ' Loc starts at zero on every call before it is passed to the matrix printer.
        Loc = 0
        MatrixPrinter.PrintMatrixTable(Loc, PrintTable, CMat, CRowLab, CColLab, LetN, Section2)
        ReportPrinter.Commit(Section2)
        ReportPrinter.Commit(Section2)
        ' The matrix is zeroed once it has been printed.
        Array.Clear(CMat, 0, CMat.Length)
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Panel must be assigned before the writers run, because the two table writers read
        ' Panel.RichTextBox_Notes. Each writer resets its own GrpCount and ReportStyle, so the
        ' three always run in this order: variables, item rows, matrix.
        FieldTable = Records
        Panel = Frm
        WriteDecisionVariables()
        WriteConstraintRows()
        WriteCoefficientMatrix()
    End Sub
End Class
End Namespace
