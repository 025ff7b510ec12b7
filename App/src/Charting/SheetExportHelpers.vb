' Writes sheet cells, filter row snapshots and filter conditions into data files with random names
' in the session folder, and reads such record files back into the active form's data sheet. It
' also clears column ranges, deletes session files, builds a sheet name from a path and selects
' the columns used by a filter. Each export opens a DataFile, writes, closes it, and returns the
' path, or "" after any exception. SelectionUndoAction relies on this: it exports each selected
' range before a change and reimports it on Undo. Most sheet access goes through the active form
' returned by AppContext.ChartFormFactory.
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports Nevron.Chart
Imports System.IO
Imports Extreme.Statistics
Imports Extreme.Statistics.Tests
Imports System.Math

Imports TXTextControl
Imports System.Windows.Forms.Application


Namespace Charting
    Partial Module SheetExportHelpers

        '---------------------- Program Code Comments ----------------------------------------
        'Filename:   SheetExportHelpers.vb
        'Description:
        'This module contains R function related code. 


        Public Function ExportRangeToCsv(ByVal oSheet As FarPoint.Win.Spread.SheetView,
                                         ByVal oRange As FarPoint.Win.Spread.Model.CellRange,
                                         ByVal sName As String _
                                         ) As String


            'Primary Purpose:  This routine writes a selected range of data from a worksheet to a data file
            '                  and returns the name of the file.
            'Date: 12/08/2014

            Dim clsWrToDsk As DataFile = New DataFile
            Dim lGood As Boolean

            Try

                Dim fi As FileInfo
                Dim nFilename As String
                ' The name joins the session folder, a table text, sName and two random numbers,
                ' so repeated exports with the same sName normally get distinct files.
                nFilename = ReportSettings.SessionFolder & StringTable2.GetText(1233413) &
                                                    sName & StringTable2.GetText(77092) & Math.Abs(RandomSource.NextValue()) & StringTable2.GetText(77092) & Math.Abs(RandomSource.NextValue()) & ReportSettings.DataFileExtension

                ' Any existing file with this name is removed first, so the output never carries
                ' over earlier content.
                fi = New FileInfo(nFilename)
                If fi.Exists Then
                    fi.Delete()
                End If

                lGood = clsWrToDsk.Open(FileHelpers.StorageFormat.Output, nFilename, False)
                Dim col_count As Integer
                Dim row_count As Integer
                Dim row_index As Integer
                Dim col_index As Integer

                ' These are the last indexes, inclusive, not counts: Row=2 and RowCount=3 give 4,
                ' so rows 2, 3 and 4 are written.
                row_count = oRange.Row + oRange.RowCount - 1
                col_count = oRange.Column + oRange.ColumnCount - 1

                'Loop down through selected columns
                For col_index = oRange.Column To col_count
                    ' Values are written column by column, with all rows of one column before the
                    ' next column, and without row or column markers. A reader must therefore know
                    ' the range shape to place them.
                    For row_index = oRange.Row To row_count
                        ' The range indexes are zero-based, so one is added to each before passing
                        ' them to GetCellValue.
                        ExportHelpers.WriteVariant(clsWrToDsk, ExportHelpers.GetCellValue(oSheet, row_index + 1, col_index + 1))
                    Next
                Next

                lGood = clsWrToDsk.Close()

                Return nFilename

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                ' The file is closed and "" is returned, so a caller can treat the empty string as
                ' failure; SaveUndoState does this.
                lGood = clsWrToDsk.Close()
                Return ""

            End Try

        End Function

        ''' <summary>
        ''' The layout is the count, followed for each entry by row, column and original value.
        ''' ImportSheetFile reads records in this same order.
        ''' </summary>
        Public Function ExportFilterRows(ByVal iCount As Integer,
        ByVal oCells() As ImportSettings.CellSnapshot) _
        As String

            'Primary Purpose:   This function copies FilterMatrix to R and saves the file.

            Dim clsWrToDskR As DataFile = New DataFile
            Dim sRFile As String
            Dim lGood As Boolean

            Try

                Dim fi As FileInfo
                sRFile = ReportSettings.SessionFolder & StringTable2.GetText(1233422) &
                         Math.Abs(RandomSource.NextValue()) & StringTable2.GetText(77092) & Math.Abs(RandomSource.NextValue()) & ReportSettings.DataFileExtension

                fi = New FileInfo(sRFile)
                If fi.Exists Then
                    fi.Delete()
                End If

                'Open R stream file
                lGood = clsWrToDskR.Open(FileHelpers.StorageFormat.Output, sRFile, False)
                ' The count comes first so a reader knows how many records follow.
                clsWrToDskR.WriteNumber(iCount)
                Dim o As FarPoint.Win.Spread.SheetView

                o = AppContext.ChartFormFactory.ActiveForm().DataSheet
                ' oCells is read from index 1 to iCount, so the array needs at least iCount+1
                ' elements. Element 0 is never written.
                For i As Integer = 1 To iCount
                    clsWrToDskR.WriteNumber(oCells(i).erow)
                    clsWrToDskR.WriteNumber(oCells(i).ecol)
                    ExportHelpers.WriteVariant(clsWrToDskR, oCells(i).orig)
                Next
                o = Nothing
                lGood = clsWrToDskR.Close()

                Return sRFile

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                lGood = clsWrToDskR.Close()
                Return ""

            End Try

        End Function

        ''' <summary>
        ''' Uses the same file naming as ExportRangeToCsv; the content of the file is decided
        ''' entirely by ConditionChecker.WriteFilterToStore.
        ''' </summary>
        Public Function ExportFilterCondition(ByVal oFilter As ImportSettings.FilterType,
        ByVal sName As String) As String


            'Primary Purpose:   This routine sends the Filter and it variables
            '                   to R. It is generalized so that it works for any
            '                   number of explicit variables. 

            Dim clsWrToDskR As DataFile = New DataFile
            Dim sRFile As String
            Dim lGood As Boolean

            Try

                Dim fi As FileInfo
                sRFile = ReportSettings.SessionFolder & StringTable2.GetText(1233413) &
                                                    sName & StringTable2.GetText(77092) & Math.Abs(RandomSource.NextValue()) & StringTable2.GetText(77092) & Math.Abs(RandomSource.NextValue()) & ReportSettings.DataFileExtension

                fi = New FileInfo(sRFile)
                If fi.Exists Then
                    fi.Delete()

                End If

                'Open R stream file
                lGood = clsWrToDskR.Open(FileHelpers.StorageFormat.Output, sRFile, False)

                'Send  filter(s) to R

                ConditionChecker.WriteFilterToStore(oFilter, clsWrToDskR)

                'Closes R stream file
                lGood = clsWrToDskR.Close()

                Return sRFile

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                lGood = clsWrToDskR.Close()
                Return ""

            End Try

        End Function

        ''' <summary>
        ''' Reads a count followed by that many row, column and value records, the layout written by
        ''' ExportFilterRows. If the file does not exist, nothing is read.
        ''' </summary>
        Public Sub ImportSheetFile(ByRef sFilename As String)


            'Primary Purpose: This function copies data from R to the worksheet.


            Dim clsWrToDskR As DataFile = New DataFile
            Dim lGood As Boolean

            Try

                Dim fi As FileInfo 'Create a FileInfo.
                fi = New FileInfo(sFilename)

                If fi.Exists Then
                    'open spread data stream file
                    lGood = clsWrToDskR.Open(FileHelpers.StorageFormat.Input, sFilename, False)
                    ' The first integer is the number of records that follow. A count of zero or
                    ' less skips the loop.
                    Dim iRowCount As Integer = clsWrToDskR.ReadInteger()

                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
                    Dim o As FarPoint.Win.Spread.SheetView
                    Dim iRowIndex As Integer
                    Dim iColumnIndex As Integer
                    o = AppContext.ChartFormFactory.ActiveForm().DataSheet

                    For i As Integer = 1 To iRowCount
                        iRowIndex = clsWrToDskR.ReadInteger()
                        iColumnIndex = clsWrToDskR.ReadInteger()

                        ' The stored row and column are one-based. They are shifted to zero-based
                        ' for ClearRange, which empties the cell before the new value is written.
                        ' ReadVariantToCell receives the one-based values unchanged.
                        o.ClearRange(iRowIndex - 1, iColumnIndex - 1, 1, 1, True)
                        ExportHelpers.ReadVariantToCell(clsWrToDskR, iRowIndex, iColumnIndex, AppContext.ChartFormFactory.ActiveForm().DataSheet)
                    Next
                    o = Nothing
                End If

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                ' The cursor is reset and the exception is rethrown to the caller. The Finally
                ' block still closes the file and resumes layout.
                Throw
            Finally
                lGood = clsWrToDskR.Close()
                AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
            End Try
        End Sub

        ''' <summary>
        ''' Row and column bounds are one-based and inclusive. The function returns True if at least
        ''' one column was cleared. It returns False when every column in the span is locked and
        ''' bIgnoreLocked is False.
        ''' </summary>
        Public Function ClearUnlockedRange(ByVal iFirstRow As Integer,
        ByVal iLastRow As Integer,
        ByVal iFirstCol As Integer,
        ByVal iLastCol As Integer,
        ByVal bIgnoreLocked As Boolean) As Boolean


            'Primary Purpose:  This routine clears cells in the data spreadsheet column by column. Columns
            '                  that are locked are skipped unless locking is ignored. Up to 200000 rows
            '                  are cleared with one ClearRange call; longer ranges are cleared cell by
            '                  cell from the last row up, with a status message every 10000 rows.

            Dim lDeleted As Boolean
            Dim iColIndx As Integer
            Dim iRowIndx As Integer

            Dim v As FarPoint.Win.Spread.SheetView
            v = AppContext.ChartFormFactory.ActiveForm().DataSheet

            For iColIndx = iFirstCol To iLastCol
                ' Not binds tighter than Or, so a column is cleared when it is unlocked or when
                ' locking is ignored.
                If Not AppContext.ChartFormFactory.ActiveForm().DataSheet.Columns(iColIndx - 1).Locked Or bIgnoreLocked Then
                    ' The test is on iLastRow, not on the number of rows. With iFirstRow=150000
                    ' and iLastRow=250000, the range is cleared cell by cell even though it spans
                    ' only 100001 rows.
                    If iLastRow <= 200000 Then
                        v.ClearRange(iFirstRow - 1, iColIndx - 1, iLastRow - iFirstRow + 1, 1, True)
                        lDeleted = True

                    Else
                        For iRowIndx = iLastRow To iFirstRow Step -1
                            ' A status update appears only when the row number is a multiple of
                            ' 10000. Between updates, the loop runs without reporting.
                            If iRowIndx Mod 10000 = 0 Then
                                ExportHelpers.ShowStatus(StringTable2.GetText(1233515) & iColIndx & StringTable2.GetText(280973) & iRowIndx, False, True)

                            End If
                            v.ClearRange(iRowIndx - 1, iColIndx - 1, 1, 1, True)
                            lDeleted = True
                        Next iRowIndx
                    End If
                End If
            Next iColIndx

            Return lDeleted

        End Function

        ''' <summary>
        ''' Files are enumerated once, and each match is deleted through a path built from the
        ''' folder, a table text and the file name.
        ''' </summary>
        Public Sub DeleteCsvFiles(Optional ByVal bAllFiles As Boolean = False)

            'Deletes files from the session folder. If bAllFiles is true, files whose
            'extension contains the given text are deleted, otherwise only data files are deleted.

            Dim session As New DirectoryInfo(ReportSettings.SessionFolder)

            Dim files As FileInfo() = session.GetFiles()
            Dim file As FileInfo

            If bAllFiles = True Then
                For Each file In files
                    ' InStr returns the match position, and any non-zero position counts as True.
                    ' The extension therefore only has to contain the text, not equal it.
                    If InStr(file.Extension, StringTable2.GetText(1233564)) Then
                        AppContext.RegistryAccess.FileSystem.DeleteFile(session.ToString & StringTable2.GetText(148695) & file.Name)
                    End If
                Next
            Else
                For Each file In files
                    ' In this branch the extension must match the data file extension exactly, so
                    ' only files produced by the export functions here are removed.
                    If file.Extension = ReportSettings.DataFileExtension Then
                        AppContext.RegistryAccess.FileSystem.DeleteFile(session.ToString & StringTable2.GetText(148695) & file.Name)
                    End If
                Next
            End If

            Return
        End Sub

        ''' <summary>
        ''' Returns "" for an empty path. Otherwise it takes the text between the first and the last
        ''' separator character and wraps it in prefix and suffix texts.
        ''' </summary>
        Public Function ExtractSheetName(ByVal sPath As String) As String

            'Primary Purpose:  This function accepts a path and filename and returns a name built from
            '                  the directory portion.


            Dim nFPLen As Integer
            Dim sOutput As String
            Dim i As Integer
            Dim nSlash1 As Integer 'last backslash
            Dim nSlash2 As Integer 'first backslash
            Dim slash As String

            nFPLen = Len(sPath)

            If sPath <> "" Then


                ' Scans from the end, so nSlash1 is the position of the last separator, or 0 if
                ' there is none.
                For i = nFPLen To 1 Step -1
                    slash = Mid(sPath, i, 1)
                    If slash = StringTable2.GetText(175867) Then
                        nSlash1 = i
                        Exit For
                    End If

                Next i

                ' Scans from the start, so nSlash2 is the position of the first separator, or 0 if
                ' there is none.
                For i = 1 To nFPLen
                    slash = Mid(sPath, i, 1)
                    If slash = StringTable2.GetText(175867) Then
                        nSlash2 = i
                        Exit For
                    End If

                Next i

                ' With separators at positions 3 and 10, Left keeps 9 characters and Right keeps
                ' 10-3-1=6 of them, which are characters 4 to 9. With one separator or none, the
                ' length works out to 0 and the result is empty.
                sOutput = Left(sPath, Math.Max(nSlash1 - 1, 0))
                sOutput = Right(sOutput, Math.Max(nSlash1 - nSlash2 - 1, 0))
                ' Text longer than 25 characters is cut to 25, and a table text is appended.
                If Len(sOutput) > 25 Then
                    sOutput = Left(sOutput, 25) & StringTable2.GetText(505886)

                End If

                ExtractSheetName = StringTable2.GetText(268917) & FormatHelpers.CleanName(sOutput, False) & StringTable2.GetText(50052)
                Return ExtractSheetName

            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' Selects the header cells of the columns used by complete filter conditions. Conditions
        ''' of kind None2 mark a separate cell at row 9, column 0. Rows and columns in this method
        ''' are zero-based sheet indexes.
        ''' </summary>
        Public Sub ApplyFilterSelection(ByRef oSheet As FarPoint.Win.Spread.SheetView,
        ByRef oFilter As ImportSettings.FilterType,
         Optional ByVal lActivate As Boolean = True)

            Dim lHasValueFilters As Boolean
            ' This starts at the sort column index and is lowered to each condition's column. The
            ' active cell therefore lands on the leftmost of these columns.
            Dim iColCount As Integer = ReportSettings.SortColumnIndex
            Dim iValueFilterCount As Integer
            Dim lDuplicate As Boolean
            Dim iColIndex As Integer
            Dim iFilterCriteria(0) As Integer
            Dim iStart As Integer
            Dim iEnd As Integer
            Dim iVarNum As Integer

            ' There is one slot per condition plus the unused slot 0. Each condition adds at most
            ' one column, so the array cannot overflow.
            ReDim iFilterCriteria(oFilter.NumConditions)

            'Add each filter condition column
            For iStart = 1 To oFilter.NumConditions
                If oFilter.Conditions(iStart).ConditionComplete Then
                    If oFilter.Conditions(iStart).ConditionType = ImportSettings.ConditionKind.None2 Then
                        lHasValueFilters = True
                    Else
                        ' Only a positive index counts as a found variable. Conditions whose
                        ' variable is not found add no column.
                        iEnd = ExportHelpers.FindVariableIndex(oFilter.Conditions(iStart).VarName)
                        If iEnd > 0 Then
                            lDuplicate = False

                            'Search for variable to avoid duplicates
                            For iVarNum = 1 To iValueFilterCount
                                If iFilterCriteria(iVarNum) = iEnd Then
                                    lDuplicate = True
                                    Exit For
                                End If
                            Next iVarNum

                            'If not duplicate add column for condition
                            If Not lDuplicate Then
                                iValueFilterCount += 1
                                iColCount = CInt(MathHelper.Min(iEnd, iColCount))
                                iFilterCriteria(iValueFilterCount) = iEnd
                            End If
                        End If
                    End If
                End If
            Next iStart

            'Select full condition columns
            If iValueFilterCount > 0 Or lHasValueFilters Then
                ' When only None2 conditions exist, the active cell goes to row 9, column 0
                ' instead of a column header.
                If iValueFilterCount = 0 And lHasValueFilters Then
                    If lActivate Then
                        oSheet.SetActiveCell(9, 0)
                        oSheet.Models.Selection.ClearSelection()
                    End If
                Else
                    If lActivate Then
                        oSheet.SetActiveCell(8, iColCount - 1)
                        oSheet.Models.Selection.ClearSelection()

                    End If
                    For iColIndex = 1 To iValueFilterCount
                        ' Stored indexes are one-based, so one is subtracted for the zero-based
                        ' selection.
                        oSheet.Models.Selection.AddSelection(8, iFilterCriteria(iColIndex) - 1, 1, 1)
                    Next iColIndex
                End If
                If lHasValueFilters Then
                    oSheet.Models.Selection.AddSelection(9, 0, 1, 1)
                End If
            End If
        End Sub

    End Module
    Partial Friend NotInheritable Class SelectionUndoAction
        Inherits FarPoint.Win.Spread.UndoRedo.UndoAction

        ''' <summary>
        ''' This is the last index of the saved range arrays, taken from SelectionCount - 1. It is
        ''' -1 when nothing is selected.
        ''' </summary>
        Friend _lastIndex As Integer
        ''' <summary>
        ''' These are file paths parallel to _savedRanges. An entry stays Nothing when its range was
        ''' Nothing or invalid.
        ''' </summary>
        Private _savedFiles() As String
        ''' <summary>
        ''' When True, SaveUndoState returns True without taking a new snapshot.
        ''' </summary>
        Private _skipSave As Boolean
        Private _sheet As FarPoint.Win.Spread.SheetView
        Friend _savedRanges() As FarPoint.Win.Spread.Model.CellRange
        Private _activeCell As FarPoint.Win.Spread.Cell
        Private _excludeLocked As Boolean


        ''' <summary>
        ''' Captures the active cell and every selected range, then exports each valid range to its
        ''' own file. It returns False when nothing is selected or when any export fails.
        ''' </summary>
        Protected Overrides Function SaveUndoState() As Boolean
            If _skipSave = False Then
                _lastIndex = _sheet.SelectionCount - 1
                ReDim _savedRanges(_lastIndex)
                _activeCell = _sheet.ActiveCell
                For iRange As Integer = 0 To _lastIndex
                    _savedRanges(iRange) = SpreadHelpers.GetSelectionRange(_sheet, iRange)

                Next iRange
                'Sort selected ranges from top to bottom
                SpreadHelpers.ExcludeLockedColumns(_lastIndex, _savedRanges, _excludeLocked)

                'Verify that there is data selected
                If _lastIndex = -1 Then
                    MessageBox.Show(StringTable2.GetText(1233579), StringTable2.GetText(1233859), MessageBoxButtons.OK)
                    Return False
                Else
                    ReDim _savedFiles(_lastIndex)

                    For iRange As Integer = 0 To _lastIndex
                        If _excludeLocked Then
                            ' _excludeLocked is passed to NormalizeCellRange, and the range is
                            ' then checked for Nothing. The normalisation may leave a range unset,
                            ' and unset ranges are skipped.
                            SpreadHelpers.NormalizeCellRange(_sheet, _savedRanges(iRange), True)
                        Else
                            SpreadHelpers.NormalizeCellRange(_sheet, _savedRanges(iRange), False)
                        End If
                        If Not _savedRanges(iRange) Is Nothing Then
                            If _savedRanges(iRange).IsValidRange(_sheet, False) Then
                                ' The file name includes the range index, so each range of the
                                ' same selection gets its own file.
                                _savedFiles(iRange) = SheetExportHelpers.ExportRangeToCsv(_sheet, _savedRanges(iRange), StringTable2.GetText(1233880) & iRange)
                                ' An empty path means ExportRangeToCsv caught an exception, so the
                                ' whole snapshot is reported as failed.
                                If _savedFiles(iRange) = "" Then
                                    Return False
                                End If
                            End If
                        End If
                    Next iRange
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Order matters here: the active cell and the saved selection are restored first, then
        ''' each range's file is read back. IsUndoing stays True during this and is reset on both
        ''' return paths.
        ''' </summary>
        Public Overrides Function Undo(ByVal sender As Object) As Boolean

            AppContext.ChartFormFactory.ActiveForm().IsUndoing = True

            _sheet.SetActiveCell(_activeCell.Row.Index, _activeCell.Column.Index)
            _sheet.Models.Selection.ClearSelection()
            For iCell As Integer = 0 To _lastIndex
                If Not _savedRanges(iCell) Is Nothing Then
                    With _savedRanges(iCell)
                        _sheet.Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
                    End With
                End If
            Next iCell

            For iFormat As Integer = 0 To _lastIndex
                ' Ranges that were never saved are skipped.
                If _savedRanges(iFormat) Is Nothing Then Continue For
                With _savedRanges(iFormat)
                    If .IsValidRange(_sheet, False) Then
                        ' A Nothing path compares equal to "" in Visual Basic, so ranges that were
                        ' never exported are not read back.
                        If _savedFiles(iFormat) <> "" Then
                            SheetExportHelpers.ImportRangeFromCsv(_sheet, _savedRanges(iFormat), _savedFiles(iFormat), False)
                        End If
                    Else
                        ' A saved range that is no longer valid on the sheet stops the undo and
                        ' returns False. Ranges imported before it stay imported.
                        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                        Return False
                    End If
                End With
            Next iFormat

            If _excludeLocked Then
                For iRange As Integer = 0 To _lastIndex
                    If _savedRanges(iRange) Is Nothing Then Continue For
                    With _savedRanges(iRange)
                        ' Bounds are converted to one-based and inclusive: Row=4 with RowCount=3
                        ' gives rows 5 to 7. The loop stops at the first range for which
                        ' TryCommitRow returns True.
                        If ConditionChecker.TryCommitRow(.Row + 1, .Row + .RowCount, .Column + 1, .Column + .ColumnCount, False, True) Then
                            Exit For
                        End If
                    End With
                Next iRange
            End If
            AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
            Return True

        End Function

    End Class


End Namespace
