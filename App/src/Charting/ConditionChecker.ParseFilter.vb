' Converts between a structured filter (numbered conditions, each with a variable name, type and
' completeness flag) and the filter text kept in the variable info fields. BuildVariableFilters
' goes from conditions to text: it clears every column filter and the advanced filter, then joins
' typed conditions into their column's filter and untyped ones into the advanced filter.
' ParseFilterString goes the other way: it normalizes the text with NormalizeParentheses and
' TrimDelimiters, splits it on one combining string, and names each part with SplitCondition
' before BuildFilterConditions adds it. If both combining strings appear or anything throws, the
' whole original text becomes one advanced condition. RebuildStatement then regenerates
' Data.Statement from the complete conditions.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module ConditionChecker
    ''' <summary>
    ''' Conditions are read from index 1 to Data.NumConditions, and columns from 1 to
    ''' ReportSettings.SortColumnIndex. The ColumnVariables record is reused for every read and
    ''' write, so each field must be reset before it is built up.
    ''' </summary>
    Public Sub BuildVariableFilters(ByVal Data As ImportSettings.FilterType)
        Dim ColumnVariables As ImportSettings.VarInfoType
        Dim NumVars As Integer
        Dim Found As Boolean
        Dim ColNum As Integer

        ' Turn off Observation List's OnEdit subroutine
        AppContext.ChartFormFactory.ActiveForm().ObsWindow.DataModified = True

        ' Turn off filter
        For Col As Integer = 1 To ReportSettings.SortColumnIndex
            ' A column's field is written back only when it holds text, so columns that are
            ' already empty are not rewritten.
            ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Filter2, Col, ColumnVariables)
            If ColumnVariables.Filter <> "" Then
                ColumnVariables.Filter = ""
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.Filter2, Col, ColumnVariables)
            End If
        Next Col

        ' The advanced filter lives on column 1 only.
        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.AdvancedFilter, 1, ColumnVariables)
        If ColumnVariables.AdvancedFilter <> "" Then
            ColumnVariables.AdvancedFilter = ""
            ExportHelpers.WriteVariableField(ImportSettings.VariableField.AdvancedFilter, 1, ColumnVariables)
        End If

        ' Collect the distinct variable names
        Dim VarNames(Data.NumConditions) As String
        ' VarNames is sized to NumConditions, the most distinct names possible, and is filled from
        ' index 1 with NumVars as the fill count. This comparison is case-sensitive, so names
        ' differing only in case take separate slots. Both slots later map to the same column and
        ' write the same combined filter.
        For j As Integer = 1 To Data.NumConditions
            If Data.Conditions(j).ConditionType <> ImportSettings.ConditionKind.None2 AndAlso Data.Conditions(j).ConditionComplete Then
                Found = False
                For k As Integer = 1 To NumVars
                    If Data.Conditions(j).VarName = VarNames(k) Then
                        Found = True
                        Exit For
                    End If
                Next k
                If Not Found Then
                    NumVars += 1
                    VarNames(NumVars) = Data.Conditions(j).VarName
                End If
            End If
        Next j
        ' Shrinks the array to the slots used; index 0 stays unused.
        ReDim Preserve VarNames(NumVars)

        ' Set the filter of each variable
        For x As Integer = 1 To NumVars
            ' Reset per variable because ColumnVariables carries the previous variable's filter.
            ColumnVariables.Filter = ""
            VarNames(x) = UCase(VarNames(x))
            ' The column is found by comparing the upper-cased name with
            ' ReportSettings.UpperVarNames; the first match wins.
            For y As Integer = 1 To ReportSettings.SortColumnIndex
                If VarNames(x) = ReportSettings.UpperVarNames(y) Then
                    ColNum = y
                    Exit For
                End If
            Next y
            For k As Integer = 1 To Data.NumConditions
                If Data.Conditions(k).ConditionType <> ImportSettings.ConditionKind.None2 AndAlso Data.Conditions(k).ConditionComplete Then
                    If VarNames(x) = UCase(Data.Conditions(k).VarName) Then
                        ' Every matching condition is followed by the separator. For example,
                        ' conditions A and B give "A<sep>B<sep>", which the trim below turns into
                        ' "A<sep>B".
                        ColumnVariables.Filter = ColumnVariables.Filter & BuildFilterCondition(Data.Conditions(k), ImportSettings.ConditionFormat.OrigVariable) & ValueModule.Separator
                    End If
                End If
            Next k
            If Right(ColumnVariables.Filter, 1) = ValueModule.Separator Then
                ColumnVariables.Filter = Left(ColumnVariables.Filter, Len(ColumnVariables.Filter) - 1)
            End If
            ExportHelpers.WriteVariableField(ImportSettings.VariableField.Filter2, ColNum, ColumnVariables)
        Next x

        ' Set the advanced filter
        For k As Integer = 1 To Data.NumConditions
            ' Only untyped (None2) complete conditions go here, the opposite of the test used for
            ' columns. AdvancedFilter is still empty from the clearing above, because the column
            ' loop only touches Filter.
            If Data.Conditions(k).ConditionType = ImportSettings.ConditionKind.None2 AndAlso Data.Conditions(k).ConditionComplete Then
                ColumnVariables.AdvancedFilter = ColumnVariables.AdvancedFilter & BuildFilterCondition(Data.Conditions(k), ImportSettings.ConditionFormat.OrigVariable) & ValueModule.Separator
            End If
        Next k
        If ColumnVariables.AdvancedFilter <> "" Then
            If Right(ColumnVariables.AdvancedFilter, 1) = ValueModule.Separator Then
                ColumnVariables.AdvancedFilter = Left(ColumnVariables.AdvancedFilter, Len(ColumnVariables.AdvancedFilter) - 1)
            End If
            ExportHelpers.WriteVariableField(ImportSettings.VariableField.AdvancedFilter, 1, ColumnVariables)
            ' The form's filter is marked active only when an advanced filter was written; column
            ' filters alone do not call SetFilterActive.
            AppContext.ChartFormFactory.ActiveForm().SetFilterActive(True)
        End If

        ' Clears the flag set at the start once all field writes are done.
        AppContext.ChartFormFactory.ActiveForm().ObsWindow.DataModified = False
    End Sub

    ''' <summary>
    ''' Data is always replaced with a new FilterType, so any earlier conditions are discarded.
    ''' Empty or blank input leaves Data empty, and RebuildStatement is not called.
    ''' </summary>
    Public Sub ParseFilterString(ByVal FilterString As String, ByRef Data As ImportSettings.FilterType)
        Dim Parts() As String
        Dim OrigString As String
        Dim UseAdvanced As Boolean
        FilterString = Trim(FilterString)
        Dim AndPos, OrPos, NumParts As Integer
        Dim Rules() As ImportSettings.LogicRule
        Dim Values(), VarNames() As String

        Try
            Data = New ImportSettings.FilterType
            If FilterString <> "" Then
                OrigString = FilterString
                ' Order matters. Openers and closers outside quotes are first turned into table
                ' strings 313064 and 175692 so NormalizeFilterText does not see them. They are
                ' then mapped back to 37187 and 36886 before TrimDelimiters strips an outer pair.
                FilterString = NormalizeParentheses(FilterString)
                FilterString = NormalizeFilterText(FilterString)
                FilterString = Replace(FilterString, StringTable2.GetText(313064), StringTable2.GetText(37187))
                FilterString = Replace(FilterString, StringTable2.GetText(175692), StringTable2.GetText(36886))
                FilterString = TrimDelimiters(FilterString)
                ' InStr returns the 1-based position, or 0 when absent, so each test below only
                ' checks for presence.
                OrPos = InStr(FilterString, StringTable2.GetText(519044))
                AndPos = InStr(FilterString, StringTable2.GetText(328415))
                ' When both combining strings are present, no split is attempted.
                If OrPos <> 0 AndAlso AndPos <> 0 Then
                    ' Mixed combinations are kept as one advanced condition
                    UseAdvanced = True
                Else
                    If OrPos <> 0 Then
                        Data.ConditionCombineType = ImportSettings.CombineType.OrType
                        ' GetColumnCount fills Parts, read from index 1, and returns the number of
                        ' pieces.
                        NumParts = LineParser.GetColumnCount(FilterString, StringTable2.GetText(519044), Parts)
                    Else
                        Data.ConditionCombineType = ImportSettings.CombineType.AndType
                        NumParts = LineParser.GetColumnCount(FilterString, StringTable2.GetText(328415), Parts)
                    End If
                    ' The merge applies only when there are exactly two parts.
                    If NumParts = 2 Then
                        ReDim VarNames(2)
                        ReDim Rules(2)
                        ReDim Values(2)
                        For y As Integer = 1 To 2
                            ' Only the variable names from SplitCondition are compared here; the
                            ' split parts themselves are still passed on below.
                            SplitCondition(Parts(y), VarNames(y), Rules(y), Values(y))
                        Next y
                        ' Two conditions on the same variable become one
                        If UCase(VarNames(1)) = UCase(VarNames(2)) Then
                            NumParts = 1
                            ' Both parts are wrapped in the 37187/36886 pair and joined with the
                            ' And or Or text (181493 or 181591), so BuildFilterConditions gets a
                            ' single compound condition on that variable.
                            Parts(1) = StringTable2.GetText(37187) & Parts(1) & StringTable2.GetText(36886) & If(Data.ConditionCombineType = ImportSettings.CombineType.AndType, StringTable2.GetText(181493), StringTable2.GetText(181591)) & StringTable2.GetText(37187) & Parts(2) & StringTable2.GetText(36886)
                            ReDim Preserve Parts(1)
                        End If
                    End If
                    For k As Integer = 1 To NumParts
                        ' Each part adds its condition(s) to Data; the empty second argument is
                        ' passed for every part.
                        BuildFilterConditions(Parts(k), "", Data)
                    Next k
                    RebuildStatement(Data)
                End If
            End If
        Catch ex As Exception
            ' Any exception during parsing sends the input to the advanced path instead of
            ' propagating.
            UseAdvanced = True
        End Try
        If Not UseAdvanced Then Exit Sub

        ' Discards any conditions built before the failure or the mixed-operator detection.
        Data = New ImportSettings.FilterType
        AddCondition(Data, ImportSettings.ConditionKind.None2, "")
        ' OrigString is the trimmed input before any normalization, so the advanced condition
        ' keeps the user's text.
        Data.Conditions(Data.NumConditions).AdvancedString = OrigString
        ' The condition counts as complete only when formatting it in Filter form yields non-empty
        ' text.
        Data.Conditions(Data.NumConditions).ConditionString = BuildFilterCondition(Data.Conditions(Data.NumConditions), ImportSettings.ConditionFormat.Filter)
        If Data.Conditions(Data.NumConditions).ConditionString = "" Then
            Data.Conditions(Data.NumConditions).ConditionComplete = False
        Else
            Data.Conditions(Data.NumConditions).ConditionComplete = True
        End If
        RebuildStatement(Data)
    End Sub

    ''' <summary>
    ''' VarName and Value are ByRef outputs. They are left unchanged when the split finds nothing,
    ''' and VarName is also left unchanged when only one piece is found.
    ''' </summary>
    Public Sub SplitCondition(ByVal Condition As String, ByRef VarName As String, ByRef Rule As ImportSettings.LogicRule, ByRef Value As String)
        Dim Parts(0) As String
        Dim OpString As String
        Dim EqualOp As String = StringTable2.GetText(517396)
        Dim GreaterOp, LessEqualOp1, LessEqualOp2, LessOp, NotEqualOp1, NotEqualOp2 As String
        Dim NumParts As Integer
        Dim GreaterEqualOp1 As String = StringTable2.GetText(519047)
        Dim GreaterEqualOp2 As String = StringTable2.GetText(519052)
        GreaterOp = StringTable2.GetText(519041)
        LessEqualOp1 = StringTable2.GetText(519057)
        LessEqualOp2 = StringTable2.GetText(519062)
        LessOp = StringTable2.GetText(402304)
        NotEqualOp1 = StringTable2.GetText(519067)
        NotEqualOp2 = StringTable2.GetText(519072)

        ' The two mappings below turn the normalized opener/closer strings back into 37187/36886,
        ' matching the conversion in ParseFilterString.
        Condition = ExportHelpers.ReplaceUnquotedOperators(Condition, "")
        Condition = Replace(Condition, StringTable2.GetText(313064), StringTable2.GetText(37187))
        Condition = Replace(Condition, StringTable2.GetText(175692), StringTable2.GetText(36886))

        ' Find the operator
        If InStr(Condition, GreaterEqualOp1) <> 0 Then
            ' The GreaterOrEqual, LessOrEqual and NotEqual strings are tested before GreaterThan
            ' and LessThan, so the compound forms take precedence. EqualTo is the fallback when
            ' none is found.
            Rule = ImportSettings.LogicRule.GreaterOrEqual
            OpString = GreaterEqualOp1
        ElseIf InStr(Condition, GreaterEqualOp2) <> 0 Then
            Rule = ImportSettings.LogicRule.GreaterOrEqual
            OpString = GreaterEqualOp2
        ElseIf InStr(Condition, LessEqualOp1) <> 0 Then
            Rule = ImportSettings.LogicRule.LessOrEqual
            OpString = LessEqualOp1
        ElseIf InStr(Condition, LessEqualOp2) <> 0 Then
            Rule = ImportSettings.LogicRule.LessOrEqual
            OpString = LessEqualOp2
        ElseIf InStr(Condition, NotEqualOp1) <> 0 Then
            Rule = ImportSettings.LogicRule.NotEqual
            OpString = NotEqualOp1
        ElseIf InStr(Condition, NotEqualOp2) <> 0 Then
            Rule = ImportSettings.LogicRule.NotEqual
            OpString = NotEqualOp2
        ElseIf InStr(Condition, GreaterOp) <> 0 Then
            Rule = ImportSettings.LogicRule.GreaterThan
            OpString = GreaterOp
        ElseIf InStr(Condition, LessOp) <> 0 Then
            Rule = ImportSettings.LogicRule.LessThan
            OpString = LessOp
        Else
            Rule = ImportSettings.LogicRule.EqualTo
            OpString = EqualOp
        End If

        ' Split into variable name and value
        Condition = Replace(Condition, OpString, StringTable2.GetText(517396))
        ' Whichever operator was found is first replaced by the equality string, so one split
        ' handles all rules. With two or more pieces the first is the name and the second the
        ' value; any further pieces are ignored.
        NumParts = LineParser.GetColumnCount(Condition, StringTable2.GetText(517396), Parts)
        If NumParts <> 0 Then
            If NumParts = 1 Then
                Value = Parts(1)
            Else
                VarName = Parts(1)
                Value = Parts(2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only complete conditions are used, and with none the Statement ends up empty. One condition
    ''' gives its bare ConditionString. The second wraps the first in the 37187/36886 pair, and
    ''' every later one is appended as combiner plus wrapped text. For example, with And, A, B and C
    ''' become "(A) and (B) and (C)" in those table strings.
    ''' </summary>
    Public Sub RebuildStatement(ByRef Data As ImportSettings.FilterType)
        Dim Combiner As String
        If Data.ConditionCombineType = ImportSettings.CombineType.AndType Then
            Combiner = StringTable2.GetText(519077)
        ElseIf Data.ConditionCombineType = ImportSettings.CombineType.OrType Then
            Combiner = StringTable2.GetText(519088)
        End If

        Data.Statement = ""
        Dim Count As Integer
        For i As Integer = 1 To Data.NumConditions
            If Data.Conditions(i).ConditionComplete Then
                Count += 1
                If Count = 1 Then
                    Data.Statement = Data.Conditions(i).ConditionString
                Else
                    If Count = 2 Then
                        Data.Statement = StringTable2.GetText(37187) & Data.Statement & StringTable2.GetText(36886)
                    End If
                    Data.Statement = Data.Statement & Combiner & StringTable2.GetText(37187) & Data.Conditions(i).ConditionString & StringTable2.GetText(36886)
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Input of length 2 or less is returned unchanged. One leading opener (37187, 268984 or
    ''' 268981) and one trailing closer (36886, 175684 or 177008) are removed. If the original was
    ''' balanced but the stripped text is not, both are put back. For example, an outer pair around
    ''' "a" is dropped, but the ends of "(a) or (b)" are restored.
    ''' </summary>
    Public Function TrimDelimiters(ByVal FilterString As String) As String
        Dim VarName As String
        Dim NumParens As Integer
        Dim OpenParen, CloseParen As String
        Dim DoneParensFlag As Boolean
        Dim TempString As String = FilterString

        ' NumParens holds the string length here, not a count of brackets.
        NumParens = TempString.Length
        If NumParens > 2 Then
            ' Match up the Parantheses in the Filter condition
            DoneParensFlag = FormulaHelpers.IsBalancedExpression(TempString, True)

            ' Start at beginning of string to find parantheses
            VarName = Left(TempString, 1)
            If VarName = StringTable2.GetText(37187) Or VarName = StringTable2.GetText(268984) Or VarName = StringTable2.GetText(268981) Then
                OpenParen = VarName
                TempString = Right(TempString, NumParens - 1)
            End If

            ' Come in the end of string and find parantheses
            VarName = Right(TempString, 1)
            ' The length is taken again because the leading character may have just been removed.
            NumParens = TempString.Length
            If VarName = StringTable2.GetText(36886) Or VarName = StringTable2.GetText(175684) Or VarName = StringTable2.GetText(177008) Then
                CloseParen = VarName
                TempString = Left(TempString, NumParens - 1)
            End If

            If DoneParensFlag Then
                ' See if the parentheses balance or not
                If Not FormulaHelpers.IsBalancedExpression(TempString, False) Then
                    ' Add them back in
                    TempString = OpenParen & TempString
                    TempString = TempString & CloseParen
                End If
            End If
        End If
        Return TempString
    End Function

    ''' <summary>
    ''' Walks the text one character at a time with Mid (1-based), copying it to Result. Outside
    ''' quotes, openers become 313064 and closers become 175692; inside quotes they are kept as they
    ''' are.
    ''' </summary>
    Public Function NormalizeParentheses(ByVal FilterString As String) As String
        Dim OneChar As String
        Dim InAQuoteFlag As Boolean
        Dim Length, QuoteDepth, ParenDepth As Integer
        Dim QuotedTextFlag As Boolean
        Dim Result As String = ""

        Length = FilterString.Length
        For i As Integer = 1 To Length
            OneChar = Mid(FilterString, i, 1)
            If OneChar = StringTable2.GetText(175864) Then
                ' Keep track of quoted strings
                If InAQuoteFlag Then
                    If Not QuotedTextFlag Then
                        ' A quote met before any quoted text raises the depth, and one met after
                        ' quoted text lowers it. So a quote, some text and a quote closes the
                        ' string. QuotedTextFlag is never reset, so it carries over into later
                        ' quoted strings.
                        QuoteDepth += 1
                    Else
                        QuoteDepth -= 1
                    End If
                    If QuoteDepth = 0 Then
                        InAQuoteFlag = False
                    End If
                Else
                    InAQuoteFlag = True
                    QuoteDepth = 1
                End If
                Result &= StringTable2.GetText(175864)
            ElseIf OneChar = StringTable2.GetText(50052) Then
                ' ParenDepth stays 0 in this function, so this character is kept only inside
                ' quotes and dropped elsewhere.
                If InAQuoteFlag Or ParenDepth > 0 Then
                    Result &= OneChar
                End If
            ElseIf OneChar = StringTable2.GetText(37187) Or OneChar = StringTable2.GetText(268984) Or OneChar = StringTable2.GetText(268981) Then
                If InAQuoteFlag Then
                    Result &= OneChar
                Else
                    Result &= StringTable2.GetText(313064)
                End If
            ElseIf OneChar = StringTable2.GetText(36886) Or OneChar = StringTable2.GetText(175684) Or OneChar = StringTable2.GetText(177008) Then
                If InAQuoteFlag Then
                    Result &= OneChar
                Else
                    Result &= StringTable2.GetText(175692)
                End If
            ElseIf InAQuoteFlag Then
                QuotedTextFlag = True
                Result &= OneChar
            Else
                Result &= OneChar
            End If
        Next i
        Return Result
    End Function

    ''' <summary>
    ''' Uses the same quote tracking as NormalizeParentheses. Separators outside quotes are swapped
    ''' for table string 313061 and the text is split on it, while separators inside quotes stay in
    ''' their operand. Returns the operand count, with Operands filled by GetColumnCount.
    ''' </summary>
    Public Function SplitTopLevelOperands(ByVal FilterString As String, ByRef Operands() As String) As Integer
        Dim OneChar As String
        Dim InAQuoteFlag As Boolean
        Dim Length, NumOperands, QuoteDepth As Integer
        Dim QuotedTextFlag As Boolean
        Dim Result As String = ""

        Length = FilterString.Length
        For i As Integer = 1 To Length
            OneChar = Mid(FilterString, i, 1)
            If OneChar = StringTable2.GetText(175864) Then
                ' Keep track of quoted strings
                If InAQuoteFlag Then
                    If Not QuotedTextFlag Then
                        QuoteDepth += 1
                    Else
                        QuoteDepth -= 1
                    End If
                    If QuoteDepth = 0 Then
                        InAQuoteFlag = False
                    End If
                Else
                    InAQuoteFlag = True
                    QuoteDepth = 1
                End If
                Result &= StringTable2.GetText(175864)
            ElseIf OneChar = ValueModule.Separator Then
                If InAQuoteFlag Then
                    Result &= OneChar
                Else
                    Result &= StringTable2.GetText(313061)
                End If
            ElseIf InAQuoteFlag Then
                QuotedTextFlag = True
                Result &= OneChar
            Else
                Result &= OneChar
            End If
        Next i
        ' Operands is filled through GetColumnCount, and its count is the function's result.
        NumOperands = LineParser.GetColumnCount(Result, StringTable2.GetText(313061), Operands)
        Return NumOperands
    End Function
End Module
End Namespace
