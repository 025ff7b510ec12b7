' Builds a per-pair table from the coded values in IntArray10, checks each pair's terms against
' the diagonal values, and writes the row report with repeated title rows. BuildTransitionTable
' fills Cube01 and then validates it, stopping at the first failure with _errorMessage set.
' WriteReport walks the first _rowCount entries of the row and series arrays and calls
' WriteTitleRows at the start of each block of rows. Loop counters such as _rowIndex, IntOption53
' and IntOption18 are class-level, so their values are shared with the class's other routines.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

#Region " Support Routines "

    ''' <summary>
    ''' Any code outside 1 to 19 leaves the pair's term count at zero, so the second pass checks
    ''' nothing for that pair. When a check fails, the method returns at once with _errorMessage
    ''' set. On success it returns without writing _errorMessage.
    ''' </summary>
    Private Sub BuildTransitionTable()

        ' IntOption55 is the running position in IntArray10. It advances once for each cell of the
        ' upper triangle of a 6 by 6 grid, diagonal included, which is 21 cells.
        IntOption55 = 0

        ' Each pair is stored as (row, col, k). Slot k = 0 holds the term count, and slots 1 to 3
        ' hold the terms. Three is the largest count any code sets.
        ReDim Cube01(6, 6, 3)

        _rowIndex = 1
        Do While _rowIndex <= 6
            IntOption53 = _rowIndex
            Do While IntOption53 <= 6
                ' The counter advances even for pairs beyond _size, so the layout of IntArray10
                ' does not depend on _size. For example, (1,1) reads entry 1, (1,6) reads entry 6
                ' and (2,2) reads entry 7.
                IntOption55 = IntOption55 + 1

                If _rowIndex <= _size And IntOption53 <= _size Then
                    ' A diagonal cell holds its raw IntArray10 value as a single term with count
                    ' 1. The second pass reads this value as the row's limit.
                    If _rowIndex = IntOption53 Then
                        Cube01(_rowIndex, _rowIndex, 1) = IntArray10(IntOption55)
                        Cube01(_rowIndex, _rowIndex, 0) = 1
                    Else
                        ' Each code sets the number of terms and lists them in ascending order.
                        ' For example, code 13 gives three terms: 4, 5 and 6. The count is copied
                        ' to the mirrored cell (col, row), but the terms are stored only in the
                        ' upper cell. The check below reads only that upper cell.
                        Select Case IntArray10(IntOption55)
                            Case 1
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 1
                            Case 2
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 2
                            Case 3
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 3
                            Case 4
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 2
                                Cube01(_rowIndex, IntOption53, 2) = 3
                            Case 5
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 4
                            Case 6
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 5
                            Case 7
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 3
                                Cube01(_rowIndex, IntOption53, 2) = 5
                            Case 8
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 4
                                Cube01(_rowIndex, IntOption53, 2) = 5
                            Case 9
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 6
                            Case 10
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 2
                                Cube01(_rowIndex, IntOption53, 2) = 6
                            Case 11
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 4
                                Cube01(_rowIndex, IntOption53, 2) = 6
                            Case 12
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 5
                                Cube01(_rowIndex, IntOption53, 2) = 6
                            Case 13
                                Cube01(_rowIndex, IntOption53, 0) = 3
                                Cube01(IntOption53, _rowIndex, 0) = 3
                                Cube01(_rowIndex, IntOption53, 1) = 4
                                Cube01(_rowIndex, IntOption53, 2) = 5
                                Cube01(_rowIndex, IntOption53, 3) = 6
                            Case 14
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 7
                            Case 15
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 6
                                Cube01(_rowIndex, IntOption53, 2) = 7
                            Case 16
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 8
                            Case 17
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 5
                                Cube01(_rowIndex, IntOption53, 2) = 8
                            Case 18
                                Cube01(_rowIndex, IntOption53, 0) = 2
                                Cube01(IntOption53, _rowIndex, 0) = 2
                                Cube01(_rowIndex, IntOption53, 1) = 7
                                Cube01(_rowIndex, IntOption53, 2) = 8
                            Case 19
                                Cube01(_rowIndex, IntOption53, 0) = 1
                                Cube01(IntOption53, _rowIndex, 0) = 1
                                Cube01(_rowIndex, IntOption53, 1) = 9
                        End Select
                    End If
                End If
                IntOption53 = IntOption53 + 1
            Loop
            _rowIndex = _rowIndex + 1
        Loop

        ' This pass covers only pairs within _size with col >= row. It uses the terms that the
        ' first pass stored in the upper triangle.
        For _rowIndex = 1 To _size
            For IntOption53 = _rowIndex To _size
                IntOption45 = Cube01(_rowIndex, _rowIndex, 1)
                IntOption44 = Cube01(IntOption53, IntOption53, 1)
                IntOption71 = Cube01(_rowIndex, IntOption53, 0)

                ' Each term is split by ParseTerm into IntOption50 and IntOption49. These are
                ' compared with the diagonal values of the row and of the column.
                For IntOption46 = 1 To IntOption71
                    ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption50, IntOption49)
                    If IntOption45 < IntOption50 Then
                        ' Chr(64 + _rowIndex) turns the row number into a letter, so 1 becomes "A"
                        ' and 2 becomes "B". The message then names the row whose diagonal value
                        ' is too small.
                        _errorMessage = _messageTexts(26) & StringTable2.GetText(50052) & Chr(64 + _rowIndex) & _messageTexts(27)
                        Exit Sub
                    End If
                    If IntOption44 < IntOption49 Then
                        ' The same message is used here, but it names the column's letter, because
                        ' the failing value is the one compared with the column's diagonal.
                        _errorMessage = _messageTexts(26) & StringTable2.GetText(50052) & Chr(64 + IntOption53) & _messageTexts(27)
                        Exit Sub
                    End If
                Next IntOption46
            Next IntOption53
        Next _rowIndex

    End Sub

#End Region

#Region " Reports Task "

    ''' <summary>
    ''' Writes the block heading. The four column headings use the same order as the values in
    ''' WriteReport: message 83, the name of the dependent variable, message 84 and message 85.
    ''' </summary>
    Private Sub WriteTitleRows()

        ReportBlock.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        AppHelpers.Tick()
        ReportPrinter.SetPosition(ReportBlock, 1, 1)

        ReportPrinter.WriteCell(_messageTexts(82), 0, ReportBlock)

        ' The tab stops are set on ruler 13 and applied before the headings are written, so that
        ' the four heading cells fall into their columns.
        ReportPrinter.SetTabStops(_rulers(13), 4, 0.5, 2, 3.4, 4.8, 6, 0, 0, 1, 1, 1, 1, 1, 1, 1)
        ReportPrinter.ApplyTabsToSelection(_rulers(13), ReportBlock)

        ReportPrinter.WriteCell(_messageTexts(83), 0, TextArray10(_dependentVar), 0, _messageTexts(84), 0, _messageTexts(85), 0, ReportBlock)

        ReportPrinter.SetPosition(ReportBlock, 0, 0)

    End Sub

    Private Sub WriteReport()

        ' If there are more rows than ReportSettings.PageLineMax, nothing is written at all.
        If _rowCount > ReportSettings.PageLineMax Then Exit Sub

        ' IntOption18 counts the rows in the current block. While _rowCount is zero the loop does
        ' not run, so only AddSection and Commit take effect.
        ReportSettings.LayoutSettings.ReportStyle = 4 + _rowCount
        IntOption18 = 0

        ReportPrinter.AddSection(89, 82, IntOption110, SectionListArray)


        For IntOption75 = 1 To _rowCount

            ' Every 1000 rows, the method calls Tick and appends the current row number to the
            ' notes box as a progress line.
            If IntOption75 Mod 1000 = 0 Then
                AppHelpers.Tick()

                With _panelForm
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(1174799) & IntOption75)
                End With
            End If

            IntOption18 = IntOption18 + 1

            If IntOption18 = 1 Then
                WriteTitleRows()
            End If

            ' The array is re-dimensioned without Preserve, which gives each row fresh empty
            ' cells. An empty cell does not carry a value over from the previous row. Slot 0 is
            ' not used.
            ReDim ObjectArray03(4)
            ObjectArray03(1) = Format(_rowNumbers(IntOption75), "")
            ' -1.7E+308 is a no-value marker. When a value equals it, its cell stays empty instead
            ' of being formatted.
            If _dependentValues(IntOption75) <> -1.7E+308 Then ObjectArray03(2) = FormatHelpers.FormatNumber(_dependentValues(IntOption75), TextOption27)
            If SeriesArray08(IntOption75) <> -1.7E+308 Then ObjectArray03(3) = FormatHelpers.FormatNumber(SeriesArray08(IntOption75), TextOption27)
            If SeriesArray09(IntOption75) <> -1.7E+308 Then ObjectArray03(4) = FormatHelpers.FormatNumber(SeriesArray09(IntOption75), TextOption27)

            ReportPrinter.WriteCell(ObjectArray03(1), 0, ObjectArray03(2), IntOption91, ObjectArray03(3), IntOption91, ObjectArray03(4), IntOption91, ReportBlock)

            ' When the block reaches LayoutSettings.MaxCount rows, the counter is reset. The next
            ' row then counts as 1 and brings new title rows.
            If IntOption18 >= ReportSettings.LayoutSettings.MaxCount Then
                IntOption18 = 0
            End If

        Next IntOption75
        ' Commit runs once, after all rows have been written.
        ReportPrinter.Commit(ReportBlock)


    End Sub

#End Region


End Class
End Namespace
