' Decides whether a text value is acceptable for a plotting variable, and keeps per-level layout
' state for button layouts. TryFormatValue maps the numeric kind and the variable index to a
' ParseStep, then hands either the text or the variable's stored value to one parser. It accepts
' the result by the variable's category, using the item count and error text that the parser left.
' LayoutState.Push opens a new level: it appends an entry to Counters, clears the digit and number
' state, and ends with ComputeBounds so the bounds follow the program line. OptionPairTV2 pulls
' two signed integers out of a place field.
Namespace Charting
Partial Module ButtonFactory

    ''' <summary>
    ''' Returns False for blank text, for any thrown exception, and for any category not listed in
    ''' the final Select. Kind 260 returns True at once, without parsing or checking the category.
    ''' Only the Plain and Unknown steps read text; the other steps parse
    ''' variables(index).Values(0). errorText is ByRef and is filled by whichever parser is picked.
    ''' </summary>
    Public Function TryFormatValue(ByVal text As String, ByRef variables() As PlotData.VariableInfo, ByVal index As Integer, ByRef errorText As String, ByVal kind As Integer) As Boolean
        Dim position, itemCount As Integer
        Dim result As Boolean
        Dim finished As Boolean
        result = False
        Dim factors As StatisticalTypes.FactorType() = New StatisticalTypes.FactorType(0) {}
        Dim indexes(0) As Integer
        Dim counter As Integer
        Dim bu As Integer
        Dim action As ParseStep

        Try
            If Trim(text) = "" Then Return False

            Select Case kind
                Case 260
                    action = ParseStep.Finished
                Case 157, 158, 159, 373
                    Select Case index
                        Case 247
                            action = ParseStep.ObjectValue
                        Case Else
                            action = ParseStep.Plain
                    End Select
                Case 160, 383, 384
                    Select Case index
                        Case 98
                            action = ParseStep.ObjectValue
                        Case Else
                            action = ParseStep.Plain
                    End Select
                Case 386, 389
                    Select Case index
                        Case 98, 71
                            action = ParseStep.ObjectValue
                        Case Else
                            action = ParseStep.Plain
                    End Select
                Case 390
                    Select Case index
                        Case 1
                            action = ParseStep.TextValue
                        Case 21
                            action = ParseStep.ObjectValue
                        Case Else
                            action = ParseStep.Plain
                    End Select
                Case 162, 381
                    Select Case index
                        Case 10
                            action = ParseStep.ObjectValue
                        Case Else
                            action = ParseStep.Plain
                    End Select
                Case 286, 156
                    Select Case index
                        Case 247
                            action = ParseStep.ArrayValue
                        Case Else
                            action = ParseStep.Plain
                    End Select
                Case 171, 372
                    Dim slots(100) As Integer
                    ' Fills slots(1) through slots(86) with 3, 7, ..., 343, every fourth number
                    ' from 3. slots(0) and slots(87) to slots(100) stay 0, which is why index 0 is
                    ' excluded below. For example, index 7 is found and index 8 is not.
                    For bu = 3 To 343 Step 4
                        counter += 1
                        slots(counter) = bu
                    Next
                    If index <> 0 AndAlso slots.Contains(index) Then
                        ' A matching index reads a flag in the next variable: index 7 becomes
                        ' ArrayValue only when variables(8).Values(0) equals 1. The last index,
                        ' 343, reads variables(344); if the array is shorter, the Catch returns
                        ' False.
                        If variables(index + 1).Values(0) = 1 Then
                            action = ParseStep.ArrayValue
                        Else
                            action = ParseStep.Plain
                        End If
                    Else
                        action = ParseStep.Plain
                    End If
                    ReDim slots(0)
                Case Else
                    ' Unknown kinds take the same index-list parse as Plain below.
                    action = ParseStep.Unknown
            End Select

            'Check mode and apply code
            Select Case action
                Case ParseStep.Finished
                    finished = True
                    Return finished
                Case ParseStep.Plain, ParseStep.Unknown
                    ' position is reset so ParseIndexList reads text from its start; the count of
                    ' parsed items comes back in itemCount.
                    position = 0
                    ParserHelpers.ParseIndexList(position, text, ReportSettings.SortColumnIndex, itemCount, indexes, True, errorText)

                Case ParseStep.TextValue
                    ' The stored value becomes a String with one table string replaced by another
                    ' at every occurrence (start 1, count -1), and is then boxed into an Object
                    ' for CheckVar.
                    Dim textValue As String = Replace(variables(index).Values(0), StringTable2.GetText(37187), StringTable2.GetText(997084), 1, -1)
                    Dim boxed As Object = textValue
                    ModelBuilder.CheckVar(boxed, 0, 0, itemCount, factors, True, errorText)
                    textValue = boxed
                Case ParseStep.ObjectValue
                    ModelBuilder.CheckVar(variables(index).Values(0), 0, 0, itemCount, factors, True, errorText)
                Case ParseStep.ArrayValue
                    ParserHelpers.LoadFactors(variables(index).Values(0), 0, 0, itemCount, factors)
            End Select
            ' itemCount starts at 0, so a parser that found nothing fails both tests. VB compares
            ' a Nothing errorText as equal to "", so an unset error counts as no error. With two
            ' items, category 5 fails and category 0 passes.
            Select Case variables(index).Category
                Case 5, 13, 31, 49
                    If itemCount = 1 And errorText = "" Then result = True
                Case 0, 30, 99
                    If itemCount >= 1 And errorText = "" Then result = True
            End Select
        Catch ex As Exception
            Return False
        End Try
        Return result
    End Function

    Partial Structure LayoutState
        ''' <summary>
        ''' Set to True by Push when a row block opens; a later Push without a row block does not
        ''' clear it.
        ''' </summary>
        Dim HasLiteral As Boolean
        Dim IntegerDigits As Integer
        Dim FractionDigits As Integer
        Dim PendingZeros As Integer
        Dim PreviousState As ButtonMode
        Dim NextState As ButtonMode

        Dim BaseIndent As Integer

        Dim RemainingDigits As Integer
        Dim DecimalIndex As Integer

        Dim LowerBound As Integer
        Dim UpperBound As Integer
        Dim AnchorValue As Integer
        Dim LastValue As Integer
        Dim PeakValue As Integer
        Dim StartValue As Integer
        Dim EndValue As Integer
        Dim BaseValue As Integer
        Dim [Step] As Integer
        Dim IsNumeric As Boolean

        ''' <summary>
        ''' The order matters: the new Counters entry is filled first, then the layout's own fields
        ''' are reset, and ComputeBounds runs last so the bounds and value fields reflect
        ''' programLine.
        ''' </summary>
        Public Sub Push(ByVal levelPosition As Integer, ByVal linePosition As Integer, ByVal programLine As Integer, ByVal rowBlock As Boolean)
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            '>>>> Initialise structure & options <<<<<<
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            Index += 1    'prog level
            ' ReDim Preserve keeps earlier levels' entries while adding one slot at the new Index.
            ReDim Preserve Counters(Index)
            With Counters(Index)
                .Adjustment = levelPosition      'Level pos (prog level)

                .DefaultSpacing = linePosition      'line pos within level variable
                .ProgramLine = programLine      'line pos within program
                .InRowBlock = rowBlock
                If rowBlock Then
                    HasLiteral = True
                End If
            End With

            IntegerDigits = 0
            FractionDigits = 0
            Position = 0

            BaseIndent = levelPosition
            Dirty = False
            TopHeld = False
            ResetState()
            SetStartId(levelPosition)
            SetLineId(linePosition)
            Mode = ButtonMode.None2
            ComputeBounds(programLine)
        End Sub

        ' The shorter forms of Push the layouts use: no program line, no row block.
        Public Sub Push(ByVal levelPosition As Integer, ByVal linePosition As Integer)
            ' A programLine of 0 makes ComputeBounds set both bounds and Step to 0.
            Push(levelPosition, linePosition, 0, False)
        End Sub

        Public Sub Push(ByVal levelPosition As Integer, ByVal linePosition As Integer, ByVal rowBlock As Boolean)
            Push(levelPosition, linePosition, 0, rowBlock)
        End Sub

        Public Sub Push(ByVal levelPosition As Integer, ByVal linePosition As Integer, ByVal programLine As Integer)
            Push(levelPosition, linePosition, programLine, False)
        End Sub

        ''' <summary>Clears the number state of the level: no digits read, no zeros pending.</summary>
        Private Sub ResetState()
            RemainingDigits = 0
            DecimalIndex = 0
            PendingZeros = 0
            IsNumeric = False
        End Sub

        ''' <summary>The level's left position becomes the layout's adjustment.</summary>
        Private Sub SetStartId(ByVal levelPosition As Integer)
            Adjustment = levelPosition
        End Sub

        ''' <summary>The level's line spacing becomes the layout's default spacing.</summary>
        Private Sub SetLineId(ByVal linePosition As Integer)
            DefaultSpacing = linePosition
        End Sub

        Public Sub ComputeBounds(ByVal lev As Integer)
            'new indent level, Reset all levels below to same level
            lev = -Math.Abs(lev)    'lev < = 0 always
            ' Worked cases: lev 3 becomes -3, giving LowerBound -4, UpperBound -5 and Step -1. lev
            ' 6 gives -9, -9 and -4. Anything from -8 down, such as -10, gives -14, -14 and -5.
            Select Case lev
                Case -1, 0
                    LowerBound = lev
                    UpperBound = lev
                    [Step] = 0

                Case -3, -2
                    LowerBound = lev - 1
                    UpperBound = lev - 2
                    [Step] = -1
                Case -4
                    LowerBound = lev - 2
                    UpperBound = lev - 2
                    [Step] = -2
                Case -5
                    LowerBound = lev - 2
                    UpperBound = lev - 2
                    [Step] = -3
                Case -7, -6
                    LowerBound = lev - 3
                    UpperBound = lev - 3
                    [Step] = -4
                Case Else
                    LowerBound = lev - 4
                    UpperBound = lev - 4
                    [Step] = -5
            End Select
            ' All six value fields start at the level itself, whichever case set the bounds.
            AnchorValue = lev
            LastValue = lev
            PeakValue = lev
            StartValue = lev
            EndValue = lev
            BaseValue = lev
        End Sub

    End Structure

    ''' <summary>What TryFormatValue does with a value once its kind is known.</summary>
    Private Enum ParseStep
        ''' <summary>
        ''' TryFormatValue handles Unknown exactly as it handles Plain.
        ''' </summary>
        Unknown
        Plain
        TextValue
        ObjectValue
        ArrayValue
        Finished
    End Enum

    ''' <summary>
    ''' Reads the two numbers of a record's place field (top, then left, as the builders write
    ''' it); a missing number gives 0.
    ''' </summary>
    Public Sub OptionPairTV2(ByVal text As String, ByRef first As Integer, ByRef second As Integer)
        ' Nothing is read as an empty string. Each run of digits with an optional leading minus
        ' counts as one number, so "12,-5" gives 12 and -5, and "x" gives 0 and 0. CInt throws
        ' OverflowException on a run too large for Integer.
        Dim numbers = System.Text.RegularExpressions.Regex.Matches(If(text, ""), "-?\d+")
        first = If(numbers.Count > 0, CInt(numbers(0).Value), 0)
        second = If(numbers.Count > 1, CInt(numbers(1).Value), 0)
    End Sub
End Module
End Namespace
