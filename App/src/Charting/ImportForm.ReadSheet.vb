' Loads records from a statistics data file into a spreadsheet-backed chart form and sizes its
' columns afterwards. ReadSheet opens the file through StatTransferNative if needed, pulls each
' record into a value array with FillValueArray, and evaluates each raw value with
' MathHelper.GetExpressionValue. It either writes the selected variables into the chart's cells or
' fills the _cellData preview buffer. Either way it closes the file at the end. AutoFitColumns
' works on the active chart form's DataSheet and copies each fitted width onto VarInfoSheet.
Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form


#Region "Local Variables"


#End Region

    'Set row/column width for a SpreadSheet.
    Private Sub AutoFitColumns()
        ' DoEvents lets pending UI messages run before the wait cursor is shown.
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor
        Dim Width, Col As Integer
        With AppContext.ChartFormFactory.ActiveForm()
            Try
                .FpSpread1.SuspendLayout()
                ' Only columns up to NonEmptyColumnCount are fitted, and AutoFitColumnWidth takes
                ' a 1-based column, hence Col + 1.
                For Col = 0 To .DataSheet.NonEmptyColumnCount - 1
                    ShowStatus(_statusPrefix & StringTable2.GetText(268511) & CStr(Col + 1))
                    Width = ExportHelpers.AutoFitColumnWidth(.DataSheet, Col + 1, False, True, WidthPadding)
                    .DataSheet.Columns(Col).Width = Width
                    ' VarInfoSheet gets the same width so both sheets stay aligned column for
                    ' column.
                    .VarInfoSheet.Columns(Col).Width = .DataSheet.Columns(Col).Width
                Next Col
            Catch exp As Exception
                ' On any failure the partial fit is dropped: every column on both sheets and every
                ' DataSheet row go back to default size.
                .DataSheet.Columns(0, .DataSheet.ColumnCount - 1).ResetWidth()
                .DataSheet.Rows(0, .DataSheet.RowCount - 1).ResetHeight()
                .VarInfoSheet.Columns(0, .VarInfoSheet.ColumnCount - 1).ResetWidth()
            End Try
            ' The Catch swallows the exception, so layout resumes whether the fit succeeded or was
            ' reset.
            .FpSpread1.ResumeLayout()
        End With
    End Sub

    Private Sub ReadSheet(ByVal Addheaders As Boolean)
        ' A FileNumber of 0 is treated as a file not yet opened.
        If Sheet.FileNumber = 0 Then
            StatTransferNative.OpenDataFile(Sheet)
        End If
        Dim T, I, Row, iR, fR, Col2 As Integer
        ' T turns sheet-relative variable numbers into file variable numbers; with CurrentColumn
        ' 3, T is 2 and variable 1 gets VarNo 3.
        T = Sheet.CurrentColumn - 1
        Dim NRow As Integer = Sheet.VariableCount - Sheet.CurrentColumn + 1
        Dim RecStatus As Integer = 0
        ' Sized VariableCount + 1 so it can be indexed from 1 to VariableCount; element 0 is not
        ' used here.
        Dim v(Sheet.VariableCount) As ValueModule.ValueType
        Dim X As Object
        Dim ValueNum As Object
        ' False imports every row into the chart cells; True fills only the preview buffer.
        If Addheaders = False Then
            'Set the real variable number for each variable.
            For I = 1 To Sheet.VariableCount
                If (I Mod MaxPreviewRows = 0) Then
                    ShowStatus(_statusPrefix & StringTable2.GetText(279868) & CStr(I) & StringTable2.GetText(268544) & CStr(Sheet.VariableCount))
                End If
                iR = I + T
                v(I).VarNo = iR
                v(I).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
            Next I
            'Now copy in the subrecords.
            For Row = 1 To Sheet.RowCount
                'Find the real row number
                fR = Row + Sheet.CurrentRow - 1
                ' Progress is reported every 100 rows.
                If (Row Mod 100 = 0) Then
                    ShowStatus(_statusPrefix & StringTable2.GetText(279899) & CStr(Row) & StringTable2.GetText(268544) & CStr(Sheet.RowCount))
                End If
                'This moves the record data into the v() array
                StatTransferNative.FillValueArray(Sheet, fR, Sheet.VariableCount, v, RecStatus)
                ' Locked is cleared while this row's values are used and set back to 1 before the
                ' next FillValueArray call.
                Sheet.Locked = 0
                For I = 1 To Sheet.VariableCount
                    ' Only listed variables are written, and the target column is the variable's
                    ' position in ImportVar, so ImportVar {4, 2} sends variable 4 to column 0 and
                    ' variable 2 to column 1.
                    If ImportInfo.ImportVar.Contains(I) Then
                        X = MathHelper.GetExpressionValue(CStr(v(I).Value))
                        Col2 = Array.IndexOf(ImportInfo.ImportVar, I)
                        If IsNumeric(X) Then
                            ' A numeric result equal to -1.7E+308 is not written, so that cell is
                            ' left as it was.
                            If CDbl(X) <> -1.7E+308 Then
                                ValueNum = CDbl(X)
                                ExportHelpers.SetCellValue(ValueNum, Row, Col2)
                            End If
                        Else
                            ExportHelpers.SetCellValue(X, Row, Col2)
                        End If
                    End If
                Next I
                Sheet.Locked = 1
            Next Row
            ' The loop reports only multiples of 100, so the final count is shown here.
            ShowStatus(_statusPrefix & StringTable2.GetText(279899) & CStr(Sheet.RowCount) & StringTable2.GetText(268544) & CStr(Sheet.RowCount))
        Else
            ' The preview reads at most MaxPreviewRows rows; with 250 rows and a limit of 100,
            ' _rowCount is 100.
            _rowCount = MathHelper.MinValue(MaxPreviewRows, Sheet.RowCount)

            'Now copy in the variable information.
            For I = 1 To Sheet.VariableCount
                iR = I + T
                v(I).VarNo = iR
                v(I).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
            Next I
            For Row = 1 To _rowCount
                fR = Row + Sheet.CurrentRow - 1
                StatTransferNative.FillValueArray(Sheet, fR, Sheet.VariableCount, v, RecStatus)
                Sheet.Locked = 0
                For I = 1 To Sheet.VariableCount
                    X = MathHelper.GetExpressionValue(CStr(v(I).Value))
                    If IsNumeric(X) Then
                        If CDbl(X) <> -1.7E+308 Then
                            ' _cellData is indexed by row and 1-based variable number and covers
                            ' every variable, not only those in ImportVar.
                            _cellData(Row, I) = X
                        End If
                    Else
                        _cellData(Row, I) = X
                    End If
                Next I
                Sheet.Locked = 1
            Next Row
        End If
        ' The file is closed in both branches, whether or not this method opened it.
        StatTransferNative.CloseDataFile(Sheet, 1)
    End Sub

End Class
End Namespace
