' Provides the rank and factor-table helpers behind a rank test and contrast layout: a
' tie-corrected Kruskal-Wallis H, term labels for every combination of factors, mixed-radix
' decoding of a cell row into per-factor levels, lookup of a term's table row, distinct-value
' lists per factor, and implicant and cover-code strings per term. Nothing is kept in module
' state; every routine reads and writes the ByRef arrays it is given, all used from index 1, with
' marker and label texts taken from StringTable2. BuildTermTable fills the terms and codes that
' BuildImplicantStrings reads, and BuildImplicantStrings empties codes when it finishes, so it
' must run after BuildTermTable and no later step can read codes. BuildCoverTables fills the table
' whose column 0 holds term names, the same shape that ResolveTermIndex reads labels from.
Imports System.Math

Namespace Charting
Partial Module RankStatistics


#Region "Standard Kruskal Wallis Test"
    ''' <summary>
    ''' Computes H from data(j, i), the i-th value of group j, with groupSizes(j) giving how many
    ''' rows of column j are used. All values are pooled, ranked with tied values sharing their mean
    ''' rank, rank sums are taken per group, and the result is divided by the usual tie correction.
    ''' </summary>
    Public Sub ComputeTieCorrectedStatistic(ByRef groupCount As Integer, ByRef data(,) As Double, ByRef groupSizes() As Double, ByRef statistic As Double)

        '   VARIABLES
        ' groupCount : Number of groups (columns) in the data
        ' data : Data being run
        ' groupSizes : Number of data points in each group
        Dim counts(groupCount) As Integer
        Dim d As Integer

        Dim j, i, k As Integer
        Dim tieValue, tieSum, rankTotal, tieBase As Double
        Dim tieCount, tieGroups, nPlusOne As Integer

        Dim values() As Double
        Dim index() As Integer
        Dim groupOf() As Integer
        Dim ranks() As Double
        Dim rankSums() As Double

        j = 1
        Do While j <= groupCount
            'populate counts with the number of data points in each col
            'and counts(0) holds the total number of dps
            counts(j) = CInt(groupSizes(j))
            counts(0) = CInt(counts(0) + groupSizes(j))
            j = j + 1
        Loop

        MatrixPrinter.SortRowsAscending(groupCount, counts, data)
        ReDim values(counts(0))
        ReDim index(counts(0))
        'store the group of each data value in an array
        ReDim groupOf(counts(0))


        ' Flattens the groups into 1-based arrays: d counts every value, so it ends equal to
        ' counts(0), and groupOf(d) remembers the column each value came from.
        d = 0
        j = 1
        Do While j <= groupCount
            i = 1
            Do While i <= counts(j)
                d = d + 1
                values(d) = data(j, i)
                index(d) = d
                groupOf(d) = j
                i = i + 1
            Loop
            j = j + 1
        Loop

        'Sort the full data array
        'index is the index number of the
        'observations. Then choose the observation indices
        'so that the data will be sorted
        RankUtilities.SortIndices2(d, values, index)


        ' ranks is indexed by original position, not sorted position. The tie value below starts
        ' one less than the smallest value, so the first pass always takes the Else branch and
        ' opens a run of length 1.
        ReDim ranks(d)

        'mark ties:
        tieValue = values(index(1)) - 1
        tieSum = 0
        tieGroups = 0
        i = 1
        ' Worked example with sorted values 3, 5, 5, 8. At i=3 the second 5 grows the run to
        ' tieCount 2 with rankTotal 2+3=5. At i=4 the 8 closes that run, and both 5s get rank 2.5,
        ' so the ranks are 1, 2.5, 2.5, 4.
        Do While i <= d
            k = index(i)
            ranks(k) = i
            If values(k) = tieValue Then
                tieCount = tieCount + 1
                rankTotal = rankTotal + i
                ' On the last value the open run includes position i itself, so the spread loop
                ' starts at j=0. Without this branch a tie at the very top of the data would never
                ' be averaged.
                If i = d Then
                    If tieCount > 1 Then
                        'were ties
                        rankTotal = rankTotal / tieCount
                        j = 0
                        Do While j <= tieCount - 1
                            ranks(index(i - j)) = rankTotal
                            j = j + 1
                        Loop
                        'and change total ties
                        tieGroups = tieGroups + 1
                        tieSum = tieSum + tieCount * (tieCount * tieCount - 1.0#)
                    End If
                End If
            Else
                ' Here the run ended at i-1, because the current value differs, so positions i-1
                ' back to i-tieCount get the mean rank.
                If tieCount > 1 Then
                    rankTotal = rankTotal / tieCount
                    j = 1
                    Do While j <= tieCount
                        ranks(index(i - j)) = rankTotal
                        j = j + 1
                    Loop
                    ' Each tie group of size t adds t(t²-1) to tieSum, so two tied values add 6
                    ' and three add 24.
                    tieSum = tieSum + tieCount * (tieCount * tieCount - 1.0#)
                    tieGroups = tieGroups + 1
                End If
                tieCount = 1
                tieValue = values(k)
                rankTotal = i
            End If
            i = i + 1
        Loop

        'calculate kruskal wallis stat.
        ReDim rankSums(groupCount)

        'count number in each group and sum ranks
        statistic = 0.0#
        nPlusOne = d + 1
        ' tieBase is N(N²-1). With N=5 it is 120, so one pair of ties gives a correction divisor
        ' of 1 - 6/120 = 0.95.
        tieBase = d * (d * d - 1.0#)
        i = 1
        Do While i <= d
            rankSums(groupOf(i)) = rankSums(groupOf(i)) + ranks(i)
            i = i + 1
        Loop

        'now calculate kruskal wallis sum.
        i = 1
        Do While i <= groupCount
            ' Adds (R_j - n_j(N+1)/2)² / n_j for each group, the squared gap between a group's
            ' rank sum and what it would be with no group effect.
            statistic = statistic + Pow(rankSums(i) - groupSizes(i) * nPlusOne / 2.0#, 2.0#) / groupSizes(i)
            i = i + 1
        Loop
        ' Scales the sum by 12 / (N(N+1)) to give uncorrected H.
        statistic = statistic * 12.0# / d / nPlusOne

        'Adjust H for ties.
        If Abs(tieSum - tieBase) > 0.0001 Then
            statistic = statistic / (1.0# - tieSum / tieBase)
        Else
            ' tieSum equals tieBase only when every value is tied, for example five equal values
            ' giving 5·24 = 120. The divisor would then be zero, so H is reported as 0.
            statistic = 0.0#
        End If

    End Sub


#End Region '#Region "Standard Kruskal Wallis Test"

#Region "Expand Contrast Headings"
    ''' <summary>
    ''' Builds the list of term labels as letter strings, A for factor 1, B for factor 2 and so on,
    ''' fills a final summary row, and then sets a character code for each row and factor column.
    ''' </summary>
    Public Sub BuildTermTable(ByRef factorCount As Integer, ByRef columnCount As Integer, ByRef rowCount As Integer, ByRef totalRows As Integer, ByRef codes(,) As Integer, ByRef terms(,) As String, ByRef contrastFactors() As Integer, ByRef termFlags() As Integer, ByRef factors() As StatisticalTypes.FactorType)

        Dim inside, row, letterIndex, k, termLength, pos, termIndex, openPos, letterPos, closePos As Integer
        Dim ch, term, inner, letter, marker As String

        'rowCount is the number of rows in the expansion matrix
        rowCount = CInt(2 ^ factorCount)
        'columns 0,...,columnCount (col 0 only for code, and col 1,... has columns for each factor)
        ReDim codes(rowCount + 1, columnCount)
        ReDim terms(rowCount + 1, 0)
        'expand top set:
        letterIndex = 0
        row = 0

        ' Without contrasts each new letter becomes its own row and is then appended to every
        ' earlier row. For two factors this gives A, B, AB, so rowCount is 3 and totalRows is 4.
        Do
            row = row + 1
            term = Chr(letterIndex + 65)
            terms(row, 0) = term
            ' The factor named in contrastFactors(1) (1 maps to A) replaces its row with the
            ' letter followed by the previous row's term, wrapped in the markers from texts 37187
            ' and 36886. No combinations are added for that letter.
            If term = Chr(contrastFactors(1) + 64) Then
                term = term + StringTable2.GetText(37187) + terms(row - 1, 0) + StringTable2.GetText(36886)
                terms(row, 0) = term
            ElseIf term = Chr(contrastFactors(2) + 64) Then
                inner = terms(row - 1, 0)
                RankUtilities.SortStringCharacters(inner)
                marker = StringTable2.GetText(36886)
                FormatHelpers.RemoveCharacters(inner, marker)
                marker = StringTable2.GetText(37187)
                FormatHelpers.RemoveCharacters(inner, marker)
                term = term & StringTable2.GetText(37187) & inner & StringTable2.GetText(36886)
                terms(row, 0) = term
            Else
                ' The For bound is fixed when the loop starts, so only the rows that existed
                ' before this letter are combined, even though row grows inside the loop.
                For k = 1 To row - 1
                    row = row + 1
                    terms(row, 0) = terms(k, 0) & term
                Next
            End If
            letterIndex = letterIndex + 1
        Loop Until letterIndex >= factorCount
        'loop until all factors in the top set have been expanded
        rowCount = row
        ' totalRows reserves one extra row beyond the expanded terms, for the summary label set
        ' below.
        totalRows = row + 1

        ReDim termFlags(totalRows)
        For termIndex = 1 To rowCount
            If InStr(terms(termIndex, 0), StringTable2.GetText(37187)) > 0 Then
                termLength = Len(terms(termIndex, 0))
                inner = ""
                term = ""
                inside = 0
                ' Moves the bracketed part to the end of the term while keeping the order of
                ' letters outside it. For example, B(A)C becomes BC(A).
                For pos = 1 To termLength ' looping over each character in the phrase
                    ch = Mid(terms(termIndex, 0), pos, 1)
                    If ch = StringTable2.GetText(37187) Then
                        inside = 1
                        term = term & ch
                    ElseIf ch = StringTable2.GetText(36886) Then
                        term = term & ch
                        inside = 0
                    Else
                        If inside = 0 Then
                            inner = inner & ch
                        Else
                            term = term & ch
                        End If
                    End If
                Next
                'terms hold phrases complete with sub-phrases and brackets,
                'so move the bracketed sections to the end of the phrase
                terms(termIndex, 0) = inner & term
            End If
        Next


        ' The summary row is text 806608, then the last term's letters sorted without markers,
        ' then the closing marker.
        inner = terms(rowCount, 0)
        RankUtilities.SortStringCharacters(inner)
        marker = StringTable2.GetText(36886)
        FormatHelpers.RemoveCharacters(inner, marker)
        marker = StringTable2.GetText(37187)
        FormatHelpers.RemoveCharacters(inner, marker)

        term = StringTable2.GetText(806608) & inner & StringTable2.GetText(36886)
        terms(totalRows, 0) = term

        'expand Col headings for codes:

        For row = 1 To totalRows
            ' Columns before the last stand for factor letters, and the last column uses text
            ' 166492 instead. Each cell is a character code, which BuildImplicantStrings later
            ' turns back into text with Chr.
            For letterIndex = 1 To columnCount
                If letterIndex < columnCount Then
                    letter = Chr(letterIndex + 64)
                Else
                    letter = StringTable2.GetText(166492)
                End If
                openPos = InStr(terms(row, 0), StringTable2.GetText(37187))
                letterPos = InStr(terms(row, 0), letter)
                closePos = InStr(terms(row, 0), StringTable2.GetText(36886))
                If letterPos <> 0 Then
                    ' A letter between the markers counts as contrasted. When a term has no
                    ' markers, InStr returns 0 for both, so this test fails and the factor's Fixed
                    ' value decides instead.
                    If openPos < letterPos And letterPos < closePos Then
                        codes(row, letterIndex) = 49
                    Else
                        If Abs(factors(letterIndex).Fixed) = 1 Then
                            codes(row, letterIndex) = 49
                        Else
                            codes(row, letterIndex) = 48
                        End If
                    End If
                Else
                    ' A letter that is absent is stored as its code plus 32, which for A–Z is the
                    ' code of the same letter in lower case.
                    codes(row, letterIndex) = 32 + Asc(letter)
                End If
            Next
        Next
    End Sub
#End Region '#Region "Expand Contrast Headings"

#Region "Sort Contrast Codes"
    ''' <summary>
    ''' Decodes a zero-based cell row number into one zero-based level index per factor, with the
    ''' last factor most significant. Factors whose Fixed is below 0 get 0 and do not split the
    ''' block, so totalCells must be the product of (levels+1) over the other factors.
    ''' </summary>
    Public Sub SolveDescending(ByRef rowNumber As Integer, ByRef totalCells As Double, ByRef settings As StatisticalTypes.Options, ByRef levels() As Integer, ByRef result() As Integer, ByRef factors() As StatisticalTypes.FactorType)

        Dim quotient As Double
        Dim level As Integer
        Dim blockSize As Double
        Dim position As Double = rowNumber + 1

        '   Sort Contrast Codes
        blockSize = totalCells
        For level = settings.FactorCount To 1 Step -1
            If factors(level).Fixed > -1 Then
                ' Each included factor divides the current block into levels+1 equal parts.
                ' position is 1-based within the block.
                blockSize = blockSize / (levels(level) + 1)
                quotient = position / blockSize
                ' Int plus the sign of the fractional part is a ceiling for positive quotients.
                ' Example: totalCells 6, levels(2)=2, levels(1)=1, rowNumber 4. At factor 2 the
                ' block is 2 and the quotient 2.5 rounds up to 3, which gives index 2.
                result(level) = CInt(Int(quotient)) : result(level) = result(level) + Sign(quotient - result(level))
                ' Moves position into the chosen sub-block. In the example 5 - 2·2 = 1, so factor
                ' 1 gets block 1, quotient 1, index 0, and 4 = 2·2 + 0.
                position = position - ((result(level) - 1) * blockSize)
                result(level) = result(level) - 1
            Else
                result(level) = 0
            End If
        Next

    End Sub
