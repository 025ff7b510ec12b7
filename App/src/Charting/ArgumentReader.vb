' Reads numeric inputs for charting from entries of a VariableInfo array. The first control value
' of one entry picks the source: a number typed as text, or a row of a named variable. Each reader
' first clears found and sets it to 1 only after a usable number was produced, so callers must
' check found before trusting value. The single-value readers differ only in how the source code
' is obtained and which row is read. ReadValueArray instead fills a 1-based list, either from a
' split text field or from rows 1 to rowCount of a variable.
Namespace Charting
Module ArgumentReader


    Public Sub TryReadValue(ByRef sourceIndex As Integer, ByRef valueIndex As Integer, ByRef variableIndex As Integer, ByRef row As Integer, ByRef found As Integer, ByRef value As Double, ByRef info() As PlotData.VariableInfo)

        ' The selector comes from the first control of the sourceIndex entry: 1 means literal
        ' text, 2 means a variable, and any other code leaves found at 0 and value untouched.
        Dim source As Integer = info(sourceIndex).Control(0)

        found = 0

        Dim text As String
        Dim variable As ValueModule.ValueType

        Select Case source
            Case 1
                text = Trim(info(valueIndex).Control(0))

                ' Blank or non-numeric text is rejected without writing value, so whatever the
                ' caller passed in survives a failed read.
                If Len(text) > 0 Then
                    If IsNumeric(text) = True Then
                        value = MathHelper.ParseLeadingNumber(text)
                        found = 1
                    End If
                End If

            Case 2
                variable.VarNo = ParserHelpers.ParseVariable(0, info(variableIndex).Control(0))

                ' A VarNo of 0 from the parser is treated as no variable, and rows below 1 are
                ' refused, so neither case reaches the row lookup.
                If variable.VarNo <> 0 And row >= 1 Then
                    variable.Row = row
                    ' value is assigned even when the row proves missing; only found tells a real
                    ' reading apart from a missing one.
                    value = ExportHelpers.GetRowValue(variable)
                    If variable.IsMissing = False Then found = 1
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Works like TryReadValue but has no row argument; the variable branch always reads row 1.
    ''' </summary>
    Public Sub TryReadSecondValue(ByRef sourceIndex As Integer, ByRef valueIndex As Integer, ByRef variableIndex As Integer, ByRef found As Integer, ByRef value As Double, ByRef info() As PlotData.VariableInfo)

        Dim source As Integer = info(sourceIndex).Control(0)

        found = 0

        Dim text As String
        Dim variable As ValueModule.ValueType

        Select Case source
            Case 1
                text = Trim(info(valueIndex).Control(0))

                If Len(text) > 0 Then
                    If IsNumeric(text) = True Then
                        value = MathHelper.ParseLeadingNumber(text)
                        found = 1
                    End If
                End If

            Case 2
                variable.VarNo = ParserHelpers.ParseVariable(0, info(variableIndex).Control(0))

                If variable.VarNo <> 0 Then
                    variable.Row = 1
                    value = ExportHelpers.GetRowValue(variable)
                    If variable.IsMissing = False Then found = 1
                End If

        End Select

    End Sub
    ''' <summary>
    ''' The caller passes the selector directly, and the codes are one higher than in the other
    ''' readers: 2 means literal text and 3 means a variable read at row 1.
    ''' </summary>
    Public Sub TryReadByCase(ByRef source As Integer, ByRef valueIndex As Integer, ByRef variableIndex As Integer, ByRef found As Integer, ByRef value As Double, ByRef info() As PlotData.VariableInfo)


        found = 0
        Dim text As String
        Dim variable As ValueModule.ValueType

        Select Case source
            Case 2
                text = Trim(info(valueIndex).Control(0))

                If Len(text) > 0 Then
                    If IsNumeric(text) = True Then
                        value = MathHelper.ParseLeadingNumber(text)
                        found = 1
                    End If
                End If

            Case 3
                variable.VarNo = ParserHelpers.ParseVariable(0, info(variableIndex).Control(0))

                If variable.VarNo <> 0 Then
                    variable.Row = 1
                    value = ExportHelpers.GetRowValue(variable)
                    If variable.IsMissing = False Then found = 1
                End If

        End Select

    End Sub

    ''' <summary>
    ''' With mode 1 the selector is read from the sourceIndex entry; otherwise sourceIndex itself is
    ''' taken as a code one above the selector, so 2 gives the text list and 3 the variable rows.
    ''' </summary>
    Public Sub ReadValueArray(ByRef mode As Integer, ByRef sourceIndex As Integer, ByRef listIndex As Integer, ByRef variableIndex As Integer, ByRef found As Integer, ByRef values() As Double, ByRef rowCount As Integer, ByRef count As Integer, ByRef info() As PlotData.VariableInfo)

        Dim valueCount, source As Integer

        If mode = 1 Then
            source = info(sourceIndex).Control(0)
        Else
            source = sourceIndex - 1
        End If

        found = 0
        valueCount = 0

        Dim items() As String
        Dim itemCount As Integer
        Dim index As Integer
        Dim rowValue As Double
        Dim variable As ValueModule.ValueType

        Select Case source
            Case 1

                ' The trimmed text is split and items(1) to items(itemCount) are examined. Empty
                ' or non-numeric items are skipped without stopping the loop, so three fields with
                ' a bad middle one yield two values.
                itemCount = LineParser.SplitFields(Trim(info(listIndex).Control(0)), items)

                For index = 1 To itemCount
                    If Len(items(index)) > 0 Then
                        If IsNumeric(items(index)) = True Then
                            valueCount = valueCount + 1
                            ' The array grows by one slot per accepted number and is filled from
                            ' index 1, leaving index 0 unused. If nothing is accepted, the
                            ' caller's array is never resized.
                            ReDim Preserve values(valueCount)
                            values(valueCount) = MathHelper.ParseLeadingNumber(items(index))
                            found = 1
                        End If
                    End If
                Next index

            Case 2
                variable.VarNo = ParserHelpers.ParseVariable(0, info(variableIndex).Control(0))

                If variable.VarNo <> 0 Then

                    For index = 1 To rowCount
                        variable.Row = index
                        rowValue = ExportHelpers.GetRowValue(variable)
                        ' Missing rows are skipped rather than stored, so count can be below
                        ' rowCount and array positions stop matching row numbers.
                        If variable.IsMissing = False Then
                            valueCount = valueCount + 1
                            ReDim Preserve values(valueCount)
                            values(valueCount) = rowValue
                            found = 1
                        End If
                    Next index

                End If

        End Select

        ' count is the number of filled entries, which is 0 exactly when found is 0.
        count = valueCount

    End Sub

End Module
End Namespace
