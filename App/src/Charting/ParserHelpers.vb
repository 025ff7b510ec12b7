' Parses the short text settings of the charting code into numbers and lists: variable numbers and
' ranges given by number or column name, factor lists with a label and type letter, index lists,
' level specs, step scales, bound pairs and distributions, plus a few label-building helpers. Most
' routines first normalise the text with string-table substitutions. They then split it with
' LineParser on the list code, or into words when that code is absent, split each item again on
' the range symbol, and expand ranges into 1-based arrays that start at 100 slots and grow by 100.
' A column name is resolved through LineParser.LookupName over ReportSettings.ColumnNames, and the
' value it leaves is raised by one. ReportSettings.SortColumnIndex serves as the upper bound for
' variable numbers. Errors are raised as 33000 with the message in Err.Description, unless the
' caller passes silent, in which case the message is only left in the ByRef argument.
Namespace Charting
Module ParserHelpers

    ''' <summary>
    ''' Reads one factor item. Up to two bracketed labels are cut out of the text, and what is left
    ''' is one variable, or two split on the range symbol, each given as a number or a column name.
    ''' The label may carry a type letter after ValueModule.Separator. All results go out through
    ''' the ByRef arguments; firstVar 0 means the item named no usable variable, and LoadFactors
    ''' then drops it.
    ''' </summary>
    Public Sub ParseFactorSpec(ByRef spec As String, ByRef firstVar As Integer, ByRef lastVar As Integer, ByRef factorLabel As String, ByRef factorType As Integer, ByRef mode As Integer, ByRef defaultType As Integer)
        Dim parts() As String
        Dim textLength As Integer
        Dim openPos As Integer
        Dim partCount As Integer
        Dim firstLabel As String
        Dim secondLabel As String
        Dim defaultLabel As String
        ' The mode also supplies the label that is used when the label text later splits into zero
        ' parts.
        Select Case mode
            Case -1
                defaultLabel = "TIME"
            Case 0
                defaultLabel = "ALL_FACTORS"
            Case Else
                defaultLabel = "OTHERS"
        End Select
        factorLabel = defaultLabel
        firstLabel = ""
        secondLabel = ""
        firstVar = 0
        firstVar = 0
        Dim closePos As Integer
        Dim text As String
        text = Trim(spec)
        If (Len(spec) < 1) Then Exit Sub
        ReDim parts(1)
        ' First bracket pass, using the two bracketing symbols from the string table. Example:
        ' opening symbol at 2 and closing at 6 in a 7-character text; Mid copies characters 2..6
        ' (length 5) into the label, and text keeps character 1 plus the last character.
        openPos = InStr(text, StringTable2.GetText(37187))
        Dim remainder As String
        Dim symbol As String
        ' An opening symbol at position 1 is not taken, so a label is only found after at least
        ' one character of variable text, and only when it opens before the first closing symbol.
        If (openPos > 1) Then
            closePos = InStr(text, StringTable2.GetText(36886))
            If (closePos > 0) Then
                If (openPos < closePos) Then
                    firstLabel = Mid(text, openPos, closePos - openPos + 1)
                    symbol = StringTable2.GetText(37187)
                    Call FormatHelpers.FU_EscapeSymbol(firstLabel, symbol)
                    symbol = StringTable2.GetText(36886)
                    Call FormatHelpers.FU_EscapeSymbol(firstLabel, symbol)
                    remainder = Left(text, openPos - 1)
                    textLength = Len(text)
                    If (textLength > closePos) Then remainder = remainder & Right(text, textLength - closePos)
                    text = remainder
                End If
            End If
        End If
        ' Second pass over the shortened text, so a second bracketed label can be captured; the
        ' first label still takes precedence below.
        openPos = InStr(text, StringTable2.GetText(37187))
        If (openPos > 1) Then
            closePos = InStr(text, StringTable2.GetText(36886))
            If (closePos > 0) Then
                If (openPos < closePos) Then
                    secondLabel = Mid(text, openPos, closePos - openPos + 1)
                    symbol = StringTable2.GetText(37187)
                    Call FormatHelpers.FU_EscapeSymbol(secondLabel, symbol)
                    symbol = StringTable2.GetText(36886)
                    Call FormatHelpers.FU_EscapeSymbol(secondLabel, symbol)
                    remainder = Left(text, openPos - 1)
                    textLength = Len(text)
                    If (textLength > closePos) Then remainder = remainder & Right(text, textLength - closePos)
                    text = remainder
                End If
            End If
        End If
        ' One part gives a single variable and two give a range; any other count sets both ends to
        ' 0, which makes the caller skip the item.
        partCount = LineParser.GetColumnCount(text, StringTable2.GetText(328418), parts)
        Select Case partCount
            Case 1
                If IsNumeric(parts(1)) Then
                    firstVar = MathHelper.ParseIntegerPart(parts(1))
                Else
                    ' For a name, the preset value is handed to LookupName and the result is
                    ' raised by one to give the variable number.
                    firstVar = ReportSettings.SortColumnIndex
                    Call LineParser.LookupName(ReportSettings.ColumnNames, firstVar, UCase(parts(1)))
                    firstVar = firstVar + 1
                End If
                lastVar = firstVar
            Case 2
                If IsNumeric(parts(1)) Then
                    firstVar = MathHelper.ParseIntegerPart(parts(1))
                Else
                    firstVar = ReportSettings.SortColumnIndex
                    Call LineParser.LookupName(ReportSettings.ColumnNames, firstVar, UCase(parts(1)))
                    firstVar = firstVar + 1
                End If
                If IsNumeric(parts(2)) Then
                    lastVar = MathHelper.ParseIntegerPart(parts(2))
                Else
                    lastVar = ReportSettings.SortColumnIndex
                    Call LineParser.LookupName(ReportSettings.ColumnNames, lastVar, UCase(parts(2)))
                    lastVar = lastVar + 1
                End If
            Case Else
                firstVar = 0
                lastVar = 0
        End Select
        firstLabel = Trim(firstLabel)
        secondLabel = Trim(secondLabel)
        factorLabel = Trim(factorLabel)
        ' Label precedence: the first bracketed label, then the second, then the default chosen
        ' from mode.
        If (Len(firstLabel) > 0) Then
            factorLabel = firstLabel
        ElseIf (Len(secondLabel) > 0) Then
            factorLabel = secondLabel
        End If
        ' A label in the form name, Separator, type: only the upper-cased first letter of the type
        ' part counts. D, A, Q and one string-table letter give 0, C 1, L 2, O 3, R 4, H 5, and
        ' any other letter gives 0.
        If (InStr(factorLabel, ValueModule.Separator) > 0) Then
            partCount = LineParser.GetColumnCount(factorLabel, ValueModule.Separator, parts)
            Select Case partCount
                Case 0
                    factorLabel = defaultLabel
                    factorType = defaultType
                Case 1
                    factorLabel = Trim(parts(1))
                    factorType = defaultType
                Case Else
                    factorLabel = Trim(parts(1))
                    parts(2) = UCase(Trim(parts(2)))
                    ' An empty type part keeps defaultType and leaves early, after factorLabel has
                    ' already been set from the first part.
                    If (Len(parts(2)) = 0) Then
                        factorType = defaultType
                        Exit Sub
                    End If
                    parts(2) = Left(parts(2), 1)
                    Select Case parts(2)
                        Case "D", "A", "Q", StringTable2.GetText(2547) : factorType = 0
                        Case "C" : factorType = 1
                        Case "L" : factorType = 2
                        Case "O" : factorType = 3
                        Case "R" : factorType = 4
                        Case "H" : factorType = 5
                        Case Else : factorType = 0
                    End Select
            End Select
        Else
            factorType = defaultType
        End If
    End Sub

    ''' <summary>
    ''' Turns a whole factor list into factors(1..factorCount), one entry per variable. Each item
    ''' goes through ParseFactorSpec, and ranges are expanded variable by variable, each copy
    ''' carrying the item's type and reference. The entries are then copied into FactorType records,
    ''' with name and label taken from ExportHelpers.
    ''' </summary>
    Sub LoadFactors(ByRef spec As String, ByRef mode As Integer, ByRef defaultType As Integer, ByRef factorCount As Integer, ByRef factors() As StatisticalTypes.FactorType)
        Dim factorType As Integer
        Dim types() As Integer
        Dim index As Integer
        Dim capacity As Integer
        Dim partCount As Integer
        Dim factorLabel As String
        Dim references() As Object
        Dim text As String
        Dim parts(0) As String
        Dim spareParts(0) As String
        ReDim references(0)
        ReDim types(0)
        Dim varNo As Integer
        Dim firstVar As Integer
        Dim lastVar As Integer
        Dim varNumbers(0) As Integer
        text = Trim(spec)
        ' The first six replacements map alternative characters onto a smaller set, so the later
        ' steps only deal with the bracket pair, the list codes and the range symbol.
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(118599), StringTable2.GetText(50052))
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(49368), StringTable2.GetText(37187))
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(328400), StringTable2.GetText(318739))
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(279486), StringTable2.GetText(318739))
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(328405), StringTable2.GetText(171998))
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(328410), StringTable2.GetText(171998))
        ' From here on, RemoveOutside and ReplaceOutside act only outside the bracket pair.
        ' Separators outside are parked on a temporary code (328415). The following global
        ' replacements therefore only reach characters still inside brackets, which become
        ' DefaultCode. The parked code finally becomes ValueModule.Separator. Parking has to come
        ' first; otherwise outside separators would also turn into DefaultCode.
        text = LineParser.RemoveOutside(text, StringTable2.GetText(50052), StringTable2.GetText(37187), StringTable2.GetText(36886))
        text = LineParser.ReplaceOutside(text, StringTable2.GetText(37146), StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
        text = LineParser.ReplaceOutside(text, StringTable2.GetText(76844), StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
        text = LineParser.ReplaceOutside(text, ValueModule.Separator, StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
        text = LineParser.ReplaceOutside(text, ValueModule.DefaultCode, StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(37146), ValueModule.DefaultCode)
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(76844), ValueModule.DefaultCode)
        text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(328415), ValueModule.Separator)
        ' If nothing is left after normalising, factorCount is 0 and the factors array is left as
        ' it came in.
        If (Len(text) < 1) Then
            factorCount = 0
            Exit Sub
        End If
        ReDim parts(1) : ReDim spareParts(1)
        capacity = 100
        ReDim varNumbers(capacity) : ReDim references(capacity) : ReDim types(capacity)
        factorLabel = ""
        ' Items are split on DefaultCode when any is left, otherwise into words.
        If (InStr(text, ValueModule.DefaultCode) > 0) Then
            partCount = LineParser.GetColumnCount(text, ValueModule.DefaultCode, parts)
        Else
            partCount = LineParser.SplitWords(text, parts)
        End If
        factorCount = 0
        ' A SortColumnIndex of 0 is set to 256 in the shared ReportSettings, so later code that
        ' reads it sees the new bound as well.
        If (ReportSettings.SortColumnIndex = 0) Then ReportSettings.SortColumnIndex = 256
        For index = 1 To partCount
            Call ParseFactorSpec(parts(index), firstVar, lastVar, factorLabel, factorType, mode, defaultType)
            If (firstVar > 0) Then
                ' A reversed range is swapped. The range is used only when both ends lie in
                ' 1..SortColumnIndex; otherwise the whole item is skipped, not cut. Example: an
                ' item naming 7 and 3 becomes 3..7 and adds five entries.
                If (firstVar > lastVar) Then Call MathHelper.FI_Swap(firstVar, lastVar)
                If (0 < firstVar And lastVar <= ReportSettings.SortColumnIndex And firstVar <= ReportSettings.SortColumnIndex And lastVar > 0) Then
                    For varNo = firstVar To lastVar
                        factorCount = factorCount + 1
                        ' The three parallel work arrays grow together by 100, so their slots
                        ' always line up by factor number.
                        If (factorCount > capacity) Then
                            capacity = capacity + 100
                            ReDim Preserve varNumbers(capacity)
                            ReDim Preserve references(capacity)
                            ReDim Preserve types(capacity)
                        End If
                        varNumbers(factorCount) = varNo
                        ' Type 5 always takes the reference TIME, whatever the label. Other types
                        ' set type and reference only for a non-empty label, storing a numeric
                        ' label as a Double. With an empty label the slot keeps its default type 0
                        ' and no reference.
                        Select Case factorType
                            Case 5
                                types(factorCount) = factorType
                                references(factorCount) = "TIME"
                            Case Else
                                If (Len(factorLabel) > 0) Then
                                    types(factorCount) = factorType
                                    If (IsNumeric(factorLabel)) Then
                                        references(factorCount) = MathHelper.ReadDouble(factorLabel)
                                    Else
                                        references(factorCount) = factorLabel
                                    End If
                                End If
                        End Select
                    Next
                End If
            End If
        Next
        ReDim parts(0) : ReDim spareParts(0)
        text = ""
        If (factorCount > 0) Then
            ' Slot 0 stays unused. Records are only filled for factors that were found, so with
            ' factorCount 0 the caller's array is not resized.
            ReDim factors(factorCount)
            For index = 1 To factorCount
                factors(index).Var.VarNo = varNumbers(index)
                factors(index).VarName = ExportHelpers.BuildLabel(0, 0, 0, factors(index).Var.VarNo)
                factors(index).VarLabel = ExportHelpers.GetVariableLabel(factors(index).Var.VarNo)
                factors(index).C_Type = types(index)
                ' A slot that never got a reference has Len 0 and gives RefFlag 0 with an empty
                ' Ref; any other reference gives RefFlag 1, with numbers read back as Double.
                If (Len(references(index)) = 0) Then
                    factors(index).RefFlag = 0
                    factors(index).Ref = ""
                Else
                    factors(index).RefFlag = 1
                    Select Case IsNumeric(references(index))
                        Case False : factors(index).Ref = references(index)
                        Case Else : factors(index).Ref = MathHelper.ReadDouble(references(index))
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces each column name found in text with that column's label, in two passes through
    ''' numbered placeholders. Replacing names directly with labels would let a later name match
    ''' inside a label inserted earlier. Columns are visited in ReportSettings.ColumnOrder order, so
    ''' when one name contains another, the one visited first claims the text.
    ''' </summary>
    Public Function SubstituteLabels(ByVal text As String) As String
        Dim result As String
        result = text
        Call ExportHelpers.FSR_SaveVariables()
        Dim placeholders(ReportSettings.SortColumnIndex) As String
        Dim column As Integer
        Dim index As Integer
        Dim labelColumn As Integer
        Dim labelIndex As Integer
        For index = 1 To ReportSettings.SortColumnIndex
            column = ReportSettings.ColumnOrder(index)
            If (InStr(result, ReportSettings.ColumnNames(column)) > 0) Then
                ' Example: column 12 is written as @12@ in the first pass, then swapped for
                ' ColumnLabels(12) in the second.
                placeholders(column) = "@" & column.ToString & "@"
                result = Replace(result, ReportSettings.ColumnNames(column), placeholders(column))
            End If
        Next
        For labelIndex = 1 To ReportSettings.SortColumnIndex
            labelColumn = ReportSettings.ColumnOrder(labelIndex)
            If (InStr(result, placeholders(labelColumn)) > 0) Then
                result = Replace(result, placeholders(labelColumn), ReportSettings.ColumnLabels(labelColumn))
            End If
        Next
        SubstituteLabels = result
    End Function

    ''' <summary>
    ''' Builds indices(1..indexCount) from a list of numbers, column names and two-ended ranges,
    ''' each checked against 1..maxIndex. Duplicates are kept, so the same index given twice appears
    ''' twice. An unknown name sets message and raises 33000; with silent it leaves instead, keeping
    ''' the indices from the items before it. An empty result with a nonzero mustMatch also raises
    ''' unless silent.
    ''' </summary>
    Public Sub ParseIndexList(ByRef mustMatch As Integer, ByRef spec As String, ByVal maxIndex As Integer, ByRef indexCount As Integer, ByRef indices() As Integer, Optional ByVal silent As Boolean = False, Optional ByRef message As String = "")
        Dim index As Integer
        Dim capacity As Integer
        Dim partCount As Integer
        Dim boundCount As Integer
        Dim text As String
        Dim value As Integer
        Dim lowerValue As Integer
        Dim upperValue As Integer
        Dim parts() As String
        Dim bounds() As String
        Dim firstName As String
        Dim secondName As String
        Dim lastName As String
        text = Trim(spec)
        ' A blank spec leaves indices untouched, so the mustMatch check at the end is the only
        ' thing that can still happen.
        If (ButtonFactory.IsBlank(text)) Then
            indexCount = 0
        Else
            text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(37146), ValueModule.DefaultCode)
            text = FormatHelpers.FU_ReplaceCharInStr2(text, StringTable2.GetText(76844), ValueModule.DefaultCode)
            If (Len(text) < 1) Then
                indexCount = 0
            Else
                ReDim parts(1) : ReDim bounds(1)
                capacity = 100
                ReDim indices(capacity)
                Call FormatHelpers.FU_EscapeSymbol(text, StringTable2.GetText(175664))
                Call FormatHelpers.FU_EscapeSymbol(text, StringTable2.GetText(313260))
                ' The two alternative list characters were mapped onto DefaultCode just above, so
                ' any of the three separates items; without any, the text is split into words.
                If (InStr(text, ValueModule.DefaultCode) > 0) Then
                    partCount = LineParser.GetColumnCount(text, ValueModule.DefaultCode, parts)
                Else
                    partCount = LineParser.SplitWords(text, parts)
                End If
                indexCount = 0
                For index = 1 To partCount
                    text = Trim(parts(index))
                    If (Len(text) > 0) Then
                        boundCount = LineParser.GetColumnCount(text, StringTable2.GetText(328418), bounds)
                        Select Case boundCount
                            Case 1
                                If (IsNumeric(bounds(1))) Then
                                    lowerValue = MathHelper.ParseIntegerPart(bounds(1))
                                Else
                                    ' lowerValue is preset to maxIndex before the lookup; a
                                    ' negative value afterwards means the name was not found.
                                    ' Raising the value by one yields the 1-based index.
                                    lowerValue = maxIndex
                                    firstName = FormatHelpers.CleanName(bounds(1), False)
                                    Call LineParser.LookupName(ReportSettings.ColumnNames, lowerValue, UCase(firstName))
                                    If (lowerValue < 0) Then
                                        message = FormatHelpers.FU_QuoteText(firstName, False) & StringTable2.GetText(1062935)
                                        ' In silent mode the sub exits here, so message holds the
                                        ' failing name and indexCount counts only the items before
                                        ' it.
                                        If (silent) Then Exit Sub
                                        Err.Description = message : Err.Raise(33000)
                                    End If
                                    lowerValue = lowerValue + 1
                                End If
                                upperValue = lowerValue
                            Case 2
                                If (IsNumeric(bounds(1))) Then
                                    lowerValue = MathHelper.ParseIntegerPart(bounds(1))
                                Else
                                    lowerValue = maxIndex
                                    secondName = FormatHelpers.CleanName(bounds(1), False)
                                    Call LineParser.LookupName(ReportSettings.ColumnNames, lowerValue, UCase(secondName))
                                    If (lowerValue < 0) Then
                                        message = FormatHelpers.FU_QuoteText(secondName, False) & StringTable2.GetText(1062935)
                                        If (silent) Then Exit Sub
                                        Err.Description = message : Err.Raise(33000)
                                    End If
                                    lowerValue = lowerValue + 1
                                End If
                                If (IsNumeric(bounds(2))) Then
                                    upperValue = MathHelper.ParseIntegerPart(bounds(2))
                                Else
                                    upperValue = maxIndex
                                    lastName = FormatHelpers.CleanName(bounds(2), False)
                                    Call LineParser.LookupName(ReportSettings.ColumnNames, upperValue, UCase(lastName))
                                    If (upperValue < 0) Then
                                        message = FormatHelpers.FU_QuoteText(lastName, False) & StringTable2.GetText(1062935)
                                        If (silent) Then Exit Sub
                                        Err.Description = message : Err.Raise(33000)
                                    End If
                                    upperValue = upperValue + 1
                                End If
                            Case Else
                                lowerValue = 0 : upperValue = 0
                        End Select
                        ' Reversed ends are swapped. A range reaching outside 1..maxIndex is
                        ' dropped whole and without error: with maxIndex 10, a range 8..12 adds
                        ' nothing, not 8..10.
                        If (lowerValue > upperValue) Then Call MathHelper.FI_Swap(lowerValue, upperValue)
                        If (0 < lowerValue And upperValue <= maxIndex And lowerValue <= maxIndex And upperValue > 0) Then
                            For value = lowerValue To upperValue
                                indexCount = indexCount + 1
                                If (indexCount > capacity) Then
                                    capacity = capacity + 100
                                    ReDim Preserve indices(capacity)
                                End If
                                indices(indexCount) = value
                            Next
                        End If
                    End If
                Next
                ReDim parts(0) : ReDim bounds(0)
                text = ""
            End If
        End If
        ' Only an empty result triggers this; items that were dropped for being out of range add
        ' nothing, so a list of only such items raises here as well.
        If (mustMatch <> 0 And indexCount = 0 AndAlso Not silent) Then
            message = StringTable2.GetText(1227777)
            Err.Description = message : Err.Raise(33000)
        End If
    End Sub

    ''' <summary>
    ''' Reads a level spec around marker. Marker alone gives level 1, count 1. A number followed by
    ''' marker gives that level with count 1. Marker followed by count[,offset] starts at level 1. A
    ''' start, then marker, then count[,offset] starts at that start level. Every number must lie in
    ''' minValue..maxValue, otherwise it becomes 0. firstLevel 0 means no levels.
    ''' </summary>
    Sub ParseLevelSpec(ByRef spec As String, ByRef marker As String, ByRef minValue As Integer, ByRef maxValue As Integer, ByRef firstLevel As Integer, ByRef levelCount As Integer, ByRef levelOffset As Integer)
        Dim markerPos As Integer
        Dim formKind As Integer
        Dim specLength As Integer
        Dim partCount As Integer
        Dim parts() As String
        Dim singleValue As Double
        Dim startValue As Double
        Dim rest As String
        Dim countValue As Double
        Dim offsetValue As Double
        Dim head As String
        markerPos = InStr(spec, marker)
        firstLevel = 0 : levelCount = 0
        ' Without the marker, firstLevel and levelCount become 0 and levelOffset keeps whatever
        ' the caller passed.
        If (markerPos = 0) Then Exit Sub
        specLength = Len(spec)
        If (specLength = 1) Then
            firstLevel = 1 : levelCount = 1 : levelOffset = 0
            Exit Sub
        End If
        ' Example with range 1..10: 4 followed by marker gives firstLevel 4 and count 1, while 12
        ' followed by marker gives all zeros.
        If (Right(spec, 1) = marker) Then
            head = Left(spec, specLength - 1)
            singleValue = MathHelper.ParseIntegerPart(head)
            If (minValue <= singleValue And singleValue <= maxValue) Then
                firstLevel = singleValue : levelCount = 1 : levelOffset = 0
            Else
                firstLevel = 0 : levelCount = 0 : levelOffset = 0
            End If
            Exit Sub
        ElseIf (Left(spec, 1) = marker) Then
            rest = Right(spec, specLength - 1)
            formKind = 1
        Else
            rest = Right(spec, specLength - markerPos)
            formKind = 2
        End If
        ' The part after the marker is count, then an optional offset, separated by commas; any
        ' other number of parts gives count 0.
        partCount = LineParser.GetColumnCount(rest, ",", parts)
        Select Case partCount
            Case 1
                countValue = MathHelper.ParseIntegerPart(parts(1))
                offsetValue = 0
            Case 2
                countValue = MathHelper.ParseIntegerPart(parts(1))
                offsetValue = MathHelper.ParseIntegerPart(parts(2))
            Case Else
                countValue = 0 : offsetValue = 0
        End Select
        If (minValue <= countValue And countValue <= maxValue) Then
            levelCount = Int(countValue)
        Else
            levelCount = 0
        End If
        If (minValue <= offsetValue And offsetValue <= maxValue) Then
            levelOffset = Int(offsetValue)
        Else
            levelOffset = 0
        End If
        ' The offset is kept below the count. Count 3 with offset 5 gives offset 2, and count 0
        ' gives -1, which the next check turns into 0. Example, range 1..10: 2, marker, 5,1 gives
        ' firstLevel 2, count 5, offset 1.
        If (levelCount < (levelOffset + 1)) Then levelOffset = levelCount - 1
        If (levelOffset < 0) Then levelOffset = 0
        Select Case formKind
            Case 1
                firstLevel = 1
                If (levelCount = 0) Then firstLevel = 0
            Case Else
                head = Left(spec, markerPos - 1)
                startValue = MathHelper.ParseIntegerPart(head)
                If (minValue <= startValue And startValue <= maxValue) Then
                    firstLevel = Int(startValue)
                Else
                    firstLevel = 0
                End If
                ' In the start form, an out-of-range start or a zero count clears all three
                ' outputs.
                If (firstLevel = 0 Or levelCount = 0) Then
                    firstLevel = 0 : levelCount = 0 : levelOffset = 0
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A single number inside the bracket pair means that many equal steps over range; anything
    ''' else is read as an explicit list with practically no limits. Example: range 100 and 5 give
    ''' step 20 and steps 20, 40, 60, 80, 100. The rounded step is what gets added up, so the last
    ''' step equals range only when rounding leaves the step unchanged.
    ''' </summary>
    Sub ParseStepScale(ByRef spec As String, ByRef range As Double, ByRef stepCount As Integer, ByRef steps() As Double)
        Dim index As Integer
        Dim stepSize As Double
        Dim value As Double
        Dim text As String
        text = Trim(spec)
        If (Left(text, 1) = StringTable2.GetText(37187) And Right(text, 1) = StringTable2.GetText(36886)) Then
            Call FormatHelpers.FU_EscapeSymbol(text, StringTable2.GetText(37187))
            Call FormatHelpers.FU_EscapeSymbol(text, StringTable2.GetText(36886))
            value = MathHelper.ParseIntegerPart(text)
            ' Counts of 3 or less, or over 1000, become 20, which also keeps the divisor away from
            ' zero.
            If (value > 1000 Or value <= 3) Then value = 20
            stepCount = Int(value)
            stepSize = MathHelper.RoundValue(range / Int(value))
            ReDim steps(stepCount)
            value = 0
            For index = 1 To stepCount
                value = value + stepSize : steps(index) = value
            Next
        Else
            stepCount = LineParser.FU_ReadArrayFromString(0, spec, steps, -1.7E+308, 1.7E+308)
        End If
    End Sub

    ''' <summary>
    ''' Reads a list of lower-upper pairs into lowerBounds and upperBounds(1..n) and returns n, the
    ''' number of items, counting empty or invalid ones. Their slots stay 0. Both ends must be
    ''' numeric and lie in 1..200000 after swapping, otherwise the pair is skipped. Each kept pair
    ''' must start above the previous slot's upper bound, else error 32004; a skipped previous pair
    ''' leaves 0 there, so the check passes.
    ''' </summary>
    Public Function ParseBoundPairs(ByRef spec As String, ByRef lowerBounds() As Integer, ByRef upperBounds() As Integer, ByRef openMark As String, ByRef closeMark As String) As Integer
        Dim index As Integer
        Dim pairCount As Integer
        Dim valueCount As Integer
        Dim text As String
        Dim lowerValue As Double
        Dim upperValue As Double
        Dim pairs() As String
        Dim values() As String
        text = UCase(spec)
        Call FormatHelpers.FU_EscapeSymbol(text, StringTable2.GetText(50052))
        text = FormatHelpers.FU_ReplaceCharInStr(text, openMark, closeMark)
        text = Replace(text, StringTable2.GetText(37146), ValueModule.DefaultCode)
        text = Replace(text, StringTable2.GetText(76844), ValueModule.DefaultCode)
        If (Len(text) < 1) Then ParseBoundPairs = 0 : Exit Function
        ReDim pairs(1) : ReDim values(1)
        pairCount = LineParser.GetColumnCount(text, ValueModule.DefaultCode, pairs)
        ReDim lowerBounds(pairCount) : ReDim upperBounds(pairCount)
        For index = 1 To pairCount
            text = Trim(pairs(index))
            If (Len(text) > 0) Then
                valueCount = LineParser.GetColumnCount(text, StringTable2.GetText(328418), values)
                Select Case valueCount
                    Case 2
                        If (IsNumeric(values(1))) Then
                            lowerValue = MathHelper.ParseIntegerPart(values(1))
                        Else
                            ' A non-numeric end is set to a large negative value so that the
                            ' clamps below turn it into 0 and the pair is skipped.
                            lowerValue = -1.7E+308
                        End If
                        If (IsNumeric(values(2))) Then
                            upperValue = MathHelper.ParseIntegerPart(values(2))
                        Else
                            upperValue = -1.7E+308
                        End If
                    Case Else
                        lowerValue = -1.7E+308
                        upperValue = -1.7E+308
                End Select
                If (lowerValue < 0) Then lowerValue = 0
                If (upperValue < 0) Then upperValue = 0
                If (lowerValue > 200000) Then lowerValue = 0
                If (upperValue > 200000) Then upperValue = 0
                ' Example: 5 and 3 become 3..5, while 0 and 4 leave a lower bound of 0 and the
                ' pair is skipped.
                If (lowerValue > upperValue) Then Call MathHelper.FD_Swap(lowerValue, upperValue)
                If (lowerValue > 0 And upperValue > 0) Then
                    lowerBounds(index) = lowerValue
                    upperBounds(index) = upperValue
                    If (index > 1) Then
                        If (upperBounds(index - 1) >= lowerBounds(index)) Then
                            Error 32004
                        End If
                    End If
                End If
            End If
        Next
        ReDim pairs(0) : ReDim values(0)
        text = ""
        ParseBoundPairs = pairCount
    End Function

    ''' <summary>
    ''' Reads a list of single values or ranges as magnitudes: each number is taken by absolute
    ''' value, and a single n gives n..n. With only the second end numeric, the lower end is 1; a
    ''' non-numeric second end means no upper limit (Int32.MaxValue). Example: an item of 3 alone
    ''' gives 3..3, and -7 alone gives 7..7.
    ''' </summary>
    Sub ParseAbsBounds(ByRef mustMatch As Integer, ByRef spec As String, ByRef boundCount As Integer, ByRef lowerBounds() As Integer, ByRef upperBounds() As Integer, Optional ByVal silent As Boolean = False, Optional ByRef message As String = "")
        Dim valueCount As Integer
        Dim text As String
        Dim lowerValue As Integer
        Dim upperValue As Integer
        Dim parts() As String
        Dim values() As String
        Dim index As Integer
        text = UCase(spec)
        Call FormatHelpers.FU_EscapeSymbol(text, StringTable2.GetText(50052))
        text = Replace(text, StringTable2.GetText(37146), ValueModule.DefaultCode)
        text = Replace(text, StringTable2.GetText(76844), ValueModule.DefaultCode)
        If (Len(text) < 1) Then
            boundCount = 0
        Else
            ReDim parts(1) : ReDim values(1)
            boundCount = LineParser.GetColumnCount(text, ValueModule.DefaultCode, parts)
            ReDim lowerBounds(boundCount) : ReDim upperBounds(boundCount)
            For index = 1 To boundCount
                text = Trim(parts(index))
                If (Len(text) > 0) Then
                    valueCount = LineParser.GetColumnCount(text, StringTable2.GetText(328418), values)
                    Select Case valueCount
                        Case 1
                            If (IsNumeric(values(1))) Then
                                lowerValue = Math.Abs(MathHelper.ParseIntegerPart(values(1)))
                            Else
                                ' A single non-numeric value, or a range with neither end numeric,
                                ' sets message and raises 33000, or leaves at once when silent.
                                message = FormatHelpers.FU_QuoteText(values(1), False) & StringTable2.GetText(1227874)
                                If (silent) Then Exit Sub
                                Err.Description = message : Err.Raise(33000)
                            End If
                            upperValue = lowerValue
                        Case 2
                            If (IsNumeric(values(1))) Then
                                lowerValue = Math.Abs(MathHelper.ParseIntegerPart(values(1)))
                            ElseIf (IsNumeric(values(2))) Then
                                lowerValue = 1
                            Else
                                message = FormatHelpers.FU_QuoteText(text, False) & StringTable2.GetText(1227915)
                                If (silent) Then Exit Sub
                                Err.Description = message : Err.Raise(33000)
                            End If
                            If (IsNumeric(values(2))) Then
                                upperValue = Math.Abs(MathHelper.ParseIntegerPart(values(2)))
                            Else
                                upperValue = Int32.MaxValue
                            End If
                            If (lowerValue > upperValue) Then Call MathHelper.FD_Swap(lowerValue, upperValue)
                        Case Else
                            lowerValue = 0 : upperValue = 0
                    End Select
                    ' A pair containing 0 leaves its slot at 0 without error.
                    If (lowerValue > 0 And upperValue > 0) Then
                        lowerBounds(index) = lowerValue
                        upperBounds(index) = upperValue
                    End If
                End If
            Next
            ReDim parts(0) : ReDim values(0)
            text = ""
        End If
        ' boundCount counts items, not valid pairs, so a list made only of zero pairs passes this
        ' check.
        If (mustMatch <> 0 And boundCount = 0 AndAlso Not silent) Then
            message = StringTable2.GetText(1227976)
            Err.Description = message : Err.Raise(33000)
        End If
    End Sub

    ''' <summary>
    ''' Splits text on any character in delimiters, except inside double quotes (code 34), which
    ''' toggle a quoted state and stay in the parts. The result is 1-based and trimmed, with at
    ''' least one part. Empty text gives one empty part, and adjacent delimiters give empty parts.
    ''' Example: a,"b,c",d split on commas gives 3 parts.
    ''' </summary>
    Public Function SplitTopLevel(ByVal text As String, ByVal delimiters As String, ByRef parts() As String) As Integer
        Dim charCode As Integer
        Dim startPos As Integer
        Dim inQuotes As Integer
        Dim partCount As Integer
        Dim pos As Integer
        Dim length As Integer
        Dim capacity As Integer
        ' There can never be more than Len(text)+1 parts, so this capacity is enough without
        ' growing.
        capacity = Len(text) + 5
        ReDim parts(capacity)
        startPos = 1
        partCount = 1
        inQuotes = 0
        For pos = 1 To Len(text)
            charCode = Asc(Mid(text, pos, 1))
            If (charCode = 34) Then
                If (inQuotes = 0) Then
                    inQuotes = 1
                Else
                    inQuotes = 0
                End If
            ElseIf (inQuotes = 0) Then
                If (InStr(delimiters, Mid(text, pos, 1)) <> 0) Then
                    length = pos - startPos
                    If (length > 0) Then parts(partCount) = Mid(text, startPos, length) Else parts(partCount) = ""
                    partCount = partCount + 1 : startPos = pos + 1
                End If
            End If
        Next
        parts(partCount) = Mid(text, startPos)
        ReDim Preserve parts(partCount)
        For length = 1 To partCount
            parts(length) = Trim(parts(length))
        Next
        Return partCount
    End Function

    ''' <summary>
    ''' Fills a distribution title from titleText, or from defaultTitle when that is blank. With no
    ''' words, N becomes 1 and all strings are empty. With one word, Label and Word2 are the whole
    ''' text and Word1 keeps its earlier value. With two or more, Label is the whole text and Word1
    ''' and Word2 are the first two words.
    ''' </summary>
    Sub ParseDistTitle(ByRef titleText As String, ByRef title As ChartDataModule.DistTitleType, ByRef defaultTitle As String)
        Dim text As String
        text = Trim(titleText)
        If (Len(text) = 0) Then text = defaultTitle
        Dim words(2) As String
        title.N = LineParser.SplitWords(text, words)
        Select Case title.N
            Case 0 : title.N = 1 : title.Label = "" : title.Word1 = "" : title.Word2 = ""
            Case 1 : title.Label = text : title.Word2 = text
            Case Else : title.Label = text : title.Word1 = words(1) : title.Word2 = words(2)
        End Select
    End Sub

    ''' <summary>
    ''' Reads a distribution from spec, compared in upper case. Text equal to noneText gives 0
    ''' values and leaves values untouched. Text containing ARCH goes to
    ''' FrameNavigator.ParseSequence, first getting a string-table suffix when the full word
    ''' ARCHIMEDISCH is absent. Any other text is read as a list within minValue..maxValue, and an
    ''' empty result sets a string-table message.
    ''' </summary>
    Sub ParseDistribution(ByVal spec As String, ByVal noneText As String, ByVal minValue As Double, ByVal maxValue As Double, ByRef valueCount As Integer, ByRef values() As Double, ByRef message As String)
        message = ""
        Dim text As String
        text = Trim(UCase(spec))
        If (text = Trim(UCase(noneText))) Then valueCount = 0 : Exit Sub
        If (InStr(text, "ARCH")) > 0 Then
            If (InStr(text, "ARCHIMEDISCH")) = 0 Then text = text & StringTable2.GetText(511667)
            valueCount = FrameNavigator.ParseSequence(text, maxValue, minValue, values, -1, 2, message)
        Else
            valueCount = LineParser.FU_ReadArrayFromString(0, text, values, minValue, maxValue)
            If (valueCount = 0) Then message = StringTable2.GetText(511678)
        End If
    End Sub

    ''' <summary>
    ''' Joins the names of count indices. One or two names are joined by a space. For three or more
    ''' sorted indices, each inner index whose neighbours differ by exactly 2 is marked 0, and a row
    ''' of such marks collapses into one gap, so a consecutive run prints as its first and last
    ''' names separated by a space. Separate runs are joined by DefaultCode. Example: indices
    ''' 1,2,3,4,7 over names A..G give A D, then DefaultCode, then G.
    ''' </summary>
    Public Function BuildProductLabel(ByRef count As Integer, ByRef indices() As Integer, ByRef names() As String) As String
        Dim marks() As Integer
        Dim runs() As Integer
        Dim index As Integer
        Dim runCount As Integer
        Dim result As String
        result = ""
        If (count > 0) Then
            Select Case count
                Case 1 : result = names(indices(1)) : GoTo F_OK
                Case 2 : result = names(indices(1)) & " " & names(indices(2)) : GoTo F_OK
            End Select
            ReDim marks(count)
            For index = 2 To count - 1
                If (indices(index + 1) - indices(index - 1) = 2) Then
                    marks(index) = 0
                Else
                    marks(index) = indices(index)
                End If
            Next
            marks(1) = indices(1)
            marks(count) = indices(count)
            ReDim runs(count)
            ' runs(0) is not read afterwards; runs starts at 1 with the first index, and a 0 entry
            ' stands for a collapsed gap.
            runs(0) = 1
            runs(1) = marks(1)
            runCount = 1
            For index = 2 To count - 1
                If (marks(index) = 0) Then
                    If (runs(runCount) <> 0) Then
                        runCount = runCount + 1
                        runs(runCount) = marks(index)
                    End If
                Else
                    runCount = runCount + 1
                    runs(runCount) = marks(index)
                End If
            Next
            runCount = runCount + 1
            runs(runCount) = marks(count)
            result = ""
            For index = 1 To runCount
                If (runs(index) = 0) Then
                    If (Right(result, 1) = ValueModule.DefaultCode) Then result = Left(result, Len(result) - 1)
                    result = result & " "
                Else
                    If (index = 1 Or Right(result, 1) = " ") Then
                        result = result & names(runs(index))
                    Else
                        result = result & ValueModule.DefaultCode & names(runs(index))
                    End If
                End If
            Next
        End If
F_OK:
        BuildProductLabel = result
    End Function

    ''' <summary>
    ''' If text contains (JAVA=, returns what follows the opening parenthesis, without a final
    ''' closing parenthesis; any other text comes back unchanged. Example: x(JAVA=abc) has the
    ''' marker at 2 and length 11, so Right keeps 9 characters, JAVA=abc), and the last one is cut
    ''' to give JAVA=abc.
    ''' </summary>
    Function TrimAfterMarker(ByRef text As String) As String
        Dim textLength As Integer
        Dim markerPos As Integer
        Dim result As String
        Dim work As String
        work = text
        markerPos = InStr(work, "(JAVA=")
        If (markerPos > 0) Then
            textLength = Len(work)
            If (textLength > markerPos) Then work = Right(work, textLength - markerPos)
            If (Right(work, 1) = ")") Then
                textLength = Len(work)
                If (textLength > 1) Then work = Left(work, textLength - 1)
            End If
        End If
        result = work : work = ""
        Return result
    End Function

    ''' <summary>
    ''' Splits text on DefaultCode only outside square brackets, by writing @@@ for each top-level
    ''' DefaultCode and then splitting on @@@. Every [ both opens and closes: outside it opens at
    ''' depth 1, and inside it deepens while no other character has been seen yet in the bracket, or
    ''' closes one level after one has. Example: a, D, [b, D, c[, D, d gives a, then [b D c[, then
    ''' d.
    ''' </summary>
    Sub SplitNestedList(ByVal text As String, ByRef count As Integer, ByRef parts() As String)
        Dim ch As String
        Dim inBracket As Boolean
        Dim depth As Integer
        Dim hasContent As Boolean
        Dim result As String
        Dim pos As Integer
        result = ""
        For pos = 1 To text.Length
            ch = Mid(text, pos, 1)
            If (ch = "[") Then
                If (inBracket) Then
                    If (Not hasContent) Then depth = depth + 1 Else depth = depth - 1
                    If (depth = 0) Then inBracket = False
                Else
                    inBracket = True : depth = 1
                End If
                result = result & "["
            ElseIf (ch = ValueModule.DefaultCode) Then
                If (inBracket) Then result = result & ch Else result = result & "@@@"
            ElseIf (inBracket) Then
                hasContent = True : result = result & ch
            Else
                result = result & ch
            End If
        Next
        count = LineParser.GetColumnCount(result, "@@@", parts)
    End Sub

    ''' <summary>
    ''' The variable a setting names: the first column of spec (a column number or name, as
    ''' ParseIndexList reads them), 0 when it names none.
    ''' </summary>
    Public Function ParseVariable(ByVal mustMatch As Integer, ByVal spec As String) As Integer
        Dim count As Integer
        Dim indices() As Integer
        ' Because silent is passed, neither an unknown name nor an empty result raises, whatever
        ' mustMatch is; both give 0. For a range only the first index is returned, so a range 5..9
        ' gives 5.
        ParseIndexList(mustMatch, spec, ReportSettings.SortColumnIndex, count, indices, True)
        If count >= 1 Then Return indices(1)
        Return 0
    End Function

End Module
End Namespace