#End Region '#Region "Sort Contrast Codes"

#Region "Place Current Contrast Code in Appropriate Row"
    ''' <summary>
    ''' Removes the text after the last text-181242 separator from termNames(termNumber), finds that
    ''' parent name in termNames, and returns its index with the label from table column 0.
    ''' </summary>
    Public Sub ResolveTermIndex(ByRef termNumber As Integer, ByRef termTotal As Integer, ByRef termNames() As String, ByRef table(,) As String, ByRef matchIndex As Integer, ByRef label As String)

        Dim pos As Integer

        label = termNames(termNumber)
        ' Setting pos to 0 ends the backward scan at the last separator. A name without a
        ' separator is left whole.
        For pos = Len(label) To 1 Step -1
            If Mid(label, pos, 1) = StringTable2.GetText(181242) Then
                label = Left(label, pos - 1)
                pos = 0
            End If
        Next
        matchIndex = 0
        ' Scans downward, so when names repeat the highest matching index wins.
        For pos = termTotal To 1 Step -1
            If label = termNames(pos) Then
                matchIndex = pos
                pos = 0
                label = table(matchIndex, 0)
            End If
        Next
        ' When nothing matches, matchIndex stays 0 and the label becomes text 806613.
        If matchIndex = 0 Then
            label = StringTable2.GetText(806613)
        End If


    End Sub

