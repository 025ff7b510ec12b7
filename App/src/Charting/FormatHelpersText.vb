Namespace Charting
Partial Module FormatHelpers

#Region "Report templates"

    ''' <summary>
    ''' Fills a field of a report text built from template pieces: every occurrence of placeholder
    ''' in text becomes value followed by suffix. An empty placeholder leaves text as it is.
    ''' </summary>
    Public Function ReplaceField(ByVal text As String, ByVal placeholder As String, ByVal value As String, ByVal suffix As String) As String
        If text Is Nothing Then text = ""
        If String.IsNullOrEmpty(placeholder) Then Return text
        Return text.Replace(placeholder, If(value, "") & If(suffix, ""))
    End Function

    Public Function AppendText(ByVal text As String, ByVal placeholder As String, ByVal value As String, ByVal suffix As String) As String
        Return ReplaceField(text, placeholder, value, suffix)
    End Function

    Public Function AddField(ByVal text As String, ByVal placeholder As String, ByVal value As String, ByVal suffix As String) As String
        Return ReplaceField(text, placeholder, value, suffix)
    End Function

    Public Function InsertValue(ByVal text As String, ByVal placeholder As String, ByVal value As String, ByVal suffix As String) As String
        Return ReplaceField(text, placeholder, value, suffix)
    End Function

    Public Function ReplaceToken(ByVal text As String, ByVal placeholder As String, ByVal value As String, ByVal suffix As String) As String
        Return ReplaceField(text, placeholder, value, suffix)
    End Function

    ''' <summary>Puts value in place of every placeholder in a chart text line.</summary>
    Public Sub cABSpreadText(ByRef text As String, ByVal placeholder As String, ByVal value As String)
        text = ReplaceField(text, placeholder, value, "")
    End Sub

#End Region

#Region "Replacing and removing"

    ''' <summary>text with every occurrence of find replaced by replacement (case matters).</summary>
    Public Function ReplaceText(ByVal text As String, ByVal find As String, ByVal replacement As String) As String
        If text Is Nothing Then Return ""
        If String.IsNullOrEmpty(find) Then Return text
        Return text.Replace(find, If(replacement, ""))
    End Function

    ''' <summary>The four-argument form fills a template field, as ReplaceField.</summary>
    Public Function ReplaceText(ByVal text As String, ByVal placeholder As String, ByVal value As String, ByVal suffix As String) As String
        Return ReplaceField(text, placeholder, value, suffix)
    End Function

    Public Function FU_ReplaceCharInStr2(ByVal text As String, ByVal find As String, ByVal replacement As String) As String
        Return ReplaceText(text, find, replacement)
    End Function

    Public Function FU_ReplaceCharInStr(ByVal text As String, ByVal find As String, ByVal replacement As String) As String
        Return ReplaceText(text, find, replacement)
    End Function

    Public Function ReplaceAll(ByVal text As String, ByVal find As String, ByVal replacement As String) As String
        Return ReplaceText(text, find, replacement)
    End Function

    Public Function ExtractPart(ByVal text As String, ByVal find As String, ByVal replacement As String) As String
        Return ReplaceText(text, find, replacement)
    End Function

    ''' <summary>Takes every occurrence of part out of text (a quote mark, a bracket, a character not allowed ...).</summary>
    Public Sub RemoveText(ByRef text As String, ByVal part As String)
        text = ReplaceText(text, part, "")
    End Sub

    Public Sub RemoveSubstring(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub RemoveCharacters(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub RemoveChars(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub RemoveSpaces(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub RemoveAll(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub RemoveOccurrences(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub StripText(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub StripCharacters(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub StripChars(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub ReplaceStr(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub ReplaceString(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub ReplaceStrViaLookup(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub Normalize(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub NormalizeText(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub NormalizeLine(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub ApplyDefaultText(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub CleanText(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub CheckSet(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub AssignStringCode(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    Public Sub FU_EscapeSymbol(ByRef text As String, ByVal part As String)
        RemoveText(text, part)
    End Sub

    ''' <summary>Cuts text at the first separator, keeping what stands before it.</summary>
    Public Sub TrimAtSeparator(ByRef text As String, ByVal separator As String)
        If text Is Nothing OrElse String.IsNullOrEmpty(separator) Then Exit Sub
        Dim pos As Integer = text.IndexOf(separator, StringComparison.Ordinal)
        If pos >= 0 Then text = text.Substring(0, pos)
    End Sub

    Public Sub TrimString(ByRef text As String, ByVal separator As String)
        TrimAtSeparator(text, separator)
    End Sub

    ''' <summary>Adds suffix at the end of text unless text already ends with it.</summary>
    Public Sub AppendSuffix(ByRef text As String, ByVal suffix As String)
        If text Is Nothing Then text = ""
        If String.IsNullOrEmpty(suffix) OrElse text.EndsWith(suffix, StringComparison.Ordinal) Then Exit Sub
        text &= suffix
    End Sub

    ''' <summary>count = the number of times find stands in text (occurrences do not overlap).</summary>
    Public Sub CountOccurrences(ByVal text As String, ByVal find As String, ByRef count As Integer)
        count = 0
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(find) Then Exit Sub
        Dim pos As Integer = text.IndexOf(find, StringComparison.Ordinal)
        While pos >= 0
            count += 1
            pos = text.IndexOf(find, pos + find.Length, StringComparison.Ordinal)
        End While
    End Sub

    ''' <summary>position = the one-based place of find in text, 0 when it is not there.</summary>
    Public Sub find_char_pos(ByVal text As String, ByVal find As String, ByRef position As Integer)
        position = InStr(text, find, CompareMethod.Binary)
    End Sub

#End Region

#Region "Names and values in messages"

    ''' <summary>
    ''' A stored name or value made ready to show: the quote marks the program keeps around text
    ''' values (a pair of double or single quotes enclosing the whole text) are taken off, and a
    ''' doubled mark inside becomes one. With inQuotes the result is shown in double quotes.
    ''' </summary>
    Public Function GeneralUnTic(ByVal text As String, ByVal inQuotes As Boolean) As String
        Dim s As String = If(text, "")
        If s.Length >= 2 AndAlso (s(0) = """"c OrElse s(0) = "'"c) AndAlso s(s.Length - 1) = s(0) Then
            Dim mark As String = s(0)
            s = s.Substring(1, s.Length - 2).Replace(mark & mark, mark)
        End If
        Return If(inQuotes, """" & s & """", s)
    End Function

    Public Function FormatName(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function FormatLabel(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function CleanText(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function BoldText(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function AdjustVarNames(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function BuildNameForDisplay(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function StringReplaceComma(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function VBStrDecode(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function TI(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function NameFromNumber(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function FormatAmount(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function StripQuotes(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function FormatVariableName(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function FormatValueText(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function FormatLiteral(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function RestoreArgument(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function ColNameFromColNumber(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function CleanName(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function ChangeReservedWords(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function FormatPath(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    Public Function GetFnPath(ByVal text As String, ByVal inQuotes As Boolean) As String
        Return GeneralUnTic(text, inQuotes)
    End Function

    ''' <summary>
    ''' text in double quotes, or in single quotes when singleQuotes; a quote mark of that kind
    ''' inside is doubled, so GeneralUnTic gives the text back.
    ''' </summary>
    Public Function QuoteText(ByVal text As String, ByVal singleQuotes As Boolean) As String
        Dim mark As String = If(singleQuotes, "'", """")
        Return mark & If(text, "").Replace(mark, mark & mark) & mark
    End Function

    Public Function QuoteString(ByVal text As String, ByVal singleQuotes As Boolean) As String
        Return QuoteText(text, singleQuotes)
    End Function

    Public Function AddQuotes(ByVal text As String, ByVal singleQuotes As Boolean) As String
        Return QuoteText(text, singleQuotes)
    End Function

    Public Function FU_QuoteText(ByVal text As String, ByVal singleQuotes As Boolean) As String
        Return QuoteText(text, singleQuotes)
    End Function

    Public Function QuoteFormula(ByVal text As String, ByVal singleQuotes As Boolean) As String
        Return QuoteText(text, singleQuotes)
    End Function

    Public Sub Quote(ByRef text As String, ByVal singleQuotes As Boolean)
        text = QuoteText(text, singleQuotes)
    End Sub

    ''' <summary>The names of variables varNumbers(1) to varNumbers(count), separated by ", ".</summary>
    Public Function JoinVariableNames(ByVal count As Integer, ByVal varNumbers() As Integer) As String
        Dim names As New List(Of String)
        For i As Integer = 1 To count
            names.Add(ReportSettings.VarNames(varNumbers(i)))
        Next i
        Return String.Join(", ", names)
    End Function

#End Region

#Region "File names"

    ''' <summary>The file name part of path (what follows the last \ or /), without its extension when noExtension.</summary>
    Public Function JustFile(ByVal path As String, ByVal noExtension As Boolean) As String
        Dim s As String = If(path, "")
        Dim cut As Integer = Math.Max(s.LastIndexOf("\"c), s.LastIndexOf("/"c))
        If cut >= 0 Then s = s.Substring(cut + 1)
        If noExtension Then
            Dim dot As Integer = s.LastIndexOf("."c)
            If dot > 0 Then s = s.Substring(0, dot)
        End If
        Return s
    End Function

    Public Function FileNameOnly(ByVal path As String, ByVal noExtension As Boolean) As String
        Return JustFile(path, noExtension)
    End Function

    Public Function FileName2(ByVal path As String, ByVal noExtension As Boolean) As String
        Return JustFile(path, noExtension)
    End Function

    Public Function FormatFileName(ByVal path As String, ByVal noExtension As Boolean) As String
        Return JustFile(path, noExtension)
    End Function

    Public Function ShortFileName(ByVal path As String, ByVal noExtension As Boolean) As String
        Return JustFile(path, noExtension)
    End Function

    Public Function GetFileName(ByVal path As String, ByVal noExtension As Boolean) As String
        Return JustFile(path, noExtension)
    End Function

#End Region

#Region "Number formats"

    ''' <summary>The integer part of a number format: with or without thousands separators.</summary>
    Public Function ThousandsSep(ByVal useSeparator As Boolean) As String
        Return If(useSeparator, "#,##0", "0")
    End Function

    ''' <summary>The decimal part of a number format: a point and one 0 per decimal place.</summary>
    Public Function NumDecimalsStr(ByVal decimals As Integer) As String
        Return If(decimals > 0, "." & New String("0"c, decimals), "")
    End Function

    ''' <summary>With useParentheses, negative numbers of format are shown in parentheses.</summary>
    Public Sub NegParenth(ByVal useParentheses As Boolean, ByRef format As String)
        If useParentheses Then format = format & ";(" & format & ")"
    End Sub

    ''' <summary>Makes format a percentage format, with a space before the sign when asked.</summary>
    Public Sub PercentString(ByVal spaceBefore As Boolean, ByRef format As String)
        format = format & If(spaceBefore, " ", "") & "%"
    End Sub

    ''' <summary>Makes format a scientific format (E+00 or e+00), with a space before the E when asked.</summary>
    Public Sub Scientific(ByVal lowerCaseE As Boolean, ByVal spaceBefore As Boolean, ByRef format As String)
        format = format & If(spaceBefore, " ", "") & If(lowerCaseE, "e+00", "E+00")
    End Sub

    ''' <summary>
    ''' The format a setting names for a kind of result; an empty setting gives the general format
    ''' FormatNumber knows, at Double precision when isDouble, else at Single precision.
    ''' </summary>
    Public Function GetNumberFormat(ByVal setting As Object, ByVal isDouble As Boolean) As String
        Dim text As String = If(setting Is Nothing OrElse IsDBNull(setting), "", CStr(setting).Trim())
        If text <> "" Then Return text
        Return If(isDouble, StringTable2.GetText(2547), StringTable2.GetText(166492))
    End Function

    Public Function DecimalFormat(ByVal setting As Object, ByVal isDouble As Boolean) As String
        Return GetNumberFormat(setting, isDouble)
    End Function

    Public Function FormatString(ByVal setting As Object, ByVal isDouble As Boolean) As String
        Return GetNumberFormat(setting, isDouble)
    End Function

#End Region

End Module
End Namespace
