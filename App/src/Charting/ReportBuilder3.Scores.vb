Namespace Charting
Partial Friend NotInheritable Class ReportBuilder3

    ''' <summary>
    ''' The canonical scores of each row that reads without a missing value: columns 1 to
    ''' HalfColumnCount of ResultMatrix hold the first set's scores (weights FirstMatrix), the next
    ''' HalfColumnCount the second set's (weights CrossMatrix), each over the variables
    ''' standardized with MeanRow and ScaleVector. ModelFlags marks the rows scored.
    ''' </summary>
    Private Sub ComputeCanonicalScores()
        Dim z As Double
        ReDim ResultMatrix(ModelCount, 2 * HalfColumnCount)
        ReDim ModelFlags(ModelCount)
        ValidModelCount = 0
        For ModelIndex = 1 To ModelCount
            If ConditionChecker.TryAdvance(ModelIndex) Then
                Call ExportHelpers.ApplyRowValues(ModelIndex, CandidateCount, ColumnSpecs, DataRows, ReadStatus)
                If ReadStatus = 0 Then
                    ModelFlags(ModelIndex) = 1
                    ValidModelCount = ValidModelCount + 1
                    For Index = 1 To OffsetRow + SecondBlockSize
                        ' A variable with no spread adds nothing to a score.
                        If ScaleVector(Index) > 0.0# Then
                            z = (CDbl(DataRows(ColumnSpecs(Index).VarNo)) - MeanRow(Index)) / ScaleVector(Index)
                        Else
                            z = 0.0#
                        End If
                        For ColumnIndex = 1 To HalfColumnCount
                            If Index <= OffsetRow Then
                                ResultMatrix(ModelIndex, ColumnIndex) += FirstMatrix(Index, ColumnIndex) * z
                            Else
                                ResultMatrix(ModelIndex, ColumnIndex + HalfColumnCount) += CrossMatrix(Index - OffsetRow, ColumnIndex) * z
                            End If
                        Next ColumnIndex
                    Next Index
                End If
            End If
        Next ModelIndex
        CompletedFlag = 1
    End Sub

    ''' <summary>
    ''' One page of the scores: the scored rows, columns BlockFirst to BlockLast of ResultMatrix
    ''' under ColumnHeaders.
    ''' </summary>
    Private Sub WriteResultsToPanel()
        Dim scores(,) As Double
        Dim rowNames() As String
        Dim headings() As String
        ReDim scores(ValidModelCount, BlockLast - BlockFirst + 1)
        ReDim rowNames(ValidModelCount)
        ReDim headings(BlockLast - BlockFirst + 1)
        For ColumnIndex = BlockFirst To BlockLast
            headings(ColumnIndex - BlockFirst + 1) = ColumnHeaders(ColumnIndex)
        Next ColumnIndex
        CellIndex = 0
        For ModelIndex = 1 To ModelCount
            If ModelFlags(ModelIndex) = 1 Then
                CellIndex = CellIndex + 1
                rowNames(CellIndex) = CStr(ModelIndex)
                For ColumnIndex = BlockFirst To BlockLast
                    scores(CellIndex, ColumnIndex - BlockFirst + 1) = ResultMatrix(ModelIndex, ColumnIndex)
                Next ColumnIndex
            End If
        Next ModelIndex

        ReportPrinter.AddSection(23, 23, PageCount, Sections)
        MatrixPrinter.InitPrinter(PrintSettings)
        PrintSettings.Page = Header.PageTitle
        With PrintSettings
            .Dbl = DoubleSpacing
            .NumHeaders = 1
            .BoldHeaders = True
            .UnderlineHeaders = True
            .MatFormat = 1
            .NumRows = ValidModelCount
            .NumColumns = BlockLast - BlockFirst + 1
            .MaxRows = ReportSettings.LayoutSettings.MaxCount
            .BoldRowLabels = 1
            .MaxColumns = BlockSize
            .LabelRuler = Rulers(8)
            .DataRuler = Rulers(8)
        End With
        Call MatrixPrinter.PrintMatrixTable(0, PrintSettings, scores, rowNames, headings, headings, Header)
        Call ReportPrinter.Commit(Header)
        Call ReportPrinter.EndTable(Header)
    End Sub
End Class
End Namespace