#End Region 'Place Current Contrast Code in Appropriate Row


#Region "Next Factor Combination"
    ''' <summary>
    ''' Adds the current row's values of factors 1 and 2 into one shared list, row 1 of values, with
    ''' valueCounts(1) as its length. Each value is added only if it is not already there. For
    ''' example, an empty list fed x and y ends as x, y with a count of 2, and fed x and x it ends
    ''' with a count of 1.
    ''' </summary>
    Public Sub MergeTwoFactors(ByRef factorCount As Integer, ByRef capacity As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef valueCounts() As Integer, ByRef rowValues() As Object, ByRef values(,) As Object)

        Dim number As Integer
        Dim value1 As Object = rowValues(factors(1).Var.VarNo)
        Dim value2 As Object = rowValues(factors(2).Var.VarNo)
        number = valueCounts(1)

        If number > 0 Then
            Dim icheck As Integer
            ' A FindValueIndex result of 0 is treated as "not present", which is the only case
            ' that appends.
            icheck = FindValueIndex(value1, number, 1, factors(1).Var.DataType, values)
            If icheck = 0 Then
                number = number + 1
                ' Capacity grows in steps of 100 and is passed back ByRef, so the caller's bound
                ' stays in step with the array.
                If number > capacity Then
                    capacity = capacity + 100
                    ReDim Preserve values(1, capacity)
                End If
                values(1, number) = value1
                valueCounts(1) = number
            End If
        Else
            ' The first value starts the list, so the second is then looked up against it.
            number = 1
            valueCounts(1) = 1
            values(1, 1) = value1
        End If
        ' The first block leaves number at 1 or more, so the second value is always checked
        ' against the list, including the first value just added.
        If number > 0 Then
            Dim icheck As Integer
            icheck = FindValueIndex(value2, number, 1, factors(2).Var.DataType, values)
            If icheck = 0 Then
                number = number + 1
                If number > capacity Then
                    capacity = capacity + 100
                    ReDim Preserve values(1, capacity)
                End If
                values(1, number) = value2
                valueCounts(1) = number
            End If
        Else
            valueCounts(1) = 1
            values(1, 1) = value1
        End If


    End Sub

    ''' <summary>
    ''' Keeps, for each factor i, a list of its distinct values in row i of values, counted in
    ''' valueCounts(i). Each call adds at most one new value per factor from rowValues.
    ''' </summary>
    Public Sub MergeFactorValues(ByRef factorCount As Integer, ByRef capacity As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef valueCounts() As Integer, ByRef rowValues() As Object, ByRef values(,) As Object)

        Dim value As Object
        Dim number As Integer
        Dim check, i As Integer
        For i = 1 To factorCount
            value = rowValues(factors(i).Var.VarNo)

            number = valueCounts(i)
            If number > 0 Then
                check = FindValueIndex(value, number, i, factors(i).Var.DataType, values)
                If check = 0 Then
                    number = number + 1
                    ' All factors share one column capacity. When any factor's list overflows,
                    ' every row grows by 20, and ReDim Preserve keeps the existing entries.
                    If number > capacity Then
                        capacity = capacity + 20
                        ReDim Preserve values(factorCount, capacity)
                    End If
                    values(i, number) = value
                    valueCounts(i) = number
                End If
            Else
                valueCounts(i) = 1
                values(i, 1) = value
            End If
        Next
    End Sub
