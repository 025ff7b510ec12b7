' Builds a multi-part report for a panel run: a table of per-variable amounts for single chosen
' records, a table of standard and unknown records with residuals and weighted totals, and three
' matrix tables drawn from GMatrix and the record values. Run stores the record table and the
' panel, then calls the five printing steps in a fixed order. Each step writes into the shared
' Section2 through ReportPrinter and reads the same class fields: QPCrx for records, VarLb for
' labels, NumFormats for number formats, and NC, Savg and MatDim for counts. Run sets only
' FieldTable and MainPanel, so these other fields, the gSample, gPlt, gPol and gRev indexes and
' the RulerStops rulers must hold values before Run is called.
Option Strict Off
Option Explicit On
Imports Charting
Namespace BRAVATRO

''' <summary>
''' Report state lives in private fields shared by every step; the loops below read arrays from
''' index 1 upward, leaving index 0 unused.
''' </summary>
Public NotInheritable Class QPcode

    Private ColIndex() As Integer
    Private RowIndex() As Integer
    Private VarLb() As String
    Private varnam() As String
    Private GroupIndex() As Integer
    Private GroupNames() As String
    Private NumDec As Integer
    Private NumFormats() As String
    Private ErrorMessage As String
    ''' <summary>
    ''' Set by Run; the first two tables append a note to its RichTextBox_Notes each time they start
    ''' a new table page.
    ''' </summary>
    Private MainPanel As PanelFrm
    ''' <summary>
    ''' Section that every step writes into; its PageTitle is copied into each matrix printer, and
    ''' the first two tables set FirstSectionTitle to 1.
    ''' </summary>
    Private Section2 As PlotData.HeType
    Private VarIndex() As Integer
    Private IndName() As String
    Private ValueRow() As Object
    Private Values1() As ValueModule.ValueType
    ''' <summary>
    ''' Square matrix read over rows and columns 1 to MatDim by the two G-matrix tables; the
    ''' upper-half table reads it mirrored.
    ''' </summary>
    Private GMatrix(,) As Double
    ''' <summary>
    ''' Rows written to the current table page; zero means the next row must first print the table
    ''' header.
    ''' </summary>
    Private mPi As Integer
    ''' <summary>
    ''' Records 1 to Savg are scanned and filtered by gStdUS, while gSample, gPlt, gPol and gRev
    ''' each pick one record whose X values fill the master-mix table.
    ''' </summary>
    Private QPCrx() As Context.DataRecord2
    Private SampleIndex() As Integer
    ''' <summary>
    ''' Chooses between two title and total-line variants, 0 or 1; MeanStdDev2 prints the total
    ''' negated when it is 1.
    ''' </summary>
    Private RunValue As Integer
    Private NumRows As Integer
    ''' <summary>
    ''' Number of variables: the count of X values read per record and of VarLb labels in the
    ''' master-mix and residual tables.
    ''' </summary>
    Private NC As Integer
    Private MatDim As Integer
    Private NumCols As Integer
    Private NumSama As Integer
    Private PNum As Integer
    ''' <summary>
    ''' Number of records scanned by the per-record and residual tables.
    ''' </summary>
    Private Savg As Integer
    Private Var As Integer
    Private RowCount As Integer
    Private ColCount As Integer
    Private StartRow As Integer
    Private EndRow As Integer
    Private BaseIndex As Integer
    ''' <summary>
    ''' When 1, the gPol record gets an extra column; it is checked before RTranscriptase, so it
    ''' takes the first extra column when both are on.
    ''' </summary>
    Private Polymerase As Integer
    Private RTranscriptase As Integer
    Private FieldTable() As PlotData.VariableInfo
    Private XRow() As Object
    Private DSum As Double
    ''' <summary>
    ''' Chooses how the G-matrix tables scale the diagonal; a value other than 0 or 1 leaves both
    ''' printed matrices all zero.
    ''' </summary>
    Private MatrixMode As Integer
    Private Rownam() As String
    Private Flags() As Integer
    Private gSample As Integer
    Private gPol As Integer
    Private gRev As Integer
    Private gPlt As Integer
    Private MessageTable() As String
    Private LineCount As Integer
    ''' <summary>
    ''' Index 2 rules the master-mix table, 3 the per-record table and 4 the three matrix tables.
    ''' </summary>
    Private RulerStops() As PlotData.RulerType
    Private TabIndexes() As Integer
    Private MatReType As Integer
    Private MatDest() As PlotData.SectionListType
    Private SectionCount As Integer
    Private PageCount As Integer
    Private FooterText As String
    Private ReportIndex As Integer
    Private ParName() As String
    Private Values2() As ValueModule.ValueType
    Private OutRow() As Object

    Private Sub MeanStdDev2(ByVal Dbl As Double)

        'Report the master mix amounts and the values of each variable.

        Dim col As Integer
        Dim kk As Integer
        Dim Flag As Integer

        ReportSettings.LayoutSettings.ReportStyle = 5 + NC

        mPi = 0
        Section2.FirstSectionTitle = 1
        ' Rebuilds ruler 2, which each new page of this table applies both as its title ruler and
        ' to its selection.
        ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 2.5, 4, 5.5, 7, 7.5, 8, 0, 1, 1, 1, 1, 0, 0)

        ' One row per variable; when mPi is 0 the page header prints first, so it appears at the
        ' start and again after each page break below.
        For kk = 1 To NC
            If mPi = 0 Then
                RichTextHelper.AppendNote(MainPanel.RichTextBox_Notes, StringTable2.GetText(711806))
                Section2.TitleRuler = RulerStops(2)
                ReportPrinter.PrintReport(Section2)
                ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                ReportPrinter.SetPosition(Section2, 1, 1)
                ' Header labels for the optional enzyme columns; Flag numbers them in the order
                ' the enzymes are checked, so with only RTranscriptase set its labels land in
                ' column 1, matching the data column it gets below.
                Dim Tbl(2, 2) As String
                Flag = 0
                If Polymerase = 1 Then
                    Flag = Flag + 1
                    Tbl(1, Flag) = StringTable2.GetText(83975)
                    Tbl(2, Flag) = StringTable2.GetText(806749)
                End If
                If RTranscriptase = 1 Then
                    Flag = Flag + 1
                    Tbl(1, Flag) = StringTable2.GetText(84038)
                    Tbl(2, Flag) = StringTable2.GetText(806749)
                End If
                ' RunValue picks the title and the last header cell; any other value prints no
                ' title and no header cells for the page.
                Select Case RunValue
                    Case 0
                        ReportPrinter.WriteTitle(StringTable2.GetText(1005354), 0, Section2)
                        ReportPrinter.Commit(Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005441), 0, StringTable2.GetText(1005464), _
                                    0, Tbl(0, 1), 0, Tbl(0, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005479), 0, StringTable2.GetText(1005502), _
                                    0, Tbl(1, 1), 0, Tbl(1, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(403011), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(81886), _
                                    0, Tbl(2, 1), 0, Tbl(2, 2), 0, Section2)
                    Case 1
                        ReportPrinter.WriteTitle(StringTable2.GetText(1005517), 0, Section2)
                        ReportPrinter.Commit(Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005441), 0, StringTable2.GetText(1005464), _
                                    0, Tbl(0, 1), 0, Tbl(0, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(1005479), 0, StringTable2.GetText(1005502), _
                                    0, Tbl(1, 1), 0, Tbl(1, 2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(403011), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(81901), _
                                    0, Tbl(2, 1), 0, Tbl(2, 2), 0, Section2)
                End Select
                ReportPrinter.SetPosition(Section2, 0, 0)
            End If
            mPi = mPi + 1
            ' Rebuilt for each row; columns 4 and 5 start empty so a disabled enzyme leaves a
            ' blank cell.
            ReDim XRow(5)
            XRow(1) = VarLb(kk)
            XRow(2) = FormatHelpers.FormatNumber(QPCrx(gSample).X(kk), NumFormats(1))
            XRow(3) = FormatHelpers.FormatNumber(QPCrx(gPlt).X(kk), NumFormats(2))
            XRow(4) = ""
            XRow(5) = ""
            ' Starting at 3 makes enabled enzymes fill columns 4 then 5: with Polymerase 0 and
            ' RTranscriptase 1 the gRev value goes in column 4 and column 5 stays blank.
            col = 3
            If Polymerase = 1 Then
                col = col + 1
                XRow(col) = FormatHelpers.FormatNumber(QPCrx(gPol).X(kk), NumFormats(1))
            End If
            If RTranscriptase = 1 Then
                col = col + 1
                XRow(col) = FormatHelpers.FormatNumber(QPCrx(gRev).X(kk), NumFormats(1))
            End If
            ReportPrinter.WriteCell(XRow(1), 0, XRow(2), 0, XRow(3), 0, XRow(4), 0, XRow(5), 0, Section2)
            ' A page closes after MaxCount rows only while variables remain, so the last page
            ' never ends in an empty table; resetting mPi makes the next row reprint the header.
            ' With MaxCount 10 and NC 25 the pages hold 10, 10 and 5 rows.
            If mPi >= ReportSettings.LayoutSettings.MaxCount And kk < NC Then
                mPi = 0
                ReportPrinter.EndTable(Section2)
            End If
        Next kk
        ReportPrinter.Commit(Section2)
        ' Total line after the table: Dbl as passed for RunValue 0, its negative for RunValue 1,
        ' and no line for other values.
        Select Case RunValue
            Case 0
                ReportPrinter.WriteCell(StringTable2.GetText(1005604), 0, "", 0, FormatHelpers.FormatNumber(Dbl, NumFormats(2)), 0, Section2)
            Case 1
                ReportPrinter.WriteCell(StringTable2.GetText(1005663), 0, "", 0, FormatHelpers.FormatNumber(-Dbl, NumFormats(2)), 0, Section2)
        End Select
        ReportPrinter.Commit(Section2)
        ' Closing line joins a fixed text with FooterText in a single cell.
        ReportPrinter.WriteCell(StringTable2.GetText(810311) & FooterText, 0, Section2)
        ReportPrinter.Commit(Section2)
    End Sub 'end of MeanStdDev2
    Private Sub MeanStd_Var()

        'Report each standard or unknown sample.

        Dim col As Integer
        Dim i1 As Integer
        Dim Sum As Double

        ReportSettings.LayoutSettings.ReportStyle = 3 + Savg

        mPi = 0
        DSum = 0
        Section2.FirstSectionTitle = 1
        ReportPrinter.SetTabStops(RulerStops(3), 7, 0.5, 2.5, 4, 5.5, 6, 6.5, 7, 0, 1, 1, 1, 1, 0, 0)
        ' Only records with gStdUS 1, 2 or 3 get a row; skipped records do not count toward mPi,
        ' so each page holds up to MaxCount printed rows.
        For i1 = 1 To Savg
            If QPCrx(i1).gStdUS = 1 Or QPCrx(i1).gStdUS = 2 Or QPCrx(i1).gStdUS = 3 Then
                If mPi = 0 Then
                    RichTextHelper.AppendNote(MainPanel.RichTextBox_Notes, StringTable2.GetText(711806))
                    Section2.TitleRuler = RulerStops(3)
                    ReportPrinter.PrintReport(Section2)
                    ReportPrinter.ApplyTabsToSelection(RulerStops(3), Section2)
                    ReportPrinter.SetPosition(Section2, 1, 1)
                    Select Case RunValue
                        Case 0
                            ReportPrinter.WriteTitle(StringTable2.GetText(1022742), 0, Section2)
                        Case 1
                            ReportPrinter.WriteTitle(StringTable2.GetText(1022833), 0, Section2)
                    End Select
                    ReportPrinter.Commit(Section2)
                    ReportPrinter.WriteCell(StringTable2.GetText(815035), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1005968), 0, Section2)
                    ReportPrinter.WriteCell(StringTable2.GetText(1005996), 0, StringTable2.GetText(1006021), 0, StringTable2.GetText(749789), 0, Section2)
                    ReportPrinter.SetPosition(Section2, 0, 0)
                End If
                mPi = mPi + 1
                ReDim XRow(5)
                ' Sum is the dot product of this record's X with the plate record's X over the NC
                ' variables; X of (1, 2) with plate X of (3, 4) gives 1*3 + 2*4 = 11.
                Sum = 0
                For col = 1 To NC
                    Sum = Sum + QPCrx(i1).X(col) * QPCrx(gPlt).X(col)
                Next col
                ' Row label joins the record's Lb, a fixed text and its gAvgC; PrintResiduals
                ' builds the same label for its rows.
                XRow(1) = QPCrx(i1).Lb & StringTable2.GetText(280137) & QPCrx(i1).gAvgC
                XRow(2) = FormatHelpers.FormatNumber(QPCrx(i1).gResid, NumFormats(1))
                XRow(3) = FormatHelpers.FormatNumber(Sum, NumFormats(2))
                ReportPrinter.WriteCell(XRow(1), 0, XRow(2), 0, XRow(3), 0, Section2)
                ' The break tests equality with MaxCount and i1 < Savg; if only skipped records
                ' follow a break, no new header prints, because the header waits for the next
                ' qualifying record.
                If mPi = ReportSettings.LayoutSettings.MaxCount And i1 < Savg Then
                    mPi = 0
                    ReportPrinter.EndTable(Section2)
                End If
            End If
        Next i1
        ReportPrinter.Commit(Section2)
    End Sub 'end of MeanStd_Var
    Private Sub PrintGMatrix()

        'Matrix, plain or with doubled diagonal

        Dim Col As Integer
        Dim IG As Integer
        Dim MatTP As MatrixPrinter.MatPrintType
        Dim MatFlag As Integer
        Dim MatRow As Integer
        Dim NumMatCol As Integer

        ' Resets the printer settings before the fields below are filled, so nothing carries over
        ' from an earlier table.
        MatrixPrinter.InitPrinter(MatTP)
        MatTP.Page = Section2.PageTitle

        ReportPrinter.SetTabStops(RulerStops(4), 7, 0.5, 2, 3, 4, 5, 6, 6.75, 0, 1, 1, 1, 1, 1, 1)

        MatRow = 4
        NumMatCol = 4
        ' Starts a new section for the matrix with MatRow and NumMatCol both 4, using MatReType
        ' and MatDest.
        ReportPrinter.AddSection(MatRow, NumMatCol, MatReType, MatDest)
        MatTP.SectionTitle = StringTable2.GetText(634354)
        MatTP.Dbl = NumDec
        MatTP.NumHeaders = 1
        MatTP.BoldHeaders = True
        MatTP.UnderlineHeaders = 0
        MatTP.CornerText1 = StringTable2.GetText(527551)
        MatTP.MaxRows = ReportSettings.LayoutSettings.MaxCount
        ' Six column formats are set below to match MaxColumns, each using NumFormats(1).
        MatTP.MaxColumns = 6
        MatTP.LabelRuler = RulerStops(4)
        MatTP.DataRuler = RulerStops(4)


        ReportSettings.LayoutSettings.ReportStyle = 4 + Savg
        For Col = 1 To 6
            MatTP.ColFormat(Col) = NumFormats(1)
        Next Col
        MatTP.MatFormat = 1
        MatTP.NumColumns = MatDim
        MatTP.NumRows = MatDim
        ' Rownam and varnam are shared fields resized here; both come from VarLb, so rows and
        ' columns carry the same labels.
        ReDim Rownam(MatDim)
        ReDim varnam(MatDim)

        For IG = 1 To MatDim
            varnam(IG) = VarLb(IG)
            Rownam(IG) = VarLb(IG) 'Sample name
        Next IG

        ' Holds indexes 0 to MatDim; only 1 to MatDim are filled and passed on as the matrix.
        Dim CB(MatDim, MatDim) As Double
        Select Case MatrixMode
            Case 0
                For IG = 1 To MatDim
                    For Col = 1 To MatDim
                        CB(IG, Col) = GMatrix(IG, Col)
                    Next Col
                Next IG
            ' Mode 1 doubles only the diagonal: a diagonal of 0.8 and an off-diagonal of 0.3 print
            ' as 1.6 and 0.3.
            Case 1
                For IG = 1 To MatDim
                    For Col = 1 To MatDim
                        If IG = Col Then
                            CB(IG, Col) = 2.0 * GMatrix(IG, Col)
                        Else
                            CB(IG, Col) = GMatrix(IG, Col)
                        End If
                    Next Col
                Next IG
        End Select

        MatFlag = 0
        MatrixPrinter.PrintMatrixTable(MatFlag, MatTP, CB, Rownam, varnam, VarLb, Section2)

        ' Two commits follow the table, as in each matrix step.
        ReportPrinter.Commit(Section2)
        ReportPrinter.Commit(Section2)
        ' Zeroes the local copy once it has been printed.
        Array.Clear(CB, 0, CB.Length)


    End Sub 'end of PrintGMatrix
    ''' <summary>
    ''' Prints GMatrix as an upper triangle. Its diagonal is always half the one printed by PrintGMatrix
    ''' for the same MatrixMode. For example, a GMatrix diagonal of 0.8 in mode 0 prints 0.8 there
    ''' and 0.4 here; in mode 1 it prints 1.6 there and 0.8 here.
    ''' </summary>
    Private Sub PrintGMatrixUpperHalf()

        '  Upper Half

        Dim Col As Integer
        Dim IG As Integer
        Dim MatTP As MatrixPrinter.MatPrintType
        Dim MatFlag As Integer
        Dim MatRow As Integer
        Dim NumMatCol As Integer

        MatrixPrinter.InitPrinter(MatTP)
        MatTP.Page = Section2.PageTitle

        ReportPrinter.SetTabStops(RulerStops(4), 7, 0.5, 2, 3, 4, 5, 6, 6.75, 0, 1, 1, 1, 1, 1, 1)

        MatRow = 4
        NumMatCol = 4
        ReportPrinter.AddSection(MatRow, NumMatCol, MatReType, MatDest)
        MatTP.SectionTitle = StringTable2.GetText(680240)
        MatTP.Dbl = NumDec
        MatTP.NumHeaders = 1
        MatTP.BoldHeaders = True
        MatTP.UnderlineHeaders = 0
        MatTP.CornerText1 = StringTable2.GetText(527551)
        MatTP.MaxRows = ReportSettings.LayoutSettings.MaxCount
        MatTP.MaxColumns = 6
        MatTP.LabelRuler = RulerStops(4)
        MatTP.DataRuler = RulerStops(4)


        ReportSettings.LayoutSettings.ReportStyle = 4 + Savg
        For Col = 1 To 6
            MatTP.ColFormat(Col) = NumFormats(1)
        Next Col
        MatTP.MatFormat = 1
        MatTP.NumColumns = MatDim
        MatTP.NumRows = MatDim
        ReDim Rownam(MatDim)
        ReDim varnam(MatDim)

        For IG = 1 To MatDim
            varnam(IG) = VarLb(IG)
            Rownam(IG) = VarLb(IG)
        Next IG

        ' Above the diagonal each cell takes GMatrix(Col, IG), the mirrored lower entry, so
        ' GMatrix(2, 1) = 0.3 prints at row 1, column 2; cells below the diagonal get -1.7E+308
        ' instead of a G value.
        Dim Double_CB(MatDim, MatDim) As Double
        Select Case MatrixMode
            Case 0
                For IG = 1 To MatDim
                    For Col = 1 To MatDim
                        If IG = Col Then
                            Double_CB(IG, Col) = GMatrix(IG, Col) / 2.0
                        ElseIf IG < Col Then
                            Double_CB(IG, Col) = GMatrix(Col, IG)
                        Else
                            Double_CB(IG, Col) = -1.7E+308
                        End If
                    Next Col
                Next IG
            ' Mode 1 keeps the diagonal as stored, while mode 0 halves it.
            Case 1
                For IG = 1 To MatDim
                    For Col = 1 To MatDim
                        If IG = Col Then
                            Double_CB(IG, Col) = GMatrix(IG, Col)
                        ElseIf IG < Col Then
                            Double_CB(IG, Col) = GMatrix(Col, IG)
                        Else
                            Double_CB(IG, Col) = -1.7E+308
                        End If
                    Next Col
                Next IG
        End Select

        MatFlag = 0
        MatrixPrinter.PrintMatrixTable(MatFlag, MatTP, Double_CB, Rownam, varnam, VarLb, Section2)

        ReportPrinter.Commit(Section2)
        ReportPrinter.Commit(Section2)
        Array.Clear(Double_CB, 0, Double_CB.Length)


    End Sub 'end of PrintGMatrixUpperHalf
    Private Sub PrintResiduals()

        '  Residuals

        Dim Col As Integer
        Dim IG As Integer
        Dim i1 As Integer
        Dim i2 As Integer

        Dim MatTP As MatrixPrinter.MatPrintType
        Dim MatFlag As Integer
        Dim MatRow As Integer
        Dim NumMatCol As Integer

        MatrixPrinter.InitPrinter(MatTP)
        MatTP.Page = Section2.PageTitle

        ReportPrinter.SetTabStops(RulerStops(4), 7, 0.5, 2, 3, 4, 5, 6, 6.75, 0, 1, 1, 1, 1, 1, 1)

        MatRow = 4
        NumMatCol = 4
        ReportPrinter.AddSection(MatRow, NumMatCol, MatReType, MatDest)
        MatTP.SectionTitle = StringTable2.GetText(679491)
        MatTP.Dbl = NumDec
        MatTP.NumHeaders = 1
        MatTP.BoldHeaders = True
        MatTP.UnderlineHeaders = 0
        MatTP.CornerText1 = StringTable2.GetText(1005996)
        MatTP.MaxRows = ReportSettings.LayoutSettings.MaxCount
        MatTP.MaxColumns = 6
        MatTP.LabelRuler = RulerStops(4)
        MatTP.DataRuler = RulerStops(4)


        ReportSettings.LayoutSettings.ReportStyle = 4 + Savg
        For Col = 1 To 6
            MatTP.ColFormat(Col) = NumFormats(1)
        Next Col
        MatTP.MatFormat = 1
        ' Columns are the NC variables plus one for the residual, so NC 3 gives 4 columns with
        ' gResid last.
        MatTP.NumColumns = NC + 1
        ' Provisional; replaced below by the count of qualifying records.
        MatTP.NumRows = Savg
        ReDim Rownam(Savg)
        ReDim varnam(NC + 1)

        ' First pass counts records with gStdUS 1, 2 or 3, the filter MeanStd_Var uses, and writes
        ' their labels to Rownam 1 to i2; Rownam is sized Savg, so entries past i2 stay empty.
        i2 = 0
        For IG = 1 To Savg
            ' The empty Case branches fall through to the count; only Case Else skips a record.
            Select Case QPCrx(IG).gStdUS
                Case 1
                Case 2
                Case 3
                Case Else
                    Continue For
            End Select
            i2 = i2 + 1
            Rownam(i2) = QPCrx(IG).Lb & StringTable2.GetText(280137) & QPCrx(IG).gAvgC
        Next IG
        MatTP.NumRows = i2

        varnam(NC + 1) = StringTable2.GetText(1006021)

        For IG = 1 To NC
            varnam(IG) = VarLb(IG) 'Sample name
        Next IG

        ' Sized by the first-pass count; the second pass uses the same filter, so row k matches
        ' Rownam(k). With Savg 5 and gStdUS values 1, 0, 2, 4, 3 there are three rows, from
        ' records 1, 3 and 5.
        Dim Double_CB(i2, NC + 1) As Double
        i2 = 0
        For IG = 1 To Savg
            Select Case QPCrx(IG).gStdUS
                Case 1
                Case 2
                Case 3
                Case Else
                    Continue For
            End Select
            i2 = i2 + 1
            ' Residual goes in the last column, after the record's NC X values.
            Double_CB(i2, NC + 1) = QPCrx(IG).gResid
            For i1 = 1 To NC
                Double_CB(i2, i1) = QPCrx(IG).X(i1)
            Next i1
        Next IG

        MatFlag = 0
        MatrixPrinter.PrintMatrixTable(MatFlag, MatTP, Double_CB, Rownam, varnam, VarLb, Section2)

        ReportPrinter.Commit(Section2)
        ReportPrinter.Commit(Section2)
        Array.Clear(Double_CB, 0, Double_CB.Length)


    End Sub 'end of Residual Matrix

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Stored first because the first two steps append notes to MainPanel.
        FieldTable = Records
        MainPanel = Frm
        ' DSum is the objective total MeanStdDev2 prints; MeanStd_Var clears it after, as WriteConstraintRows
        ' clears Temp and PrintConstraints SumTotal after the variable table that printed them.
        MeanStdDev2(DSum)
        MeanStd_Var()
        PrintGMatrix()
        PrintGMatrixUpperHalf()
        PrintResiduals()
    End Sub
End Class
End Namespace
