' Turns numbers, dates and text into display strings for chart and report output, and fills
' Windows Forms lists with format choices and live samples. Every number path tests the same four
' exact sentinel doubles before any format string is applied, then hands off to VB.Format.
' FormatValue, FormatByStructure and FormatByDataType dispatch on ValueModule.DataKind into
' FormatNumber, FormatDouble or FormatDate. Text helpers split, wrap, join and replace strings,
' draw bar gauges, and convert index lists to and from compact range strings. The module holds no
' state, and every literal text it emits or compares comes from StringTable2.GetText.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Module FormatHelpers

    ''' <summary>
    ''' Returns value untouched when formatText is empty. Otherwise the kind decides: the two
    ''' numeric kinds go through FormatNumber, so sentinel values get their fixed texts, and Date2
    ''' goes through VB.Format after an optional conversion. Any other kind reaches no assignment,
    ''' so the function returns Nothing. Both ByRef parameters are only read.
    ''' </summary>
    Public Function FormatValue(ByRef value As Object, ByRef formatText As String, ByVal kind As ValueModule.DataKind) As Object

        ' Len of a Nothing string is 0, so a Nothing formatText also takes the pass-through branch
        ' at the bottom.
        If Len(formatText) > 0 Then
            Select Case kind
                Case ValueModule.DataKind.Ascending2, ValueModule.DataKind.Text2 'Numeric
                    ' IsNumeric accepts numeric strings as well as numbers. Anything else under a
                    ' numeric kind comes back as it was passed in, without formatting or error.
                    If (IsNumeric(value)) Then
                        Dim numericValue As Double
                        Dim extraPart As Integer
                        ' Only the numeric part from ReadNumberAndStatus is formatted, and extraPart
                        ' is discarded.
                        Call MathHelper.ReadNumberAndStatus(value, numericValue, extraPart)

                        ' numericValue is a Double, so FormatNumber's exact sentinel tests see the
                        ' value ReadNumberAndStatus extracted rather than the raw input.
                        FormatValue = FormatNumber(numericValue, formatText)
                    Else
                        FormatValue = value
                    End If
                Case ValueModule.DataKind.Date2 'Date
                    Dim dateValue As Object
                    dateValue = value
                    ' A value that is already a Date is formatted directly. Anything else is first
                    ' converted by ConvertValueByKind and is formatted only if IsDateText accepts
                    ' the converted result; if it does not, the converted value, not the original,
                    ' is returned.
                    If VB.VarType(dateValue) <> VB.VariantType.Date Then
                        dateValue = SpreadHelpers.ConvertValueByKind(dateValue, ValueModule.DataKind.Date2)
                        If ExportHelpers.IsDateText(dateValue) Then
                            FormatValue = VB.Format(dateValue, formatText)
                        Else
                            FormatValue = dateValue
                        End If
                    Else
                        FormatValue = VB.Format(dateValue, formatText)
                    End If
            End Select
        Else
            FormatValue = value
        End If

    End Function

    ''' <summary>
    ''' The sentinel tests come first and are exact comparisons, so only those four doubles get
    ''' special output: -1.7E+308 becomes an empty string and the other three become fixed table
    ''' texts. After that, two table format texts act as codes for the general pattern, one at
    ''' Single and one at Double precision. Any other non-empty text is used as a VB.Format pattern,
    ''' and an empty one falls back to CStr, so 3.14159 with "0.00" gives "3.14". A DBNull gives "",
    ''' and any other non-numeric value is formatted with an empty pattern.
    ''' </summary>
    Public Function FormatNumber(ByRef value As Object, ByRef formatText As String) As String

        If (IsNumeric(value)) Then
            ' Option Strict Off lets the Object convert to Double here without a cast. The
            ' IsNumeric test above keeps this conversion from failing, and a numeric string such
            ' as "12.5" arrives as 12.5.
            Dim number As Double = value
            If (number = -1.7E+308) Then
                FormatNumber = ""
            ElseIf number = 9.876E+300 Then
                FormatNumber = StringTable2.GetText(513726)
            ElseIf number = -9.876E+300 Then
                FormatNumber = StringTable2.GetText(513745)
            ElseIf number = 9.8888E+300 Then
                FormatNumber = StringTable2.GetText(402438)
            ElseIf formatText > "" Then
                If formatText = StringTable2.GetText(166492) Then
                    ' CSng cuts the value to Single precision, so the general pattern shows about
                    ' seven significant digits instead of the fifteen or so that the Double branch
                    ' below shows.
                    FormatNumber = Format(CSng(number), "")
                ElseIf formatText = StringTable2.GetText(2547) Then
                    FormatNumber = Format(number, "")
                Else
                    FormatNumber = Format(number, formatText)
                End If
            Else
                FormatNumber = CStr(number)
            End If
        ElseIf (IsDBNull(value) = False) Then
            FormatNumber = Format(value, "")
        Else
            FormatNumber = ""
        End If

    End Function

    ''' <summary>
    ''' Uses the same branches and sentinel handling as FormatNumber, plus one rule for a custom
    ''' pattern: when the magnitude of the number is above limit, the pattern is ignored and the
    ''' Single general format is used instead. With limit 1000000, formatText "0.00" and value
    ''' 25000000, the result is Format(CSng(25000000), "") rather than "25000000.00". A value
    ''' exactly equal to limit still uses the pattern.
    ''' </summary>
    Public Function FormatNumberWithLimit(ByVal limit As Double, ByRef value As Object, ByRef formatText As String) As String

        If (IsNumeric(value)) Then
            Dim number As Double = value
            If (number = -1.7E+308) Then
                FormatNumberWithLimit = ""
            ElseIf number = 9.876E+300 Then
                FormatNumberWithLimit = StringTable2.GetText(513726)
            ElseIf number = -9.876E+300 Then
                FormatNumberWithLimit = StringTable2.GetText(513745)
            ElseIf number = 9.8888E+300 Then
                FormatNumberWithLimit = StringTable2.GetText(402438)
            ElseIf formatText > "" Then
                If formatText = StringTable2.GetText(166492) Then
                    FormatNumberWithLimit = Format(CSng(number), "")
                ElseIf formatText = StringTable2.GetText(2547) Then
                    FormatNumberWithLimit = Format(number, "")
                Else
                    ' Math.Abs makes the limit apply to large negative values in the same way as
                    ' to large positive ones.
                    If (Math.Abs(number) > limit) Then
                        FormatNumberWithLimit = Format(CSng(number), "")
                    Else
                        FormatNumberWithLimit = Format(number, formatText)
                    End If
                End If
            Else
                FormatNumberWithLimit = CStr(number)
            End If
        ElseIf (IsDBNull(value) = False) Then
            FormatNumberWithLimit = Format(value, "")
        Else
            FormatNumberWithLimit = ""
        End If

    End Function

    ''' <summary>
    ''' Picks one of two patterns by magnitude. Values with an absolute value below 1 use
    ''' smallFormat and the rest use largeFormat, so 0.25 with smallFormat "0.000" gives "0.250",
    ''' while 12.5 is formatted with largeFormat. The sentinel tests match FormatNumber but run on
    ''' the late-bound Object rather than on a Double. A DBNull value matches no branch, so the
    ''' function returns Nothing.
    ''' </summary>
    Public Function FormatCellValue(ByRef value As Object, ByRef smallFormat As String, ByRef largeFormat As String) As String
        If (IsNumeric(value)) Then
            If (value = -1.7E+308) Then
                FormatCellValue = ""
            ElseIf value = 9.876E+300 Then
                FormatCellValue = StringTable2.GetText(513726)
            ElseIf value = -9.876E+300 Then
                FormatCellValue = StringTable2.GetText(513745)
            ElseIf value = 9.8888E+300 Then
                FormatCellValue = StringTable2.GetText(402438)
            ElseIf CStr(value) > "" Then
                ' Only smallFormat is checked for emptiness and for the two general-pattern codes.
                ' An empty smallFormat therefore gives CStr output even when largeFormat is set,
                ' and a code placed only in largeFormat is passed to Format as a literal pattern.
                If smallFormat > "" Then
                    If smallFormat = StringTable2.GetText(166492) Then
                        FormatCellValue = Format(CSng(value), "")
                    ElseIf smallFormat = StringTable2.GetText(2547) Then
                        FormatCellValue = Format(value, "")
                    Else
                        ' 1.0 and -1.0 themselves fall into the largeFormat branch because the
                        ' test is strictly less than.
                        If (Math.Abs(value) < 1.0) Then
                            FormatCellValue = Format(value, smallFormat)
                        Else
                            FormatCellValue = Format(value, largeFormat)
                        End If
                    End If
                Else
                    FormatCellValue = CStr(value)
                End If
            Else
                FormatCellValue = ""
            End If
        ElseIf Not IsDBNull(value) Then
            FormatCellValue = CStr(value)
        End If
    End Function

    ''' <summary>
    ''' Reads the data kind and both output patterns from numberFormat. result starts as the input
    ''' converted to text, and every path that does not format leaves it that way. A non-numeric
    ''' value under the Double kind jumps straight to the return, a Date-kind value that is neither
    ''' date text nor numeric is passed back as is, and Text2 is left alone. Any exception thrown
    ''' while converting or formatting resets result to the input.
    ''' </summary>
    Public Function FormatByStructure(ByVal value As Object, ByVal numberFormat As ChartStructures.NumberFormatStructure) As String
        Dim result As String
        ' This implicit conversion to String runs before the Try, so a value that cannot become a
        ' string raises to the caller instead of being caught below.
        result = value
        Try
            Select Case numberFormat.VarDataType
                Case ValueModule.DataKind.Ascending2 'Double
                    If IsNumeric(value) Then
                        result = FormatDouble(CDbl(value), numberFormat.OutNumberFormatString)
                    Else
                        ' Leaving the Try block with GoTo is allowed in VB, and result still holds
                        ' the input text when the label is reached.
                        GoTo CTextFormat
                    End If
                Case ValueModule.DataKind.Date2 'DateTime
                    ' Date text is tried before IsNumeric, so a string that IsDateText accepts is
                    ' parsed with CDate even if it would also pass as a number.
                    If ExportHelpers.IsDateText(value) Then
                        result = FormatDate(CDate(value), numberFormat.OutDateFormatString)
                    ElseIf IsNumeric(value) Then
                        ' FromOADate reads the whole part as a day count and the fraction as a
                        ' time of day, so a fraction of 0.5 adds twelve hours to the date.
                        result = FormatDate(DateTime.FromOADate(CDbl(value)), numberFormat.OutDateFormatString)
                    Else
                        ' Do Nothing and pass back the value as it came in, so TIME ONLY columns are not affected
                    End If
                Case ValueModule.DataKind.Text2 'String
                    ' Already the String Tagged Value
            End Select
        Catch ex As Exception
            result = value
        End Try
CTextFormat:
        Return result
    End Function

    ''' <summary>
    ''' Follows the same steps as FormatByStructure, but the kind and a single pattern are passed in
    ''' directly, and that one pattern serves both the number branch and the date branch.
    ''' </summary>
    Public Function FormatByDataType(ByVal value As Object, ByVal kind As ValueModule.DataKind, ByVal formatText As String) As String
        Dim result As String
        result = value
        Try
            Select Case kind
                Case ValueModule.DataKind.Ascending2 'Double
                    If IsNumeric(value) Then
                        result = FormatDouble(CDbl(value), formatText)
                    Else
                        GoTo CTextFormat
                    End If
                Case ValueModule.DataKind.Date2 'DateTime
                    If ExportHelpers.IsDateText(value) Then
                        result = FormatDate(CDate(value), formatText)
                    ElseIf IsNumeric(value) Then
                        result = FormatDate(DateTime.FromOADate(CDbl(value)), formatText)
                    Else
                    End If
                Case ValueModule.DataKind.Text2 'String
                    ' Already the String Tag Value
            End Select
        Catch ex As Exception
            result = value
        End Try
CTextFormat:
        Return result
    End Function

    ''' <summary>
    ''' Builds a fixed-decimals pattern for variables(index) and returns it through formatText;
    ''' index is only read. The count comes from Decimals(0), or from DefaultDecimals(0) when
    ''' Decimals(0) is empty text. CInt rounds half to even, so 2.5 becomes 2. A positive count
    ''' appends that many zeros to a table prefix, so 3 gives the prefix followed by "000". Zero
    ''' uses a second table text. A negative count yields an empty pattern, which FormatNumber turns
    ''' into plain CStr output.
    ''' </summary>
    Public Sub PadWithZeros(ByRef index As Integer, ByRef variables() As PlotData.VariableInfo, ByRef formatText As String)
        Dim decimals As Integer
        If CStr(variables(index).Decimals(0)) = "" Then
            decimals = CInt(MathHelper.ReadDouble(variables(index).DefaultDecimals(0)))
        Else
            decimals = CInt(MathHelper.ReadDouble(variables(index).Decimals(0)))
        End If
        If (decimals > 0) Then
            formatText = StringTable2.GetText(513764) & New String("0"c, decimals)
        ElseIf (decimals = 0) Then
            formatText = StringTable2.GetText(5584)
        Else
            formatText = ""
        End If

    End Sub

    ''' <summary>
    ''' Writes result and text, and the tests run in a fixed order. A sentinel change always wins.
    ''' Mode 0 returns change untouched before baseValue is looked at. A sentinel baseValue passes
    ''' the sentinel on, and a zero baseValue returns change instead of dividing. Otherwise the
    ''' percent is change * 100 / baseValue, so baseValue 80 and change 20 give 25. Any non-zero
    ''' mode computes the percent, but only mode 1 formats it with the percent decimals and appends
    ''' a suffix text; every other mode uses the value decimals.
    ''' </summary>
    Public Sub ComputePercentChange(ByRef baseValue As Double, ByRef change As Double, ByRef mode As Integer, ByRef valueDecimals As Integer, ByRef percentDecimals As Integer, ByRef result As Double, ByRef text As Object)
        If change = -1.7E+308 Then
            result = -1.7E+308
        ElseIf mode = 0 Then
            result = change 'No calculation unless they ask for a report of the percent change
        ElseIf baseValue = -1.7E+308 Then
            result = -1.7E+308
        ElseIf baseValue = 0 Then
            result = change
        Else
            result = change * 100 / baseValue
        End If
        ' A sentinel result formats as an empty string in FormatNumber, so in mode 1 the text is
        ' then just the suffix.
        If mode = 1 Then
            text = FormatNumber(result, ReportSettings.DecimalFormats(percentDecimals)) & StringTable2.GetText(29083)
        Else
            text = FormatNumber(result, ReportSettings.DecimalFormats(valueDecimals))
        End If
    End Sub

    ''' <summary>A number in a display format string (the same codes VB.Format takes).</summary>
    Public Function FormatDouble(ByVal value As Double, ByVal formatText As String) As String
        Return VB.Format(value, formatText)
    End Function

    ''' <summary>A date in a display format string (the same codes VB.Format takes).</summary>
    Public Function FormatDate(ByVal value As Date, ByVal formatText As String) As String
        Return VB.Format(value, formatText)
    End Function

    ''' <summary>
    ''' Replaces each of nine table texts with table text 5584, one after another on the running
    ''' result. Each step works on the output of the previous one, so a replacement that forms a
    ''' later search text is replaced again, and the order of these lines matters. Replace uses
    ''' binary, case-sensitive comparison by default.
    ''' </summary>
    Public Function StripSymbols(ByVal text As String) As String
        Dim result As String = text
        result = Replace(result, StringTable2.GetText(28068), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(20294), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(20300), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(28071), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(20303), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(28074), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(28077), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(20306), StringTable2.GetText(5584))
        result = Replace(result, StringTable2.GetText(91437), StringTable2.GetText(5584))
        Return result
    End Function

    ''' <summary>
    ''' Adds part to the end of text when append is set, or to its front otherwise, with table text
    ''' 50052 between them when useSeparator is set. When part equals table text 152145, both part
    ''' and separator become empty, so text comes back unchanged. The separator is added even when
    ''' text is empty, so the first call on an empty text leaves a separator at its start or end.
    ''' </summary>
    Public Sub JoinWithSeparator(ByVal part As String, ByVal useSeparator As Boolean, ByVal append As Boolean, ByRef text As String)
        Dim separator As String = StringTable2.GetText(50052)
        If part = StringTable2.GetText(152145) Then
            part = ""
            separator = ""
        End If
        If append Then
            If useSeparator Then
                text = text & separator & part
            Else
                text = text & part
            End If
        ElseIf useSeparator Then
            text = part & separator & text
        Else
            text = part & text
        End If
    End Sub

    ''' <summary>
    ''' compareMode is cast to CompareMethod, so 0 means binary and 1 means text comparison. Each
    ''' pass rebuilds result around the match and resumes the search just after the inserted
    ''' replacement, so a replacement that contains find is not matched again. With "aXbX", find "X"
    ''' and replacement "YY", the first match at 2 gives "aYYbX", the search resumes at 4, and the
    ''' next match gives "aYYbYY". An empty find leaves a non-empty source as it is. An empty source
    ''' gives replacement only when find is also empty, and otherwise comes back as source.
    ''' </summary>
    Public Function ReplaceAllOccurrences(ByRef compareMode As Integer, ByRef source As String, ByRef find As String, ByRef replacement As String) As String
        Dim start As Integer, replacementLength As Integer, findLength As Integer, found As Integer
        Dim result As String = source
        If Len(result) > 0 Then
            findLength = Len(find)
            If findLength > 0 Then
                replacementLength = Len(replacement)
                found = InStr(1, result, find, CType(compareMode, CompareMethod))
                If found > 0 Then
                    start = 1
                    ' The second test stops the loop once start passes the last position where a
                    ' whole copy of find could still begin.
                    Do While found > 0 And start <= Len(result) - findLength + 1
                        ' Right takes everything after the match, which is the total length minus
                        ' the characters up to and including the match.
                        result = Left(result, found - 1) & replacement & Right(result, Len(result) - found - findLength + 1)
                        start = found + replacementLength
                        found = InStr(start, result, find, CType(compareMode, CompareMethod))
                    Loop
                End If
            End If
        ElseIf Len(find) = 0 Then
            result = replacement
        End If
        ReplaceAllOccurrences = result
        result = ""
    End Function

    ''' <summary>
    ''' Ignores case by searching an upper-cased copy of source for an upper-cased find, while
    ''' copying characters from the original source, so unmatched text keeps its case. With "abAB",
    ''' find "ab" and replacement "x", both pairs match and the result is "xx". The same source
    ''' instance is returned when find or source is empty or nothing matches. String.IndexOf with a
    ''' string argument compares using the current culture.
    ''' </summary>
    Public Function ReplaceIgnoreCase(ByVal source As String, ByVal find As String, ByVal replacement As String) As String
        Dim buffer() As Char
        Dim length As Integer = 0
        Dim growth As Integer, sourceLength As Integer
        Dim findLength As Integer = Len(find)
        sourceLength = Len(source)
        Dim replacementLength As Integer = Len(replacement)
        If findLength <= 0 Then
            Return source
        End If
        If sourceLength <= 0 Then
            Return source
        End If
        Dim lastEnd As Integer = 0
        Dim found As Integer
        Dim upperSource As String = UCase(source)
        Dim upperFind As String = UCase(find)
        ' growth is the most the output can grow if every findLength-sized slot of source matched.
        ' A 10-character source, a 2-character find and a 5-character replacement give 5 * 3 = 15,
        ' so buffer gets upper bound 25, which is 26 slots. A shorter replacement makes growth
        ' negative, and Math.Max keeps the buffer at source size.
        growth = (sourceLength \ findLength) * (replacementLength - findLength)
        ReDim buffer(sourceLength + Math.Max(0, growth))
        found = upperSource.IndexOf(upperFind, lastEnd)
        Do While found <> -1
            For position As Integer = lastEnd To found - 1
                buffer(length) = source(position)
                length = length + 1
            Next
            For position As Integer = 0 To replacementLength - 1
                buffer(length) = replacement(position)
                length = length + 1
            Next
            lastEnd = found + findLength
            found = upperSource.IndexOf(upperFind, lastEnd)
        Loop
        ' lastEnd moves past zero after any match, since findLength is at least 1, so zero here
        ' means nothing matched.
        If lastEnd = 0 Then
            Return source
        End If
        For position As Integer = lastEnd To sourceLength - 1
            buffer(length) = source(position)
            length = length + 1
        Next
        Return New String(buffer, 0, length)
    End Function

    Public Sub WrapTextLines(ByRef maxLength As Integer, ByRef text As String, ByRef lineCount As Integer, ByRef lines() As String)
        Dim word As Integer, wordCount As Integer
        Dim trimmed As String = Trim(text)
        Dim words() As String = Nothing
        wordCount = LineParser.SplitWords(trimmed, words)
        ReDim lines(wordCount)
        lineCount = 1
        Dim candidate As String
        For word = 1 To wordCount
            ' Only the first word of a line skips the joiner, so lines never start with it.
            If Len(lines(lineCount)) = 0 Then
                lines(lineCount) = words(word)
            Else
                candidate = lines(lineCount) & StringTable2.GetText(50052) & words(word)
                If Len(candidate) > maxLength Then
                    lineCount = lineCount + 1
                    lines(lineCount) = words(word)
                Else
                    lines(lineCount) = candidate
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same greedy wrap as WrapTextLines, but every line after the first starts with table text
    ''' 271949 before its first word. That prefix counts toward maxLength when later words are
    ''' tested for the same line, so a continued line can hold fewer words.
    ''' </summary>
    Public Sub WrapTextLinesWithContinuation(ByRef maxLength As Integer, ByRef text As String, ByRef lineCount As Integer, ByRef lines() As String)
        Dim word As Integer, wordCount As Integer
        Dim trimmed As String = Trim(text)
        Dim words() As String = Nothing
        wordCount = LineParser.SplitWords(trimmed, words)
        ReDim lines(wordCount)
        lineCount = 1
        Dim candidate As String
        For word = 1 To wordCount
            If Len(lines(lineCount)) = 0 Then
                lines(lineCount) = words(word)
            Else
                candidate = lines(lineCount) & StringTable2.GetText(50052) & words(word)
                If Len(candidate) > maxLength Then
                    lineCount = lineCount + 1
                    lines(lineCount) = StringTable2.GetText(271949) & words(word)
                Else
                    lines(lineCount) = candidate
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits text in two; read the output names as they stand. With no delimiter, or an empty one,
    ''' text of up to 12 characters goes whole into secondPart with firstPart empty, and longer text
    ''' is cut at its middle with the left half in secondPart. With a delimiter and exactly two
    ''' pieces, firstPart is piece 1 and secondPart is the delimiter plus piece 2. With more pieces,
    ''' the leading ones go to firstPart and the rest to secondPart, each piece preceded by the
    ''' delimiter.
    ''' </summary>
    Public Sub SplitAroundDelimiter(ByRef delimiter As String, ByRef text As String, ByRef secondPart As String, ByRef firstPart As String)
        Dim pieces() As String = Nothing
        Dim piece As Integer, rest As Integer, pieceCount As Integer, half As Integer
        ' InStr returns 1 for an empty search string, so the explicit delimiter = "" test is what
        ' routes an empty delimiter into this branch.
        If InStr(text, delimiter) = 0 Or delimiter = "" Then
            If Len(text) <= 12 Then
                firstPart = ""
                secondPart = text
            Else
                ' CInt rounds half to even, so a 13-character text gives CInt(6.5) = 6; secondPart
                ' then gets 6 characters and firstPart 7.
                half = CInt(Len(text) / 2)
                secondPart = Left(text, half)
                firstPart = Right(text, Len(text) - half)
            End If
        Else
            pieceCount = LineParser.GetColumnCount(text, delimiter, pieces)
            If pieceCount = 2 Then
                firstPart = pieces(1)
                secondPart = delimiter & pieces(2)
            Else
                half = CInt(Len(text) / 2)
                If half = 0 Then
                    half = 1
                End If
                piece = 0
                secondPart = ""
                firstPart = ""
                ' Pieces go into firstPart until it reaches half the text length or only one piece
                ' remains, which leaves at least the last piece for secondPart. With "a,b,c,d",
                ' delimiter "," and four pieces from GetColumnCount, half is CInt(3.5) = 4.
                ' firstPart grows to ",a", then to ",a,b", and stops, leaving ",c,d" for
                ' secondPart.
                Do
                    piece = piece + 1
                    firstPart = firstPart & delimiter & pieces(piece)
                Loop Until Len(firstPart) >= half Or piece = pieceCount - 1
                For rest = piece + 1 To pieceCount
                    secondPart = secondPart & delimiter & pieces(rest)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets before to the text ahead of the first match of find and after to the text following it;
    ''' the match itself is dropped. "key=value" with "=" gives "key" and "value". An empty find or
    ''' text, or no match, puts all of text in after and leaves before empty. The output is built
    ''' one character at a time over the whole text.
    ''' </summary>
    Public Sub SplitAtFirstMatch(ByRef text As String, ByRef find As String, ByRef before As String, ByRef after As String)
        If Len(find) = 0 Or Len(text) = 0 Then
            after = text
            before = ""
            Exit Sub
        End If
        Dim found As Integer = InStr(text, find)
        If InStr(text, find) = 0 Then
            after = text
            before = ""
            Exit Sub
        End If
        after = ""
        before = ""
        Dim position As Integer, findLength As Integer
        Dim textLength As Integer = Len(text)
        findLength = Len(find)
        For position = 1 To textLength
            If position < found Then
                before = before & Mid(text, position, 1)
            ElseIf position > found + findLength - 1 Then
                after = after & Mid(text, position, 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits text at table text 50052 into two halves. With no such text, firstHalf is empty and
    ''' secondHalf gets the original untrimmed value. With exactly two words, they go to firstHalf
    ''' and secondHalf in order. With more words, leading words fill firstHalf until it reaches half
    ''' the trimmed length or only one word is left, and the rest go to secondHalf.
    ''' </summary>
    Public Sub SplitTextIntoHalves(ByRef text As Object, ByRef secondHalf As Object, ByRef firstHalf As Object)
        Dim words() As String = Nothing
        Dim word As Integer, rest As Integer, textLength As Integer, wordCount As Integer, half As Integer
        Dim secondText As String, firstText As String
        Dim trimmed As String = Trim(CStr(text))
        If InStr(trimmed, StringTable2.GetText(50052)) = 0 Then
            firstHalf = ""
            secondHalf = text
        Else
            textLength = Len(trimmed)
            wordCount = LineParser.GetColumnCount(trimmed, StringTable2.GetText(50052), words)
            If wordCount = 2 Then
                firstHalf = words(1)
                secondHalf = words(2)
            Else
                half = CInt(textLength / 2)
                If half = 0 Then
                    half = 1
                End If
                word = 0
                secondText = ""
                firstText = ""
                Do
                    word = word + 1
                    ' Each word is joined with table text 50052 and the whole is trimmed. Trim
                    ' strips only spaces, so the leading joiner disappears only when that text is
                    ' made of spaces.
                    firstText = Trim(firstText & StringTable2.GetText(50052) & words(word))
                Loop Until Len(firstText) >= half Or word = wordCount - 1
                For rest = word + 1 To wordCount
                    secondText = Trim(secondText & StringTable2.GetText(50052) & words(rest))
                Next
                secondHalf = secondText
                firstHalf = firstText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Numeric values, including numeric strings, come back as passed in, with their original type.
    ''' Mode 1 upper-cases the first character and lower-cases the rest, so "hELLO" becomes "Hello"
    ''' and "x" becomes "X". Any other mode returns the text unchanged as a String, and an empty
    ''' text gives "".
    ''' </summary>
    Public Function CapitalizeFirstLetter(ByRef mode As Integer, ByRef value As Object) As Object
        Dim restText As String, firstLetter As String
        Dim textLength As Integer
        Dim text As String
        If IsNumeric(value) Then
            CapitalizeFirstLetter = value
        Else
            text = CStr(value)
            textLength = Len(text)
            Select Case textLength
                Case 0
                    CapitalizeFirstLetter = ""
                Case 1
                    If mode = 1 Then
                        CapitalizeFirstLetter = UCase(text)
                    Else
                        CapitalizeFirstLetter = text
                    End If
                Case Else
                    If mode = 1 Then
                        firstLetter = UCase(Left(text, 1))
                        restText = LCase(Right(text, textLength - 1))
                        CapitalizeFirstLetter = firstLetter & restText
                        restText = ""
                        firstLetter = ""
                    Else
                        CapitalizeFirstLetter = text
                    End If
            End Select
        End If
    End Function

    ''' <summary>
    ''' Draws a width-character bar of "|" marks followed by "." padding to show where value lies in
    ''' range. A value at or below Min gives one mark, and a value at or above Max gives width
    ''' marks. Between them the count is Int((value - Min) / (Range / width)), kept within 1 to
    ''' width. With Min 0, Max 100, Range 100, width 10 and value 37, the step is 10 and the bar is
    ''' 3 marks then 7 dots. width must be at least 1, because New String throws on a negative
    ''' count.
    ''' </summary>
    Public Function BuildRangeBar(ByRef value As Double, ByRef range As Statistics.MinMaxType, ByRef width As Integer) As String

        Dim spread As Double = range.Range
        ' A zero spread would make the step zero, so this branch draws one mark without dividing.
        ' The second test matches only a value of exactly positive 1.7E+308.
        If (spread = 0) Or (value = Math.Abs(-1.7E+308)) Then
            Dim filled As Integer = 1
            BuildRangeBar = New String("|"c, filled) & New String("."c, width - filled)
        Else
            Dim filled As Integer

            If value <= range.Min Then
                filled = 1
            ElseIf value >= range.Max Then
                filled = width
            Else
                Dim stepSize As Double = range.Range / width
                filled = VB.Int((value - range.Min) / stepSize)
                ' Values just above Min round down to zero marks, and raising the count to 1 makes
                ' every bar show at least one mark.
                If (filled < 1) Then
                    filled = 1
                End If
                If (filled > width) Then
                    filled = width
                End If
            End If

            If (filled = width) Then
                BuildRangeBar = New String("|"c, filled)
            Else
                BuildRangeBar = New String("|"c, filled) & New String("."c, width - filled)
            End If

        End If


    End Function

    ' Returns a string for only ONE abs(numeric) value
    Public Function BuildLevelBar(ByRef value As Double, ByRef maxValue As Double, ByRef width As Integer) As String
        ' Draws the absolute value as a bar on a scale of maxValue over width cells, taking the
        ' characters from the left of table text 513787, so the bar cannot be longer than that
        ' text. Any non-zero value gets at least one character, and anything above maxValue fills
        ' width. With maxValue 100, width 10 and value -37, the step is 10, Int(3.7) gives 3, and
        ' the round-up below makes it 4.
        Dim absValue As Double = Math.Abs(value)
        Dim stepSize As Double = maxValue / width
        Dim filled As Integer
        If (absValue <= 0) Then
            filled = 0
        ElseIf (absValue <= stepSize) Then
            filled = 1
        ElseIf (absValue > maxValue) Then
            filled = width
        Else
            filled = VB.Int(absValue / stepSize)
        End If
        ' Int truncates, so this rounds any part of a step up: 37 with step 10 becomes 4, while an
        ' exact multiple such as 30 stays at 3.
        If (filled * stepSize < absValue) Then
            filled = filled + 1
        End If
        If (filled > width) Then
            filled = width
        End If
        BuildLevelBar = ""
        If (filled > 0) Then
            BuildLevelBar = BuildLevelBar & VB.Left(StringTable2.GetText(513787), filled)
        End If
        Return BuildLevelBar
    End Function

    ''' <summary>
    ''' Keeps the leading run of characters with codes 32 (space), 44 to 46 (comma, hyphen, period)
    ''' and 48 to 58 (digits and colon), and stops at the first other character. "-3.5 kg" gives
    ''' "-3.5 " and "abc" gives "". Characters after the first rejected one are never kept, even if
    ''' they are digits.
    ''' </summary>
    Public Function ExtractNumericText(ByRef text As String) As String
        Dim position, textLength As Integer, result As String = "", character As String
        textLength = VB.Len(text)
        For position = 1 To textLength
            character = VB.Mid(text, position, 1)
            Select Case VB.Asc(character)
                Case 32, 44 To 46, 48 To 58
                    'these are the characters we want
                    result = result & character
                Case Else
                    Exit For
            End Select
        Next position
        ExtractNumericText = result
        result = ""
    End Function

    ''' <summary>
    ''' Clears list and fills it with table texts. listType 0 adds a long fixed sequence, listType 1
    ''' adds a short one, and any other value leaves the list empty. includeAll inserts extra
    ''' entries at fixed positions inside the sequence, so the same index points to different
    ''' entries in the two modes.
    ''' </summary>
    Public Sub PopulateFormatList(ByVal listType As Integer, ByVal includeAll As Boolean, ByRef list As System.Windows.Forms.ListBox)
        Dim sampleDate As Date
        Dim formats() As String
        Dim size As Integer
        With list.Items
            .Clear()
            Select Case listType
                Case 0
                    If includeAll Then .Add(StringTable2.GetText(24269))
                    .Add(StringTable2.GetText(5584))
                    .Add(StringTable2.GetText(117383))
                    .Add(StringTable2.GetText(513868))
                    .Add(StringTable2.GetText(402427))
                    .Add(StringTable2.GetText(513877))
                    .Add(StringTable2.GetText(513890))
                    .Add(StringTable2.GetText(513901))
                    .Add(StringTable2.GetText(513918))
                    If includeAll Then .Add(StringTable2.GetText(513945))
                    .Add(StringTable2.GetText(513982))
                    If includeAll Then
                        .Add(StringTable2.GetText(514021))
                        .Add(StringTable2.GetText(514070))
                        .Add(StringTable2.GetText(514083))
                        .Add(StringTable2.GetText(514124))
                        .Add(StringTable2.GetText(514227))
                        .Add(StringTable2.GetText(514312))
                        .Add(StringTable2.GetText(514411))
                        .Add(StringTable2.GetText(514502))
                    End If
                    .Add(StringTable2.GetText(514666))
                    .Add(StringTable2.GetText(514683))
                    .Add(StringTable2.GetText(514706))
                    If includeAll Then .Add(StringTable2.GetText(514717))
                    .Add(StringTable2.GetText(514750))
                    If includeAll Then .Add(StringTable2.GetText(514777))
                    .Add(StringTable2.GetText(514814))
                    .Add(StringTable2.GetText(514819))
                    If includeAll Then .Add(StringTable2.GetText(514830))
                    .Add(StringTable2.GetText(514875))
                    .Add(StringTable2.GetText(514904))
                    .Add(StringTable2.GetText(514929))
                    .Add(StringTable2.GetText(514960))
                    .Add(StringTable2.GetText(514983))
                    .Add(StringTable2.GetText(515006))
                    .Add(StringTable2.GetText(515029))
                    .Add(StringTable2.GetText(515050))
                    .Add(StringTable2.GetText(515079))
                    .Add(StringTable2.GetText(515104))
                    .Add(StringTable2.GetText(515135))
                    .Add(StringTable2.GetText(515158))
                    .Add(StringTable2.GetText(515181))
                    .Add(StringTable2.GetText(515204))
                Case 1
                    sampleDate = New Date(2008, 7, 25, 14, 7, 27)   ' "7/25/2008 14:07:27"
                    size = 50
                    ReDim formats(size)
                    .Add(StringTable2.GetText(515225))
                    .Add(StringTable2.GetText(515242))
                    .Add(StringTable2.GetText(515265))
                    .Add(StringTable2.GetText(515290))
                    .Add(StringTable2.GetText(515307))
                    .Add(StringTable2.GetText(515330))
                    .Add(StringTable2.GetText(515357))
                    .Add(StringTable2.GetText(515374))
                    If includeAll Then
                        .Add(StringTable2.GetText(515397))
                        .Add(StringTable2.GetText(515454))
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds a two-column ListView of twelve fixed label and sample pairs from the string table.
    ''' Columns and items are both cleared first, so repeated calls replace the content rather than
    ''' add to it.
    ''' </summary>
    Public Sub PopulateSampleNumbers(ByRef list As System.Windows.Forms.ListView)

        With list.Columns
            .Clear()
            .Add(StringTable2.GetText(101482))
            .Add(StringTable2.GetText(74369))
        End With

        With list.Items
            .Clear()
            Dim item As System.Windows.Forms.ListViewItem
            item = .Add(StringTable2.GetText(515555))
            item.SubItems.Add(StringTable2.GetText(515584))
            item = .Add(StringTable2.GetText(515613))
            item.SubItems.Add(StringTable2.GetText(515642))
            item = .Add(StringTable2.GetText(515667))
            item.SubItems.Add(StringTable2.GetText(515696))
            item = .Add(StringTable2.GetText(515721))
            item.SubItems.Add(StringTable2.GetText(515750))
            item = .Add(StringTable2.GetText(515781))
            item.SubItems.Add(StringTable2.GetText(515798))
            item = .Add(StringTable2.GetText(515809))
            item.SubItems.Add(StringTable2.GetText(515834))
            item = .Add(StringTable2.GetText(515855))
            item.SubItems.Add(StringTable2.GetText(515882))
            item = .Add(StringTable2.GetText(515895))
            item.SubItems.Add(StringTable2.GetText(515922))
            item = .Add(StringTable2.GetText(515937))
            item.SubItems.Add(StringTable2.GetText(515982))
            item = .Add(StringTable2.GetText(516005))
            item.SubItems.Add(StringTable2.GetText(516028))
            item = .Add(StringTable2.GetText(516051))
            item.SubItems.Add(StringTable2.GetText(516074))
            item = .Add(StringTable2.GetText(516097))
            item.SubItems.Add(StringTable2.GetText(516120))
        End With

        With list.Columns
            Dim columnWidth As Integer
            ' Column widths are set after the rows. The first column gets half the display width
            ' plus 5 DPI-scaled pixels, and the second gets exactly what is left, so together they
            ' fill the width. With a 300-pixel display and ScaleByDpi(5) returning 5, the widths
            ' are 155 and 145.
            columnWidth = CInt((list.DisplayRectangle.Width / 2.0#) + DpiScaler.ScaleByDpi(5))
            .Item(0).Width = columnWidth
            .Item(1).Width = list.DisplayRectangle.Width - columnWidth
        End With

    End Sub

    ''' <summary>
    ''' Fills a two-column ListView in which each row pairs a format string with a fixed sample date
    ''' formatted by it, giving a live preview. listType 1, 2 and 3 choose different sets, and any
    ''' other value leaves only the headers. VB.Format uses the current culture, so named formats
    ''' and month or day names follow the user's settings. Widths are set last, as in
    ''' PopulateSampleNumbers.
    ''' </summary>
    Public Sub PopulateSampleDates(ByVal listType As Integer, ByRef list As System.Windows.Forms.ListView)

        With list.Columns
            .Clear()
            .Add(StringTable2.GetText(101482))
            .Add(StringTable2.GetText(74369))
        End With

        With list.Items
            .Clear()
            Select Case listType
                Case 1
                    Dim sampleDate As Date
                    Dim size As Integer
                    Dim formats() As String
                    Dim index As Integer
                    sampleDate = New Date(2008, 7, 25, 14, 7, 27)  '"7/25/2008 14:07:27"
                    size = 50
                    ReDim formats(size)
                    Dim item As System.Windows.Forms.ListViewItem
                    item = .Add(StringTable2.GetText(516141))
                    ' The first rows in each case take the label and the pattern from different
                    ' table entries instead of using the label as the pattern.
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171782)))
                    item = .Add(StringTable2.GetText(516172))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(2547)))
                    ' formats is indexed from 1, and each row stores its pattern there before
                    ' using it for both the label and the sample. An upper bound of 50 leaves room
                    ' for fifty rows, and this case uses 41.
                    index = 1
                    formats(index) = StringTable2.GetText(516201)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516208)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516221)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516238)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516255)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516262)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(515225)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516275)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516292)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516303)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516320)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516341)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516354)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516371)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516386)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(515330)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516411)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516436)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516463)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516500)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516539)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516546)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516559)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516576)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516583)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516596)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516613)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516622)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516635)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516648)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516657)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516670)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516683)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516696)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516713)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516734)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516751)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516764)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516781)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516802)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(516819)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                Case 2
                    Dim sampleDate As Date
                    Dim size As Integer
                    Dim formats() As String
                    Dim index As Integer
                    sampleDate = New Date(2008, 7, 25, 14, 7, 27)  '"7/25/2008 14:07:27"
                    size = 50
                    ReDim formats(size)
                    Dim item As System.Windows.Forms.ListViewItem
                    item = .Add(StringTable2.GetText(516828))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171785)))
                    item = .Add(StringTable2.GetText(516859))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171788)))
                    ' This case keeps index at 1, so each row overwrites formats(1); that works
                    ' because every pattern is used right after it is stored.
                    index = 1
                    formats(index) = StringTable2.GetText(516888)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    formats(index) = StringTable2.GetText(516903)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    formats(index) = StringTable2.GetText(516914)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    formats(index) = StringTable2.GetText(516935)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    formats(index) = StringTable2.GetText(516952)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    formats(index) = StringTable2.GetText(516997)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                Case 3
                    Dim sampleDate As Date
                    Dim size As Integer
                    Dim formats() As String
                    Dim index As Integer
                    sampleDate = New Date(2008, 7, 25, 14, 7, 27)  '"7/25/2008 14:07:27"
                    size = 50
                    ReDim formats(size)
                    Dim item As System.Windows.Forms.ListViewItem
                    ' The first four rows pair four labels with two patterns, each pattern used
                    ' twice.
                    item = .Add(StringTable2.GetText(517046))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171791)))
                    item = .Add(StringTable2.GetText(517099))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171794)))
                    item = .Add(StringTable2.GetText(517150))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171791)))
                    item = .Add(StringTable2.GetText(517201))
                    item.SubItems.Add(Format(sampleDate, StringTable2.GetText(171794)))
                    index = 1
                    formats(index) = StringTable2.GetText(517250)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
                    formats(index) = StringTable2.GetText(517283)
                    item = .Add(formats(index))
                    item.SubItems.Add(Format(sampleDate, formats(index)))
                    index = index + 1
            End Select
        End With

        With list.Columns
            Dim columnWidth As Integer
            columnWidth = CInt((list.DisplayRectangle.Width / 2.0#) + DpiScaler.ScaleByDpi(5))
            .Item(0).Width = columnWidth
            .Item(1).Width = list.DisplayRectangle.Width - columnWidth
        End With

    End Sub

    ' Add Default Currency Symbols to a Combo Box
    Public Sub PopulateCurrencyCombo(ByRef combo As System.Windows.Forms.ComboBox)
        ' Items are appended without clearing, so calling this twice lists every symbol twice. One
        ' table text is added twice, so the list holds that entry in two places.
        With combo
            .Items.Add(StringTable2.GetText(152145))
            .Items.Add(StringTable2.GetText(172031))
            .Items.Add(StringTable2.GetText(517312))
            .Items.Add(StringTable2.GetText(517315))
            .Items.Add(StringTable2.GetText(517318))
            .Items.Add(StringTable2.GetText(517321))
            .Items.Add(StringTable2.GetText(517326))
            .Items.Add(StringTable2.GetText(517333))
            .Items.Add(StringTable2.GetText(517321))
            .Items.Add(StringTable2.GetText(517338))
            .Items.Add(StringTable2.GetText(517341))
            .Items.Add(StringTable2.GetText(517344))
            .Items.Add(StringTable2.GetText(517349))
            .Items.Add(StringTable2.GetText(517354))
            .Items.Add(StringTable2.GetText(517359))
            .Items.Add(StringTable2.GetText(517366))
            .Items.Add(StringTable2.GetText(517371))
            .Items.Add(StringTable2.GetText(517374))
            .Items.Add(StringTable2.GetText(517377))
            .Items.Add(StringTable2.GetText(517386))
            .Items.Add(StringTable2.GetText(517393))
            .Items.Add(StringTable2.GetText(413399))
            ' Selecting index 0 first leaves the first entry chosen when no item matches the
            ' current symbol. The loop then selects the first item equal to Format(0,
            ' CurrencySymbol), and Exit For means the earlier copy of a repeated entry is the one
            ' selected.
            .SelectedIndex = 0

            '-----------------------------------------------
            'Select the current currency symbol
            For Each item As Object In .Items
                '---------------------------------------------
                'Is this it?
                If (Format(0, ValueModule.CultureSettings.CurrencySymbol) = item) Then
                    .SelectedItem = item
                    Exit For
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Turns a list of zero-based indexes into text in which each item is shown as names(index + 1)
    ''' or as index + 1. Runs of three or more consecutive numbers collapse to the first, table text
    ''' 171998 and the last. Other items are separated by ValueModule.DefaultCode followed by table
    ''' text 50052, and two adjacent numbers are listed separately. indexes must hold at least count
    ''' + 1 entries, since the entry after each item, the last included, is read as a look-ahead.
    ''' singleItems makes every item stand alone.
    ''' </summary>
    Public Function BuildRangeString(ByVal count As Integer, ByVal names() As String, ByVal indexes() As Integer, ByVal useNumbers As Boolean, Optional ByVal singleItems As Boolean = False) As String
        Dim item As Integer, previous As Integer, current As Integer, following As Integer
        Dim result As String = ""
        Dim runLength As Integer = 0

        If (count > 0) Then
            ' Trace with useNumbers and indexes 0, 1, 2, 4 plus a fifth look-ahead entry: 1 starts
            ' the text, and 2 continues a run (runLength 1). 3 sees that 5 does not follow and
            ' closes the run with the range text and "3". 5 is not next to 3, so it is added after
            ' DefaultCode and the separator. The result reads 1, range text, 3, separator, 5.
            For item = 1 To count
                If (item > 1) Then
                    previous = indexes(item - 2) + 1
                Else
                    previous = 1
                End If
                current = indexes(item - 1) + 1
                If (item <= count) Then
                    following = indexes(item) + 1
                Else
                    following = count
                End If
                ' Setting previous equal to current makes the difference zero, so no item ever
                ' counts as the next one in a run.
                If singleItems Then previous = current
                If (result > "") Then
                    If (current - previous = 1) Then
                        If (following - current <> 1) Then ' End of the Check List
                            ' runLength 0 at the end of a run means only one item came before it,
                            ' so the pair is listed with the separator rather than as a range.
                            If (runLength = 0) Then
                                If (useNumbers = False) Then
                                    result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(names(current))
                                Else
                                    result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(CStr(current))
                                End If
                            Else
                                If (useNumbers = False) Then
                                    result = result & StringTable2.GetText(171998) & Trim(names(current))
                                Else
                                    result = result & StringTable2.GetText(171998) & Trim(CStr(current))
                                End If
                            End If
                            runLength = 0
                        Else
                            ' Middle items of a run are not written; only the count grows until
                            ' the run ends.
                            runLength += 1
                        End If
                    Else
                        If (useNumbers = False) Then
                            result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(names(current))
                        Else
                            result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(CStr(current))
                        End If
                        runLength = 0
                    End If
                Else
                    If (useNumbers = False) Then
                        result = Trim(names(current))
                    Else
                        result = Trim(CStr(current))
                    End If
                    runLength = 0
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses the same run compression as BuildRangeString, but items whose 1-based number is listed
    ''' in markerIndexes(1 to markerCount) are kept out of runs, and the matching markerTexts entry
    ''' is appended after such an item. A marked look-ahead item ends the current run early, and the
    ''' item after a marked one cannot continue a run either. With numbers 1 to 4 and 3 marked, the
    ''' output lists 1, 2, 3 with its marker text, and 4, each separated rather than ranged.
    ''' </summary>
    Public Function BuildRangeStringWithExclusions(ByVal count As Integer, ByVal names() As String, ByVal indexes() As Integer, ByVal useNumbers As Boolean, ByVal markerCount As Integer, ByVal markerIndexes() As Integer, ByVal markerTexts() As String, Optional ByVal singleItems As Boolean = False) As String
        Dim item As Integer, marked As Integer
        Dim previous As Integer, current As Integer, following As Integer
        Dim previousMarked As Integer, runLength As Integer
        Dim result As String = ""

        runLength = 0
        If (count > 0) Then
            For item = 1 To count
                If (item > 1) Then
                    previous = indexes(item - 2) + 1
                Else
                    previous = 1
                End If
                current = indexes(item - 1) + 1
                If (item <= count) Then
                    following = indexes(item) + 1
                Else
                    following = count
                End If
                ' marked starts at 0 as an Integer default. previousMarked carries the previous
                ' item's result, so the next item cannot join a run through a marked one.
                previousMarked = marked
                marked = 0
                For marker As Integer = 1 To markerCount
                    If (current = markerIndexes(marker)) Then
                        marked = marker
                        Exit For
                    End If
                Next
                For marker As Integer = 1 To markerCount
                    If (following = markerIndexes(marker)) Then
                        ' Setting following to current makes the run-end test below fire, which
                        ' closes the run before the marked item.
                        following = current
                        Exit For
                    End If
                Next
                If singleItems Then previous = current
                If (result > "") Then
                    If (current - previous = 1) And (marked = 0) And (previousMarked = 0) Then
                        If (following - current <> 1) Then ' End of the Check List
                            If (runLength = 0) Then
                                If (useNumbers = False) Then
                                    result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(names(current))
                                Else
                                    result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(CStr(current))
                                End If
                            Else
                                If (useNumbers = False) Then
                                    result = result & StringTable2.GetText(171998) & Trim(names(current))
                                Else
                                    result = result & StringTable2.GetText(171998) & Trim(CStr(current))
                                End If
                            End If
                            runLength = 0
                        Else
                            runLength += 1
                        End If
                    Else
                        If (useNumbers = False) Then
                            result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(names(current))
                        Else
                            result = result & ValueModule.DefaultCode & StringTable2.GetText(50052) & Trim(CStr(current))
                        End If
                        runLength = 0
                    End If
                Else
                    If (useNumbers = False) Then
                        result = Trim(names(current))
                    Else
                        result = Trim(CStr(current))
                    End If
                    runLength = 0
                End If
                ' The marker text goes right after the item's label, before any separator that the
                ' next item adds.
                If (marked > 0) Then result = result & markerTexts(marked)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads text back into 1-based values, with count as the number of entries filled. Two table
    ''' texts are first turned into ValueModule.DefaultCode, the text is split into words, and each
    ''' word is split on table text 328418 into a start and an optional end. A pair such as 2 and 4
    ''' adds 2, 3 and 4, and a reversed pair 4 and 2 adds only 4. A single number adds itself.
    ''' Numbers below 1, and words with more than two pieces, add nothing.
    ''' </summary>
    Public Sub ParseRangeList(ByVal text As String, ByRef count As Integer, ByRef values() As Integer)
        Dim parts(0) As String
        Dim pieces(0) As String
        Dim partCount As Integer, part As Integer
        Dim pieceCount As Integer
        Dim item As String
        item = Trim(text)
        item = Replace(item, StringTable2.GetText(37146), ValueModule.DefaultCode)
        item = Replace(item, StringTable2.GetText(76844), ValueModule.DefaultCode)
        partCount = LineParser.SplitWords(item, parts)
        count = 0
        ReDim values(10)
        For part = 1 To partCount
            item = Trim(parts(part))
            If (item <> "") Then
                pieceCount = LineParser.GetColumnCount(item, StringTable2.GetText(328418), pieces)
                Dim first, last As Integer
                Select Case pieceCount
                    Case 1
                        If IsNumeric(pieces(1)) Then
                            first = CInt(pieces(1))
                        End If
                        last = 0
                    Case 2
                        If IsNumeric(pieces(1)) Then
                            first = CInt(pieces(1))
                        End If
                        If IsNumeric(pieces(2)) Then
                            last = CInt(pieces(2))
                        End If
                    Case Else
                        first = 0
                        last = 0
                End Select
                ' An equal pair collapses to a single number, so 3 and 3 add 3 once.
                If (first = last) Then
                    last = 0
                End If
                If (first >= 1) Then
                    Dim value As Integer
                    If first < last Then
                        For value = first To last
                            count = count + 1
                            ' When values is full, ReDim Preserve grows it by eleven more slots.
                            If (count > values.GetUpperBound(0)) Then
                                ReDim Preserve values(count + 10)
                            End If
                            values(count) = value
                        Next value
                    Else
                        count = count + 1
                        If (count > values.GetUpperBound(0)) Then
                            ReDim Preserve values(count + 10)
                        End If
                        values(count) = first
                    End If
                End If
            End If
        Next
        ' The final trim sets the upper bound to count, so index 0 is unused and values(count) is
        ' the last entry. With nothing parsed, values keeps a single unused slot.
        ReDim Preserve values(count)
    End Sub

End Module
End Namespace