#End Region '#Region "Next Factor Combination"

#Region "Null Text in Columns"

    ''' <summary>
    ''' For each flagged term, collects from every flagged term that contains all its letters the
    ''' code characters of the factor columns outside the term, followed by that term's letters
    ''' outside brackets and a text-181242 separator. It then sets marginal flags and releases
    ''' codes.
    ''' </summary>
    Public Sub BuildImplicantStrings(ByRef settings As StatisticalTypes.Options, ByRef factors() As StatisticalTypes.FactorType, ByRef rowCount As Integer, ByRef columnCount As Integer, ByRef termFlags() As Integer, ByRef terms(,) As String, ByRef implicants() As String, ByRef marginalFlags() As Integer, ByRef codes(,) As Integer)

        'get rid of all those columns which are already in the CV
        'or which do not contain any of the factor vars.

        Dim row, other, termLength, pos, missing, k, cursor, letterPos, factorIndex As Integer

        Dim code, ch, part As String


        ReDim implicants(rowCount)
        For row = 1 To rowCount
            ' A term compares with itself too, because the outer scan also reaches other = row.
            If termFlags(row) = 1 Then
                termLength = Len(terms(row, 0))
                For other = rowCount To 1 Step -1
                    If termFlags(other) = 1 Then
                        '   now count the number of non contrast letters
                        missing = 0
                        ' Every non-marker character of this term, bracketed letters included,
                        ' must occur in the other term. Otherwise missing stops that term from
                        ' contributing.
                        For pos = termLength To 1 Step -1
                            part = Mid(terms(row, 0), pos, 1)

                            If InStr(part, StringTable2.GetText(37187)) + InStr(part, StringTable2.GetText(36886)) = 0 Then
                                If InStr(terms(other, 0), part) = 0 Then
                                    missing = 1
                                End If
                            End If
                        Next
                        If missing = 0 Then
                            code = ""
                            ' Reads only columns A, B, … whose letter is not in this term, turning
                            ' the stored codes back into characters.
                            For k = 1 To columnCount
                                If InStr(terms(row, 0), Chr(k + 64)) = 0 Then
                                    code = code & Chr(codes(other, k))
                                End If
                            Next
                            ' A code containing text 5584 drops the whole contribution. Otherwise
                            ' text-28068 characters are removed before the code is kept.
                            If InStr(code, StringTable2.GetText(5584)) > 0 Then
                                code = ""
                            Else
                                FormatHelpers.RemoveCharacters(code, StringTable2.GetText(28068))
                                implicants(row) = implicants(row) & code
                                code = terms(other, 0)
                                part = ""
                                k = 0
                                cursor = 0

                                ' k now works as an inside-brackets flag, so only letters outside
                                ' the markers are kept. For example, BC(A) yields BC.
                                Do

                                    cursor = cursor + 1
                                    ch = Mid(code, cursor, 1)
                                    If ch = StringTable2.GetText(37187) Then
                                        k = 1
                                    ElseIf ch = StringTable2.GetText(36886) Then
                                        k = 0
                                    End If
                                    If k = 0 Then
                                        If Not (ch = StringTable2.GetText(36886)) And Not (ch = StringTable2.GetText(37187)) Then
                                            part = part & ch
                                        End If
                                    End If
                                Loop Until cursor >= Len(code)
                                If part > "" Then
                                    implicants(row) = implicants(row) & part & StringTable2.GetText(181242)
                                End If
                            End If
                        End If
                    End If

                Next
                ' Drops the last character of the built string, the separator left after the final
                ' entry.
                implicants(row) = Left(implicants(row), Len(implicants(row)) - 1)
            End If
        Next

        '   now work out which factors need to be placed in the marginal tables
        ReDim marginalFlags(rowCount)
        marginalFlags(rowCount) = 1
        ' The last row is always flagged. A term without brackets is flagged only if at least one
        ' of its letters has a factor with Fixed other than 0, and bracketed terms are always
        ' flagged. marginalFlags is sized by rowCount, so settings.TermCount must not exceed it.
        For row = 1 To settings.TermCount
            '   Only need to consider for full factor rows (i.e.
            '   not expanded ones)
            If terms(row, 0) > "" Then
                If InStr(terms(row, 0), StringTable2.GetText(37187)) = 0 Then
                    settings.TermLength = Len(terms(row, 0))
                    For letterPos = 1 To settings.TermLength
                        factorIndex = Asc(Mid(terms(row, 0), letterPos, 1)) - 64
                        If factors(factorIndex).Fixed <> 0 Then
                            marginalFlags(row) = 1
                            Exit For
                        End If
                    Next
                Else
                    marginalFlags(row) = 1
                End If
            End If
        Next

        ' Shrinks codes to a single cell once the implicant strings are built, so its contents are
        ' gone for the caller.
        ReDim codes(0, 0)

    End Sub
