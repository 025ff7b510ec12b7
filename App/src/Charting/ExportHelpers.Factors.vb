' Turns variable numbers and data values into display text for chart export. BuildLabel reads a
' variable's name and/or label through ReadVarInfoField and then adds any constant offset and
' power-transform wrapping. BuildValueList sorts a set of variable numbers, labels each one with
' BuildLabel and merges runs of consecutive numbers. InitFactors parses a variable list into a
' 1-based FactorType array and fills each entry through BuildLabel and ParseValueOrder.
' FormatValue renders one data value with its value label. FillLevelMatrix copies parsed variable
' numbers into one row of a 2-D array.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module ExportHelpers
	
    Function BuildLabel(ByRef LabelType As Integer, ByRef Constant As Double, ByRef PowerTransform As Integer, ByRef VarNo As Integer) As String
		' Every ReadVarInfoField call resets Var to Nothing, so after any read only the one
		' requested field holds data.
		Dim Var As ImportSettings.VarInfoType = Nothing
		
		' LabelType 0 gives the name, 1 gives the label or falls back to the name, -1 gives fixed
		' text from the string table, and any other value gives the name and label joined by a
		' separator.
		Select Case LabelType
		Case 0 ' variable name
            ReadVarInfoField(ImportSettings.VariableField.Column2, VarNo, Var)
		Case 1 ' variable label, or the name if there is no label
            ReadVarInfoField(ImportSettings.VariableField.ColumnHeader2, VarNo, Var)
            ' The comparison is true for both an empty and a Nothing label, so the fallback
            ' re-read replaces Var and leaves only its Name set.
            If Var.Label <= "" Then
                ReadVarInfoField(ImportSettings.VariableField.Column2, VarNo, Var)
            Else
                Var.Name = Var.Label
            End If
		Case - 1
            Var.Name = StringTable2.GetText(175841)
        Case Else ' name and label
            ' The name is kept in the function's return variable because the second read wipes
            ' Var. The return variable is then cleared, so it only holds the name for the moment.
            ReadVarInfoField(ImportSettings.VariableField.Column2, VarNo, Var)
            BuildLabel = Var.Name
            ReadVarInfoField(ImportSettings.VariableField.ColumnHeader2, VarNo, Var)
            Var.Name = Trim(BuildLabel & StringTable2.GetText(50052) & Var.Label)
            BuildLabel = ""
		End Select
		
		' Whatever LabelType chose, a VarNo of zero or less makes the result an empty string.
		If VarNo > 0 Then
            BuildLabel = Var.Name
            ' A negative constant is shown as its absolute value after one connector text, and a
            ' positive one is shown after another, so -2.5 appends the first text and "2.5". A
            ' zero constant appends nothing.
            If Constant < 0 Then
                BuildLabel = BuildLabel & StringTable2.GetText(1741) & System.Math.Abs(Constant)
            ElseIf Constant > 0 Then 
                BuildLabel = BuildLabel & StringTable2.GetText(532058) & Constant
            End If
			
            ' Codes 1 to 14 wrap the label in a prefix and suffix from the string table. Any other
            ' code, including 0, leaves the label unwrapped.
            Select Case PowerTransform
                Case 1
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232773)
                Case 2
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232786)
                Case 3
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232803)
                Case 4
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232816)
                Case 5
                    BuildLabel = StringTable2.GetText(834957) & BuildLabel & StringTable2.GetText(36886)
                Case 6
                    BuildLabel = StringTable2.GetText(1232833) & BuildLabel & StringTable2.GetText(36886)
                Case 7
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232848)
                Case 8
                    BuildLabel = StringTable2.GetText(807208) & BuildLabel & StringTable2.GetText(36886)
                Case 9
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232865)
                Case 10
                    BuildLabel = StringTable2.GetText(958194) & BuildLabel & StringTable2.GetText(36886)
                Case 11
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232880)
                Case 12
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232891)
                Case 13
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232898)
                Case 14
                    BuildLabel = StringTable2.GetText(37187) & BuildLabel & StringTable2.GetText(1232909)
            End Select
        Else
            BuildLabel = ""
        End If
		
    End Function

    Function BuildValueList(ByRef lastdim As Integer, ByRef VarNums As Integer(), ByRef LabelType As Integer, ByRef Constant As Double, ByRef PowerTransform As Integer) As String
        Dim i, k, kk, m, kp1 As Integer
        Dim s As String
        Dim Labels As String()
        Dim SortedNums, kOrder As Integer()
        Dim Values As Double()
        ' Arrays here are 1-based, with index 0 unused, so a lastdim of 0 means there is nothing
        ' to list.
        If lastdim = 0 Then
            BuildValueList = ""
            Exit Function
        End If

        ReDim Labels(lastdim)
        ReDim SortedNums(lastdim)
        ReDim Values(lastdim)
        ReDim kOrder(lastdim)

        For i = 1 To lastdim
            Values(i) = VarNums(i)
        Next i

        ' kOrder receives an index permutation over Values. The run-merging loop below assumes the
        ' numbers it produces are in ascending order.
        Call RankUtilities.SortIndices2(lastdim, Values, kOrder)

        For i = 1 To lastdim
            SortedNums(i) = CInt(Values(kOrder(i)))
            Labels(i) = Trim(BuildLabel(LabelType, Constant, PowerTransform, SortedNums(i)))
        Next i

        s = ""

        ' The loop merges runs of consecutive numbers. For 2,3,4,7, it emits label 2, skips 3
        ' because it sits inside a run, closes the run at 4 with the range separator, and then
        ' adds 7 with the list separator.
        For k = 1 To lastdim
            If (k > 1) Then kk = k - 1 Else kk = 1
            m = k
            ' At the last element kp1 equals m, so the difference is 0 and any open run is always
            ' closed there.
            If k < lastdim Then kp1 = k + 1 Else kp1 = lastdim
            If s > "" Then
                ' A duplicate number has a difference of 0, so it is treated as non-consecutive
                ' and added with the list separator.
                If SortedNums(m) - SortedNums(kk) = 1 Then
                    If SortedNums(kp1) - SortedNums(m) <> 1 Then s = s & StringTable2.GetText(171998) & Labels(m)
                Else
                    s = s & StringTable2.GetText(37146) & Labels(m)
                End If
            Else
                s = Labels(m)
            End If
        Next k

        BuildValueList = s
        s = ""
        Array.Clear(Labels, 0, Labels.Length)
        Array.Clear(SortedNums, 0, SortedNums.Length)
        Array.Clear(Values, 0, Values.Length)
        Array.Clear(kOrder, 0, kOrder.Length)

    End Function

    ''' <summary>
    ''' The All case fills every field. Any other Field value fills only that one member, and the
    ''' rest stay at the defaults set by the reset.
    ''' </summary>
    Sub ReadVarInfoField(ByVal Field As ImportSettings.VariableField, ByVal Num As Integer, ByRef Var As ImportSettings.VarInfoType)
        Try
            ' Initialize variable
            Var = Nothing

            Select Case Field
                Case ImportSettings.VariableField.All
                    With Var
                        .Name = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Column2, Num)))
                        .Label = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.ColumnHeader2, Num)))
                        .DataType = CType(CInt(GetFieldValue(ImportSettings.VariableField.ColumnSpan, Num)), ValueModule.DataKind)
                        .Format = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Format2, Num)))
                        .ValueLabel = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Row2, Num)))
                        .ValueOrder = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Footer, Num)))
                        .Transform = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Header2, Num)))
                        .Note = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Label3, Num)))
                        .Filter = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Filter2, Num)))
                        .AdvancedFilter = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.AdvancedFilter, Num)))
                    End With
                Case ImportSettings.VariableField.Column2
                    Var.Name = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Column2, Num)))
                Case ImportSettings.VariableField.ColumnHeader2
                    Var.Label = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.ColumnHeader2, Num)))
                Case ImportSettings.VariableField.ColumnSpan
                    Var.DataType = CType(CInt(GetFieldValue(ImportSettings.VariableField.ColumnSpan, Num)), ValueModule.DataKind)
                Case ImportSettings.VariableField.Format2
                    Var.Format = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Format2, Num)))
                Case ImportSettings.VariableField.Row2
                    Var.ValueLabel = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Row2, Num)))
                Case ImportSettings.VariableField.Footer
                    Var.ValueOrder = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Footer, Num)))
                Case ImportSettings.VariableField.Header2
                    Var.Transform = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Header2, Num)))
                Case ImportSettings.VariableField.Label3
                    ' The note is only trimmed, while every other text field goes through
                    ' LineParser.CleanText.
                    Var.Note = Trim(CStr(GetFieldValue(ImportSettings.VariableField.Label3, Num)))
                Case ImportSettings.VariableField.Filter2
                    Var.Filter = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.Filter2, Num)))
                Case ImportSettings.VariableField.AdvancedFilter
                    Var.AdvancedFilter = LineParser.CleanText(CStr(GetFieldValue(ImportSettings.VariableField.AdvancedFilter, Num)))
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' VarNums(Num) receives the count of parsed variables, and row Num of InteractionNums receives
    ''' the variable numbers in columns 1 and up.
    ''' </summary>
    Sub FillLevelMatrix(ByRef Num As Integer, ByRef VarList As String, ByRef VarNums() As Integer, ByRef InteractionNums(,) As Integer)
        Dim row, NextDim As Integer
        Dim VarInList(0) As Integer
        ' The parentheses around VarList pass a copy, so the callee cannot change the caller's
        ' string through the ByRef parameter.
        Call ParserHelpers.ParseIndexList(0, (VarList), ReportSettings.SortColumnIndex, VarNums(Num), VarInList, False, "")
        For row = 1 To VarNums(Num)
            NextDim = UBound(InteractionNums, 2) 'find out the size of dim 2 of the array
            If row > NextDim Then
                ' ReDim Preserve can only grow the last dimension. It is widened to the new count
                ' and every existing row keeps its data.
                ReDim Preserve InteractionNums(UBound(InteractionNums, 1), VarNums(Num))
            End If
            InteractionNums(Num, row) = VarInList(row)
        Next row
    End Sub

    ''' <summary>
    ''' An empty Footer text leaves VarInfo.ValOrder as it was.
    ''' </summary>
    Sub ParseValueOrder(ByRef VarInfo As ValueModule.ValueType)
        Dim TempStr As String
        Dim TempSortLabel() As String
        Dim a, c, i As Integer

        TempStr = CStr(GetFieldValue(ImportSettings.VariableField.Footer, VarInfo.VarNo))

        If TempStr <> "" Then
            ReDim TempSortLabel(0)

            Call ParserHelpers.SplitNestedList(TempStr, a, TempSortLabel)

            ' Only non-empty entries are kept, packed from index 1. For example, the entries "a",
            ' "", "b" give a=3 and c=2, with ValOrder(1)="a" and ValOrder(2)="b", before the array
            ' is shrunk to c.
            ReDim VarInfo.ValOrder(a)
            For i = 1 To a Step 1
                If TempSortLabel(i) <> "" Then
                    c += 1
                    VarInfo.ValOrder(c) = TempSortLabel(i)
                End If
            Next i

            'remove unused space/parts in array
            ReDim Preserve VarInfo.ValOrder(c)

        End If

    End Sub

    ''' <summary>
    ''' Num receives the number of parsed variables, and FactorInfo is rebuilt with 1-based entries
    ''' only when that number is positive.
    ''' </summary>
    Sub InitFactors(ByRef VarList As Object, ByRef AddConstant As Object, ByRef TransformPower As Object, ByRef Num As Integer, ByRef FactorInfo() As StatisticalTypes.FactorType)
        Dim i As Integer
        Dim VarNums(0) As Integer
        Dim Constant As Double
        Dim Power As Integer

        ' Get Variable Numbers In the Variables List
        Call ParserHelpers.ParseIndexList(0, VarList, ReportSettings.SortColumnIndex, Num, VarNums, False, "")

        'set the 2 other items to numbers
        If MathHelper.ReadDouble(AddConstant) <> 0 Then
            Constant = MathHelper.ReadDouble(AddConstant)
        End If
        If MathHelper.ReadDouble(TransformPower) > 0 Then
            ' The power is taken from CInt of the raw object, while the positive test uses
            ' MathHelper.ReadDouble.
            Power = CInt(TransformPower)
        End If

        ' Check if any variables have been selected
        If Num <= 0 Then Exit Sub

        ' Redimension the variable info array
        ReDim FactorInfo(Num)

        ' Populate the factor info array
        For i = 1 To Num
            FactorInfo(i).Var.VarNo = VarNums(i)
            FactorInfo(i).Var.DataType = GetVarType(VarNums(i))
            FactorInfo(i).Var.Format = GetVariableFormat(VarNums(i))
            ' LabelType 0 uses the bare variable name, adding the shared constant and power
            ' wrapping. For example, a constant of 3 and a power of 0 give the name, a connector
            ' text and "3".
            FactorInfo(i).VarName = BuildLabel(0, Constant, Power, FactorInfo(i).Var.VarNo)
            FactorInfo(i).VarLabel = GetVariableLabel(FactorInfo(i).Var.VarNo)

            ' Get value order information
            ParseValueOrder(FactorInfo(i).Var)
            ' powertrans and addconstant are set only for a positive power or a non-zero constant.
            ' Otherwise they keep the zero defaults from the ReDim.
            If MathHelper.ReadDouble(TransformPower) > 0 Then
                FactorInfo(i).Var.powertrans = Power
            End If

            ' Get the constant for the variable
            If MathHelper.ReadDouble(AddConstant) <> 0 Then
                FactorInfo(i).Var.addconstant = Constant
            End If
        Next i

    End Sub

    ''' <summary>
    ''' NumLabel is cleared on entry and is filled only when dconstant is -1 and a value label
    ''' exists.
    ''' </summary>
    Function FormatValue(ByRef dval As Object, ByRef var As StatisticalTypes.FactorType, ByRef dpower As Integer, ByRef dconstant As Integer, ByRef blanklabel As String, ByRef NumLabel As Object) As String
        Dim TLabel As String
        NumLabel = ""
        If IsNumeric(dval) Then
            ' The value -1.7E+308 marks a missing value. Because dval is ByRef, the caller's
            ' object is also set to "" and the blank label is returned.
            If dval = -1.7E+308 Then dval = "" 'null the dmnbr
        End If
        If CStr(dval) = "" Then
            FormatValue = blanklabel
            Exit Function
        End If
        ' dpower 0 gives only the formatted value. dpower 1 gives the value label, falling back to
        ' the formatted value when there is none. Any other dpower combines the label and the
        ' formatted value as chosen by dconstant.
        Select Case dpower
            Case 0
                FormatValue = FormatHelpers.FormatValue(dval, var.Var.Format, var.Var.DataType)
            Case 1 'dlabel
                FormatValue = LabelHelpers.LookupValueLabel(dval, var)
                If FormatValue = "" Then 'there is no dlabel, so use formatted value instead
                    FormatValue = FormatHelpers.FormatValue(dval, var.Var.Format, var.Var.DataType)
                End If
            Case Else
                FormatValue = LabelHelpers.LookupValueLabel(dval, var)
                If FormatValue = "" Then
                    FormatValue = FormatHelpers.FormatValue(dval, var.Var.Format, var.Var.DataType)
                Else
                    TLabel = FormatHelpers.FormatValue(dval, var.Var.Format, var.Var.DataType) 'the formatted variable
                    ' When dconstant is -1, the formatted value is returned and the label goes to
                    ' NumLabel. When it is 0, the value comes first and then the label. Any other
                    ' value puts the label first, with the same separator used by BuildLabel.
                    Select Case dconstant
                        Case -1 'return the value, the label goes to NumLabel
                            NumLabel = FormatValue
                            FormatValue = TLabel
                        Case 0 'value, then label
                            FormatValue = TLabel & StringTable2.GetText(50052) & FormatValue
                        Case Else 'label, then value
                            FormatValue = FormatValue & StringTable2.GetText(50052) & TLabel
                    End Select
                End If
        End Select
    End Function
End Module
End Namespace
