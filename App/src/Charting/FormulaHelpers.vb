' Helpers for a data grid in which some variable columns are computed from formulas, each kept as
' a row of the active form's TransformTable. Small routines take argument values off an Object
' stack, parse variable lists, intervals and quoted arguments, and check or rewrite formula text.
' TryApplyFormula parses one formula into a row. RefreshSelectionState then resets the summary
' flags, lets ShowInvalidReferenceMessage rebuild each row's transitive DependencyList and mark
' cycles, restyles the columns, and calls RebuildIndexMap to derive Order. ApplyRowRange and the
' selection routines recompute or mark rows in that Order, so Order must be rebuilt after rows or
' their inputs change. Items, Order and the variable lists are filled from index 1.
Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Reads the three topmost entries of VarS, whose top is at VarNo - 1, through ResolveValue
        ''' and returns each as an Object and as text. Flag is 1 when any of the three texts is
        ''' empty and 0 otherwise. VarNo drops by 2, so the deepest slot read becomes VarNo - 1
        ''' afterwards. Example: VarNo 5 reads slots 4, 3 and 2 and leaves VarNo at 3.
        ''' </summary>
        Sub CheckBlankArguments(ByRef VarNo As Integer, ByRef VarI As Object, ByRef varN As Object, ByRef paraD As Object, ByRef VarS() As Object, ByRef sampleN As String, ByRef minR As String, ByRef maxR As String, ByRef Flag As Integer)

            ' VarI is taken from the top slot and paraD from the deepest, so sampleN, minR and
            ' maxR follow that same top-down order.
            VarI = MathHelper.ResolveValue(VarS(VarNo - 1))
            varN = MathHelper.ResolveValue(VarS(VarNo - 2))
            paraD = MathHelper.ResolveValue(VarS(VarNo - 3))
            sampleN = CStr(VarI)
            minR = CStr(varN)
            maxR = CStr(paraD)
            ' Flag is reset on every call, so a value left over from an earlier check cannot leak
            ' into this one.
            Flag = 0
            If sampleN = "" Then Flag = 1
            If minR = "" Then Flag = 1
            If maxR = "" Then Flag = 1
            VarNo = VarNo - 2
        End Sub

        ''' <summary>
        ''' Takes the three topmost entries of varS as raw Objects and as Doubles from VarToNum, top
        ''' first. Flag becomes 1 when any converted value equals -1.7E+308. VarNo drops by 2
        ''' (example: 7 reads slots 6, 5 and 4 and leaves 5), and tp is always set to -1.7E+308 on
        ''' return, whatever Flag ends up as.
        ''' </summary>
        Sub CheckMissingThreeNumbers(ByRef VarNo As Integer, ByRef varn As Object, ByRef cn As Object, ByRef mi As Object, ByRef varS() As Object, ByRef Flag As Integer, ByRef smallno As Double, ByRef cno As Double, ByRef mino As Double, ByRef tp As Double)

            ' Flag starts at 0 on every call, unlike CoerceOperandPair, which only adds to the
            ' caller's value.
            Flag = 0

            varn = varS(VarNo - 1)
            cn = varS(VarNo - 2)
            mi = varS(VarNo - 3)

            smallno = MathHelper.VarToNum(varn)
            cno = MathHelper.VarToNum(cn)
            mino = MathHelper.VarToNum(mi)

            ' When the Double equals -1.7E+308, the Object output is overwritten with that Double.
            ' The caller then sees a Double in that slot rather than the original Object. Each
            ' check stands alone, so all matching slots are rewritten, not just the first one.
            If smallno = -1.7E+308 Then
                varn = -1.7E+308
                Flag = 1
            End If
            If cno = -1.7E+308 Then
                cn = -1.7E+308
                Flag = 1
            End If
            If mino = -1.7E+308 Then
                mi = -1.7E+308
                Flag = 1
            End If

            ' Three slots are read but VarNo moves by only two, which leaves the deepest of them
            ' at VarNo - 1.
            VarNo = VarNo - 2

            tp = -1.7E+308
        End Sub

        ''' <summary>
        ''' Same pattern as CheckMissingThreeNumbers, but over four slots. The order is varn from
        ''' VarNo - 1, cn, mi, and ma from VarNo - 4. VarNo drops by 3 (example: 10 reads slots 9 to
        ''' 6 and leaves 7), Flag is 1 if any converted value is -1.7E+308, and tp is set to
        ''' -1.7E+308.
        ''' </summary>
        Sub CheckMissingFourNumbers(ByRef VarNo As Integer, ByRef varn As Object, ByRef cn As Object, ByRef mi As Object, ByRef ma As Object, ByRef varS() As Object, ByRef Flag As Integer, ByRef smallno As Double, ByRef cno As Double, ByRef mino As Double, ByRef maxo As Double, ByRef tp As Double)

            Flag = 0
            varn = varS(VarNo - 1)
            cn = varS(VarNo - 2)
            mi = varS(VarNo - 3)
            ma = varS(VarNo - 4)

            smallno = MathHelper.VarToNum(varn)
            cno = MathHelper.VarToNum(cn)
            mino = MathHelper.VarToNum(mi)
            maxo = MathHelper.VarToNum(ma)

            ' Each of the four values is tested separately, so every matching Object is replaced
            ' by the Double -1.7E+308 even after Flag is already 1.
            If smallno = -1.7E+308 Then
                varn = -1.7E+308
                Flag = 1
            End If
            If cno = -1.7E+308 Then
                cn = -1.7E+308
                Flag = 1
            End If
            If mino = -1.7E+308 Then
                mi = -1.7E+308
                Flag = 1
            End If
            If maxo = -1.7E+308 Then
                ma = -1.7E+308
                Flag = 1
            End If

            ' Four slots are consumed and VarNo moves by three, keeping the rule that VarNo falls
            ' by one less than the number of slots read.
            VarNo = VarNo - 3

            tp = -1.7E+308
        End Sub

        ''' <summary>
        ''' Two-slot form of the same check. varn comes from VarNo - 1 and cn from VarNo - 2, both
        ''' are converted with VarToNum, and Flag is 1 when either equals -1.7E+308. VarNo drops by
        ''' 1 (example: 4 reads slots 3 and 2 and leaves 3), and tp is set to -1.7E+308.
        ''' </summary>
        Sub CheckMissingTwoNumbers(ByRef VarNo As Integer, ByRef varn As Object, ByRef cn As Object, ByRef varS() As Object, ByRef Flag As Integer, ByRef smallno As Double, ByRef cno As Double, ByRef tp As Double)

            Flag = 0

            varn = varS(VarNo - 1)
            cn = varS(VarNo - 2)

            smallno = MathHelper.VarToNum(varn)
            cno = MathHelper.VarToNum(cn)

            If smallno = -1.7E+308 Then
                varn = -1.7E+308
                Flag = 1
            End If
            If cno = -1.7E+308 Then
                cn = -1.7E+308
                Flag = 1
            End If

            ' With two slots read, VarNo moves by one, so cn's slot becomes the new VarNo - 1.
            VarNo = VarNo - 1

            tp = -1.7E+308
        End Sub

        ''' <summary>
        ''' Takes the two topmost entries and brings them to a common kind before a comparison: both
        ''' dates, both text, or left numeric. Flag is not reset here. It is increased, so a caller
        ''' that passes a positive Flag gets no coercion at all. VarNo drops by 1, as in
        ''' CheckMissingTwoNumbers.
        ''' </summary>
        Sub CoerceOperandPair(ByRef VarNo As Integer, ByRef varn As Object, ByRef cn As Object, ByRef varS() As Object, ByRef Flag As Integer)

            varn = varS(VarNo - 1)
            cn = varS(VarNo - 2)
            VarNo = VarNo - 1

            Dim isDate As Boolean
            Dim isNumeric1 As Boolean
            Dim isNumeric2 As Boolean
            Dim type1 As VariantType = VarType(varn)
            Dim type2 As VariantType = VarType(cn)

            ' Only a value whose VarType is Double is compared with -1.7E+308. A string or date is
            ' never counted here, whatever its content.
            If type1 = VariantType.Double Then
                If varn = -1.7E+308 Then
                    Flag += 1
                End If
            End If
            If type2 = VariantType.Double Then
                If cn = -1.7E+308 Then
                    Flag += 1
                End If
            End If
            ' If either operand matched, or Flag was already above 0 on entry, both operands are
            ' returned exactly as read, with no date or text conversion.
            If Flag > 0 Then Exit Sub

            ' A Date on either side wins: the other operand is converted with ConvertValueByKind
            ' using DataKind.Date2, so both compare as dates.
            If type1 = VariantType.Date Or type2 = VariantType.Date Then
                isDate = True
            End If

            If isDate Then
                If type1 <> VariantType.Date Then
                    varn = SpreadHelpers.ConvertValueByKind(varn, ValueModule.DataKind.Date2)
                End If
                If type2 <> VariantType.Date Then
                    cn = SpreadHelpers.ConvertValueByKind(cn, ValueModule.DataKind.Date2)
                End If
            Else
                ' Without dates there are four cases. If both are numeric, they stay as they are.
                ' If only the second is numeric, cn becomes its text so both compare as strings.
                ' If neither is numeric, both become trimmed strings. If only the first is
                ' numeric, cn is set to -1.7E+308 and Flag increases. Example: varn "abc" and cn 5
                ' gives cn "5". varn 3 and cn "x" gives cn -1.7E+308 and Flag 1.
                isNumeric1 = IsNumeric(varn)
                isNumeric2 = IsNumeric(cn)
                If Not isNumeric1 Then
                    If isNumeric2 Then
                        cn = CStr(cn)
                    Else
                        varn = Trim(CStr(varn))
                        cn = Trim(CStr(cn))
                    End If
                ElseIf Not isNumeric2 Then
                    cn = -1.7E+308
                    Flag += 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Turns a formula listing variables into VarList entries (from index 1) and their count in
        ''' VarCount. Tokens are split by ValueModule.DefaultCode, which separates single entries,
        ''' and by the range separator (string table entry 318739), which expands two names into
        ''' every number between them. Each name is resolved through LookupVariable against
        ''' VarTotal, and each entry is filled by FillValueInfo. Errors are written to Lineo, which
        ''' is empty on success.
        ''' </summary>
        Sub ParseFormulaTokens(ByRef Formula As String, ByRef VarCount As Integer, ByRef VarList() As ValueModule.ValueType, ByRef VarTotal As Integer, ByRef Lineo As String)

            Dim lastVar As Integer
            Dim ch As String
            Dim pos As Integer
            Dim rangeOpen As String
            Dim doubleSep As String
            Dim length As Integer
            Dim listSize As Integer = 10
            ' VarList starts with slots 0 to 10 and grows by 10 whenever VarCount passes listSize.
            ' Example: the 11th entry raises listSize to 20 before it is stored. Slot 0 is never
            ' written.
            ReDim VarList(listSize)
            Lineo = ""
            Dim sepRange As String
            Dim firstVar As Integer
            ' Matching works on the trimmed, upper-cased copy, so the Formula argument itself is
            ' never changed.
            Dim text As String = Trim(UCase(Formula))
            VarCount = 0
            length = Len(text)

            If length = 0 Then
                Lineo = StringTable2.GetText(523827)
            Else
                doubleSep = ValueModule.DefaultCode & ValueModule.DefaultCode
                rangeOpen = StringTable2.GetText(318739) & ValueModule.DefaultCode
                sepRange = ValueModule.DefaultCode & StringTable2.GetText(318739)

                ' Malformed separators are rejected before any token is read. The checks are: two
                ' list separators in a row, a fixed text from the string table, a range separator
                ' directly before or after a list separator, and a formula ending in either
                ' separator. Only the first failing check sets Lineo.
                If InStr(text, doubleSep) > 0 Then
                    Lineo = StringTable2.GetText(523874) & FormatHelpers.QuoteText(doubleSep, False) & StringTable2.GetText(172067)
                ElseIf InStr(text, StringTable2.GetText(523925)) > 0 Then
                    Lineo = StringTable2.GetText(523874) & FormatHelpers.QuoteText(StringTable2.GetText(523925), False) & StringTable2.GetText(172067)
                ElseIf InStr(text, rangeOpen) > 0 Then
                    Lineo = StringTable2.GetText(523930) & FormatHelpers.QuoteText(rangeOpen, False) & StringTable2.GetText(172067)
                ElseIf InStr(text, sepRange) > 0 Then
                    Lineo = StringTable2.GetText(523930) & FormatHelpers.QuoteText(sepRange, False) & StringTable2.GetText(172067)
                ElseIf Right(text, 1) = ValueModule.DefaultCode Then
                    Lineo = StringTable2.GetText(523981) & FormatHelpers.QuoteText(ValueModule.DefaultCode, False) & StringTable2.GetText(172067)
                ElseIf Right(text, 1) = StringTable2.GetText(318739) Then
                    Lineo = StringTable2.GetText(523981) & FormatHelpers.QuoteText(StringTable2.GetText(318739), False) & StringTable2.GetText(172067)
                Else
                    pos = 1
                    Do
                        Dim varNo As Integer
                        Dim token As String = ""
                        ch = Mid(text, pos, 1)
                        ' Collects one token up to the next list or range separator or the end of
                        ' the text. Mid returns an empty string past the end, so the loop also
                        ' needs the pos bound to stop.
                        Do While ch <> ValueModule.DefaultCode And ch <> StringTable2.GetText(318739) And pos <= length
                            token &= ch
                            pos += 1
                            ch = Mid(text, pos, 1)
                        Loop
                        ' Forcing ch to empty here is how the branches below recognise the end of
                        ' the formula.
                        If pos > length Then ch = ""

                        varNo = LookupVariable(token, VarTotal)
                        ' An unknown name clears VarCount and leaves the loop, so entries stored
                        ' before it are not reported as a result.
                        If varNo <= 0 Then
                            Lineo = ReportSettings.Messages(555) & StringTable2.GetText(175664) & token
                            VarCount = 0
                            Exit Do
                        End If

                        ' A list separator stores the single variable and steps pos past the
                        ' separator, then the outer Do reads the next token.
                        If ch = ValueModule.DefaultCode Then
                            VarCount += 1
                            If VarCount > listSize Then
                                listSize += 10
                                ReDim Preserve VarList(listSize)
                            End If
                            VarList(VarCount).VarNo = varNo
                            ExportHelpers.FillValueInfo(VarList(VarCount))
                            pos += 1
                        ElseIf ch = "" Then
                            VarCount += 1
                            If VarCount > listSize Then
                                listSize += 10
                                ReDim Preserve VarList(listSize)
                            End If
                            VarList(VarCount).VarNo = varNo
                            ExportHelpers.FillValueInfo(VarList(VarCount))
                            Exit Sub
                        ElseIf ch <> StringTable2.GetText(318739) Then
                            Lineo = ReportSettings.Messages(556)
                            VarCount = 0
                            Exit Sub
                        Else
                            ' Range branch: the name before the separator is the start. The second
                            ' name is read the same way and must not be followed by another range
                            ' separator, because a chain of ranges is rejected with message 551.
                            firstVar = varNo
                            pos += 1
                            token = ""
                            ch = Mid(text, pos, 1)
                            Do While ch <> ValueModule.DefaultCode And ch <> StringTable2.GetText(318739) And pos <= length
                                token &= ch
                                pos += 1
                                ch = Mid(text, pos, 1)
                            Loop
                            If pos > length Then ch = ""

                            varNo = LookupVariable(token, VarTotal)
                            If varNo = 0 Then
                                Lineo = ReportSettings.Messages(557)
                                Exit Sub
                            End If
                            lastVar = varNo
                            If ch = StringTable2.GetText(318739) Then
                                Lineo = ReportSettings.Messages(551)
                                VarCount = 0
                                Exit Sub
                            End If
                            ' pos skips the list separator after the range end. At the end of the
                            ' text this step is harmless, because the loop exits below.
                            pos += 1
                            ' A reversed range is swapped, so the range is stored in ascending
                            ' order. Example: a start resolving to 6 and an end resolving to 4
                            ' append 4, 5 and 6.
                            If firstVar > varNo Then
                                MathHelper.Swap(firstVar, lastVar)
                            End If
                            ' The varNo variable is reused as the loop counter here, so every
                            ' number in the range is appended inclusively, growing VarList by 10
                            ' as needed.
                            For varNo = firstVar To lastVar
                                VarCount += 1
                                If VarCount > listSize Then
                                    listSize += 10
                                    ReDim Preserve VarList(listSize)
                                End If
                                VarList(VarCount).VarNo = varNo
                                ExportHelpers.FillValueInfo(VarList(VarCount))
                            Next varNo
                            If ch = "" Then Exit Do
                        End If
                    Loop
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads a two-bound interval around a two-character marker at Position in Parline.
        ''' FirstVar is the integer between the nearest delimiter (string table entry 498776) at or
        ''' before Position and the marker. LastVar is the integer after the marker up to the next
        ''' DefaultCode or closing character (string table entry 36886). Both bounds must lie in 1
        ''' to MaxVar. They are swapped if needed, and Span is LastVar - FirstVar.
        ''' </summary>
        Sub ParseIntervalBounds(ByRef Parline As String, ByRef MaxVar As Integer, ByRef Position As Integer, ByRef Span As Integer, ByRef FirstVar As Integer, ByRef LastVar As Integer, ByRef CommaPos As Integer, ByRef EndPos As Integer, ByRef Lineo As String)

            Dim Ii As Integer
            Dim varb As String
            Dim number As Object

            Span = 0
            Dim J3 As Integer = Len(Parline)
            CommaPos = 0
            FirstVar = 0

            ' Scans backward from Position. Setting Ii to 0 makes the next decrement leave the
            ' loop, so the delimiter closest to Position is the one kept.
            For Ii = Position To 1 Step -1
                If Mid(Parline, Ii, 1) = StringTable2.GetText(498776) Then
                    CommaPos = Ii
                    Ii = 0
                End If
            Next Ii

            If CommaPos < 1 Then
                Lineo = ReportSettings.Messages(496)
                Exit Sub
            End If

            ' Worked example: delimiter at 4 and marker at 6 give Mid(Parline, 5, 1), the single
            ' character between them.
            varb = Mid(Parline, CommaPos + 1, Position - CommaPos - 1)
            number = MathHelper.ParseIntegerPart(varb)
            ' A bound of 0, a negative bound or one above MaxVar sets Lineo and returns, leaving
            ' FirstVar at 0.
            If number > 0 And number <= MaxVar Then
                FirstVar = CInt(number)
            Else
                Lineo = StringTable2.GetText(524048)
                Exit Sub
            End If

            ' EndPos defaults to the whole length, so an interval running to the end of Parline
            ' needs no terminator.
            EndPos = J3
            LastVar = 0
            For Ii = Position To J3
                varb = Mid(Parline, Ii, 1)
                If varb = ValueModule.DefaultCode Or varb = StringTable2.GetText(36886) Then
                    EndPos = Ii - 1
                    ' Setting Ii past J3 ends the forward scan at the first terminator found.
                    Ii = J3 + 1
                End If
            Next Ii

            ' EndPos becomes 0 only when Parline is empty, or when the terminator is the character
            ' at position 1 (which needs Position to be 1).
            If EndPos = 0 Then
                Lineo = ReportSettings.Messages(496)
                Exit Sub
            End If

            ' The upper bound starts two characters after Position, which skips the two-character
            ' marker. Continuing the example, a terminator at 9 gives EndPos 8 and reads
            ' Mid(Parline, 8, 1).
            varb = Mid(Parline, Position + 2, EndPos - Position - 1)
            number = MathHelper.ParseIntegerPart(varb)
            If number > 0 And number <= MaxVar Then
                LastVar = CInt(number)
            Else
                Lineo = ReportSettings.Messages(497)
                Exit Sub
            End If

            ' Bounds given in reverse are swapped. Example: 7 and 3 become FirstVar 3, LastVar 7
            ' and Span 4.
            If LastVar < FirstVar Then
                MathHelper.Swap(LastVar, FirstVar)
            End If

            Span = LastVar - FirstVar
        End Sub

        ''' <summary>
        ''' Adds to varRecSort(1 to VarNom) each entry of varRec(1 to VarNo) whose VarNo is positive
        ''' and not already present, in first-seen order. Example: varRecSort holding 2 and 5,
        ''' merged with 5, 0 and 7, gains 7, and VarNom becomes 3. varRecSort must already have an
        ''' upper bound of at least 1, because the first entry is stored at index 1 without
        ''' resizing.
        ''' </summary>
        Sub MergeVarNumbers(ByRef VarNom As Integer, ByRef VarNo As Integer, ByRef varRec() As ValueModule.ValueType, ByRef varRecSort() As ValueModule.ValueType)

            Dim ii As Integer
            Dim jj As Integer
            Dim Flag As Integer

            For ii = 1 To VarNo
                If VarNom > 0 Then
                    Flag = 0
                    ' Linear search by VarNo over the entries merged so far, so a number repeated
                    ' within varRec is added only once.
                    For jj = 1 To VarNom
                        If varRecSort(jj).VarNo = varRec(ii).VarNo Then
                            Flag = 1
                            Exit For
                        End If
                    Next jj
                    If Flag = 0 Then
                        If varRec(ii).VarNo > 0 Then
                            VarNom += 1

                            ' Grows varRecSort by 10 slots only when VarNom passes its upper
                            ' bound, which keeps resizing rare.
                            If VarNom > UBound(varRecSort) Then ReDim Preserve varRecSort(UBound(varRecSort) + 10)
                            varRecSort(VarNom) = varRec(ii)
                        End If
                    End If
                Else
                    ' When nothing has been merged yet, the first positive entry starts the list
                    ' at index 1, and zero or negative entries are skipped.
                    If varRec(ii).VarNo > 0 Then
                        VarNom = 1
                        varRecSort(VarNom) = varRec(ii)
                    End If
                End If
            Next ii
        End Sub

        ''' <summary>
        ''' Checks or rewrites Parline according to the mode in VarNo. On the first problem found it
        ''' sets Lineo and returns, and it leaves Lineo untouched when nothing is found. Mode 1
        ''' rejects forbidden pairs of characters. Mode 2 normalises the text in place and then
        ''' checks bracket balance. Mode 3 only checks bracket balance. Any other value does
        ''' nothing.
        ''' </summary>
        Sub BuildValidationMessage(ByRef VarNo As Integer, ByRef Parline As String, ByRef Lineo As String)

            Select Case VarNo

                Case 1
                    Dim labe As String
                    Dim Bracket As String
                    Dim firstSet As String = StringTable2.GetText(524085)
                    Dim secondSet As String = StringTable2.GetText(524094)
                    Dim thirdSet As String = StringTable2.GetText(524101)
                    ' Three character sets from the string table. Any character from their
                    ' concatenation that appears twice in a row is rejected first.
                    Dim allChars As String = firstSet & secondSet & thirdSet
                    Dim JJ As Integer
                    Dim jj1 As Integer

                    For JJ = 1 To allChars.Length
                        labe = Mid(allChars, JJ, 1)
                        If InStr(Parline, labe & labe) <> 0 Then
                            Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(labe & labe, False) & StringTable2.GetText(524135)
                            Exit Sub
                        End If
                    Next JJ

                    ' Pairs made of a first-set character followed by a third-set character get a
                    ' longer message, built from two quoted suggestions. The reverse order gets
                    ' the plain message.
                    For JJ = 1 To firstSet.Length
                        labe = Mid(firstSet, JJ, 1)
                        For jj1 = 1 To thirdSet.Length
                            Bracket = Mid(thirdSet, jj1, 1)
                            If InStr(Parline, labe & Bracket) <> 0 Then
                                Lineo = StringTable2.GetText(524186) & FormatHelpers.QuoteText(labe & Bracket, False) & StringTable2.GetText(524271) & FormatHelpers.QuoteText(StringTable2.GetText(524294) & labe & Bracket & StringTable2.GetText(20303), False) & StringTable2.GetText(524301) & FormatHelpers.QuoteText(StringTable2.GetText(524294) & labe & StringTable2.GetText(37187) & Bracket & StringTable2.GetText(524346), False) & StringTable2.GetText(172067)
                                Exit Sub
                            End If
                            If InStr(Parline, Bracket & labe) <> 0 Then
                                Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(Bracket & labe, False) & StringTable2.GetText(524135)
                                Exit Sub
                            End If
                        Next jj1
                    Next JJ

                    ' The whole third set as one substring, and one fixed text, are each rejected
                    ' as a unit.
                    If InStr(Parline, thirdSet) <> 0 Then
                        Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(thirdSet, False) & StringTable2.GetText(524135)
                        Exit Sub
                    End If
                    If InStr(Parline, StringTable2.GetText(524351)) <> 0 Then
                        Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(StringTable2.GetText(524351), False) & StringTable2.GetText(524135)
                        Exit Sub
                    End If

                    ' Every pairing of first-set and second-set characters is rejected in both
                    ' orders.
                    For JJ = 1 To firstSet.Length
                        labe = Mid(firstSet, JJ, 1)
                        For jj1 = 1 To secondSet.Length
                            Bracket = Mid(secondSet, jj1, 1)
                            If InStr(Parline, labe & Bracket) <> 0 Then
                                Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(labe & Bracket, False) & StringTable2.GetText(524135)
                                Exit Sub
                            End If
                            If InStr(Parline, Bracket & labe) <> 0 Then
                                Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(Bracket & labe, False) & StringTable2.GetText(524135)
                                Exit Sub
                            End If
                        Next jj1
                    Next JJ

                    ' Pairs within the first set follow. Same-character pairs here were already
                    ' caught by the doubling check above.
                    For JJ = 1 To firstSet.Length
                        labe = Mid(firstSet, JJ, 1)
                        For jj1 = 1 To firstSet.Length
                            Bracket = Mid(firstSet, jj1, 1)
                            If InStr(Parline, labe & Bracket) <> 0 Then
                                Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(labe & Bracket, False) & StringTable2.GetText(524135)
                                Exit Sub
                            End If
                            If InStr(Parline, Bracket & labe) <> 0 Then
                                Lineo = StringTable2.GetText(524106) & FormatHelpers.QuoteText(Bracket & labe, False) & StringTable2.GetText(524135)
                                Exit Sub
                            End If
                        Next jj1
                    Next JJ

                Case 2
                    Dim labe As String = ValueModule.DefaultCode & StringTable2.GetText(524356)
                    ' The leading-character fixes run in this order, so a prefix is added before
                    ' the check for a character to drop.
                    If Left(Parline, 1) = StringTable2.GetText(171998) Then Parline = StringTable2.GetText(5584) & Parline
                    If Left(Parline, 1) = StringTable2.GetText(181242) Then Parline = Right(Parline, Parline.Length - 1)
                    ' Parline must not end in DefaultCode or in any character of the text from
                    ' entry 524356.
                    If InStr(labe, Right(Parline, 1)) <> 0 Then
                        Lineo = StringTable2.GetText(524375) & FormatHelpers.QuoteText(Right(Parline, 1), False) & StringTable2.GetText(524466)
                        Exit Sub
                    End If
                    ' These replacements run in sequence on the ByRef Parline, so the caller
                    ' receives the rewritten text. The substituted number comes from
                    ' Double.ToString and so follows the current culture's number format.
                    Parline = Replace(Parline, StringTable2.GetText(185264), (-1.7E+308).ToString(), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524483), StringTable2.GetText(524494), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524501), StringTable2.GetText(524510), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524517), StringTable2.GetText(524522), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524529), StringTable2.GetText(37187), 1, -1)
                    ' Order matters: text produced by this replacement is rewritten again by the
                    ' next line, together with any matching text that was already there.
                    Parline = Replace(Parline, StringTable2.GetText(171998), StringTable2.GetText(524534), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524534), StringTable2.GetText(524539), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524552), StringTable2.GetText(180519), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524557), StringTable2.GetText(180016), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(524562), StringTable2.GetText(180058), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(523276), StringTable2.GetText(185437), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(523268), StringTable2.GetText(185432), 1, -1)
                    Parline = Replace(Parline, StringTable2.GetText(523281), StringTable2.GetText(185442), 1, -1)
                    ' Balance is checked only after all rewriting, so brackets introduced by the
                    ' replacements are counted too.
                    If Not IsBalancedExpression(Parline, False) Then
                        Lineo = StringTable2.GetText(524567)
                        Exit Sub
                    End If

                Case 3
                    If Not IsBalancedExpression(Parline, False) Then
                        Lineo = StringTable2.GetText(524567)
                        Exit Sub
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Repeatedly expands a marker found case-insensitively in Parline (string table entry
        ''' 524612). Each marker is followed by a name and a closing character, and the marker
        ''' through that closer is replaced with the content PathHelpers.ReadFileContent returns for
        ''' the name. The loop runs until no marker is left, so markers inside inserted content are
        ''' expanded as well.
        ''' </summary>
        Sub ReplaceNamedRanges(ByRef Parline As String, ByRef Lineo As String)

            Do While InStr(UCase(Parline), StringTable2.GetText(524612)) > 0
                ' Bracket balance is checked again on each pass, so content that unbalances the
                ' text stops the loop with the balance message.
                If Not IsBalancedExpression(Parline, False) Then
                    Lineo = StringTable2.GetText(524567)
                    Exit Sub
                End If
                Dim match As String
                Dim fileName As String
                ' The marker is located on the upper-cased copy, but the same position is used on
                ' the original text, which has the same length.
                Dim i8 As Integer = InStr(UCase(Parline), StringTable2.GetText(524612))
                Dim i9 As Integer = InStr(i8 + 1, Parline, StringTable2.GetText(36886))
                ' At least five characters must lie between the marker and its closer. Otherwise
                ' the pass reports an error rather than reading a file.
                If i9 = 0 Or i9 - i8 <= 5 Then
                    Lineo = StringTable2.GetText(524623)
                    Exit Sub
                End If
                ' The name is the match without its first five characters and its closing
                ' character. Example: a marker at 10 with its closer at 20 gives an 11-character
                ' match and reads the name from positions 15 to 19.
                match = Mid(Parline, i8, i9 - i8 + 1)
                fileName = Right(match, Len(match) - 5)
                fileName = Left(fileName, Len(fileName) - 1)
                Dim content As String = PathHelpers.ReadFileContent(fileName, Lineo)
                ' Any non-empty Lineo after the read ends the expansion, leaving Parline as it was
                ' before this pass.
                If Lineo <> "" Then Exit Sub
                Parline = FormatHelpers.ReplaceText(Parline, match, content)
            Loop
        End Sub

        ''' <summary>
        ''' Pulls each pair of delimiter characters (string table entry 175864) out of Parline. Each
        ''' pair, inner text only, goes into newVars(1 to VarM). In Parline the pair is replaced by
        ''' a placeholder: a prefix plus VarM formatted with a pattern. FoundFlag is set to 1 when
        ''' any pair is found and is never cleared here. An unmatched delimiter sets Lineo and
        ''' returns with the pairs found so far.
        ''' </summary>
        Sub SplitArgumentList(ByRef Parline As String, ByRef VarM As Integer, ByRef newVars() As String, ByRef FoundFlag As Integer, ByRef Lineo As String)

            VarM = 0
            Dim i8 As Integer
            Dim i9 As Integer
            Dim newVar As String
            Do While InStr(Parline, StringTable2.GetText(175864)) > 0

                i8 = InStr(Parline, StringTable2.GetText(175864))
                i9 = InStr(i8 + 1, Parline, StringTable2.GetText(175864))

                If i9 = 0 Then
                    Lineo = StringTable2.GetText(524718)
                    Exit Sub
                End If

                VarM += 1
                FoundFlag = 1

                ' newVars is resized on each pair, so its upper bound always equals VarM.
                ReDim Preserve newVars(VarM)
                newVars(VarM) = Mid(Parline, i8, i9 - i8 + 1)
                newVar = StringTable2.GetText(313064) & Format(VarM, StringTable2.GetText(505297))
                ' The pair is replaced while it still includes its delimiters, which removes them
                ' from Parline and lets the Do loop end.
                Parline = FormatHelpers.ReplaceText(Parline, newVars(VarM), newVar)

                ' Stripping happens only after the replacement. A pair with nothing inside stays
                ' as its two delimiter characters.
                If Len(newVars(VarM)) > 2 Then newVars(VarM) = Mid(newVars(VarM), 2, Len(newVars(VarM)) - 2)
            Loop
            newVar = StringTable2.GetText(175664)
            ' Once every pair has been extracted, two texts are stripped from Parline and each
            ' placeholder prefix is turned back into the delimiter, so placeholders read as the
            ' delimiter followed by their number.
            FormatHelpers.StripText(Parline, newVar)
            newVar = StringTable2.GetText(313260)
            FormatHelpers.StripText(Parline, newVar)
            newVar = StringTable2.GetText(313064)
            Dim delimiter As String = StringTable2.GetText(175864)
            Parline = FormatHelpers.ReplaceText(Parline, newVar, delimiter)
        End Sub

        ''' <summary>
        ''' Classifies the leading character of Parline and returns a class text from the string
        ''' table. The tests run top to bottom, and a character that matches several of them gets
        ''' the first class. One class is also given when the first character is entry 171998 and
        ''' the second is entry 498776. The operator set is ReportSettings.Separator plus the
        ''' characters of entry 524767.
        ''' </summary>
        Function ClassifyOperator(ByRef Parline As String) As String

            Dim operators As String
            Dim first As String = Left(Parline, 1)
            operators = ReportSettings.Separator & StringTable2.GetText(524767)
            Dim result As String
            If first = StringTable2.GetText(498776) Then
                result = StringTable2.GetText(413405)
            ElseIf first = StringTable2.GetText(171998) And Mid(Parline, 2, 1) = StringTable2.GetText(498776) Then
                result = StringTable2.GetText(413405)
            ElseIf InStr(operators, first) > 0 Then
                result = StringTable2.GetText(513502)
            ElseIf first = StringTable2.GetText(175864) Then
                result = StringTable2.GetText(413396)
            ElseIf first = StringTable2.GetText(36886) Then
                result = StringTable2.GetText(36886)
            ElseIf first = ValueModule.DefaultCode Then
                result = ValueModule.DefaultCode
            Else
                result = StringTable2.GetText(498253)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Parses Formula for variable VarNo and stores the outcome as a table row. A parsed
        ''' formula becomes Valid, with the sorted variables it reads in InputCount and InputList. A
        ''' parse error becomes Invalid. Text that starts with the comment marker becomes Comment
        ''' without being parsed. An empty Formula removes the row instead, except while a filter is
        ''' being applied. Returns False only for Invalid.
        ''' </summary>
        Function TryApplyFormula(ByVal VarNo As Integer, ByVal Formula As String, ByVal IsNewFormula As Boolean, ByVal Marked As Boolean) As Boolean

            Dim selection As ImportSettings.VariableSelection
            ' VarCount holds the variable number of the row, not a count. FindRowIndex and the
            ' other table routines match on it.
            selection.VarCount = VarNo
            Dim rowIndex As Integer
            Dim errorCount As Integer
            Dim parser As ExpressionParser
            Dim frm As BRAVATRO.GridForm

            If Formula <> "" Then
                If Left(Formula, 1) <> StringTable2.GetText(175867) Then
                    parser = New ExpressionParser()
                    ' LoadVariables parses the formula. Only errorCount decides between Valid and
                    ' Invalid.
                    parser.LoadVariables(VarNo, Formula, 0, 0, errorCount, True, IsNewFormula)
                    If errorCount = 0 Then
                        ' UsedVarNumbers is cut to UsedVarCount entries before sorting, so only
                        ' the filled slots are sorted and stored.
                        ReDim Preserve parser.UsedVarNumbers(parser.UsedVarCount)
                        RankUtilities.SortArray(parser.UsedVarCount, parser.UsedVarNumbers)
                        selection.InputCount = parser.UsedVarCount
                        selection.InputList = parser.UsedVarNumbers
                        selection.Format = ImportSettings.ValueFormat.Valid
                        ' Only a Valid row takes on the caller's Marked state. Invalid and Comment
                        ' rows go in with IsMarked left at its default.
                        MarkSelection(Marked, selection, False)
                    Else
                        selection.Format = ImportSettings.ValueFormat.Invalid
                        selection.InputCount = 0
                        selection.InputList = New Integer(0) {}
                    End If
                Else
                    selection.Format = ImportSettings.ValueFormat.Comment
                    selection.InputCount = 0
                    selection.InputList = New Integer(0) {}
                End If
                ' WasChecked is cleared so that ShowInvalidReferenceMessage treats the new or
                ' changed formula as unseen and raises its dialog if the formula turns out
                ' circular.
                selection.HasMissing = False
                selection.WasChecked = False
                frm = AppContext.ChartFormFactory.ActiveForm()
                ' An existing row for the variable is overwritten in place and becomes current.
                ' Otherwise the row is appended and the last row becomes current. Order is not
                ' updated here.
                rowIndex = FindRowIndex(VarNo)
                If rowIndex > 0 Then
                    frm.TransformTable.Items(rowIndex) = DirectCast(selection.Clone(), ImportSettings.VariableSelection)
                    frm.TransformTable.CurrentIndex = rowIndex
                Else
                    AppendGridRow(selection)
                    frm.TransformTable.CurrentIndex = frm.TransformTable.Count
                End If
            ElseIf Not AppContext.ChartFormFactory.ActiveForm()._isApplyingFilter Then
                rowIndex = FindRowIndex(VarNo)
                If rowIndex > 0 Then
                    RemoveGridRow(rowIndex)
                    Dim styled As Boolean = ApplyCellStyle(selection)
                End If
            End If
            ' Comment rows and removals count as success, and so does an empty formula while
            ' filtering.
            Return Not (selection.Format = ImportSettings.ValueFormat.Invalid)
        End Function

        ''' <summary>
        ''' Used when Offset variables are inserted at StartVar. Every variable number from StartVar
        ''' on moves by Offset, both a row's own number and those in its InputList. Example:
        ''' inserting 2 at 5 turns 7 into 9 and leaves 4 alone.
        ''' </summary>
        Sub ShiftRowIndices(ByVal StartVar As Integer, ByVal Offset As Integer)

            If AppContext.ChartFormFactory.ActiveForm().TransformTable.Count > 0 Then
                Dim g As Integer
                Dim i As Integer
                For g = 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Count
                    With AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(g)
                        ' Rows before StartVar keep their own number, but any of their inputs at
                        ' or after StartVar still move.
                        If .VarCount >= StartVar Then
                            .VarCount += Offset
                        End If
                        For i = 1 To .InputCount
                            If .InputList(i) >= StartVar Then
                                .InputList(i) += Offset
                            End If
                        Next i
                    End With
                Next g
                ' IsDirty tells later code that the table changed. Order and DependencyList are
                ' left as they are until the next rebuild.
                AppContext.ChartFormFactory.ActiveForm().TransformTable.IsDirty = True
            End If
        End Sub

        ''' <summary>
        ''' Updates the table after Removed variables from StartVar on are deleted. The deleted
        ''' range is StartVar to StartVar + Removed - 1. Rows computing a deleted variable are
        ''' removed. Later row numbers and inputs move down by Removed. A row that reads a deleted
        ''' variable sets NeedsRecalc. Example: removing 2 at 5 removes a row for 6, turns 8 into 6,
        ''' and flags a row reading 5.
        ''' </summary>
        Sub RemoveRowIndices(ByVal StartVar As Integer, ByVal Removed As Integer)

            Dim i As Integer
            If AppContext.ChartFormFactory.ActiveForm().TransformTable.Count > 0 Then
                Dim lastVar As Integer = StartVar + Removed - 1
                Dim j As Integer
                Dim m As Integer
' RemoveGridRow shifts the following rows down one slot, so the scan restarts just after i, the
' last row fully adjusted. Rows already renumbered are therefore never shifted twice.
Restart:
                For j = i + 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Count
                    With AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j)
                        If .VarCount >= StartVar And .VarCount <= lastVar Then
                            RemoveGridRow(j)
                            GoTo Restart
                        End If
                        i = j
                        ' Rows inside the deleted range were removed above, so only numbers above
                        ' lastVar reach this decrement.
                        If .VarCount >= StartVar Then
                            .VarCount -= Removed
                        End If
                        For m = 1 To .InputCount
                            ' An input inside the deleted range sets NeedsRecalc and stops the
                            ' scan of that row's inputs at that point.
                            If .InputList(m) >= StartVar And .InputList(m) <= lastVar Then
                                AppContext.ChartFormFactory.ActiveForm().TransformTable.NeedsRecalc = True
                                Exit For
                            End If
                            If .InputList(m) > lastVar Then
                                .InputList(m) -= Removed
                            End If
                        Next m
                    End With
                Next j
                AppContext.ChartFormFactory.ActiveForm().TransformTable.IsDirty = True
            End If
        End Sub

        ''' <summary>
        ''' Re-parses every row's formula through TryApplyFormula, using the formula text stored in
        ''' the Header2 field. Each row's current Valid state and IsMarked are passed along. It is
        ''' skipped while a filter is applied, unless Force is True.
        ''' </summary>
        Sub RecalculateGrid(ByVal Force As Boolean)

            If Not AppContext.ChartFormFactory.ActiveForm()._isApplyingFilter Or Force Then
                Dim e As Integer
                Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
                For e = 1 To frm.TransformTable.Count
                    ' With manual recalc on, any row that parses without error sets RecalcPending,
                    ' except while filtering. CollectSelectedRows clears RecalcPending again.
                    If TryApplyFormula(frm.TransformTable.Items(e).VarCount, CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Header2, frm.TransformTable.Items(e).VarCount)), frm.TransformTable.Items(e).Format = ImportSettings.ValueFormat.Valid, frm.TransformTable.Items(e).IsMarked) AndAlso frm.TransformTable.ManualRecalc Then
                        If Not AppContext.ChartFormFactory.ActiveForm()._isApplyingFilter Then
                            frm.TransformTable.RecalcPending = True
                        End If
                    End If
                Next e
                ' Setting IsCalculated stops ShowInvalidReferenceMessage from showing its
                ' circular-reference dialog, because the dialog needs IsCalculated to be False.
                frm.TransformTable.IsCalculated = True
                frm.TransformTable.IsDirty = True
                frm.TransformTable.NeedsRecalc = False
            End If
        End Sub

        ''' <summary>
        ''' Styles the column for Selection.VarCount. Variable numbers are 1-based and sheet indices
        ''' 0-based, hence VarCount - 1. Valid columns are locked because their cells are computed.
        ''' Comment, Invalid and Circular only change the text color in the info sheets and stay
        ''' editable. Returns True only for a Valid row with IsMarked while manual recalc is
        ''' off.
        ''' </summary>
        Function ApplyCellStyle(ByVal Selection As ImportSettings.VariableSelection) As Boolean

            Dim backColor As Color
            Dim headerColor As Color
            Dim locked As Boolean
            Dim marked As Boolean
            Dim foreColor As Color
            ' All styles start empty, so a Format outside the four cases below clears text colour
            ' and background and unlocks the column.
            foreColor = Nothing
            headerColor = Nothing
            backColor = Nothing
            locked = False

            Select Case Selection.Format
                Case ImportSettings.ValueFormat.Valid
                    ' Under automatic recalc, a marked Valid column gets a distinct background to
                    ' show it waits for recomputation. The return value reports this case.
                    If Selection.IsMarked And Not AppContext.ChartFormFactory.ActiveForm().TransformTable.ManualRecalc Then
                        marked = True
                        backColor = Color.Snow
                    Else
                        backColor = Color.FromArgb(248, 250, 252)
                    End If
                    locked = True
                Case ImportSettings.ValueFormat.Comment
                    foreColor = Color.Gray
                Case ImportSettings.ValueFormat.Invalid
                    foreColor = Color.Red
                Case ImportSettings.ValueFormat.Circular
                    foreColor = Color.Red
            End Select

            ' The same info cell is addressed as row 6, column VarCount - 1 in one sheet and with
            ' row and column swapped in the vertical sheet.
            AppContext.ChartFormFactory.ActiveForm().VarInfoSheet.Cells(6, Selection.VarCount - 1).ForeColor = foreColor
            AppContext.ChartFormFactory.ActiveForm().VarInfoSheetVertical.Cells(Selection.VarCount - 1, 6).ForeColor = foreColor
            ' headerColor is never assigned above, so every call resets the column header's text
            ' colour.
            AppContext.ChartFormFactory.ActiveForm().DataSheet().ColumnHeader.Columns(Selection.VarCount - 1).ForeColor = headerColor
            ' Comparing with Nothing matches the default Color. A column with no background from
            ' the cases above has its background reset rather than painted.
            If backColor = Nothing Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Columns(Selection.VarCount - 1).ResetBackColor()
            Else
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Columns(Selection.VarCount - 1).BackColor = backColor
            End If
            AppContext.ChartFormFactory.ActiveForm().DataSheet().Columns(Selection.VarCount - 1).Locked = locked
            Return marked
        End Function

        ''' <summary>
        ''' Deletes row RowIndex by moving each later row down one slot, then shrinks Count and the
        ''' array. Example: with Count 5, removing row 2 moves rows 3 to 5 into slots 2 to 4 and
        ''' leaves Count 4. RowIndex must be from 1 to Count. Order and SortedVarNumbers are not
        ''' adjusted here. RebuildIndexMap rebuilds them.
        ''' </summary>
        Sub RemoveGridRow(ByVal RowIndex As Integer)

            Dim e As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            For e = RowIndex To frm.TransformTable.Count - 1
                frm.TransformTable.Items(e) = DirectCast(frm.TransformTable.Items(e + 1).Clone(), ImportSettings.VariableSelection)
            Next e
            frm.TransformTable.Count -= 1
            ReDim Preserve frm.TransformTable.Items(frm.TransformTable.Count)
        End Sub

        ''' <summary>
        ''' Grows Items by one and stores the selection at the new last index, keeping Items' upper
        ''' bound equal to Count.
        ''' </summary>
        Sub AppendGridRow(ByVal Selection As ImportSettings.VariableSelection)

            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            frm.TransformTable.Count += 1
            ReDim Preserve frm.TransformTable.Items(frm.TransformTable.Count)
            frm.TransformTable.Items(frm.TransformTable.Count) = DirectCast(Selection.Clone(), ImportSettings.VariableSelection)
        End Sub

        ''' <summary>
        ''' Marks every row, clears the computed cells of each Valid column over the rows given by
        ''' GetLastDataRow, then calls ApplyRowRange(0, 0). That call recomputes the marked Valid
        ''' rows in Order and unmarks each one as it is done.
        ''' </summary>
        Sub RefreshColumnLocks()

            Dim rowCount As Integer
            Dim e As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            rowCount = ExportHelpers.GetLastDataRow()
            If frm.TransformTable.Count > 0 Then
                For e = 1 To frm.TransformTable.Count
                    MarkSelection(True, frm.TransformTable.Items(e), False)
                    If frm.TransformTable.Items(e).Format = ImportSettings.ValueFormat.Valid Then
                        AppContext.ChartFormFactory.ActiveForm().DataSheet().ClearRange(0, frm.TransformTable.Items(e).VarCount - 1, rowCount, 1, True)
                    End If
                Next e
                Dim result As Integer = ApplyRowRange(0, 0)
            End If
        End Sub

        ''' <summary>
        ''' Recomputes one variable's column when it has a Valid row. The formula is read from the
        ''' Header2 field into info.Transform, the column is cleared, the formula is evaluated with
        ''' LoadVariables, and layout is resumed. The row is then unmarked. A variable without a
        ''' row, or with a non-Valid row, is left alone.
        ''' </summary>
        Sub RebuildCellLayout(ByVal VarNo As Integer)

            Dim rowIndex As Integer
            Dim errorCount As Integer
            Dim parser As ExpressionParser
            Dim info As ImportSettings.VarInfoType
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            rowIndex = FindRowIndex(VarNo)
            If rowIndex > 0 Then
                If frm.TransformTable.Items(rowIndex).Format = ImportSettings.ValueFormat.Valid Then
                    parser = New ExpressionParser()
                    ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Header2, frm.TransformTable.Items(rowIndex).VarCount, info)
                    AppContext.ChartFormFactory.ActiveForm().DataSheet().ClearRange(0, frm.TransformTable.Items(rowIndex).VarCount - 1, ExportHelpers.GetLastDataRow(), 1, True)
                    parser.LoadVariables(frm.TransformTable.Items(rowIndex).VarCount, info.Transform, 0, 0, errorCount, False, False)
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
                    MarkSelection(False, frm.TransformTable.Items(rowIndex), True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks the rows in evaluation Order. For each Valid row with IsMarked set, every
        ''' later row that depends on it is passed to MarkSelection with True. Returns True when any
        ''' Valid row has IsMarked set afterwards.
        ''' </summary>
        Function CollectSelectedRows() As Boolean

            Dim count As Integer
            Dim varNumbers() As Integer
            Dim g, i, j, m, n, o As Integer
            Dim undoAction As MultiRangeTransformUndoAction
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            ReDim varNumbers(frm.TransformTable.Count)
            ' RecalcPending, set by RecalculateGrid under manual recalc, is cleared here, since
            ' marking is redone now.
            frm.TransformTable.RecalcPending = False

            For j = 1 To frm.TransformTable.Count
                g = frm.TransformTable.Order(j)
                If frm.TransformTable.Items(g).Format = ImportSettings.ValueFormat.Valid And frm.TransformTable.Items(g).IsMarked Then
                    ' Only rows later in Order are checked, because RebuildIndexMap places
                    ' dependent rows after what they read. A row marked here is itself visited
                    ' later as g, so marking spreads through chains. Example: if C reads B and B
                    ' reads A, marking A marks B, and B then marks C.
                    For m = j + 1 To frm.TransformTable.Count
                        i = frm.TransformTable.Order(m)
                        If frm.TransformTable.Items(i).Format = ImportSettings.ValueFormat.Valid Then
                            For n = 1 To frm.TransformTable.Items(i).DependencyCount
                                If frm.TransformTable.Items(i).DependencyList(n) = frm.TransformTable.Items(g).VarCount Then
                                    MarkSelection(True, frm.TransformTable.Items(i), False)
                                End If
                            Next n
                        End If
                    Next m
                End If
            Next j

            ' The mark pass goes in Order, but the undo list is gathered in table row order.
            For o = 1 To frm.TransformTable.Count
                If frm.TransformTable.Items(o).Format = ImportSettings.ValueFormat.Valid And frm.TransformTable.Items(o).IsMarked Then
                    count += 1
                    varNumbers(count) = frm.TransformTable.Items(o).VarCount
                End If
            Next o
            ReDim Preserve varNumbers(count)

            If count > 0 Then
                If Not AppContext.ChartFormFactory.ActiveForm().IsSelectionMode Then
                    undoAction = New MultiRangeTransformUndoAction(varNumbers, count)
                    ' Outside selection mode, the undo action holding the marked variables is
                    ' inserted before the last entry of the undo list rather than added after it.
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1().UndoManager.UndoList.Insert(AppContext.ChartFormFactory.ActiveForm().FpSpread1().UndoManager.UndoList.Count - 1, undoAction)
                End If
            End If
            Return count > 0
        End Function

        ''' <summary>
        ''' Marks rows for variables FirstVar to LastVar. A variable with a formula row marks that
        ''' row and the rows of transformed variables in its DependencyList, which are the variables
        ''' it reads. A variable without a row marks every row whose DependencyList contains it.
        ''' Returns whether anything was marked.
        ''' </summary>
        Function SelectRowsInRange(ByVal FirstRow As Integer, ByVal LastRow As Integer, ByVal FirstVar As Integer, ByVal LastVar As Integer, ByVal Append As Boolean) As Boolean

            Dim found As Boolean
            Dim n, o, r, x, y, k, bt, bu As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()

            ' Without Append, all marks are cleared first and the rows found are recomputed at the
            ' end. With Append, marks are only added and nothing is recomputed.
            If Not Append Then
                For n = 1 To frm.TransformTable.Count
                    MarkSelection(False, frm.TransformTable.Items(n), False)
                Next n
            End If

            For o = FirstVar To LastVar
                If IsTransformVariable(o) Then
                    y = FindRowIndex(o)
                    MarkSelection(True, frm.TransformTable.Items(y), Append)
                    found = True
                    For k = 1 To frm.TransformTable.Items(y).DependencyCount
                        r = frm.TransformTable.Items(y).DependencyList(k)
                        ' x is looked up before the check below and is used only when r has a row.
                        x = FindRowIndex(r)
                        If IsTransformVariable(r) Then
                            MarkSelection(True, frm.TransformTable.Items(x), Append)
                            found = True
                        End If
                    Next k
                Else
                    For bt = 1 To frm.TransformTable.Count
                        For bu = 1 To frm.TransformTable.Items(bt).DependencyCount
                            ' Exit For leaves only the dependency loop, so every row depending on
                            ' o is still marked once.
                            If frm.TransformTable.Items(bt).DependencyList(bu) = o Then
                                MarkSelection(True, frm.TransformTable.Items(bt), Append)
                                found = True
                                Exit For
                            End If
                        Next bu
                    Next bt
                End If
            Next o

            ' Rows FirstRow to LastRow of the marked rows are recomputed through ApplyRowRange,
            ' which unmarks each row after computing it.
            If found And Not Append Then
                Dim result As Integer = ApplyRowRange(FirstRow, LastRow)
            End If
            Return found
        End Function

        ''' <summary>
        ''' Compares each Valid row whose DependencyCount is 0 (its formula reads no variables) with
        ''' the extent given by GetMaxUnlockedColumnExtent. If the filled part is longer, the
        ''' surplus cells are cleared, or with MarkOnly the row is only marked. If it is shorter,
        ''' the row is marked. Every row depending on such a row is marked too. GrdFrmLoadedFlag is
        ''' held False during the work and restored afterwards.
        ''' </summary>
        Function SelectRowsByValue(ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal MarkOnly As Boolean) As Integer

            Dim savedFlag As Boolean
            Dim maxExtent As Integer
            Dim lastRow As Integer
            Dim rowCount As Integer
            Dim changed As Boolean
            Dim r, x, y, k As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            rowCount = ExportHelpers.GetLastDataRow()
            maxExtent = ExportHelpers.GetMaxUnlockedColumnExtent()
            savedFlag = AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag
            AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False

            If Not MarkOnly Then
                For r = 1 To frm.TransformTable.Count
                    MarkSelection(False, frm.TransformTable.Items(r), False)
                Next r
            End If

            For x = 1 To frm.TransformTable.Count
                If frm.TransformTable.Items(x).DependencyCount = 0 AndAlso frm.TransformTable.Items(x).Format = ImportSettings.ValueFormat.Valid Then
                    lastRow = ExportHelpers.FindLastFilledRow(frm.TransformTable.Items(x).VarCount, rowCount)
                    If lastRow > maxExtent Then
                        If Not MarkOnly Then
                            AppContext.ChartFormFactory.ActiveForm().DataSheet().ClearRange(maxExtent, frm.TransformTable.Items(x).VarCount - 1, lastRow - maxExtent + 1, 1, True)
                        Else
                            MarkSelection(True, frm.TransformTable.Items(x), MarkOnly)
                        End If
                    ElseIf lastRow < maxExtent Then
                        MarkSelection(True, frm.TransformTable.Items(x), MarkOnly)
                        changed = True
                    End If
                    ' Dependents are marked for every row with no inputs, whether or not its
                    ' filled length differed from the extent.
                    For y = 1 To frm.TransformTable.Count
                        For k = 1 To frm.TransformTable.Items(y).DependencyCount
                            If frm.TransformTable.Items(y).DependencyList(k) = frm.TransformTable.Items(x).VarCount Then
                                MarkSelection(True, frm.TransformTable.Items(y), MarkOnly)
                                changed = True
                            End If
                        Next k
                    Next y
                End If
            Next x

            If changed And Not MarkOnly Then
                ' Recomputes from just after lastRow to maxExtent, where lastRow holds the value
                ' from the last row examined in the loop. Example: maxExtent 100 and a last
                ' examined column filled to 80 give rows 81 to 100.
                Dim result As Integer = ApplyRowRange(lastRow + 1, maxExtent)
            End If
            AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = savedFlag
            ' CInt converts True to -1 in Visual Basic, so the result is -1 or 0.
            Return CInt(changed)
        End Function

        ''' <summary>
        ''' Recomputes rows FirstRow to LastRow of every Valid row with IsMarked. It goes in
        ''' evaluation Order so inputs are computed before the formulas that read them.
        ''' </summary>
        Function ApplyRowRange(ByVal FirstRow As Integer, ByVal LastRow As Integer) As Integer

            Dim result As Integer
            Dim savedFlag As Boolean
            Dim j, m As Integer
            Dim errorCount As Integer
            Dim parser As ExpressionParser
            Dim info As ImportSettings.VarInfoType
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            If frm.TransformTable.Count > 0 Then
                savedFlag = AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag
                For m = 1 To frm.TransformTable.Count
                    ' GrdFrmLoadedFlag is forced False before every row and restored to its saved
                    ' value only after the loop.
                    AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False
                    j = frm.TransformTable.Order(m)
                    If frm.TransformTable.Items(j).IsMarked And frm.TransformTable.Items(j).Format = ImportSettings.ValueFormat.Valid Then
                        parser = New ExpressionParser()
                        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Header2, frm.TransformTable.Items(j).VarCount, info)
                        parser.LoadVariables(frm.TransformTable.Items(j).VarCount, info.Transform, FirstRow, LastRow, errorCount, False, False)
                        AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
                        ' Each row is unmarked right after it is computed, so a later call does
                        ' not recompute it unless it is marked again.
                        MarkSelection(False, frm.TransformTable.Items(j), True)
                    End If
                Next m
                AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = savedFlag
            End If
            Return result
        End Function

        ''' <summary>
        ''' Recomputes each row's full dependency list into DependencyCount and DependencyList. A row is
        ''' marked Circular when its own variable is reachable from itself. Circular rows are set
        ''' back to Valid first, so circularity is decided afresh on every call. HasCircular,
        ''' HasValid and HasInvalid are only set here, never cleared, so the caller resets them.
        ''' </summary>
        Sub ShowInvalidReferenceMessage()

            ' Holds the numbers of circular rows from index 1. There is at most one per row, so
            ' Count slots are enough.
            Dim circular() As Integer = New Integer(AppContext.ChartFormFactory.ActiveForm().TransformTable.Count) {}
            Dim circularCount As Integer
            Dim dependencies As String
            Dim showMessage As Boolean
            Dim j, m As Integer
            Dim message As String
            Dim list As String
            Dim r As Integer

            For j = 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Count
                With AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j)
                    .DependencyCount = 0
                    .DependencyList = New Integer(0) {}
                    dependencies = ""
                    ' Circular rows are not excluded here, so their dependencies are collected
                    ' again and the Circular state is decided afresh.
                    If Not (.Format = ImportSettings.ValueFormat.Invalid) And Not (.Format = ImportSettings.ValueFormat.Comment) Then
                        .Format = ImportSettings.ValueFormat.Valid
                        ' The walk starts from the DependencyCount of 0 and the empty
                        ' DependencyList set just above.
                        CollectDependencies(.VarCount, .DependencyCount, .DependencyList)
                        For m = 1 To .DependencyCount
                            If .DependencyList(m) = .VarCount Then
                                .Format = ImportSettings.ValueFormat.Circular
                                AppContext.ChartFormFactory.ActiveForm().TransformTable.HasCircular = True
                                circularCount += 1
                                circular(circularCount) = .VarCount
                                ' WasChecked is set on every row below. Only a row seen for the
                                ' first time as circular triggers the dialog; a circular row seen
                                ' on an earlier call does not.
                                If Not .WasChecked Then
                                    showMessage = True
                                End If
                            End If
                            dependencies = dependencies & CStr(.DependencyList(m)) & StringTable2.GetText(50052)
                        Next m
                        If .Format = ImportSettings.ValueFormat.Valid Then
                            AppContext.ChartFormFactory.ActiveForm().TransformTable.HasValid = True
                        End If
                    ElseIf .Format = ImportSettings.ValueFormat.Invalid Then
                        AppContext.ChartFormFactory.ActiveForm().TransformTable.HasInvalid = True
                    End If
                    .WasChecked = True
                End With
            Next j

            ' The dialog is suppressed in selection mode, while filtering, and once
            ' RecalculateGrid has set IsCalculated.
            If Not AppContext.ChartFormFactory.ActiveForm().IsSelectionMode And Not AppContext.ChartFormFactory.ActiveForm()._isApplyingFilter Then
                If showMessage Then
                    If AppContext.ChartFormFactory.ActiveForm().TransformTable.HasCircular And Not AppContext.ChartFormFactory.ActiveForm().TransformTable.IsCalculated Then
                        ' The numbers are sorted before listing. Example: circular rows 7, 3 and 9
                        ' are listed as 3, 7 and 9, with the first two joined by one string-table
                        ' text and a different text placed before the last.
                        If circularCount > 1 Then
                            RankUtilities.SortArray(circularCount, circular)
                            If circularCount = 2 Then
                                list = CStr(circular(1)) & StringTable2.GetText(292912) & CStr(circular(2))
                            Else
                                For r = 1 To circularCount - 1
                                    list = list & CStr(circular(r)) & StringTable2.GetText(280137)
                                Next r
                                list = list & StringTable2.GetText(524790) & CStr(circular(circularCount))
                            End If
                            message = StringTable2.GetText(524799) & list
                            message &= StringTable2.GetText(524862)
                            message &= StringTable2.GetText(524973)
                            message &= StringTable2.GetText(266409)
                            message &= StringTable2.GetText(269767)
                        Else
                            ' A single circular variable gets its own wording, built from
                            ' different string-table texts.
                            message = StringTable2.GetText(525082) & CStr(circular(1))
                            message &= StringTable2.GetText(525141)
                            message &= StringTable2.GetText(525297)
                            message &= StringTable2.GetText(524973)
                            message &= StringTable2.GetText(266409)
                            message &= StringTable2.GetText(525457)
                        End If
                        MessageBox.Show(message, StringTable2.GetText(525570), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Drives a full refresh of the table, and the steps depend on each other. The Has* flags
        ''' are cleared because ShowInvalidReferenceMessage only sets them. That routine fills
        ''' DependencyList and Format, which the styling and RebuildIndexMap read. The toolbar and
        ''' buttons follow from the flags and from whether any column was styled as pending. IsDirty
        ''' is cleared at the end.
        ''' </summary>
        Sub RefreshSelectionState()

            Dim anyMarked As Boolean
            Dim styled As Boolean
            Dim savedFlag As Boolean
            Dim i As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            frm.TransformTable.HasCircular = False
            frm.TransformTable.HasInvalid = False
            frm.TransformTable.HasValid = False
            If frm.TransformTable.Count > 0 Then
                ShowInvalidReferenceMessage()
                savedFlag = AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag
                AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False
                For i = 1 To frm.TransformTable.Count
                    ' Every row is restyled. anyMarked becomes True when any Valid row is marked
                    ' under automatic recalc.
                    styled = ApplyCellStyle(frm.TransformTable.Items(i))
                    If styled Then
                        anyMarked = True
                    End If
                Next i
                AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = savedFlag
                ' Order is rebuilt only here and only for a non-empty table. An empty table goes
                ' straight to the button updates with anyMarked False.
                RebuildIndexMap()
            End If
            SetToolbarState(anyMarked)
            UpdateButtonState(anyMarked)
            ConditionChecker.ApplyColumnRenderers()
            frm.TransformTable.IsDirty = False
        End Sub

        ''' <summary>
        ''' Depth-first walk over InputList, the variables each formula reads, adding every
        ''' reachable variable to DepList once. DepList stays 1-based and sorted ascending. Start
        ''' with DepCount 0. A variable already in the list is not visited again, which also ends
        ''' the walk on a cycle.
        ''' </summary>
        Sub CollectDependencies(ByVal VarNo As Integer, ByRef DepCount As Integer, ByRef DepList() As Integer)

            Dim i, j As Integer
            Dim widths() As Integer = New Integer(0) {}
            j = FindRowIndex(VarNo)
            If j > 0 Then
                Dim found As Boolean
                Dim o, r As Integer
                With AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j)
                    If Not (.Format = ImportSettings.ValueFormat.Invalid) And Not (.Format = ImportSettings.ValueFormat.Comment) Then
                        i = .InputCount
                        If i > 0 Then
                            ' The InputList is taken into a local array before the recursion,
                            ' which grows DepList as it goes.
                            widths = DirectCast(.InputList.Clone(), Integer())
                        End If
                        For o = 1 To i
                            found = False
                            For r = 1 To DepCount
                                ' Linear search of the collected list. A number already there is
                                ' neither added nor followed again.
                                If widths(o) = DepList(r) Then
                                    found = True
                                    Exit For
                                End If
                            Next r
                            If Not found Then
                                DepCount += 1
                                ReDim Preserve DepList(DepCount)
                                DepList(DepCount) = widths(o)
                                ' DepList is re-sorted after each addition and before recursing.
                                ' Example: if 5 reads 3 and 3 reads 1, starting from 5 yields the
                                ' list 1, 3. If A reads B and B reads A, A's list contains A,
                                ' which is how cycles are detected.
                                RankUtilities.SortArray(DepCount, DepList)
                                CollectDependencies(widths(o), DepCount, DepList)
                            End If
                        Next o
                    End If
                End With
            End If
        End Sub

        ''' <summary>
        ''' Builds an evaluation order for Valid rows. sorted holds variable numbers so that each
        ''' one comes after the transformed variables it depends on. Order(k) then gives the row
        ''' index of the k-th variable. This relies on DependencyList as filled by
        ''' ShowInvalidReferenceMessage.
        ''' </summary>
        Sub RebuildIndexMap()

            Dim d, e, g, i As Integer
            Dim deps() As Integer = New Integer(0) {}
            Dim sorted() As Integer = New Integer(0) {}
            Dim n, o, r, x, y, k, bt, bu As Integer

            For n = 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Count
                With AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(n)
                    ' Only Valid rows place themselves in sorted. Invalid, Comment and Circular
                    ' rows appear only when a Valid row depends on them.
                    If .Format = ImportSettings.ValueFormat.Valid Then
                        e = .DependencyCount
                        If e > 0 Then
                            deps = DirectCast(.DependencyList.Clone(), Integer())
                        End If
                        i = 0
                        ' Linear search for this row's variable among the g entries ordered so
                        ' far. i is its position, or 0 if absent.
                        For o = 1 To g
                            If .VarCount = sorted(o) Then
                                i = o
                                Exit For
                            End If
                        Next o
                        ' A row not yet ordered first appends its transformed dependencies that
                        ' are still missing, then itself. This places everything it reads before
                        ' it.
                        If i = 0 Then
                            For r = 1 To e
                                If IsTransformVariable(deps(r)) Then
                                    d = 0
                                    For x = 1 To g
                                        If deps(r) = sorted(x) Then
                                            d = x
                                            Exit For
                                        End If
                                    Next x
                                    If d = 0 Then
                                        g += 1
                                        ReDim Preserve sorted(g)
                                        sorted(g) = deps(r)
                                    End If
                                End If
                            Next r
                            ' The row itself always goes last, after the dependencies appended
                            ' above.
                            g += 1
                            ReDim Preserve sorted(g)
                            sorted(g) = .VarCount
                        Else
                            ' A row that is already placed checks its dependencies against
                            ' positions 1 to i only. A dependency placed later is moved to
                            ' position i, and one not yet present is inserted there. Either way
                            ' the row shifts one place later.
                            For y = 1 To e
                                If IsTransformVariable(deps(y)) Then
                                    d = 0
                                    For k = 1 To i
                                        If deps(y) = sorted(k) Then
                                            d = k
                                            Exit For
                                        End If
                                    Next k
                                    If d = 0 Then
                                        InsertSortedIndex(deps(y), i, g, sorted)
                                    End If
                                End If
                            Next y
                        End If
                    End If
                End With
            Next n

            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            frm.TransformTable.SortedVarNumbers = DirectCast(sorted.Clone(), Integer())
            ' Order is sized to Count, and Order(k) is the row index of sorted(k). Positions past
            ' g keep 0.
            frm.TransformTable.Order = New Integer(frm.TransformTable.Count) {}
            For bt = 1 To frm.TransformTable.Count
                For bu = 1 To g
                    If frm.TransformTable.Items(bt).VarCount = sorted(bu) Then
                        frm.TransformTable.Order(bu) = bt
                        Exit For
                    End If
                Next bu
            Next bt
        End Sub

        ''' <summary>
        ''' Puts VarNo at List(Position), moving List(Position) onward one place later. If VarNo is
        ''' already somewhere after Position, that copy is overwritten and ListCount is unchanged.
        ''' Otherwise the list grows by one. Position must be at least 1. Example: 4,7,2,9 with
        ''' VarNo 9 at Position 2 becomes 4,9,7,2. The same list without 9 and VarNo 5 at Position 2
        ''' becomes 4,5,7,2,9.
        ''' </summary>
        Sub InsertSortedIndex(ByVal VarNo As Integer, ByVal Position As Integer, ByRef ListCount As Integer, ByRef List() As Integer)

            Dim found As Boolean
            Dim m, n, o As Integer
            For m = Position + 1 To ListCount
                If VarNo = List(m) Then
                    found = True
                    ' Shifting from the found index m down to Position overwrites the old copy of
                    ' VarNo. Position itself briefly takes List(Position - 1) until the assignment
                    ' after the loop.
                    For n = m To Position Step -1
                        List(n) = List(n - 1)
                    Next n
                End If
            Next m
            If Not found Then
                ListCount += 1
                ReDim Preserve List(ListCount)
                For o = ListCount To Position Step -1
                    List(o) = List(o - 1)
                Next o
            End If
            List(Position) = VarNo
        End Sub

        ''' <summary>
        ''' Shows or hides the state of marked rows awaiting recomputation. Selected sets the
        ''' recalc-all button's selected state, shows the selection button and shows the toolbar
        ''' panel. Clearing it hides the selection button. The panel is hidden only while the
        ''' warning button is also hidden. Under automatic recalc every row is also unmarked.
        ''' </summary>
        Sub SetToolbarState(ByVal Selected As Boolean)

            Dim wasSelected As Boolean
            Dim g As Integer
            Dim button As RENLEVO1.ButtonOrange = AppContext.ChartFormFactory.ActiveForm().Button_Data_RecalcAll
            wasSelected = button.IsSelected
            If Selected Then
                button.IsSelected = True
                button.Refresh()
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().IsSelected = True
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().Enabled = False
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().Enabled = True
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().Visible = True
                AppContext.ChartFormFactory.ActiveForm().ToolbarPanel().Visible = True
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().Refresh()
            Else
                button.IsSelected = False
                button.Refresh()
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().IsSelected = False
                AppContext.ChartFormFactory.ActiveForm().SelectionButton().Visible = False
                If Not AppContext.ChartFormFactory.ActiveForm().WarningButton().Visible Then
                    AppContext.ChartFormFactory.ActiveForm().ToolbarPanel().Visible = False
                End If
                ' Only under automatic recalc is deselection carried into the rows themselves.
                ' Under manual recalc the marks stay for a later recalc.
                If Not AppContext.ChartFormFactory.ActiveForm().TransformTable.ManualRecalc Then
                    For g = 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Count
                        MarkSelection(False, AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(g), True)
                    Next g
                End If
            End If
            button = Nothing
        End Sub

        Sub UpdateButtonState(ByVal Selected As Boolean)

            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            ' The warning button and panel are shown whenever ShowInvalidReferenceMessage found a
            ' circular or invalid row.
            If frm.TransformTable.HasCircular Or frm.TransformTable.HasInvalid Then
                AppContext.ChartFormFactory.ActiveForm().WarningButton().Text = StringTable2.GetText(525607)
                AppContext.ChartFormFactory.ActiveForm().ToolbarPanel().Visible = True
                AppContext.ChartFormFactory.ActiveForm().WarningButton().Visible = True
            Else
                AppContext.ChartFormFactory.ActiveForm().WarningButton().Visible = False
                If Not Selected Then
                    If Not AppContext.ChartFormFactory.ActiveForm().WarningButton().Visible Then
                        AppContext.ChartFormFactory.ActiveForm().ToolbarPanel().Visible = False
                    End If
                End If
            End If
            ' Recalc-all is enabled only when some row is Valid and manual recalc is off.
            If frm.TransformTable.HasValid Then
                AppContext.ChartFormFactory.ActiveForm().Button_Data_RecalcAll.Enabled = Not frm.TransformTable.ManualRecalc
                AppContext.ChartFormFactory.ActiveForm().Menu_Data_Transformations_RecalcAll.Enabled = Not frm.TransformTable.ManualRecalc
            Else
                AppContext.ChartFormFactory.ActiveForm().Button_Data_RecalcAll.Enabled = False
                AppContext.ChartFormFactory.ActiveForm().Menu_Data_Transformations_RecalcAll.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Checks that brackets in Expression pair up. Four texts from the string table are first
        ''' rewritten into one opener and one closer, so different bracket kinds count as the same.
        ''' With AllowQuoted, text between delimiter characters is ignored. Returns False for a
        ''' closer with nothing open, and for any opener left unclosed. Example: two openers and one
        ''' closer give False.
        ''' </summary>
        Function IsBalancedExpression(ByVal Expression As String, Optional ByVal AllowQuoted As Boolean = False) As Boolean

            Dim ch As String
            Dim inQuote As Boolean
            Dim brackets As Stack
            Dim length As Integer
            Dim text As String = Expression
            length = text.Length
            brackets = New Stack()
            text = Replace(text, StringTable2.GetText(268981), StringTable2.GetText(37187), 1, -1)
            text = Replace(text, StringTable2.GetText(177008), StringTable2.GetText(36886), 1, -1)
            text = Replace(text, StringTable2.GetText(268984), StringTable2.GetText(37187), 1, -1)
            text = Replace(text, StringTable2.GetText(175684), StringTable2.GetText(36886), 1, -1)

            Dim o As Integer
            For o = 1 To length
                ch = Mid(text, o, 1)
                ' Without AllowQuoted a delimiter never starts a quoted span, so brackets inside
                ' quotes are counted like any others.
                If ch = StringTable2.GetText(175864) Then
                    If inQuote Then
                        inQuote = False
                    ElseIf AllowQuoted Then
                        inQuote = True
                    End If
                ElseIf ch = StringTable2.GetText(37187) Then
                    If Not inQuote Then
                        brackets.Push(ch)
                    End If
                ElseIf ch = StringTable2.GetText(36886) AndAlso Not inQuote Then
                    If brackets.Count = 0 Then Return False
                    If brackets.Pop() <> StringTable2.GetText(37187) Then Return False
                End If
            Next o

            If brackets.Count <> 0 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Saves the variable numbers of rows with IsMarked into SelList from index 1. With
        ''' none, SelList keeps only slot 0. SelectByIndices restores the same set.
        ''' </summary>
        Sub CollectSelectedIndices(ByRef SelCount As Integer, ByRef SelList() As Integer)

            Dim g As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            SelCount = 0
            ' SelList is sized to Count first and trimmed to SelCount afterwards.
            ReDim SelList(frm.TransformTable.Count)
            For g = 1 To frm.TransformTable.Count
                If frm.TransformTable.Items(g).IsMarked Then
                    SelCount += 1
                    SelList(SelCount) = frm.TransformTable.Items(g).VarCount
                End If
            Next g
            ReDim Preserve SelList(SelCount)
        End Sub

        ''' <summary>
        ''' Restores marks saved by CollectSelectedIndices. Every row is unmarked, and rows whose
        ''' variable number is in SelList(1 to SelCount) are marked again. The toolbar is then
        ''' updated to show whether any row matched. Rows are matched by variable number, so the
        ''' restore still works after rows have moved.
        ''' </summary>
        Sub SelectByIndices(ByRef SelCount As Integer, ByRef SelList() As Integer)

            Dim found As Boolean
            Dim i, j As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            For i = 1 To frm.TransformTable.Count
                MarkSelection(False, frm.TransformTable.Items(i), False)
                For j = 1 To SelCount
                    If frm.TransformTable.Items(i).VarCount = SelList(j) Then
                        MarkSelection(True, frm.TransformTable.Items(i), True)
                        found = True
                        Exit For
                    End If
                Next j
            Next i
            SetToolbarState(found)
        End Sub

        ''' <summary>
        ''' The row of the transformation table that holds variable VarNo's formula, or 0 when the
        ''' variable has none.
        ''' </summary>
        Function FindRowIndex(ByVal VarNo As Integer) As Integer
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            For i As Integer = 1 To frm.TransformTable.Count
                ' Linear scan over the table, and the first row with this variable number wins.
                If frm.TransformTable.Items(i).VarCount = VarNo Then Return i
            Next i
            Return 0
        End Function

        ''' <summary>Whether variable VarNo is computed by a formula of the transformation table.</summary>
        Function IsTransformVariable(ByVal VarNo As Integer) As Boolean
            ' Any row counts, whatever its Format, so variables with Comment, Invalid or Circular
            ' rows also return True.
            Return FindRowIndex(VarNo) > 0
        End Function

    End Module
End Namespace
