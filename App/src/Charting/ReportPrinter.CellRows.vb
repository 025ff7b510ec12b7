' Turns loose lists of cell values into printed report rows. Callers pass value/number pairs, and
' the overloads here pack them into 1-based arrays. Rows whose pairs carry a PlotData.Cell3 go to
' WriteFormattedRow, and rows whose pairs carry an Integer go to WriteStyledRow. WriteFieldValues
' picks the overload that matches a field count and moves an over-long first value onto a row of
' its own, while WrapText splits a long second value at a separator across several rows that share
' one label. WriteTitledLine builds a one-cell row through WriteRowsInNamedColor and then clears
' FirstSectionTitle on the PlotData.HeType it was handed, which every routine here passes on to
' the writer it calls.
Namespace Charting
Partial Module ReportPrinter
   ''' <summary>
   ''' Writes values(1) through values(count) as one row, giving the first cell an Integer of 0 and
   ''' every later cell the shared width. When the first value is longer than maxLength, it is
   ''' written alone on its own row, and the rest follow on a second row led by an empty cell. For
   ''' example, count 3, maxLength 20 and a 25-character values(1) give the rows [values(1)] and
   ''' ["", values(2), values(3)]. A count outside 2 to 9 matches no Case and writes nothing. None
   ''' of the ByRef arguments is assigned here.
   ''' </summary>
   Sub WriteFieldValues(ByRef count As Integer, ByRef maxLength As Integer, ByRef values As Object(), ByRef width As Integer, ByRef info As PlotData.HeType)
      Select Case count
         ' Every Case follows the same pattern with one more value. Because each argument after a
         ' value is an Integer, counts up to 8 bind to the WriteCell value/Integer forms, which
         ' all end in WriteStyledRow.
         Case 2
            ' The comparison is strict, so a first value whose length equals maxLength stays on
            ' the shared row.
            If Len(values(1)) > maxLength Then
               ' The lone first value goes through the one-pair WriteCell with 0 as its Integer.
               WriteCell(values(1), 0, info)
               ' The empty string fills the first cell, so values(2) onward keep the same cell
               ' positions they hold in the single-row form below.
               WriteCell("", 0, values(2), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, info)
            End If
         Case 3
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteCell("", 0, values(2), width, values(3), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, values(3), width, info)
            End If
         Case 4
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteCell("", 0, values(2), width, values(3), width, values(4), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, values(3), width, values(4), width, info)
            End If
         Case 5
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteCell("", 0, values(2), width, values(3), width, values(4), width, values(5), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, values(3), width, values(4), width, values(5), width, info)
            End If
         Case 6
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteCell("", 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, info)
            End If
         Case 7
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteCell("", 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, values(7), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, values(7), width, info)
            End If
         Case 8
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteCell("", 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, values(7), width, values(8), width, info)
            Else
               WriteCell(values(1), 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, values(7), width, values(8), width, info)
            End If
         ' Nine pairs are more than any WriteCell form takes, so this Case calls WriteRecord. With
         ' Integer arguments the call binds to the nine-pair value/width overload, which also ends
         ' in WriteStyledRow.
         Case 9
            If Len(values(1)) > maxLength Then
               WriteCell(values(1), 0, info)
               WriteRecord("", 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, values(7), width, values(8), width, values(9), width, info)
            Else
               WriteRecord(values(1), 0, values(2), width, values(3), width, values(4), width, values(5), width, values(6), width, values(7), width, values(8), width, values(9), width, info)
            End If
      End Select
   End Sub

   ''' <summary>
   ''' Writes values(1) as a label beside values(2), breaking values(2) over several rows when it is
   ''' longer than maxLength. LineParser.GetColumnCount splits values(2) at separator, returns the
   ''' piece count and fills words, which the loop reads from words(1) to words(breaks). Pieces are
   ''' added greedily to the current line while the result still fits. Only the first row carries
   ''' the label; later rows get an empty first cell.
   ''' </summary>
   Sub WrapText(ByRef maxLength As Integer, ByRef values As Object(), ByRef separator As String, ByRef info As PlotData.HeType)
      Dim words() As String
      Dim index As Integer
      Dim length As Integer, breaks As Integer
      Dim cells(2) As Object
      length = Len(values(2))
      breaks = LineParser.GetColumnCount(CStr(values(2)), separator, words)
      ' Text no longer than maxLength, or text that splits into a single piece, is written on one
      ' row unchanged, even when that piece alone exceeds maxLength.
      If length <= maxLength Or breaks = 1 Then
         WriteCell(values(1), 0, values(2), 0, info)
      Else
         cells(1) = values(1)
         Dim s As String
         ' The first piece always starts the first line whatever its length, so a single piece
         ' longer than maxLength is still written whole and never cut.
         s = words(1) & separator
         For index = 2 To breaks
            Dim aux As String
            ' The candidate line is the current line plus the next piece, with a trailing
            ' separator on every piece but the last. That way each written line ends with the
            ' separator that followed it in the original text.
            aux = s & words(index)
            If index < breaks Then
               aux = aux & separator
            End If
            ' When the candidate would overflow, the current line is flushed as it stands and the
            ' piece starts a new line. Example with maxLength 10, separator "," and values(2)
            ' "abc,defg,hij" (12 chars, 3 pieces): s starts as "abc,", then "abc,defg," (9) fits,
            ' then "abc,defg,hij" (12) overflows. So the row (values(1), "abc,defg,") is written,
            ' and s restarts with the string-table text followed by "hij".
            If Len(aux) > maxLength Then
               cells(2) = s
               WriteCell(cells(1), 0, cells(2), 0, info)
               ' Clearing the label after the first flush leaves every continuation row with an
               ' empty first cell.
               cells(1) = ""
               ' A continuation line begins with a fixed string-table text before its piece, and
               ' that text counts toward maxLength in the next comparison.
               s = StringTable2.GetText(271949) & words(index)
               If index < breaks Then
                  s = s & separator
               End If
            Else
               s = aux
            End If
            ' The last piece always flushes whatever s holds, whether the line was just restarted
            ' or extended. On the overflow path this makes two writes in the same pass; in the
            ' example the second is ("", string-table text plus "hij").
            If index = breaks Then
               cells(2) = s
               WriteCell(cells(1), 0, cells(2), 0, info)
            End If
         Next
      End If
   End Sub

   ''' <summary>
   ''' Writes a one-cell row for title, and when note is not empty appends the note wrapped between
   ''' two string-table texts. In RunMode 0 the cell holds the title plus that suffix. Otherwise the
   ''' cell keeps the original title object, while WriteRowsInNamedColor still receives the combined
   ''' text as its second argument. The cell's width travels as the only filled entry of widths.
   ''' </summary>
   Sub WriteTitledLine(ByVal title As Object, ByVal note As String, ByVal width As Integer, ByRef info As PlotData.HeType)
      Dim cells(1) As Object
      Dim text As String
      Dim suffix As String
      Dim line As String, widths() As Integer
      cells(1) = title
      text = CStr(title)
      ' An empty note adds nothing, so line then equals CStr(title) in every RunMode.
      If note = "" Then
         suffix = ""
      Else
         suffix = StringTable2.GetText(49368) + note + StringTable2.GetText(36886)
      End If
      line = text & suffix
      If ReportSettings.RunMode = 0 Then
         cells(1) = line
      End If
      ' ReDim gives widths indexes 0 and 1. Only index 1 is filled, which matches the 1-based
      ' cells array.
      ReDim widths(1)
      widths(1) = width
      WriteRowsInNamedColor(cells, line, widths, info)
      ' Since info is ByRef here and in the caller-facing overload, the reset of FirstSectionTitle
      ' reaches the caller's PlotData.HeType once the row has been written.
      info.FirstSectionTitle = 0
   End Sub

   ''' <summary>A titled line with no note.</summary>
   Sub WriteTitledLine(ByVal title As Object, ByVal width As Integer, ByRef info As PlotData.HeType)
      ' Passing an empty note takes the no-suffix branch, so the row text is CStr(title) alone.
      WriteTitledLine(title, "", width, info)
   End Sub

   ''' <summary>
   ''' Six value/format pairs become values and formats arrays declared with upper bound 6, so index
   ''' 0 stays unused and position n holds the nth pair. They go to WriteFormattedRow in argument
   ''' order.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal format1 As PlotData.Cell3,
                 ByVal value2 As Object, ByVal format2 As PlotData.Cell3,
                 ByVal value3 As Object, ByVal format3 As PlotData.Cell3,
                 ByVal value4 As Object, ByVal format4 As PlotData.Cell3,
                 ByVal value5 As Object, ByVal format5 As PlotData.Cell3,
                 ByVal value6 As Object, ByVal format6 As PlotData.Cell3,
                 ByVal info As PlotData.HeType)
      Dim values(6) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      Dim formats(6) As PlotData.Cell3
      formats(1) = format1
      formats(2) = format2
      formats(3) = format3
      formats(4) = format4
      formats(5) = format5
      formats(6) = format6
      WriteFormattedRow(values, formats, info)
   End Sub

   ''' <summary>
   ''' Seven Cell3 pairs, packed exactly like the six-pair form but into arrays bounded at 7.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal format1 As PlotData.Cell3,
                   ByVal value2 As Object, ByVal format2 As PlotData.Cell3,
                   ByVal value3 As Object, ByVal format3 As PlotData.Cell3,
                   ByVal value4 As Object, ByVal format4 As PlotData.Cell3,
                   ByVal value5 As Object, ByVal format5 As PlotData.Cell3,
                   ByVal value6 As Object, ByVal format6 As PlotData.Cell3,
                   ByVal value7 As Object, ByVal format7 As PlotData.Cell3,
                   ByVal info As PlotData.HeType)
      Dim values(7) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      values(7) = value7
      Dim formats(7) As PlotData.Cell3
      formats(1) = format1
      formats(2) = format2
      formats(3) = format3
      formats(4) = format4
      formats(5) = format5
      formats(6) = format6
      formats(7) = format7
      WriteFormattedRow(values, formats, info)
   End Sub

   ''' <summary>
   ''' Eight value/format pairs. This form differs from the eight-pair value/Integer WriteCell only
   ''' in the type of each pair's second member, and that type decides whether the row goes to
   ''' WriteFormattedRow or WriteStyledRow.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal format1 As PlotData.Cell3,
                 ByVal value2 As Object, ByVal format2 As PlotData.Cell3,
                 ByVal value3 As Object, ByVal format3 As PlotData.Cell3,
                 ByVal value4 As Object, ByVal format4 As PlotData.Cell3,
                 ByVal value5 As Object, ByVal format5 As PlotData.Cell3,
                 ByVal value6 As Object, ByVal format6 As PlotData.Cell3,
                 ByVal value7 As Object, ByVal format7 As PlotData.Cell3,
                 ByVal value8 As Object, ByVal format8 As PlotData.Cell3,
                 ByVal info As PlotData.HeType)
      Dim values(8) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      values(7) = value7
      values(8) = value8
      Dim formats(8) As PlotData.Cell3
      formats(1) = format1
      formats(2) = format2
      formats(3) = format3
      formats(4) = format4
      formats(5) = format5
      formats(6) = format6
      formats(7) = format7
      formats(8) = format8
      WriteFormattedRow(values, formats, info)
   End Sub

   ''' <summary>
   ''' Nine Cell3 pairs, packed into arrays bounded at 9 for WriteFormattedRow.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal format1 As PlotData.Cell3,
                   ByVal value2 As Object, ByVal format2 As PlotData.Cell3,
                   ByVal value3 As Object, ByVal format3 As PlotData.Cell3,
                   ByVal value4 As Object, ByVal format4 As PlotData.Cell3,
                   ByVal value5 As Object, ByVal format5 As PlotData.Cell3,
                   ByVal value6 As Object, ByVal format6 As PlotData.Cell3,
                   ByVal value7 As Object, ByVal format7 As PlotData.Cell3,
                   ByVal value8 As Object, ByVal format8 As PlotData.Cell3,
                   ByVal value9 As Object, ByVal format9 As PlotData.Cell3,
                   ByVal info As PlotData.HeType)
      Dim values(9) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      values(7) = value7
      values(8) = value8
      values(9) = value9
      Dim formats(9) As PlotData.Cell3
      formats(1) = format1
      formats(2) = format2
      formats(3) = format3
      formats(4) = format4
      formats(5) = format5
      formats(6) = format6
      formats(7) = format7
      formats(8) = format8
      formats(9) = format9
      WriteFormattedRow(values, formats, info)
   End Sub

   ''' <summary>
   ''' Nine value/Integer pairs, packed the same way but sent to WriteStyledRow. WriteFieldValues
   ''' reaches this form for a count of 9, passing 0 as the first Integer and its width for the
   ''' other eight.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal width1 As Integer,
                   ByVal value2 As Object, ByVal width2 As Integer,
                   ByVal value3 As Object, ByVal width3 As Integer,
                   ByVal value4 As Object, ByVal width4 As Integer,
                   ByVal value5 As Object, ByVal width5 As Integer,
                   ByVal value6 As Object, ByVal width6 As Integer,
                   ByVal value7 As Object, ByVal width7 As Integer,
                   ByVal value8 As Object, ByVal width8 As Integer,
                   ByVal value9 As Object, ByVal width9 As Integer,
                   ByVal info As PlotData.HeType)
      Dim values(9) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      values(7) = value7
      values(8) = value8
      values(9) = value9
      Dim widths(9) As Integer
      widths(1) = width1
      widths(2) = width2
      widths(3) = width3
      widths(4) = width4
      widths(5) = width5
      widths(6) = width6
      widths(7) = width7
      widths(8) = width8
      widths(9) = width9
      ' WriteStyledRow receives the Integer array in the same second-argument position that the
      ' value/decimals WriteCell forms use.
      WriteStyledRow(values, widths, info)
   End Sub

   ''' <summary>
   ''' Ten Cell3 pairs, the widest WriteFormattedRow form in this module, packed into arrays bounded
   ''' at 10.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal format1 As PlotData.Cell3,
                   ByVal value2 As Object, ByVal format2 As PlotData.Cell3,
                   ByVal value3 As Object, ByVal format3 As PlotData.Cell3,
                   ByVal value4 As Object, ByVal format4 As PlotData.Cell3,
                   ByVal value5 As Object, ByVal format5 As PlotData.Cell3,
                   ByVal value6 As Object, ByVal format6 As PlotData.Cell3,
                   ByVal value7 As Object, ByVal format7 As PlotData.Cell3,
                   ByVal value8 As Object, ByVal format8 As PlotData.Cell3,
                   ByVal value9 As Object, ByVal format9 As PlotData.Cell3,
                   ByVal value10 As Object, ByVal format10 As PlotData.Cell3,
                   ByVal info As PlotData.HeType)
      Dim values(10) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      values(7) = value7
      values(8) = value8
      values(9) = value9
      values(10) = value10
      Dim formats(10) As PlotData.Cell3
      formats(1) = format1
      formats(2) = format2
      formats(3) = format3
      formats(4) = format4
      formats(5) = format5
      formats(6) = format6
      formats(7) = format7
      formats(8) = format8
      formats(9) = format9
      formats(10) = format10
      WriteFormattedRow(values, formats, info)
   End Sub

   ''' <summary>
   ''' Ten value/Integer pairs for WriteStyledRow, the widest Integer form here, packed into arrays
   ''' bounded at 10.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal width1 As Integer,
                   ByVal value2 As Object, ByVal width2 As Integer,
                   ByVal value3 As Object, ByVal width3 As Integer,
                   ByVal value4 As Object, ByVal width4 As Integer,
                   ByVal value5 As Object, ByVal width5 As Integer,
                   ByVal value6 As Object, ByVal width6 As Integer,
                   ByVal value7 As Object, ByVal width7 As Integer,
                   ByVal value8 As Object, ByVal width8 As Integer,
                   ByVal value9 As Object, ByVal width9 As Integer,
                   ByVal value10 As Object, ByVal width10 As Integer,
                   ByVal info As PlotData.HeType)
      Dim values(10) As Object
      values(1) = value1
      values(2) = value2
      values(3) = value3
      values(4) = value4
      values(5) = value5
      values(6) = value6
      values(7) = value7
      values(8) = value8
      values(9) = value9
      values(10) = value10
      Dim widths(10) As Integer
      widths(1) = width1
      widths(2) = width2
      widths(3) = width3
      widths(4) = width4
      widths(5) = width5
      widths(6) = width6
      widths(7) = width7
      widths(8) = width8
      widths(9) = width9
      widths(10) = width10
      WriteStyledRow(values, widths, info)
   End Sub

   ''' <summary>
   ''' The value/decimals forms of WriteCell and WriteRecord: WriteCell packs its pairs into 1-based
   ''' arrays, leaving index 0 empty, and hands them to WriteStyledRow, as the nine- and ten-pair
   ''' forms do; WriteRecord writes the same row through WriteCell.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal info As PlotData.HeType)
      Dim values(1) As Object
      Dim decimals(1) As Integer
      values(1) = value1 : decimals(1) = decimals1
      ' Even a one-cell row passes arrays of upper bound 1, so WriteStyledRow sees the same
      ' 1-based layout as wider rows. WriteFieldValues uses this form for an over-long first value
      ' written alone.
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' WrapText writes every label/text row through this form with 0 for both Integers, and
   ''' WriteFieldValues uses it for count 2.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal info As PlotData.HeType)
      Dim values(2) As Object
      Dim decimals(2) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' Three pairs; WriteFieldValues reaches it for count 3, including the split case that begins
   ''' with an empty first cell.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal info As PlotData.HeType)
      Dim values(3) As Object
      Dim decimals(3) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      values(3) = value3 : decimals(3) = decimals3
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' Four pairs, packed into arrays bounded at 4 before WriteStyledRow.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal info As PlotData.HeType)
      Dim values(4) As Object
      Dim decimals(4) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      values(3) = value3 : decimals(3) = decimals3
      values(4) = value4 : decimals(4) = decimals4
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' Five pairs; the one-statement-per-pair layout keeps each value next to its Integer at the
   ''' same index.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal info As PlotData.HeType)
      Dim values(5) As Object
      Dim decimals(5) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      values(3) = value3 : decimals(3) = decimals3
      values(4) = value4 : decimals(4) = decimals4
      values(5) = value5 : decimals(5) = decimals5
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' Six pairs. With Integer arguments this form is chosen over the six-pair Cell3 WriteCell,
   ''' because the Integer matches exactly, so the row goes to WriteStyledRow and not
   ''' WriteFormattedRow.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal value6 As Object, ByVal decimals6 As Integer, ByVal info As PlotData.HeType)
      Dim values(6) As Object
      Dim decimals(6) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      values(3) = value3 : decimals(3) = decimals3
      values(4) = value4 : decimals(4) = decimals4
      values(5) = value5 : decimals(5) = decimals5
      values(6) = value6 : decimals(6) = decimals6
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' Seven pairs, packed into arrays bounded at 7; WriteFieldValues reaches it for count 7.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal value6 As Object, ByVal decimals6 As Integer, ByVal value7 As Object, ByVal decimals7 As Integer, ByVal info As PlotData.HeType)
      Dim values(7) As Object
      Dim decimals(7) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      values(3) = value3 : decimals(3) = decimals3
      values(4) = value4 : decimals(4) = decimals4
      values(5) = value5 : decimals(5) = decimals5
      values(6) = value6 : decimals(6) = decimals6
      values(7) = value7 : decimals(7) = decimals7
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' Eight pairs, the widest WriteCell value/Integer form. A ninth value has to go through the
   ''' nine-pair WriteRecord, as WriteFieldValues does.
   ''' </summary>
   Sub WriteCell(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal value6 As Object, ByVal decimals6 As Integer, ByVal value7 As Object, ByVal decimals7 As Integer, ByVal value8 As Object, ByVal decimals8 As Integer, ByVal info As PlotData.HeType)
      Dim values(8) As Object
      Dim decimals(8) As Integer
      values(1) = value1 : decimals(1) = decimals1
      values(2) = value2 : decimals(2) = decimals2
      values(3) = value3 : decimals(3) = decimals3
      values(4) = value4 : decimals(4) = decimals4
      values(5) = value5 : decimals(5) = decimals5
      values(6) = value6 : decimals(6) = decimals6
      values(7) = value7 : decimals(7) = decimals7
      values(8) = value8 : decimals(8) = decimals8
      WriteStyledRow(values, decimals, info)
   End Sub

   ''' <summary>
   ''' One pair forwarded unchanged, so the row is the same as the one-pair WriteCell writes.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, info)
   End Sub

   ''' <summary>
   ''' Two pairs forwarded in the same order; index n of the row still holds the nth pair.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, value2, decimals2, info)
   End Sub

   ''' <summary>
   ''' Three pairs forwarded to the three-pair WriteCell.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, value2, decimals2, value3, decimals3, info)
   End Sub

   ''' <summary>
   ''' Four pairs forwarded to the four-pair WriteCell, which ends in WriteStyledRow.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, value2, decimals2, value3, decimals3, value4, decimals4, info)
   End Sub

   ''' <summary>
   ''' Six pairs forwarded to the six-pair value/Integer WriteCell. The Integer parameters keep the
   ''' call from binding to the six-pair Cell3 WriteCell, which would route to WriteFormattedRow
   ''' instead.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal value6 As Object, ByVal decimals6 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, value2, decimals2, value3, decimals3, value4, decimals4, value5, decimals5, value6, decimals6, info)
   End Sub

   ''' <summary>
   ''' Seven pairs forwarded in argument order to the seven-pair WriteCell.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal value6 As Object, ByVal decimals6 As Integer, ByVal value7 As Object, ByVal decimals7 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, value2, decimals2, value3, decimals3, value4, decimals4, value5, decimals5, value6, decimals6, value7, decimals7, info)
   End Sub

   ''' <summary>
   ''' Eight pairs forwarded to the widest WriteCell value/Integer form. The nine- and ten-pair
   ''' WriteRecord forms above build their arrays directly.
   ''' </summary>
   Sub WriteRecord(ByVal value1 As Object, ByVal decimals1 As Integer, ByVal value2 As Object, ByVal decimals2 As Integer, ByVal value3 As Object, ByVal decimals3 As Integer, ByVal value4 As Object, ByVal decimals4 As Integer, ByVal value5 As Object, ByVal decimals5 As Integer, ByVal value6 As Object, ByVal decimals6 As Integer, ByVal value7 As Object, ByVal decimals7 As Integer, ByVal value8 As Object, ByVal decimals8 As Integer, ByVal info As PlotData.HeType)
      WriteCell(value1, decimals1, value2, decimals2, value3, decimals3, value4, decimals4, value5, decimals5, value6, decimals6, value7, decimals7, value8, decimals8, info)
   End Sub

End Module
End Namespace
