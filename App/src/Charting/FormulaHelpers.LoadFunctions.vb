Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' The operation of each entry of the formula tables, by entry number, in the codes of
        ''' CurveFitMath.EvaluateOperator: 3 equal, 4 less, 5 greater, 6 power, 7 times, 8 divide,
        ''' 9 plus, 10 minus, 11 whole division, 22 at most, 23 at least, 24 unequal, 12 to 44 its
        ''' functions; and 45 and, 46 or.
        ''' </summary>
        Friend EntryOperations() As Integer

        ''' <summary>
        ''' Fills the formula language's tables: the operators, then the functions, of the model
        ''' formulas (CurveFitMath.ParseFormula), with their precedences. Each entry has a
        ''' one-character code, and the codes in entry order make ReportSettings.SymbolChars and
        ''' Tolerances.OperatorChars, so a token's first character gives its entry (any other
        ''' character gives entry 0, precedence 0). An operator's code is its character; the
        ''' comparisons written with two characters are stored under the codes the readers turn them
        ''' into, and and/or under the characters their word forms become. Operators have the blank
        ''' name and are listed by their label; a function (one argument) is named by its text and
        ''' gets a private-use character as its code.
        ''' </summary>
        Sub LoadFunctions()
            ' Operator text, precedence and operation.
            Dim operators(,) As Integer = {{180058, 2, 3}, {180016, 2, 4}, {180519, 2, 5}, {523273, 2, 22}, {175841, 2, 23}, {523286, 2, 24},
                                           {180183, 8, 6}, {181313, 6, 7}, {175667, 6, 8}, {181242, 3, 9}, {171998, 3, 10}, {148695, 5, 11},
                                           {524494, 1, 45}, {524510, 1, 46}}
            ' Function name and operation.
            Dim functions(,) As Integer = {{825994, 12}, {826001, 13}, {826018, 14}, {826025, 15}, {826032, 16}, {826039, 17}, {826046, 18},
                                           {826053, 19}, {826060, 20}, {826067, 21}, {826074, 25}, {826081, 26}, {826088, 27}, {826095, 32},
                                           {826100, 33}, {826117, 34}, {826134, 35}, {826151, 36}, {826166, 37}, {826173, 38}, {826190, 39},
                                           {826199, 40}, {826208, 41}, {826217, 42}, {826230, 43}, {826243, 44}}
            Dim opCount As Integer = operators.GetLength(0)
            Dim count As Integer = opCount + functions.GetLength(0)
            ReDim ReportSettings.Symbols(count)
            ReDim ReportSettings.Functions(count)
            ReDim Tolerances.Functions(count)
            ReDim EntryOperations(count)
            Dim codes As String = ""
            For k As Integer = 1 To count
                Dim code, name, label As String
                Dim precedence As Integer
                If k <= opCount Then
                    code = StringTable2.GetText(operators(k - 1, 0))
                    name = StringTable2.GetText(312981)
                    label = code
                    precedence = operators(k - 1, 1)
                    EntryOperations(k) = operators(k - 1, 2)
                Else
                    code = ChrW(&HE200 + k)
                    name = StringTable2.GetText(functions(k - opCount - 1, 0))
                    label = name
                    precedence = 9
                    EntryOperations(k) = functions(k - opCount - 1, 1)
                End If
                codes &= code
                ReportSettings.Symbols(k).Code = code
                ReportSettings.Symbols(k).Name = name
                ReportSettings.Symbols(k).Priority = precedence
                Tolerances.Functions(k).Code = code
                Tolerances.Functions(k).Name = name
                Tolerances.Functions(k).Precedence = precedence
                ReportSettings.Functions(k).Name = name
                ReportSettings.Functions(k).Label = label
                ReportSettings.Functions(k).ArgumentCount = If(k <= opCount, 2, 1)
            Next k
            ReportSettings.SymbolChars = codes
            Tolerances.OperatorChars = codes
            ReportSettings.SymbolCount = count
            Tolerances.NFUN = count
            ReportSettings.FunctionCount = count
            ReportSettings.LoadedFunctionCount = count
            Tolerances.NumFunctions = count
        End Sub

    End Module
End Namespace