#End Region '#Region "Null Text in Columns"

#Region "Set Codes for Contrast Variables"
    ''' <summary>
    ''' Builds the term table: one row per non-empty factor subset plus a final error row, the
    ''' degrees of freedom per row, and for each term a list of the covering terms with the codes of
    ''' the factors they add.
    ''' </summary>
    Public Sub BuildCoverTables(ByRef settings As StatisticalTypes.Options, ByRef factors() As StatisticalTypes.FactorType, ByRef table(,) As String, ByRef coverCodes() As String, ByRef degrees() As Integer, ByRef nonZeroCounts() As Integer, ByRef inTerm() As Integer, ByRef inOther() As Integer, ByRef levels() As Integer)

        Dim product, i, other, j, factorIndex, otherIndex, otherLength, columns, include, fixedValue As Integer
        Dim code, pattern As String

        columns = settings.FactorCount + 1
        ' Error degrees of freedom start at total N-1 and lose each term's degrees of freedom
        ' below.
        settings.ErrorDF = settings.TotalCount - 1
        'set up the big matrix
        ReDim table(settings.TermCount, columns)
        ReDim coverCodes(settings.TermCount)
        ReDim degrees(settings.TermCount)
        ReDim nonZeroCounts(settings.TermCount)

        ' The error row's count is preset to 1. The other rows count their non-zero codes in the
        ' loop further down.
        nonZeroCounts(settings.TermCount) = 1

        'now put in column headings

        For i = 1 To settings.TermCount - 1
            table(i, columns) = StringTable2.GetText(413402)
        Next

        For j = 1 To columns
            table(settings.TermCount, j) = StringTable2.GetText(28068)
        Next

        code = ""
        'first catch the factor combinations:
        For i = 1 To settings.TermCount - 1
            ' Row i includes factor j when bit j-1 of i is set, and the term's degrees of freedom
            ' are the product of (levels-1). Example with levels 3 and 4 and a total count of 24:
            ' A has 2, B has 3 and AB has 6, leaving 23-11 = 12 for error.
            product = 1
            For j = 1 To settings.FactorCount
                'test bit j of the row number
                If (i And 2 ^ (j - 1)) > 0 Then
                    product = product * (levels(j) - 1)
                    code = code & Chr(64 + j)
                End If
            Next j

            settings.ErrorDF = settings.ErrorDF - product

            degrees(i) = product
            table(i, 0) = code
            code = ""
        Next

        degrees(settings.TermCount) = settings.ErrorDF
        table(settings.TermCount, 0) = StringTable2.GetText(166492)

        'Now put in the appropriate codes for each factor in each row

        For i = 1 To settings.TermCount - 1
            pattern = table(i, 0)
            settings.TermLength = Len(pattern)
            'loop over each character location in the string
            For j = 1 To settings.TermLength
                ' Letters map back to factor numbers through Asc-64, so A is 1. A factor with
                ' Fixed of 0 gets text 5584, and any other factor gets text 28068 and adds to the
                ' row's count.
                factorIndex = Asc(Mid(pattern, j, 1)) - 64
                fixedValue = factors(factorIndex).Fixed
                If fixedValue = 0 Then
                    table(i, factorIndex) = StringTable2.GetText(5584)
                Else
                    table(i, factorIndex) = StringTable2.GetText(28068)
                    'here to count the total number of non zero codes
                    nonZeroCounts(i) = nonZeroCounts(i) + 1
                End If
            Next j
        Next i

        For i = 1 To settings.TermCount - 1
            For j = 1 To settings.FactorCount
                If table(i, j) = "" Then
                    ' Factors not in the term are marked with their lower-case letter, so a for
                    ' factor 1.
                    table(i, j) = Chr(96 + j)
                End If
            Next j
        Next i

        '   now write contrast codes to the strings coverCodes

        For i = 1 To settings.TermCount - 1
            pattern = table(i, 0)
            settings.TermLength = Len(pattern)
            '   inTerm holds the codes for the factors in this marg table
            For j = 1 To columns
                ' inTerm and inOther are not resized here, so the caller must give them at least
                ' FactorCount+1 slots.
                inTerm(j) = 0
                inOther(j) = 0
            Next
            For j = 1 To settings.TermLength
                factorIndex = Asc(Mid(pattern, j, 1)) - 64
                inTerm(factorIndex) = 1
            Next
            'start with an empty string
            coverCodes(i) = ""


            ' Checks the error row and every term from the last down to the current one, so a term
            ' is always compared with itself.
            For other = settings.TermCount To i Step -1


                include = 1

                ' A term covers this one only if it contains every factor of this one. The error
                ' row is always accepted.
                If other < settings.TermCount Then
                    'inOther holds the factors of the other row
                    otherLength = Len(table(other, 0))
                    For j = 1 To settings.FactorCount
                        inOther(j) = 0
                    Next
                    For j = 1 To otherLength
                        otherIndex = Asc(Mid(table(other, 0), j, 1)) - 64
                        inOther(otherIndex) = 1
                    Next
                    For j = 1 To settings.FactorCount
                        If inTerm(j) = 1 And inOther(j) = 0 Then
                            include = 0
                        End If
                    Next
                End If

                code = ""

                If include = 1 Then
                    For j = 1 To columns
                        'only use the factors which are not in this term
                        If inTerm(j) <> 1 Then
                            ' Collects the other row's entries in the columns outside this term,
                            ' including the last column, and skips text-28068 entries.
                            If table(other, j) <> StringTable2.GetText(28068) Then
                                code = code & table(other, j)
                            End If
                        End If

                    Next j

                    ' A code containing text 5584 removes that covering term from the list.
                    If InStr(code, StringTable2.GetText(5584)) = 0 Then
                        coverCodes(i) = coverCodes(i) & code & table(other, 0) & StringTable2.GetText(181242)
                    End If
                End If
            Next

            ' Removes the separator left after the last entry.
            If Len(coverCodes(i)) > 1 Then
                coverCodes(i) = Left(coverCodes(i), Len(coverCodes(i)) - 1)
            End If
        Next


        ' The error row uses the error codes already stored in settings and is not built here.
        coverCodes(settings.TermCount) = settings.ErrorCodes

    End Sub

#End Region '#Region "Set Codes for Contrast Variables"

End Module
End Namespace
