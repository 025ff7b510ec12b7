' Writes a four-block cumulative table into the report for the columns 1 to HalfColumnCount. Each
' block reports one per-column measure and its running total: Quantity in block 1, Amount in block
' 2, Values in block 3, and Rate in block 4. The header is printed before the first row, and
' printed again after any row that leaves the layout's CurrentCount at or above MaxCount.
' HeaderPending is the shared flag that links the row loop to the header printing.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder3


        Private Sub BuildReport2()

            Call ReportPrinter.AddSection(35, 35, PageCount, Sections)
            Call RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Me.Messages(2)) 'notes

            ' The four blocks write 4 × HalfColumnCount data rows in total, and five more are
            ' added. With HalfColumnCount = 3 the style value is 17.
            ReportSettings.LayoutSettings.ReportStyle = (HalfColumnCount * 4) + 5

            ' Zero means the header has not been printed yet, so the first row of the first block
            ' prints it.
            HeaderPending = 0
            Header.FirstSectionTitle = 1

            For Index = 1 To 4

                ' The running sums are reset for each block, so the cumulative column starts again
                ' at every block.
                SumAmount = 0
                SumValue = 0
                SumQuantity = 0
                SumRate = 0

                For ColumnCounter = 1 To Me.HalfColumnCount

                    ' The header is a title and three header rows. It is printed before the first
                    ' row, and again whenever the page-fill check at the bottom of this loop has
                    ' cleared the flag.
                    If HeaderPending = 0 Then

                        Call AppHelpers.Tick()
                        Me.Header.TitleRuler = Rulers(6)
                        Call ReportPrinter.PrintReport(Header)
                        Call ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)

                        Call ReportPrinter.SetPosition(Header, 1, 1)
                        Call ReportPrinter.WriteTitle(Me.Messages(35), 0, Header)
                        Call ReportPrinter.Commit(Header)
                        Call ReportPrinter.ApplyTabsToSelection(Rulers(2), Header)

                        Call ReportPrinter.WriteCell(Me.Messages(39), 0, Me.Messages(42), 0, Me.Messages(38), 0, Me.Messages(36), 0, Me.Messages(46), 0, Me.Messages(39), 0, Header)


                        Call ReportPrinter.WriteCell(Me.Messages(40), 0, Me.Messages(43), 0, Me.Messages(49), 0, Me.Messages(37), 0, Me.Messages(37), 0, Me.Messages(48), 0, Header)


                        Call ReportPrinter.WriteCell(Me.Messages(41), 0, Me.Messages(44), 0, Me.Messages(45), 0, Me.Messages(38), 0, Me.Messages(38), 0, Me.Messages(47), 0, Header)
                        Call ReportPrinter.SetPosition(Header, 0, 0)
                        HeaderPending = 1

                    End If

                    ' Only indexes 1 to 6 are filled, and each matches one WriteCell argument.
                    ' Index 0 stays empty.
                    ReDim Cells(6)

                    Quantity = Me.FirstVarianceExtracted(ColumnCounter)
                    Amount = Me.FirstRedundancy(ColumnCounter)

                    ' If Quantity is zero or negative, Scale falls back to 1 instead of dividing.
                    ' For example, Amount 0.5 with Quantity 0.25 gives a Scale of 2.0.
                    If Quantity > 0.0# Then
                        Scale = Amount / Quantity
                    Else
                        Scale = 1.0#
                    End If

                    Rate = Me.SecondVarianceExtracted(ColumnCounter)
                    ColumnDifference = Me.Values(ColumnCounter)

                    ' All four sums are added up in every block, but each block prints only one of
                    ' them.
                    SumQuantity = SumQuantity + Quantity
                    SumAmount = SumAmount + Amount
                    SumRate = SumRate + Rate
                    SumValue = SumValue + ColumnDifference

                    ' Blocks differ in which label pair goes in cells 2 and 3 and which measure is
                    ' shown. Cells 4 and 5 are multiplied by 100, so Quantity values of 0.25 and
                    ' then 0.15 print as 25 and then a cumulative 40. The Scale cell is the same
                    ' in every block.
                    Select Case Index

                        Case 1

                            Cells(1) = ColumnCounter
                            Cells(2) = ColumnLabelPrefix
                            Cells(3) = ColumnLabelPrefix
                            Cells(4) = FormatHelpers.FormatNumber(100.0# * Quantity, StringTable2.GetText(806837))
                            Cells(5) = FormatHelpers.FormatNumber(100.0# * SumQuantity, StringTable2.GetText(806837))
                            Cells(6) = FormatHelpers.FormatNumber(Scale, StringTable2.GetText(804723))
                            Call ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), 0, Cells(4), DoubleSpacing, Cells(5), DoubleSpacing, Cells(6), DoubleSpacing, Header)

                        Case 2

                            Cells(1) = ColumnCounter
                            Cells(2) = ColumnLabelPrefix
                            Cells(3) = Label
                            Cells(4) = FormatHelpers.FormatNumber(100.0# * Amount, StringTable2.GetText(806837))
                            Cells(5) = FormatHelpers.FormatNumber(100.0# * SumAmount, StringTable2.GetText(806837))
                            Cells(6) = FormatHelpers.FormatNumber(Scale, StringTable2.GetText(804723))
                            Call ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), 0, Cells(4), DoubleSpacing, Cells(5), DoubleSpacing, Cells(6), DoubleSpacing, Header)

                        Case 3

                            Cells(1) = ColumnCounter
                            Cells(2) = Label
                            Cells(3) = ColumnLabelPrefix
                            Cells(4) = FormatHelpers.FormatNumber(100.0# * ColumnDifference, StringTable2.GetText(806837))
                            Cells(5) = FormatHelpers.FormatNumber(100.0# * SumValue, StringTable2.GetText(806837))
                            Cells(6) = FormatHelpers.FormatNumber(Scale, StringTable2.GetText(804723))
                            Call ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), 0, Cells(4), DoubleSpacing, Cells(5), DoubleSpacing, Cells(6), DoubleSpacing, Header)

                        Case Else

                            Cells(1) = ColumnCounter
                            Cells(2) = Label
                            Cells(3) = Label
                            Cells(4) = FormatHelpers.FormatNumber(100.0# * Rate, StringTable2.GetText(806837))
                            Cells(5) = FormatHelpers.FormatNumber(100.0# * SumRate, StringTable2.GetText(806837))
                            Cells(6) = FormatHelpers.FormatNumber(Scale, StringTable2.GetText(804723))
                            Call ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), 0, Cells(4), DoubleSpacing, Cells(5), DoubleSpacing, Cells(6), DoubleSpacing, Header)
                    End Select

                    ' Clearing the flag makes the next row reprint the header. This holds even
                    ' when that row belongs to the next block.
                    If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then HeaderPending = 0

                Next

                ' Each block is committed when it finishes.
                Call ReportPrinter.Commit(Header)

            Next

            ' One more commit runs after the last block, before the table is closed.
            Call ReportPrinter.Commit(Header)
            Call ReportPrinter.EndTable(Header)

        End Sub

    End Class
End Namespace
