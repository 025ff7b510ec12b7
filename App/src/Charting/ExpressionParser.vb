Namespace Charting
    Partial Friend NotInheritable Class ExpressionParser

        ''' <summary>
        ''' Every field in this file is shared with the other parts of the partial class
        ''' ExpressionParser, so renaming or retyping one affects all of them. None has an
        ''' initializer. Each starts at its Visual Basic default: False, 0, 0.0, or Nothing for
        ''' strings and objects.
        ''' </summary>
        Private QuietMode As Boolean
        ''' <summary>
        ''' As instance fields rather than Shared ones, each ExpressionParser object has its own
        ''' copy. The values persist between method calls on that object, so a method that reads one
        ''' before setting it sees whatever an earlier call left behind.
        ''' </summary>
        Private TermSlot As Integer
        ''' <summary>
        ''' Like every String field here, TermText starts as Nothing. Visual Basic's Len(TermText)
        ''' then returns 0, but calling TermText.Length or any other instance member throws a
        ''' NullReferenceException.
        ''' </summary>
        Private TermText As String
        Private RangeMarkPos As Integer
        Private LeftSide As String
        Private RightSideLength As Integer
        Private RightSideUpper As String
        Private RightSide As String
        Private ConditionSepPos As Integer
        Private UpperMatched As Integer
        Private LowerMatched As Integer
        ''' <summary>
        ''' HasValue and IsNumericValue are Integers, not Booleans, so they can hold any value from
        ''' -2,147,483,648 to 2,147,483,647. Converted with CBool, any nonzero value reads as True,
        ''' and True converted back with CInt gives -1.
        ''' </summary>
        Private HasValue As Integer
        Private IsNumericValue As Integer
        Private SourceColumnNo As Integer
        Private ExtraIndex As Integer
        Private TargetColumnNo As Integer
        Private ConditionText As String
        Private ConditionEnd As Integer
        Private ConditionIndex As Integer
        Private RowVarCount As Integer
        Private ConditionCount As Integer
        Private ArgumentsLength As Integer
        Private SeparatorPos As Integer
        Private BorderStyle As Integer
        Private Separator As String
        Private FunctionPos As Integer
        Private Rotation As Integer
        Private Brightness As Integer
        Private Contrast As Integer
        Private Threshold As Integer
        ''' <summary>
        ''' Storing a Double such as ScaleFactor into an Integer field like Resolution, by CInt or
        ''' by implicit conversion, rounds half to even: 2.5 becomes 2 and 3.5 becomes 4. A value
        ''' outside the Integer range throws an OverflowException.
        ''' </summary>
        Private ScaleFactor As Double
        Private Resolution As Integer
        Private MedianInput3 As Double
        Private MedianResult As Double
        Private MedianInput2 As Double
        Private MedianInput1 As Double
        Private NextRegular As Integer
        Private LastRegular As Integer
        Private FirstRegular As Integer
        Private PointCount As Integer
        Private ThresholdRatio As Double
        Private DecayRate As Double
        Private Gamma As Double
        ''' <summary>
        ''' Visual Basic checks integer overflow by default, so adding 1 to a counter such as
        ''' SampleCount when it holds 2,147,483,647 throws an OverflowException instead of wrapping
        ''' to a negative number.
        ''' </summary>
        Private SampleCount As Integer
        Private SampleSize As Integer
        Private OffsetRatio As Double
        Private ScaleRatio As Double
        Private Priority As Integer
        Private Elevation As Double
        Private Azimuth As Double
        Private _isMissing As Boolean
        Private ValidCount As Integer
        Private WindowCount As Integer
        Private Density As Double
        Private LoopIndex As Integer
        Private SourceVarCount As Integer
        Private CommandIndex As Integer
        Private CommandPrefixLength As Integer
        Private PaddingLeft As Integer
        Private SourcePosition As Integer
        Private SourceRow As Integer
        Private PickedPosition As Integer
        Private BlockLength As Integer
        ''' <summary>
        ''' A Double such as ParsedNumber holds about 15 to 17 significant decimal digits as a
        ''' binary fraction. A value like 0.1 is stored only approximately, so exact equality tests
        ''' against decimal literals can fail.
        ''' </summary>
        Private ParsedNumber As Double
        Private BlockCount As Integer
        Private PositionInBlock As Integer
        Private LineCount As Integer
        Private OutputLength As Double
        Private MergedVarCount As Integer
        Private ListVarCount As Integer
        Private OutputMode As Double
        Private ListText As String
        Private FullLength As Integer
        Private ProfileName As String
        Private ScanLimit As Integer
        Private TokenPrecedence As Integer
        Private StackedOperator As String
        Private StackedIndex As Integer
        Private NextStackSlot As Integer
        Private NextOutputSlot As Integer
        Private ScanChar As String
        Private ScanPos As Integer
        Private SeparatorCount As Integer
        Private FunctionIndex As Integer
        Private OpenParenPos As Integer
        Private TokenCount As Integer
        ''' <summary>
        ''' FirstColumn and LastColumn are Doubles, while FirstColumnText and LastColumnText are
        ''' Strings. If text is turned into a number with CDbl, the current culture's decimal
        ''' separator applies; Val reads only a period as the decimal point, so Val("1,5") gives 1.
        ''' </summary>
        Private LastColumn As Double
        Private FirstColumn As Double
        Private LastColumnText As String
        Private FirstColumnText As String
        Private RangeMarkCount As Integer
        ''' <summary>
        ''' These declarations do not link UsedVarCount to the length of UsedVarNumbers, or to
        ''' LowestUsedVar and HighestUsedVar. Any relation among them holds only through the code
        ''' that writes them.
        ''' </summary>
        Private LowestUsedVar As Integer
        Private HighestUsedVar As Integer
        Private ColumnRefText As String
        Private VarNumber As Integer
        Private FilledRowCount As Integer
        Private UsedVarCapacity As Integer
        Private FunctionStartKind As Integer
        Private NextChar As String
        Private TokenText As String
        Private FirstMarkSeen As Integer
        Private Description As String
        Private Comment As String
        Private FormulaPos As Integer
        Private AngleReplacement As String
        Private AngleText As String
        Private ParenDepth As Integer
        Private AngleStart As Integer
        Private TaggedName As String
        Private FunctionArgCount As Integer
        Private ItemCount As Integer
        Private FormulaLength As Integer
        Private LagText As String
        Private LeadingMissingCount As Integer
        Private RangeEndPos As Integer
        Private RangeCommaPos As Integer
        Private RangeLast As Integer
        Private RangeFirst As Integer
        Private MarkerPos As Integer
        Private RangeSpan As Integer
        Private RangeText As String
        Private TokenKind As String
        Private CurrentToken As String
        Private LookupIndex As Integer
        Private NextValueSlot As Integer
        Private ColumnRefCount As Integer
        Private LookupCount As Integer
        Private AlignmentPadding As Integer
        Private MissingCount As Integer
        Private TableIndex As Integer
        ''' <summary>
        ''' Friend, unlike its neighbours, so any code in the assembly can read or overwrite this
        ''' value, not only this class.
        ''' </summary>
        Friend UsedVarCount As Integer
        Private TokenIndex As Integer
        Private LastPostfixIndex As Integer
        Private OwnerName As String
        Private _searchIndex As Integer
        Private UsesRangeVariable As Integer
        Private FormVariant As Integer
        Private FormulaAsTyped As String
        Private QuotedTextCount As Integer
        Private StartRow As Integer
        Private EndRow As Integer
        Private EvalFlag As Integer
        Private RowLimit As Integer
        Private RangeRowCount As Integer
        Private FillCount As Integer
        ''' <summary>
        ''' _errorMessage starts as Nothing, and no declaration resets it. A message stored during
        ''' one call stays on the instance until some code overwrites it.
        ''' </summary>
        Private _errorMessage As String
        Private ColumnLimit As Integer
        ''' <summary>
        ''' ReDim Tokens(TokenCapacity) creates TokenCapacity + 1 elements, indexed 0 to
        ''' TokenCapacity, because Visual Basic array bounds give the upper index, not the count.
        ''' With TokenCapacity 10 that is 11 slots.
        ''' </summary>
        Private TokenCapacity As Integer
        ''' <summary>
        ''' None of these arrays is declared with bounds, so each is Nothing until some part of the
        ''' class assigns or ReDims it. Reading its Length or an element before then throws a
        ''' NullReferenceException.
        ''' </summary>
        Private Conditions() As ImportSettings.Condition
        Private ListVars() As ValueModule.ValueType
        Private TargetVars() As ValueModule.ValueType
        Private TertiaryValues() As ValueModule.ValueType
        Private RowVars() As ValueModule.ValueType
        Private ObjectItems() As Object
        Private IndexList() As Integer
        Private LastFilledRows() As Integer
        Private RowValues() As Object
        ''' <summary>
        ''' As an Object, _currentValue can hold any type, and a value type stored in it is boxed.
        ''' With Option Strict Off, arithmetic or comparisons on it are resolved by late binding, so
        ''' a mismatched type fails only at run time.
        ''' </summary>
        Private _currentValue As Object
        ''' <summary>
        ''' Friend like UsedVarCount, so other types in the assembly can replace this array or
        ''' change its elements in place.
        ''' </summary>
        Friend UsedVarNumbers() As Integer
        Private FunctionColumnValues() As Object
        Private FunctionArg1 As Object
        Private FunctionArg2 As Object
        Private FunctionArg3 As Object
        Private FunctionArg4 As Object
        Private FallbackValue As Object
        Private ResultValue As Object
        Private ValueStack() As Object
        Private SourceValues() As Object
        Private CallbackList() As Object
        Private WorkValues() As Object
        Private SourceValue As Object
        ''' <summary>
        ''' This is a separate array from ListVars. Assigning one array variable to another
        ''' shares the same instance rather than copying its elements.
        ''' </summary>
        Private ValueSnapshot() As ValueModule.ValueType
        Private RecordEntries() As ImportSettings.RecordEntry
        Private KeyNames() As String
        Private OperatorStack() As String
        Private PostfixTokens() As String
        ''' <summary>
        ''' ReDim discards every existing element of an array such as Tokens. ReDim Preserve keeps
        ''' the elements up to the new upper bound, so shrinking with Preserve still drops the ones
        ''' past it.
        ''' </summary>
        Private Tokens() As String
        Private LookupTable() As Object
        Private SectionRecords() As ImportSettings.SectionRecord
        Private FormulaColumn As Integer
        ''' <summary>
        ''' Formula starts as Nothing and FormulaColumn as 0. Mid(Formula, 3, 1) counts from 1 and
        ''' returns the third character, while Formula.Substring(3, 1) counts from 0 and returns the
        ''' fourth, so a stored position such as FormulaPos must match the function that reads it.
        ''' </summary>
        Private Formula As String
    End Class
End Namespace
