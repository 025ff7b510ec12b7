' Parses and rewrites the text specifications behind chart panels. Range strings whose numbers lie
' strictly between 0 and 1 are mirrored to one minus each value, bracketed segments are split,
' placeholder tokens in variable records are renumbered, and packed table strings are read into a
' ClearedValue grid with optional step frequencies. BuildLayoutCode writes the same packed layout
' that ParseTableData reads, using the same two StringTable2 separator keys: the first splits
' fields and the second splits the values inside a field. The text-box helpers tie panel records
' to their boxes and colour the text by whether it parses.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Namespace Charting
Partial Module ButtonFactory

    ''' <summary>
    ''' Works on a trimmed upper-case copy, so any rewritten sfrac is built from upper-cased words.
    ''' Any failed check leaves sfrac exactly as passed in. With only one of the two marker words
    ''' present nothing happens. With both, the string must be five words with the markers at
    ''' positions 2 and 4. Words 1 and 3 are complemented and swapped, so "0.2 m 0.3 m w" becomes
    ''' 0.7 and 0.8 followed by word 5. With neither marker, every word is complemented.
    ''' </summary>
    Sub NormalizeRange(ByRef sfrac As String)

        Dim i As Integer, N As Integer, Num As Integer
        Dim NaNStatus As Integer, NaNStatus2 As Integer, NaNStatus3 As Integer, NaNstat As Integer
        Dim P As Double, p2 As Double
        Dim PValues() As Double
        Dim X() As String
        Dim sfrac2 As String

        sfrac2 = VB.Trim(VB.UCase(sfrac))
        If VB.Len(sfrac2) = 0 Then Exit Sub

        N = VB.InStr(sfrac2, StringTable2.GetText(509825), CompareMethod.Binary)
        i = VB.InStr(sfrac2, StringTable2.GetText(509830), CompareMethod.Binary)
        ' CInt(True) is -1 in VB, so Abs turns each InStr test into a 1/0 flag and N + i counts
        ' how many markers were found.
        N = System.Math.Abs(CInt((N > 0)))
        i = System.Math.Abs(CInt((i > 0)))
        If N + i = 1 Then
            Exit Sub
        End If
        If N + i = 2 Then
            Num = LineParser.SplitWords(sfrac2, X)
            If Num <> 5 Then
                Exit Sub
            End If
            If VB.Trim(X(2)) = StringTable2.GetText(509830) And VB.Trim(X(4)) = StringTable2.GetText(509825) Then
                MathHelper.ReadNumberAndStatus(X(1), P, NaNStatus)
                MathHelper.ReadNumberAndStatus(X(3), p2, NaNStatus2)
                If NaNStatus + NaNStatus2 + NaNStatus3 > 0 Then Exit Sub
                ' Both bounds are exclusive: a value of exactly 0 or 1 leaves the string
                ' unchanged.
                If 0 >= P Or P >= 1 Then Exit Sub
                If 0 >= p2 Or p2 >= 1 Then Exit Sub
                X(1) = CStr(1 - p2)
                X(3) = CStr(1 - P)
                sfrac = X(1) & StringTable2.GetText(844985) & X(3) & StringTable2.GetText(1227677) & X(5)
                Exit Sub
            End If
        Else
            Num = LineParser.SplitWords(sfrac2, X)
            If Num < 1 Then Exit Sub
            ' PValues is filled from index 1 to match the words in X, leaving slot 0 unused.
            ReDim PValues(Num)
            For i = 1 To Num
                MathHelper.ReadNumberAndStatus(X(i), PValues(i), NaNstat)
                ' Only a status of 1 stops the rewrite; any other value still has to pass the
                ' range test below.
                If NaNstat = 1 Then Exit Sub
                If 0 >= PValues(i) Or PValues(i) >= 1 Then Exit Sub
            Next i
            sfrac = ""
            ' Walks backwards so the output reverses the order as well as complementing: "0.1
            ' 0.25" yields 0.75 then 0.9, joined by the separator and trimmed at the end.
            For i = Num To 1 Step -1
                sfrac = sfrac & CStr(1 - PValues(i)) & StringTable2.GetText(50052)
            Next i
            sfrac = VB.Trim(sfrac)
        End If

    End Sub

    ''' <summary>
    ''' When sfrac both starts with the opening token and ends with the closing token, Part1 is
    ''' emptied and Part2 gets the text with every such token removed, including inner ones.
    ''' Otherwise only Part1 is set and Part2 keeps whatever the caller passed.
    ''' </summary>
    Sub SplitBracketed(ByVal sfrac As String, ByRef Part1 As String, ByRef Part2 As String)

        If VB.Left(sfrac, 1) = StringTable2.GetText(268981) And VB.Right(sfrac, 1) = StringTable2.GetText(177008) Then
            Part1 = ""
            Part2 = VB.Replace(sfrac, StringTable2.GetText(268981), "", 1, -1)
            Part2 = VB.Replace(Part2, StringTable2.GetText(177008), "", 1, -1)
        Else
            Part1 = PicketSegmentNoParen(sfrac)
        End If

    End Sub

    ''' <summary>
    ''' YLevel(0) supplies the two tokens: caVariables(2) is color1 and caVariables(1) is color2. In
    ''' records 1 to N, every occurrence of color2 followed by a digit k becomes
    ''' Tolerances.Separator followed by k. For example, color2 followed by 3 becomes Separator then
    ''' 3. The digit loop stops early once no color2 is left.
    ''' </summary>
    Sub RenumberPlaceholders(ByVal N As Integer, ByRef YLevel() As PlotData.VariableInfo)

        Dim color1 As String
        Dim color2 As String
        Dim i As Integer, SampleNum As Integer, k As Integer
        Dim tempstr As String
        Dim Tnum As String

        color1 = YLevel(0).caVariables(2)
        color2 = YLevel(0).caVariables(1)

        For i = 1 To N

            Select Case YLevel(i).VariableID
                ' Records with these IDs get only the digit renumbering; color1 is left alone.
                Case 46, 47, 48, 50, 52, 53, 54, 56 To 73, 77 To 86, 94 To 96
                    ' The upper bound is inclusive, so entry nCaVariables itself is processed
                    ' along with entry 0.
                    For SampleNum = 0 To YLevel(i).nCaVariables
                        If VB.InStr(YLevel(i).caVariables(SampleNum), color2) > 0 Then
                            k = 0
                            Do While k <= 9
                                tempstr = color2 & CStr(k)
                                Tnum = Tolerances.Separator & CStr(k)
                                YLevel(i).caVariables(SampleNum) = VB.Replace(YLevel(i).caVariables(SampleNum), tempstr, Tnum, 1, -1)
                                If VB.InStr(YLevel(i).caVariables(SampleNum), color2) = 0 Then Exit Do
                                k = k + 1
                            Loop
                        End If
                    Next SampleNum
                Case Else
                    For SampleNum = 0 To YLevel(i).nCaVariables
                        ' Only string entries are touched here; other variant types in caVariables
                        ' pass through unchanged.
                        If VB.VarType(YLevel(i).caVariables(SampleNum)) = VB.VariantType.String Then
                            If VB.InStr(YLevel(i).caVariables(SampleNum), color2) > 0 Then
                                ' color1 is parked in a temporary text first so the digit
                                ' replacements below cannot alter it. Afterwards it becomes
                                ' ValueModule.DefaultCode.
                                YLevel(i).caVariables(SampleNum) = VB.Replace(YLevel(i).caVariables(SampleNum), color1, StringTable2.GetText(519041), 1, -1)
                                Dim j As Integer
                                For j = 0 To 9
                                    tempstr = color2 & CStr(j)
                                    Tnum = Tolerances.Separator & CStr(j)
                                    YLevel(i).caVariables(SampleNum) = VB.Replace(YLevel(i).caVariables(SampleNum), tempstr, Tnum, 1, -1)
                                    If VB.InStr(YLevel(i).caVariables(SampleNum), color2) = 0 Then Exit For
                                Next j
                                YLevel(i).caVariables(SampleNum) = VB.Replace(YLevel(i).caVariables(SampleNum), StringTable2.GetText(519041), ValueModule.DefaultCode, 1, -1)
                            End If
                        End If
                    Next SampleNum
            End Select

        Next i

    End Sub

    ''' <summary>
    ''' Most codes come in pairs, a 1xx and a 2xx that share a colour, such as 101 and 201. 115
    ''' pairs with 216, 215 and 217 exist only as 2xx, and 118 and 119 only as 1xx. Any other value
    ''' gives black.
    ''' </summary>
    Public Function ColorForCode(ByVal value As Integer) As System.Drawing.Color
        ColorForCode = System.Drawing.Color.Black
        Select Case value
            Case 101, 201
                ColorForCode = System.Drawing.Color.Brown
            Case 109, 209
                ColorForCode = System.Drawing.Color.Blue
            Case 110, 210
                ColorForCode = System.Drawing.Color.Green
            Case 111, 211
                ColorForCode = System.Drawing.Color.Purple
            Case 112, 212
                ColorForCode = System.Drawing.Color.Red
            Case 113, 213
                ColorForCode = System.Drawing.Color.Orange
            Case 114, 214
                ColorForCode = System.Drawing.Color.LightGray
            Case 215
                ColorForCode = System.Drawing.Color.FromArgb(38, 89, 158)
            Case 115, 216
                ColorForCode = System.Drawing.Color.DarkRed
            Case 217
                ColorForCode = System.Drawing.Color.DarkGreen
            Case 118
                ColorForCode = System.Drawing.Color.Gray
            Case 119
                ColorForCode = System.Drawing.Color.FromArgb(100, 100, 100)
            Case Else
                ColorForCode = System.Drawing.Color.Black
        End Select

    End Function

    ''' <summary>
    ''' Fields split by Astr are read in order: row count, column count, grid values, step count,
    ''' then step/frequency pairs. Each field is optional from the end. An empty string, or any
    ''' conversion error caught below, leaves a 0-by-0 grid with zero rows and columns.
    ''' </summary>
    Friend Sub ParseTableData(ByVal MatrixStr As String, ByRef MatDat As ClearedValue)

        Dim tBuff(0) As String
        Dim X(0) As String
        Dim Astr As String = StringTable2.GetText(402304)
        Dim A2str As String = StringTable2.GetText(185261)
        Dim R, ngetargs, i, j, c1 As Integer

        Try
            If VB.Len(MatrixStr) > 0 Then

                ngetargs = LineParser.GetColumnCount(MatrixStr, Astr, tBuff)
                ' StepFreq is indexed by step number rather than by position, so it is sized from
                ' MaxSteps and not from the parsed step count.
                ReDim MatDat.StepFreq(MatDat.MaxSteps + 1)
                MatDat.Nrows = 0
                MatDat.Ncols = 0
                If ngetargs >= 1 Then MatDat.Nrows = CInt(tBuff(1))
                If ngetargs >= 2 Then MatDat.Ncols = CInt(tBuff(2))
                ReDim MatDat.Values(MatDat.Nrows, MatDat.Ncols)

                'Is there a grid of data?
                If ngetargs >= 3 Then
                    If MatDat.Ncols > 0 AndAlso MatDat.Nrows > 0 Then
                        'put values in after skipping the first two fields
                        c1 = 1
                        j = 0
                        ' Grid values fill row-major. With Ncols = 3, values 1 to 3 go to row 1
                        ' and value 4 moves c1 to row 2, column 1.
                        R = LineParser.GetColumnCount(tBuff(3), A2str, X)
                        For i = 1 To R
                            j = j + 1
                            If j > MatDat.Ncols Then
                                c1 = c1 + 1
                                j = 1
                            End If
                            ' Numeric text is stored as Double and anything else as the raw
                            ' string, so Values can hold mixed types.
                            If VB.IsNumeric(X(i)) Then
                                MatDat.Values(c1, j) = CDbl(X(i))
                            Else
                                MatDat.Values(c1, j) = X(i)
                            End If

                        Next i
                    End If
                End If

                'Retrieve the steps if any
                MatDat.nSteps = 0
                If ngetargs >= 4 Then
                    MatDat.nSteps = CInt(tBuff(4))
                End If
                ReDim MatDat.Steps(MatDat.nSteps)
                ReDim MatDat.StepsFreq(MatDat.nSteps)

                If ngetargs >= 5 Then
                    If (MatDat.nSteps > 0) Then
                        'Load the steps
                        R = LineParser.GetColumnCount(tBuff(5), A2str, X)
                        j = 0
                        ' Values are read in pairs. For values 3, 0.5, 7, 0.25 this gives
                        ' Steps(1)=3 with StepsFreq(1)=0.5 and StepFreq(3)=0.5, then Steps(2)=7
                        ' with StepsFreq(2)=0.25 and StepFreq(7)=0.25.
                        For i = 1 To R Step 2
                            j = j + 1
                            MatDat.Steps(j) = CInt(X(i))
                            MatDat.StepsFreq(j) = CSng(X(i + 1))
                            MatDat.StepFreq(MatDat.Steps(j)) = MatDat.StepsFreq(j)
                        Next i
                    End If
                    Exit Sub
                End If
            Else
                MatDat.Nrows = 0
                MatDat.Ncols = 0
                ReDim MatDat.Values(0, 0)
            End If

        Catch ex As Exception

            ' Only the grid is reset here; steps parsed before the failure keep their values.
            MatDat.Nrows = 0
            MatDat.Ncols = 0
            ReDim MatDat.Values(0, 0)

        End Try

    End Sub


    ''' <summary>
    ''' Builds a packed string in the layout ParseTableData reads. For CrossTab the grid is nRows+2
    ''' by nCols+1: a header row, a row of numbered column labels, then one labelled row per data
    ''' row with empty cells. For FreqTables it is nRows+1 by nCols+1. Any other ProcId returns
    ''' Nothing.
    ''' </summary>
    Friend Function BuildLayoutCode(ByVal ProcId As BRAVATRO.Enums.ParamKind, ByVal nRows As Integer, ByVal nCols As Integer) As String

        Dim DimS As String = StringTable2.GetText(402304)
        Dim Comma As String = StringTable2.GetText(185261)
        Dim i, j As Integer

        Select Case ProcId
            Case BRAVATRO.Enums.ParamKind.P164_CrossTab
                BuildLayoutCode = CStr(nRows + 2) & DimS
                BuildLayoutCode = BuildLayoutCode & CStr(nCols + 1) & DimS
                ' The first row holds nCols+1 cells: an empty quoted cell, one header text, then
                ' nCols-1 empty cells.
                BuildLayoutCode = BuildLayoutCode & CStr(Chr(34) & "" & Chr(34)) & Comma & StringTable2.GetText(402326) & Comma
                For i = 2 To nCols
                    BuildLayoutCode = BuildLayoutCode & "" & Comma
                Next i
                BuildLayoutCode = BuildLayoutCode & StringTable2.GetText(402383) & Comma
                For j = 1 To nCols
                    BuildLayoutCode = BuildLayoutCode & StringTable2.GetText(402355) & CStr(j) & StringTable2.GetText(177008) & Comma
                Next j
                For i = 1 To nRows
                    BuildLayoutCode = BuildLayoutCode & StringTable2.GetText(402355) & CStr(i) & StringTable2.GetText(177008) & Comma
                    For j = 1 To nCols
                        ' A separator follows every cell except the very last one of the grid,
                        ' where i = nRows and j = nCols.
                        BuildLayoutCode = BuildLayoutCode & "" & If(Not (i < nRows Or j < nCols), "", Comma)
                    Next j
                Next i
            Case BRAVATRO.Enums.ParamKind.P166_FreqTables
                BuildLayoutCode = CStr(nRows + 1) & DimS
                BuildLayoutCode = BuildLayoutCode & CStr(nCols + 1) & DimS
                BuildLayoutCode = BuildLayoutCode & CStr(Chr(34) & "" & Chr(34)) & Comma
                For j = 1 To nCols
                    BuildLayoutCode = BuildLayoutCode & StringTable2.GetText(402370) & CStr(j) & StringTable2.GetText(177008) & Comma
                Next j
                For i = 1 To nRows
                    BuildLayoutCode = BuildLayoutCode & StringTable2.GetText(402406) & CStr(i) & StringTable2.GetText(177008) & Comma
                    For j = 1 To nCols
                        BuildLayoutCode = BuildLayoutCode & "" & If(Not (i < nRows Or j < nCols), "", Comma)
                    Next j
                Next i
        End Select
    End Function

    ''' <summary>
    ''' The number of label dimensions comes from the fields of
    ''' ReportSettings.ColumnHeaders(GraphID). Each defaults to index flag 0 and to its own position
    ''' as order. Each sArgs item has the form dimension, flag and optional order, split by Colon.
    ''' Only a flag equal to 1 sets DefIndex to 1. With three dimensions, "2:1:1" sets DefIndex(2)=1
    ''' and DefOrder(2)=1.
    ''' </summary>
    Friend Sub ParseIndexTables(ByVal sArgs As String, ByVal GraphID As Integer, ByRef nGetargs As Integer, ByRef DefIndex() As Integer, ByRef DefOrder() As Integer)

        Dim X(0) As String
        Dim Y(0) As String
        Dim Comma As String = StringTable2.GetText(272517)
        Dim Colon As String = StringTable2.GetText(37146)
        Dim i, nArgs, nParts As Integer
        'Find out how many dimensions of labels there are
        nGetargs = LineParser.GetColumnCount(ReportSettings.ColumnHeaders(GraphID), StringTable2.GetText(76844), X)

        ReDim DefIndex(nGetargs)
        ReDim DefOrder(nGetargs)
        For i = 1 To nGetargs
            DefIndex(i) = 0
            DefOrder(i) = i
        Next i

        If VB.Len(sArgs) > 0 Then
            nArgs = LineParser.GetColumnCount(sArgs, Comma, X)
            For i = 1 To nArgs
                nParts = LineParser.GetColumnCount(X(i), Colon, Y)
                ' Items naming a dimension beyond nGetargs are skipped, as are order values above
                ' nGetargs.
                If CInt(Y(1)) <= nGetargs Then
                    If nParts >= 2 Then
                        DefIndex(CInt(Y(1))) = If(CDbl(Y(2)) = 1, 1, 0)
                    End If
                    If nParts >= 3 Then
                        If CInt(Y(3)) <= nGetargs Then
                            DefOrder(CInt(Y(1))) = CInt(Y(3))
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Acts only in Rows or Columns mode. For fields whose VariableID is in the listed set, it
    ''' copies each box's trimmed text into its record, because fromBox is True, and then recolours
    ''' the box.
    ''' </summary>
    Public Sub ResetPanelTextBoxes(ByVal Mode As LayoutMode, ByVal PanelIndex As Integer)

        Dim i As Integer

        With ReportSettings.Panels(PanelIndex)
            Select Case Mode
                Case LayoutMode.Rows, LayoutMode.Columns
                    For i = 1 To .NumFields
                        Select Case .Records(i).VariableID
                            Case 5, 13, 31, 49, 0, 30, 99
                                SetTextBoxValue(.Textbox1(i), i, .Records, .ProcIdNum, True, "")
                        End Select
                    Next i
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Blank text keeps its current colour. Otherwise the text is parsed as an index list against
    ''' ReportSettings.SortColumnIndex. It counts as valid only with no error and at least one item,
    ''' or exactly one item when AllowMultiple is False. Invalid text turns red.
    ''' </summary>
    Public Sub ValidateTextBoxColor(ByRef tb As TextBox, ByVal AllowMultiple As Boolean, ByVal IsRequired As Boolean, ByVal FieldName As String)

        Dim errstr As String
        Dim valid As Boolean
        Dim nItems As Integer
        Dim Items() As Integer

        With tb
            If VB.Trim(.Text) <> "" Then
                ReDim Items(0)
                errstr = ""
                ParserHelpers.ParseIndexList(0, VB.Trim(.Text), ReportSettings.SortColumnIndex, nItems, Items, True, errstr)
                If AllowMultiple Then
                    If nItems >= 1 And errstr = "" Then
                        valid = True
                    End If
                ElseIf nItems = 1 And errstr = "" Then
                    valid = True
                End If
                If valid Then
                    .ForeColor = SystemColors.ControlText
                Else
                    .ForeColor = Color.Red
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Joins a panel text box and its record: with fromBox the box's trimmed text goes into the
    ''' record, otherwise the box shows the record's value. Non-blank text is coloured as in
    ''' ValidateTextBoxColor: red when it does not parse for the procedure (TryFormatValue).
    ''' </summary>
    Public Sub SetTextBoxValue(ByVal tb As TextBox, ByVal index As Integer, ByRef records() As PlotData.VariableInfo, ByVal procId As Integer, ByVal fromBox As Boolean, ByVal errorText As String)
        If fromBox Then
            records(index).Values(0) = VB.Trim(tb.Text)
        Else
            tb.Text = CStr(records(index).Values(0))
        End If
        If VB.Trim(tb.Text) <> "" Then
            tb.ForeColor = If(TryFormatValue(tb.Text, records, index, errorText, procId), SystemColors.ControlText, Color.Red)
        End If
    End Sub

    ''' <summary>The text of a segment that is not bracketed, with any stray brackets taken out.</summary>
    Function PicketSegmentNoParen(ByVal sfrac As String) As String
        Return VB.Replace(VB.Replace(sfrac, StringTable2.GetText(268981), ""), StringTable2.GetText(177008), "")
    End Function

End Module
End Namespace
