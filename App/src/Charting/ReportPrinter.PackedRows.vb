' Turns one report row, passed as a long list of positional arguments, into parallel arrays and
' hands them to one of four row writers of ReportPrinter: WriteFormattedRow, WriteStyledRow,
' WriteRowsWithColors or WriteRowsWithBoldFlags. Each method copies the nth value and its nth
' per-column setting into slot n of arrays declared with an upper bound equal to the column count.
' Slot 0 is never assigned and stays at its type default. No state is kept between calls, since
' every call builds fresh arrays, and rowType reaches the writer unchanged. The WriteRecord
' overloads cover 12, 13 and 14 columns; the compiler picks one by argument count and by whether
' the per-column arguments are Cell3 or Integer.
Imports System.Drawing.Printing


Namespace Charting
Partial Module ReportPrinter

    ''' <summary>
    ''' Packs eleven value and Cell3 pairs for WriteFormattedRow. For example, value3 = "x" with
    ''' cell3 = c ends up as values(3) = "x" and cells(3) = c, so a column's value and its Cell3
    ''' share one index.
    ''' </summary>
    Public Sub PackCells(ByVal value1 As Object, ByVal cell1 As PlotData.Cell3, ByVal value2 As Object, ByVal cell2 As PlotData.Cell3, ByVal value3 As Object, ByVal cell3 As PlotData.Cell3, ByVal value4 As Object, ByVal cell4 As PlotData.Cell3, ByVal value5 As Object, ByVal cell5 As PlotData.Cell3, ByVal value6 As Object, ByVal cell6 As PlotData.Cell3, ByVal value7 As Object, ByVal cell7 As PlotData.Cell3, ByVal value8 As Object, ByVal cell8 As PlotData.Cell3, ByVal value9 As Object, ByVal cell9 As PlotData.Cell3, ByVal value10 As Object, ByVal cell10 As PlotData.Cell3, ByVal value11 As Object, ByVal cell11 As PlotData.Cell3, ByVal rowType As PlotData.HeType)
        ' Declaring values(11) gives twelve elements, 0 through 11, and only 1 through 11 are
        ' filled, so values(0) stays Nothing and UBound(values) equals the column count of 11.
        Dim values(11) As Object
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
        values(11) = value11
        ' Sized to match values so that both arrays passed to WriteFormattedRow have the same
        ' upper bound; cells(0) is left at the Cell3 default.
        Dim cells(11) As PlotData.Cell3

        cells(1) = cell1
        cells(2) = cell2
        cells(3) = cell3
        cells(4) = cell4
        cells(5) = cell5
        cells(6) = cell6
        cells(7) = cell7
        cells(8) = cell8
        cells(9) = cell9
        cells(10) = cell10
        cells(11) = cell11
        ' Both arrays are handed over as they are, with the values still boxed as Object, and this
        ' sub returns only after WriteFormattedRow returns.
        WriteFormattedRow(values, cells, rowType)
    End Sub
    ''' <summary>
    ''' Same eleven-column packing as PackCells, but with an Integer per column instead of a Cell3,
    ''' and the result goes to WriteStyledRow; Integer arguments select this path without any
    ''' conversion to Cell3.
    ''' </summary>
    Public Sub PackIndices(ByVal value1 As Object, ByVal index1 As Integer, ByVal value2 As Object, ByVal index2 As Integer, ByVal value3 As Object, ByVal index3 As Integer, ByVal value4 As Object, ByVal index4 As Integer, ByVal value5 As Object, ByVal index5 As Integer, ByVal value6 As Object, ByVal index6 As Integer, ByVal value7 As Object, ByVal index7 As Integer, ByVal value8 As Object, ByVal index8 As Integer, ByVal value9 As Object, ByVal index9 As Integer, ByVal value10 As Object, ByVal index10 As Integer, ByVal value11 As Object, ByVal index11 As Integer, ByVal rowType As PlotData.HeType)
        Dim values(11) As Object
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
        values(11) = value11
        ' indices(0) is never assigned and so stays 0, which differs from any index a caller
        ' passes only if callers avoid 0.
        Dim indices(11) As Integer

        indices(1) = index1
        indices(2) = index2
        indices(3) = index3
        indices(4) = index4
        indices(5) = index5
        indices(6) = index6
        indices(7) = index7
        indices(8) = index8
        indices(9) = index9
        indices(10) = index10
        indices(11) = index11
        ' values and indices line up by position, so indices(n) belongs to values(n) for n from 1
        ' to 11.
        WriteStyledRow(values, indices, rowType)
    End Sub


    ''' <summary>
    ''' Eleven columns, each given as a triple of value, Integer index and Color, split into three
    ''' parallel arrays for WriteRowsWithColors. The triples are read in argument order, so swapping
    ''' two colour arguments swaps the colours of those two columns only.
    ''' </summary>
    Public Sub PackColors(ByVal value1 As Object, ByVal index1 As Integer, ByVal color1 As Drawing.Color, ByVal value2 As Object, ByVal index2 As Integer, ByVal color2 As Drawing.Color, ByVal value3 As Object, ByVal index3 As Integer, ByVal color3 As Drawing.Color, ByVal value4 As Object, ByVal index4 As Integer, ByVal color4 As Drawing.Color, ByVal value5 As Object, ByVal index5 As Integer, ByVal color5 As Drawing.Color, ByVal value6 As Object, ByVal index6 As Integer, ByVal color6 As Drawing.Color, ByVal value7 As Object, ByVal index7 As Integer, ByVal color7 As Drawing.Color, ByVal value8 As Object, ByVal index8 As Integer, ByVal color8 As Drawing.Color, ByVal value9 As Object, ByVal index9 As Integer, ByVal color9 As Drawing.Color, ByVal value10 As Object, ByVal index10 As Integer, ByVal color10 As Drawing.Color, ByVal value11 As Object, ByVal index11 As Integer, ByVal color11 As Drawing.Color, ByVal rowType As PlotData.HeType)
        Dim values(11) As Object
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
        values(11) = value11
        ' Both arrays are declared on one line with bound 11, like values; colors(0) stays
        ' Color.Empty because Color is a structure whose default is the empty colour, and
        ' indices(0) stays 0.
        Dim colors(11) As Drawing.Color, indices(11) As Integer

        indices(1) = index1
        indices(2) = index2
        indices(3) = index3
        indices(4) = index4
        indices(5) = index5
        indices(6) = index6
        indices(7) = index7
        indices(8) = index8
        indices(9) = index9
        indices(10) = index10
        indices(11) = index11

        colors(1) = color1
        colors(2) = color2
        colors(3) = color3
        colors(4) = color4
        colors(5) = color5
        colors(6) = color6
        colors(7) = color7
        colors(8) = color8
        colors(9) = color9
        colors(10) = color10
        colors(11) = color11
        ' Each of the three arrays has an upper bound of 11, which keeps slot n of every array
        ' describing the same column.
        WriteRowsWithColors(values, indices, colors, rowType)
    End Sub

    ''' <summary>
    ''' Unlike the other Pack methods this takes ten columns rather than eleven, each as a value, an
    ''' Integer index and an Integer bold setting. A row of eleven columns cannot go through here;
    ''' one of the other methods has to be used instead.
    ''' </summary>
    Public Sub PackIndexPairs(ByVal value1 As Object, ByVal index1 As Integer, ByVal bold1 As Integer, ByVal value2 As Object, ByVal index2 As Integer, ByVal bold2 As Integer, ByVal value3 As Object, ByVal index3 As Integer, ByVal bold3 As Integer, ByVal value4 As Object, ByVal index4 As Integer, ByVal bold4 As Integer, ByVal value5 As Object, ByVal index5 As Integer, ByVal bold5 As Integer, ByVal value6 As Object, ByVal index6 As Integer, ByVal bold6 As Integer, ByVal value7 As Object, ByVal index7 As Integer, ByVal bold7 As Integer, ByVal value8 As Object, ByVal index8 As Integer, ByVal bold8 As Integer, ByVal value9 As Object, ByVal index9 As Integer, ByVal bold9 As Integer, ByVal value10 As Object, ByVal index10 As Integer, ByVal bold10 As Integer, ByVal rowType As PlotData.HeType)
        ' The bound of 10 follows the ten-column signature, so slot 0 stays Nothing and
        ' UBound(values) is 10.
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
        ' bolds is an Integer array rather than Boolean, so each bold argument reaches
        ' WriteRowsWithBoldFlags unchanged, whatever integer the caller passed.
        Dim bolds(10) As Integer, indices(10) As Integer

        indices(1) = index1
        indices(2) = index2
        indices(3) = index3
        indices(4) = index4
        indices(5) = index5
        indices(6) = index6
        indices(7) = index7
        indices(8) = index8
        indices(9) = index9
        indices(10) = index10

        bolds(1) = bold1
        bolds(2) = bold2
        bolds(3) = bold3
        bolds(4) = bold4
        bolds(5) = bold5
        bolds(6) = bold6
        bolds(7) = bold7
        bolds(8) = bold8
        bolds(9) = bold9
        bolds(10) = bold10
        ' All three arrays share the upper bound of 10 and are passed together with rowType.
        WriteRowsWithBoldFlags(values, indices, bolds, rowType)
    End Sub

    ''' <summary>
    ''' First of six WriteRecord overloads, covering 12, 13 and 14 columns in both Cell3 and Integer
    ''' forms. This one takes twelve value and Cell3 pairs and, like PackCells, forwards to
    ''' WriteFormattedRow, only with one more column.
    ''' </summary>
    Public Sub WriteRecord(ByVal value1 As Object, ByVal cell1 As PlotData.Cell3, ByVal value2 As Object, ByVal cell2 As PlotData.Cell3, ByVal value3 As Object, ByVal cell3 As PlotData.Cell3, ByVal value4 As Object, ByVal cell4 As PlotData.Cell3, ByVal value5 As Object, ByVal cell5 As PlotData.Cell3, ByVal value6 As Object, ByVal cell6 As PlotData.Cell3, ByVal value7 As Object, ByVal cell7 As PlotData.Cell3, ByVal value8 As Object, ByVal cell8 As PlotData.Cell3, ByVal value9 As Object, ByVal cell9 As PlotData.Cell3, ByVal value10 As Object, ByVal cell10 As PlotData.Cell3, ByVal value11 As Object, ByVal cell11 As PlotData.Cell3, ByVal value12 As Object, ByVal cell12 As PlotData.Cell3, ByVal rowType As PlotData.HeType)
        Dim values(12) As Object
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
        values(11) = value11
        values(12) = value12
        ' With a bound of 12, WriteFormattedRow receives arrays of thirteen elements here, against
        ' twelve from PackCells, so it gets different lengths depending on the caller.
        Dim cells(12) As PlotData.Cell3

        cells(1) = cell1
        cells(2) = cell2
        cells(3) = cell3
        cells(4) = cell4
        cells(5) = cell5
        cells(6) = cell6
        cells(7) = cell7
        cells(8) = cell8
        cells(9) = cell9
        cells(10) = cell10
        cells(11) = cell11
        cells(12) = cell12
        ' Identical forwarding to the eleven-column path; only the array length differs.
        WriteFormattedRow(values, cells, rowType)
    End Sub
    ''' <summary>
    ''' Twelve-column Integer form; a call with twelve value and Integer pairs binds here instead of
    ''' to the Cell3 overload above, because Visual Basic overload resolution matches the parameter
    ''' types.
    ''' </summary>
    Public Sub WriteRecord(ByVal value1 As Object, ByVal index1 As Integer, ByVal value2 As Object, ByVal index2 As Integer, ByVal value3 As Object, ByVal index3 As Integer, ByVal value4 As Object, ByVal index4 As Integer, ByVal value5 As Object, ByVal index5 As Integer, ByVal value6 As Object, ByVal index6 As Integer, ByVal value7 As Object, ByVal index7 As Integer, ByVal value8 As Object, ByVal index8 As Integer, ByVal value9 As Object, ByVal index9 As Integer, ByVal value10 As Object, ByVal index10 As Integer, ByVal value11 As Object, ByVal index11 As Integer, ByVal value12 As Object, ByVal index12 As Integer, ByVal rowType As PlotData.HeType)
        Dim values(12) As Object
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
        values(11) = value11
        values(12) = value12
        Dim indices(12) As Integer

        indices(1) = index1
        indices(2) = index2
        indices(3) = index3
        indices(4) = index4
        indices(5) = index5
        indices(6) = index6
        indices(7) = index7
        indices(8) = index8
        indices(9) = index9
        indices(10) = index10
        indices(11) = index11
        indices(12) = index12
        ' Forwards to WriteStyledRow just as PackIndices does, with arrays whose upper bound is
        ' 12.
        WriteStyledRow(values, indices, rowType)
    End Sub

    ''' <summary>
    ''' Thirteen value and Cell3 pairs; arrays with bound 13 keep the 1-based column numbering used
    ''' by every method here.
    ''' </summary>
    Public Sub WriteRecord(ByVal value1 As Object, ByVal cell1 As PlotData.Cell3, ByVal value2 As Object, ByVal cell2 As PlotData.Cell3, ByVal value3 As Object, ByVal cell3 As PlotData.Cell3, ByVal value4 As Object, ByVal cell4 As PlotData.Cell3, ByVal value5 As Object, ByVal cell5 As PlotData.Cell3, ByVal value6 As Object, ByVal cell6 As PlotData.Cell3, ByVal value7 As Object, ByVal cell7 As PlotData.Cell3, ByVal value8 As Object, ByVal cell8 As PlotData.Cell3, ByVal value9 As Object, ByVal cell9 As PlotData.Cell3, ByVal value10 As Object, ByVal cell10 As PlotData.Cell3, ByVal value11 As Object, ByVal cell11 As PlotData.Cell3, ByVal value12 As Object, ByVal cell12 As PlotData.Cell3, ByVal value13 As Object, ByVal cell13 As PlotData.Cell3, ByVal rowType As PlotData.HeType)
        Dim values(13) As Object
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
        values(11) = value11
        values(12) = value12
        values(13) = value13
        Dim cells(13) As PlotData.Cell3

        cells(1) = cell1
        cells(2) = cell2
        cells(3) = cell3
        cells(4) = cell4
        cells(5) = cell5
        cells(6) = cell6
        cells(7) = cell7
        cells(8) = cell8
        cells(9) = cell9
        cells(10) = cell10
        cells(11) = cell11
        cells(12) = cell12
        cells(13) = cell13
        ' values(13) and cells(13) hold the last column, and slot 0 of both is left at its
        ' default.
        WriteFormattedRow(values, cells, rowType)
    End Sub
    ''' <summary>
    ''' Thirteen-column Integer form for WriteStyledRow; adding a column means adding both a
    ''' parameter pair and the two assignments, with the array bound raised to match.
    ''' </summary>
    Public Sub WriteRecord(ByVal value1 As Object, ByVal index1 As Integer, ByVal value2 As Object, ByVal index2 As Integer, ByVal value3 As Object, ByVal index3 As Integer, ByVal value4 As Object, ByVal index4 As Integer, ByVal value5 As Object, ByVal index5 As Integer, ByVal value6 As Object, ByVal index6 As Integer, ByVal value7 As Object, ByVal index7 As Integer, ByVal value8 As Object, ByVal index8 As Integer, ByVal value9 As Object, ByVal index9 As Integer, ByVal value10 As Object, ByVal index10 As Integer, ByVal value11 As Object, ByVal index11 As Integer, ByVal value12 As Object, ByVal index12 As Integer, ByVal value13 As Object, ByVal index13 As Integer, ByVal rowType As PlotData.HeType)
        Dim values(13) As Object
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
        values(11) = value11
        values(12) = value12
        values(13) = value13
        Dim indices(13) As Integer

        indices(1) = index1
        indices(2) = index2
        indices(3) = index3
        indices(4) = index4
        indices(5) = index5
        indices(6) = index6
        indices(7) = index7
        indices(8) = index8
        indices(9) = index9
        indices(10) = index10
        indices(11) = index11
        indices(12) = index12
        indices(13) = index13
        WriteStyledRow(values, indices, rowType)
    End Sub
    ''' <summary>
    ''' Fourteen value and Cell3 pairs, the widest row these helpers accept; a row with more columns
    ''' has no overload here.
    ''' </summary>
    Public Sub WriteRecord(ByVal value1 As Object, ByVal cell1 As PlotData.Cell3, ByVal value2 As Object, ByVal cell2 As PlotData.Cell3, ByVal value3 As Object, ByVal cell3 As PlotData.Cell3, ByVal value4 As Object, ByVal cell4 As PlotData.Cell3, ByVal value5 As Object, ByVal cell5 As PlotData.Cell3, ByVal value6 As Object, ByVal cell6 As PlotData.Cell3, ByVal value7 As Object, ByVal cell7 As PlotData.Cell3, ByVal value8 As Object, ByVal cell8 As PlotData.Cell3, ByVal value9 As Object, ByVal cell9 As PlotData.Cell3, ByVal value10 As Object, ByVal cell10 As PlotData.Cell3, ByVal value11 As Object, ByVal cell11 As PlotData.Cell3, ByVal value12 As Object, ByVal cell12 As PlotData.Cell3, ByVal value13 As Object, ByVal cell13 As PlotData.Cell3, ByVal value14 As Object, ByVal cell14 As PlotData.Cell3, ByVal rowType As PlotData.HeType)
        Dim values(14) As Object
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
        values(11) = value11
        values(12) = value12
        values(13) = value13
        values(14) = value14
        Dim cells(14) As PlotData.Cell3

        cells(1) = cell1
        cells(2) = cell2
        cells(3) = cell3
        cells(4) = cell4
        cells(5) = cell5
        cells(6) = cell6
        cells(7) = cell7
        cells(8) = cell8
        cells(9) = cell9
        cells(10) = cell10
        cells(11) = cell11
        cells(12) = cell12
        cells(13) = cell13
        cells(14) = cell14
        WriteFormattedRow(values, cells, rowType)
    End Sub
    ''' <summary>
    ''' Fourteen-column Integer form, the widest overload for WriteStyledRow.
    ''' </summary>
    Public Sub WriteRecord(ByVal value1 As Object, ByVal index1 As Integer, ByVal value2 As Object, ByVal index2 As Integer, ByVal value3 As Object, ByVal index3 As Integer, ByVal value4 As Object, ByVal index4 As Integer, ByVal value5 As Object, ByVal index5 As Integer, ByVal value6 As Object, ByVal index6 As Integer, ByVal value7 As Object, ByVal index7 As Integer, ByVal value8 As Object, ByVal index8 As Integer, ByVal value9 As Object, ByVal index9 As Integer, ByVal value10 As Object, ByVal index10 As Integer, ByVal value11 As Object, ByVal index11 As Integer, ByVal value12 As Object, ByVal index12 As Integer, ByVal value13 As Object, ByVal index13 As Integer, ByVal value14 As Object, ByVal index14 As Integer, ByVal rowType As PlotData.HeType)
        Dim values(14) As Object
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
        values(11) = value11
        values(12) = value12
        values(13) = value13
        values(14) = value14

        ' Declared after the values are filled, unlike the other overloads, which has no effect
        ' because nothing reads indices before its own assignments below.
        Dim indices(14) As Integer

        indices(1) = index1
        indices(2) = index2
        indices(3) = index3
        indices(4) = index4
        indices(5) = index5
        indices(6) = index6
        indices(7) = index7
        indices(8) = index8
        indices(9) = index9
        indices(10) = index10
        indices(11) = index11
        indices(12) = index12
        indices(13) = index13
        indices(14) = index14
        ' indices(14) pairs with values(14); slot 0 of both stays at its default, as it does in
        ' every other method here.
        WriteStyledRow(values, indices, rowType)
    End Sub
End Module
End Namespace
