' Parses lists of bounds typed as text into paired lower and upper tables, one numeric and one
' text, and uses them to screen data rows. The two parse routines split the upper-cased text into
' items. Each item holding the range separator becomes an ordered pair, and each plain item
' becomes a pair with equal ends; text pairs are marked with -1.7E+308 in the numeric table.
' CheckDateRange reads those tables back through BoundValues and BoundLabels, together with an
' optional date window, to accept or reject a row. The other routines collect rows or variable
' entries into 1-based arrays that grow to 50 slots past the count when full, and append a row
' only when none of its values is missing.
Namespace Charting
    Module BoundsParser
        ''' <summary>
        ''' Turns the texts from StringTable2.GetText(37146) and (76844) into the
        ''' ValueModule.DefaultCode separator, splits on it, and fills one column of textBounds and
        ''' valueBounds per item: row 1 holds the lower end and row 2 the upper. errorMessage stays
        ''' empty on success. A range item that does not split into exactly two parts sets it and
        ''' returns at once, leaving count at the full item count and the later columns unset.
        ''' </summary>
        Public Sub ParseBoundsSplitFirst(ByRef text As String, ByRef count As Integer, ByRef textBounds As String(,), ByRef valueBounds As Double(,), ByRef errorMessage As String)
            Dim index, position, partCount, notNumeric As Integer
            Dim swapValue, upperValue, lowerValue As Double
            Dim upperText As String
            Dim lowerText As String
            Dim swapText As String
            Dim items() As String = Nothing
            Dim bounds() As String = Nothing
            errorMessage = ""
            ' Upper-casing here means every text bound, single items included, is stored
            ' upper-cased, which matches the upper-cased row text that CheckDateRange compares
            ' against.
            Dim work As String = UCase(Trim(text))
            work = Replace(work, StringTable2.GetText(37146), ValueModule.DefaultCode)
            work = Replace(work, StringTable2.GetText(76844), ValueModule.DefaultCode)
            count = LineParser.GetColumnCount((work), ValueModule.DefaultCode, items)
            ' Bounds are used from index 1: row 0 and column 0 exist but are never written, hence
            ' the (2, count) size.
            ReDim valueBounds(2, count), textBounds(2, count)
            For index = 1 To count
                items(index) = Trim(items(index))
                ' An item containing the range separator text becomes a two-ended range; any other
                ' item becomes a single value with equal ends.
                position = InStr(items(index), StringTable2.GetText(844985))
                If position > 0 Then
                    ' The range separator is swapped for the GetText(512915) text so that
                    ' GetColumnCount can split on it; anything other than exactly two parts
                    ' triggers the error below.
                    work = FormatHelpers.ReplaceText(items(index), StringTable2.GetText(844985), StringTable2.GetText(512915))
                    partCount = LineParser.GetColumnCount((work), StringTable2.GetText(512915), bounds)
                    If partCount <> 2 Then errorMessage = StringTable2.GetText(844994) : Exit Sub
                    notNumeric = 0
                    If Not IsNumeric(bounds(1)) Then notNumeric = 1
                    If Not IsNumeric(bounds(2)) Then notNumeric = 1
                    ' Both ends must be numeric for a numeric range; if either is not, the pair is
                    ' kept as text instead.
                    If notNumeric = 0 Then
                        lowerValue = CDbl(bounds(1))
                        upperValue = CDbl(bounds(2))
                        ' Ends are ordered so the lower comes first: "10" and "5" give lower 5 and
                        ' upper 10.
                        If upperValue < lowerValue Then
                            swapValue = upperValue
                            upperValue = lowerValue
                            lowerValue = swapValue
                        End If
                        valueBounds(1, index) = lowerValue
                        valueBounds(2, index) = upperValue
                    Else
                        lowerText = UCase(Trim(bounds(1)))
                        upperText = UCase(Trim(bounds(2)))
                        ' Text ends are ordered by string comparison, so bounds "C" and "A" are
                        ' stored as "A" to "C".
                        If lowerText > upperText Then
                            swapText = upperText
                            upperText = lowerText
                            lowerText = swapText
                        End If
                        textBounds(1, index) = lowerText
                        textBounds(2, index) = upperText
                        ' -1.7E+308 in the numeric table marks this column as text bounds;
                        ' CheckDateRange switches to the text comparison when it finds this value
                        ' in row 1.
                        valueBounds(1, index) = -1.7E+308
                        valueBounds(2, index) = -1.7E+308
                    End If
                Else
                    ' A plain numeric item is a range of one value, e.g. "7" gives 7 to 7.
                    If IsNumeric(items(index)) Then
                        valueBounds(1, index) = CDbl(items(index))
                        valueBounds(2, index) = valueBounds(1, index)
                    Else
                        ' A plain text item matches only text equal to it.
                        textBounds(1, index) = items(index)
                        textBounds(2, index) = items(index)
                        valueBounds(1, index) = -1.7E+308
                        valueBounds(2, index) = -1.7E+308
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Works as ParseBoundsSplitFirst, but before splitting it also turns two more texts into
        ''' the item separator. The GetText(845095) text is always converted. The GetText(50052)
        ''' text is converted only when no range separator appears anywhere in the text. Per-item
        ''' parsing, ordering, the sentinel and the error exit are the same.
        ''' </summary>
        Public Sub ParseBoundsDirect(ByRef text As String, ByRef count As Integer, ByRef textBounds As String(,), ByRef valueBounds As Double(,), ByRef errorMessage As String)
            Dim index, rangePosition, position, partCount, notNumeric As Integer
            Dim swapValue, upperValue, lowerValue As Double
            Dim upperText As String
            Dim lowerText As String
            Dim swapText As String
            Dim items() As String = Nothing
            Dim bounds() As String = Nothing
            errorMessage = ""
            Dim work As String = UCase(Trim(text))
            work = Replace(work, StringTable2.GetText(37146), ValueModule.DefaultCode)
            work = Replace(work, StringTable2.GetText(76844), ValueModule.DefaultCode)
            rangePosition = InStr(work, StringTable2.GetText(844985))
            ' Whenever a range separator is present, the GetText(50052) text is left as it is, so
            ' it acts as an item separator only in text without ranges.
            If rangePosition = 0 Then
                work = Replace(work, StringTable2.GetText(50052), ValueModule.DefaultCode)
            End If
            work = Replace(work, StringTable2.GetText(845095), ValueModule.DefaultCode)
            count = LineParser.GetColumnCount((work), ValueModule.DefaultCode, items)
            ReDim valueBounds(2, count), textBounds(2, count)
            For index = 1 To count
                items(index) = Trim(items(index))
                position = InStr(items(index), StringTable2.GetText(844985))
                If position > 0 Then
                    work = FormatHelpers.ReplaceText(items(index), StringTable2.GetText(844985), StringTable2.GetText(512915))
                    partCount = LineParser.GetColumnCount((work), StringTable2.GetText(512915), bounds)
                    If partCount <> 2 Then errorMessage = StringTable2.GetText(844994) : Exit Sub
                    notNumeric = 0
                    If Not IsNumeric(bounds(1)) Then notNumeric = 1
                    If Not IsNumeric(bounds(2)) Then notNumeric = 1
                    If notNumeric = 0 Then
                        lowerValue = CDbl(bounds(1))
                        upperValue = CDbl(bounds(2))
                        If upperValue < lowerValue Then
                            swapValue = upperValue
                            upperValue = lowerValue
                            lowerValue = swapValue
                        End If
                        valueBounds(1, index) = lowerValue
                        valueBounds(2, index) = upperValue
                    Else
                        lowerText = UCase(Trim(bounds(1)))
                        upperText = UCase(Trim(bounds(2)))
                        If lowerText > upperText Then
                            swapText = upperText
                            upperText = lowerText
                            lowerText = swapText
                        End If
                        textBounds(1, index) = lowerText
                        textBounds(2, index) = upperText
                        valueBounds(1, index) = -1.7E+308
                        valueBounds(2, index) = -1.7E+308
                    End If
                Else
                    If IsNumeric(items(index)) Then
                        valueBounds(1, index) = CDbl(items(index))
                        valueBounds(2, index) = valueBounds(1, index)
                    Else
                        textBounds(1, index) = items(index)
                        textBounds(2, index) = items(index)
                        valueBounds(1, index) = -1.7E+308
                        valueBounds(2, index) = -1.7E+308
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads the column of each of the variableCount variables from rowValues through
        ''' ColumnIndex. The values are appended as a new row's X only if every one is numeric and
        ''' not -1.7E+308. missingCount reports how many were missing; rowCount, capacity and rows
        ''' change only when the row is kept.
        ''' </summary>
        Public Sub AddValidSample(ByRef variableCount As Integer, ByRef variables() As RegressionTypes.ReportRow, ByRef rowValues() As Object, ByRef rowCount As Integer, ByRef capacity As Integer, ByRef rows() As RegressionTypes.CompDataType, ByRef missingCount As Integer)
            'fills the dataset X array with the row of compression data
            Dim i As Integer
            Dim tweight() As Double
            ReDim tweight(variableCount)
            ' Reset on each call, so it counts only this row.
            missingCount = 0
            For i = 1 To variableCount
                If IsNumeric(rowValues(variables(i).ColumnIndex)) Then
                    tweight(i) = CDbl(rowValues(variables(i).ColumnIndex))
                    ' A numeric -1.7E+308 is the missing-value marker and counts as missing, just
                    ' like text.
                    If tweight(i) = -1.7E+308 Then missingCount = missingCount + 1
                Else
                    missingCount = missingCount + 1
                End If
            Next
            If missingCount = 0 Then 'this means we have no missing or text values
                rowCount = rowCount + 1
                ' Growth keeps 50 spare slots: with capacity 100, the 101st row raises capacity to
                ' 151, and ReDim Preserve keeps the earlier rows.
                If rowCount > capacity Then
                    capacity = rowCount + 50
                    ReDim Preserve rows(capacity)
                End If
                ' Each kept row gets its own X array of size variableCount, used from index 1.
                ReDim rows(rowCount).X(variableCount)
                For i = 1 To variableCount
                    rows(rowCount).X(i) = tweight(i)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Like AddValidSample, but also reads momentCount moment variables into XSim. A row is
        ''' kept only when neither the X values nor the moment values have anything missing.
        ''' useMoments and noDateColumn decide how the last moment slot is filled.
        ''' </summary>
        Public Sub AddValidSampleWithSimulation(ByRef variableCount As Integer, ByRef variables() As RegressionTypes.ReportRow, ByRef momentCount As Integer, ByRef momentVariables() As RegressionTypes.ReportRow, ByRef rowValues() As Object, ByRef rowCount As Integer, ByRef capacity As Integer, ByRef rows() As RegressionTypes.CompDataType2, ByRef missingCount As Integer, ByRef useMoments As Integer, ByRef noDateColumn As Integer)
            'fills the dataset X array with the row of compression data
            Dim i As Integer
            Dim tweight() As Double
            ReDim tweight(variableCount)
            Dim moment() As Double
            missingCount = 0
            For i = 1 To variableCount
                If IsNumeric(rowValues(variables(i).ColumnIndex)) Then
                    tweight(i) = CDbl(rowValues(variables(i).ColumnIndex))
                    If tweight(i) = -1.7E+308 Then missingCount = missingCount + 1
                Else : missingCount = missingCount + 1
                End If
            Next
            ReDim moment(momentCount)
            'now check moment vars for missing values
            If (useMoments <> 0) Then
                ' With no date column, the last moment slot is not read from the row but set to 0,
                ' so it never counts as missing.
                If (noDateColumn <> 0) Then
                    For i = 1 To momentCount
                        If i = momentCount Then
                            moment(i) = 0
                        ElseIf IsNumeric(rowValues(momentVariables(i).ColumnIndex)) Then
                            moment(i) = CDbl(rowValues(momentVariables(i).ColumnIndex))
                            If (moment(i) = -1.7E+308) Then missingCount = missingCount + 1
                        Else
                            missingCount = missingCount + 1
                        End If
                    Next
                Else
                    For i = 1 To momentCount
                        If i = momentCount Then
                            ' With a date column, the last moment variable holds a date. It must
                            ' pass ExportHelpers.IsDateText and is stored as its OLE Automation
                            ' date number from ToOADate; anything else counts as missing.
                            If ExportHelpers.IsDateText(rowValues(momentVariables(i).ColumnIndex)) Then
                                moment(i) = CDate(rowValues(momentVariables(i).ColumnIndex)).ToOADate()
                                If (moment(i) = -1.7E+308) Then missingCount = missingCount + 1
                            Else
                                missingCount = missingCount + 1
                            End If
                        ElseIf IsNumeric(rowValues(momentVariables(i).ColumnIndex)) Then
                            moment(i) = CDbl(rowValues(momentVariables(i).ColumnIndex))
                            If (moment(i) = -1.7E+308) Then missingCount = missingCount + 1
                        Else
                            missingCount = missingCount + 1
                        End If
                    Next
                End If
            Else
                ' When moments are not in use, every moment variable, the last one included, is
                ' read as a plain number.
                For i = 1 To momentCount
                    If IsNumeric(rowValues(momentVariables(i).ColumnIndex)) Then
                        moment(i) = CDbl(rowValues(momentVariables(i).ColumnIndex))
                        If (moment(i) = -1.7E+308) Then missingCount = missingCount + 1
                    Else
                        missingCount = missingCount + 1
                    End If
                Next
            End If
            ' Missing values from the X variables and the moment variables add to one count, so a
            ' single missing moment drops the row.
            If (missingCount = 0) Then
                rowCount = rowCount + 1
                If (rowCount > capacity) Then
                    capacity = rowCount + 50
                    ReDim Preserve rows(capacity)
                End If
                ReDim rows(rowCount).X(variableCount)
                For i = 1 To variableCount
                    rows(rowCount).X(i) = tweight(i)
                Next
                ' XSim is sized momentCount and filled from index 1, parallel to X.
                ReDim rows(rowCount).XSim(momentCount)
                For i = 1 To momentCount
                    rows(rowCount).XSim(i) = moment(i)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Appends variable varNo to the list of variables read per row (values, 1-based): count grows
        ''' by one and the new entry is values(count), read as kind says (an _InternalType: 2 reads
        ''' numbers and dates as numbers, anything else as missing, -1.7E+308). The list grows 50
        ''' past count when count passes capacity;
        ''' maxVarNo keeps the largest variable number, the size of the row array the values are read into.
        ''' </summary>
        Public Sub AddValue(ByRef count As Integer, ByVal varNo As Integer, ByRef capacity As Integer, ByRef maxVarNo As Integer, ByVal kind As Integer, ByRef values() As ValueModule.ValueType)
            ' Growth example: with capacity 50, the 51st value raises capacity to 101.
            count = count + 1
            If count > capacity Then
                capacity = count + 50
                ReDim Preserve values(capacity)
            End If
            values(count).VarNo = varNo
            values(count).InternalType = CType(kind, BRAVATRO.Enums._InternalType)
            ' maxVarNo is only ever raised here, never lowered.
            If varNo > maxVarNo Then maxVarNo = varNo
        End Sub

        ''' <summary>
        ''' 1 when the row may be used as a comparable, else 0. With a start or finish limit set, the
        ''' row's date (dateValue) must be known and lie within them (both inclusive). Each of the
        ''' count moment variables must lie in one of its bounds (ParseBoundsSplitFirst): a number
        ''' between the numeric ends, or the upper-cased text between the text ends.
        ''' </summary>
        Public Function CheckDateRange(ByRef count As Integer, ByRef variables() As RegressionTypes.ReportRow, ByRef rowValues() As Object, ByRef hasStart As Integer, ByRef hasFinish As Integer, ByRef startDate As Double, ByRef finishDate As Double, ByRef dateValue As Double) As Integer
            Dim i, j As Integer
            Dim found As Boolean
            Dim value As Object
            Dim text As String
            ' The date window is checked only when at least one limit is set; with neither set,
            ' dateValue is ignored.
            If hasStart <> 0 Or hasFinish <> 0 Then
                ' An unknown date (-1.7E+308) fails whenever any limit exists, even when only one
                ' side is set.
                If dateValue = -1.7E+308 Then Return 0
                If hasStart <> 0 AndAlso dateValue < startDate Then Return 0
                If hasFinish <> 0 AndAlso dateValue > finishDate Then Return 0
            End If
            For i = 1 To count
                ' The value is looked up by VarNumber, not by ColumnIndex as in the AddValidSample
                ' routines, so here rowValues is indexed by variable number.
                value = rowValues(variables(i).VarNumber)
                found = False
                ' Bounds are tried in order and the first match ends the search; with a
                ' validRowsCount of 0 no bound can match and the row fails.
                For j = 1 To variables(i).validRowsCount
                    If variables(i).BoundValues(1, j) <> -1.7E+308 Then
                        ' A numeric bound never matches a text or missing value, so found stays
                        ' False for that bound.
                        If IsNumeric(value) AndAlso CDbl(value) <> -1.7E+308 Then
                            found = CDbl(value) >= variables(i).BoundValues(1, j) And CDbl(value) <= variables(i).BoundValues(2, j)
                        End If
                    Else
                        ' Text bounds compare the trimmed, upper-cased value as a string: with
                        ' bounds "A" to "C", the value " b " matches and "D" does not.
                        text = UCase(Trim(CStr(value)))
                        found = text >= variables(i).BoundLabels(1, j) And text <= variables(i).BoundLabels(2, j)
                    End If
                    If found Then Exit For
                Next j
                ' Every moment variable must match one of its bounds; with count 0, only the date
                ' window decides.
                If Not found Then Return 0
            Next i
            Return 1
        End Function
    End Module
End Namespace
