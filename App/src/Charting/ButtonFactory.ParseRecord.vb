' Turns a record-type code into a filled array of command descriptions. First, iType picks one of
' many layout builders. Each builder gets the local sRecords array, the count N and the shared
' State, and the rest of the method reads sRecords and N as that builder leaves them. Words is
' then rebuilt with N+1 entries and given default command-row arrays. Each record from 1 to N is
' split on commas into fields, and its command code, field 2, decides which fields go into which
' members of its VariableInfo entry.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Module ButtonFactory

	''' <summary>
	''' Every argument is ByRef. N and State are passed on to the chosen builder and can come back
	''' changed. Words is always replaced, never extended, when N is above zero.
	''' </summary>
	Public Sub ParseRecord(ByRef iType As Integer, ByRef N As Integer, ByRef Words() As PlotData.VariableInfo, ByRef sCommand As String, ByRef State As LayoutState)
		Dim iValue As Integer
		Dim y As Integer
		Dim sRecords() As String
		Dim j As Integer
		Dim i As Integer
		Dim k As Integer
		Dim v As Integer
		Dim x As Integer
		Dim sValue As String
		Dim bWords() As String

		' Each arm passes the same four values on, and only the target changes. There is no Case
		' Else, so an iType outside every listed code or range calls no builder.
		Select Case iType
            Case 1 To 10
                ScreenLayouts.BuildScreen(iType, sCommand, N, sRecords, State)

            Case 11 To 20
                ControlLayouts.BuildDialogControls(iType, sCommand, N, sRecords, State)

            Case 21, 23, 24, 27 To 30
                ProfileRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 31 To 40
                SurfaceRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 41 To 50
                MaterialRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 51 To 54, 56 To 58
                LoadRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 61, 63, 70
                GridRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 72, 74 To 76, 78, 79
                PlotButtonLayouts.BuildLayoutForCode(iType, sCommand, N, sRecords, State)

            ' 387 and 388 are routed here, while the nearby 380 to 386 and 389 go to
            ' ComponentRecordParser further down. Moving a code between parsers means editing both
            ' lists.
            Case 81 To 89, 387, 388
                ContourRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 91 To 93, 96 To 100
                NodeRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 101 To 110
                ElementRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 111 To 119
                BarChartLayouts.BuildBarChartLayout(iType, sCommand, N, sRecords, State)

            Case 120
                MosaicPlotLayouts.BuildMosaicPlotLayout(iType, sCommand, N, sRecords, State)

            Case 121
                PlotLayouts.BuildPlotLayout(iType, sCommand, N, sRecords, State)

            Case 136 To 139
                FormLayout.InitializeControls(iType, sCommand, N, sRecords, State)

            Case 144, 145, 147, 150
                ValveRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 151, 153 To 156
                DialogLayouts2.BuildDialogLayout(iType, sCommand, N, sRecords, State)

            Case 157
                FormLayout2.BuildControls(iType, sCommand, N, sRecords, State)

            Case 158
                LayoutBuilder2.BuildControls(iType, sCommand, N, sRecords, State)

            Case 159
                DialogLayoutModule.BuildDialogControls(iType, sCommand, N, sRecords, State)

            Case 160
                DialogLayouts2.BuildDialogLayout(iType, sCommand, N, sRecords, State)

            ' 161, 162 and 164 to 166 reach ScreenBuilder.BuildScreen through three separate arms,
            ' as 151, 153 to 156 and 160 both reach DialogLayouts2. iType is passed in each case,
            ' so the builder can still tell the codes apart.
            Case 161
                ScreenBuilder.BuildScreen(iType, sCommand, N, sRecords, State)

            Case 162
                ScreenBuilder.BuildScreen(iType, sCommand, N, sRecords, State)

            Case 164 To 166
                ScreenBuilder.BuildScreen(iType, sCommand, N, sRecords, State)

            ' 393 and 397 go to LayoutBuilder3. The neighbouring 390 to 392, 395, 396, 398 and 399
            ' go to SummaryRecordParser, and 394 goes to FooterRecordParser.
            Case 393, 397
                LayoutBuilder3.BuildPage(iType, sCommand, N, sRecords, State)

            Case 171 To 180
                DialogLayouts3.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 181, 182, 184, 186, 187
                ControlRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 200
                OptionRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 201
                TextComposer.PopulateScreen(iType, sCommand, N, sRecords, State)

            Case 202
                ScreenBuilder2.BuildScreen(iType, sCommand, N, sRecords, State)

            Case 203
                DialogLayoutBuilder.BuildLayoutStep(iType, sCommand, N, sRecords, State)

            Case 260
                ControlSetup.ConfigureControls(iType, sCommand, N, sRecords, State)

            Case 261 To 263
                LabelRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 282, 286 To 288, 297 To 299
                TagRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 300 To 309
                PlotPageBuilder.BuildPageControls(iType, sCommand, N, sRecords, State)

            Case 310 To 319
                DialogLayouts.BuildPage(iType, sCommand, N, sRecords, State)

            Case 320 To 329
                SymbolRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 330, 331, 333, 334
                ColorRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 332, 335 To 338
                LayoutBuilder.BuildControls(iType, sCommand, N, sRecords, State)

            Case 339, 349 To 351
                ScaleRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 340 To 348
                ProbPlotDialogs.DispatchProbPlot(iType, sCommand, N, sRecords, State)

            Case 352 To 355
                TitleRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 356, 394
                FooterRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 361 To 369
                ObjectRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 370 To 379
                LegendRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 380 To 386, 389
                ComponentRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

            Case 390 To 392, 395, 396, 398, 399
                SummaryRecordParser.BuildLayout(iType, sCommand, N, sRecords, State)

         End Select

		' The whole parse depends on the builder having set N to the count of records and filled
		' sRecords from index 0 to N. When N is 0 or negative, neither this block nor the loop
		' below runs, and Words keeps whatever the caller passed in.
		If N > 0 Then

			' ReDim without Preserve throws away the caller's entries, so every index from 0 to N
			' starts from default member values. Index 0 gets the defaults below, but the parsing
			' loop starts at 1 and leaves it otherwise unset.
			ReDim Words(N)

			'Set Defaults
            For i = 0 To N
                ' Cells is sized from No_Commands, so with 5 it gets indexes 0 to 5. Changing this
                ' default changes the Cells size for every entry.
                Words(i).No_Commands = 5

                ReDim Words(i).Cells(Words(i).No_Commands)

                ' Four slots (0 to 3) cover every case below that writes CommandRows(1) to (3).
                ' Code 102 needs indexes up to 5 and re-dimensions the array itself.
                ReDim Words(i).CommandRows(3)

            Next i

			y = 8
			If VB.Len(sRecords(0)) > 0 Then
				j = CInt(MathHelper.ParseIntegerPart(sRecords(0)))
			Else
				j = 0
			End If
		End If

		' Record k fills Words(k). The loop bound is N, the same bound used for the ReDim, so no
		' index can exceed the array.
		For k = 1 To N

			' These two members are set for every record before the length test, so even a blank
			' record ends with NumericValue 1 and NumericBase 0.
			Words(k).NumericValue = 1
			Words(k).NumericBase = 0

			y = y + 1

			' A record of zero or one character is not parsed. It falls to the Else branch at the
			' end and is marked with CommandStock -1.
			If VB.Len(sRecords(k)) > 1 Then
				' A leading "Mean" sets the Mean flag, and those four characters are cut off
				' before the split. For example, "Mean,7,..." becomes ",7,...", so field positions
				' stay the same whether or not the prefix was present.
				If VB.Left(sRecords(k), 4) = "Mean" Then
					Words(k).Mean = 1
                    sRecords(k) = VB.Right(sRecords(k), sRecords(k).Length - 4)
				Else
					Words(k).Mean = 0
				End If

				'Take message apart:
                ReDim bWords(1)
                ' bWords is only given two slots before the split, yet index 8 is written on the
                ' next line and later cases read up to index 32. Those indexes only work if
                ' SplitFixedFields returns the array resized. Its return value x is treated below as
                ' the last field index filled: a test of "x > 10" guards a read of bWords(11).
                x = LineParser.SplitFixedFields(sRecords(k), ",", bWords, 8, 1)
                ' The record number is appended to field 8, so a field "abc" in record 3 becomes
                ' "abc;3". Most cases copy bWords(8) into Qtls, which therefore carries its record
                ' index. Codes 22 and 28 read Qtls from fields 4 and 6 instead and do not get the
                ' suffix.
                bWords(8) = bWords(8) & ";" & k

                With Words(k)
                    ' Field 2 is the command code that drives the Select below, and field 3 is the
                    ' required variable count. Both go through ParseIntegerPart, unlike the many
                    ' later fields converted with plain CInt. CInt raises InvalidCastException on
                    ' a non-numeric string and rounds a decimal string such as "2.5" to the
                    ' nearest even integer.
                    .CommandStock = CInt(MathHelper.ParseIntegerPart(bWords(2)))
                    .No_Vars_Req = CInt(MathHelper.ParseIntegerPart(bWords(3)))

                    ' Each arm sets CommandRowStock to the count of CommandRows entries it fills
                    ' from index 1 upward, and sets vCount as the upper bound used to size
                    ' chk_Vars and Val. Arms then map fixed field positions to members. Wherever a
                    ' guard such as "x > 10" appears, the optional trailing field just past the
                    ' last fixed one is handed to FrameNavigator.LoadEntries with k and the whole
                    ' Words array.
                    Select Case .CommandStock
                        Case 0, 30, 99

                            ' Codes 0, 30 and 99 use two command rows and a single value slot.
                            .CommandRowStock = 2
                            .CommandRows(1) = 2
                            .CommandRows(2) = 14

                            .vCount = 0
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            ' A leading "~" on the flag field switches the entry to grouped mode.
                            ' Group becomes 1, the tilde is dropped from sVar_Flag, and
                            ' Strip_RowWords writes its first result into Grp while its second
                            ' lands in the throwaway iValue. Without the tilde, the two results go
                            ' to VarRow and Grp.
                            sValue = VB.Trim(bWords(10))
                            If VB.Left(sValue, 1) = "~" Then
                                .Group = 1
                                .sVar_Flag = VB.Right(sValue, VB.Len(sValue) - 1)
                                Call FrameNavigator.Strip_RowWords(bWords(7), .Grp, iValue)
                            Else
                                .Group = 0
                                .sVar_Flag = sValue
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            End If

                            .Graph = CInt(bWords(4))
                            ' OptionPairTV2 reads field 5 and sets both box-plot members from it
                            ' in one call. The same call appears in almost every arm.
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            ' SplitBracketed fills Val(0) and ValLabel together from field 9,
                            ' where other codes convert field 9 with ChangeListofRowsD.
                            Call SplitBracketed(bWords(9), .Val(0), .ValLabel)

                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        Case 102

                            ' Code 102 is the only one needing six CommandRows slots, so it
                            ' re-dimensions the array to 0 to 5. That ReDim also clears the
                            ' defaults set earlier.
                            .CommandRowStock = 5
                            ReDim .CommandRows(5)
                            .CommandRows(1) = 20
                            .CommandRows(2) = 21
                            .CommandRows(3) = 22
                            .CommandRows(4) = 14
                            .CommandRows(5) = 15

                            .vCount = 0
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            ' Code 102 has the same layout as 0, 30 and 99, plus a numeric VarNo
                            ' in field 10. That pushes the flag to field 11 and the optional
                            ' entries to field 12.
                            sValue = VB.Trim(bWords(11))
                            If VB.Left(sValue, 1) = "~" Then
                                .Group = 1
                                .sVar_Flag = VB.Right(sValue, VB.Len(sValue) - 1)
                                Call FrameNavigator.Strip_RowWords(bWords(7), .Grp, iValue)
                            Else
                                .Group = 0
                                .sVar_Flag = sValue
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            End If

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            ' VarNo is parsed from field 10 here, and Val(0) comes from
                            ' ChangeListofRowsD rather than SplitBracketed.
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If

                        ' Codes 1 and 40 store CommandRows(1) as 0 and do not set Stats. Their
                        ' layout is Fmt in field 1, VarNo in 10, flag in 11 and optional entries
                        ' in 12, the same as 4, 41, 42, 43, 44 and 100.
                        Case 1, 40
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 0
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(11))

                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If

                        ' Codes 2 and 29 keep Val(0) as the CInt of field 9, so that field must be
                        ' numeric here. Codes 2, 29 and 25 differ only in the value put in
                        ' CommandRows(1).
                        Case 2, 29
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 3
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = CInt(bWords(9))

                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        Case 25
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 16
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = CInt(bWords(9))

                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        ' Codes 3 and 33 take up to three optional trailing fields, each read only
                        ' if the split reached it. For example, with x = 12, entries come from
                        ' field 11 and CovLen from 12, and SplitVar keeps its default.
                        Case 3, 33
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 4
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            Call SplitBracketed(bWords(9), .Val(0), .ValLabel)

                            .sVar_Flag = VB.Trim(bWords(10))

                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                            If x > 11 Then
                                .CovLen = bWords(12)
                            End If

                            If x > 12 Then
                                .SplitVar = bWords(13)
                            End If

                        ' Codes 98 and 101 share one field layout and differ only in
                        ' CommandRows(1).
                        Case 98
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 19
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(10))
                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        Case 101
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 18
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(10))
                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        Case 4, 41
                            .CommandRowStock = 1
                            .CommandRows(1) = 1
                            .vCount = 0
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(11))

                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If

                        ' For code 5, vCount is 0. Codes 13, 31 and 49 get vCount 5, so Val and
                        ' chk_Vars have six slots, but only Val(0) is filled here.
                        Case 5, 13, 31, 49
                            .CommandRowStock = 2
                            .CommandRows(1) = 5
                            .CommandRows(2) = 14

                            If .CommandStock = 5 Then
                                .vCount = 0
                            Else
                                .vCount = 5
                            End If

                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            ' The tilde test here sets only Group and sVar_Flag. Strip_RowWords is
                            ' then called in the ungrouped form whatever the prefix was.
                            sValue = VB.Trim(bWords(10))

                            If VB.Left(sValue, 1) = "~" Then
                                .Group = 1
                                .sVar_Flag = VB.Right(sValue, VB.Len(sValue) - 1)
                            Else
                                .Group = 0
                                .sVar_Flag = sValue
                            End If

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            Call SplitBracketed(bWords(9), .Val(0), .ValLabel)

                            ' Both branches make the same guarded LoadEntries call, so code 13
                            ' behaves like the other three here.
                            If .CommandStock = 13 Then
                                If x > 10 Then
                                    Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                                End If
                            Else
                                If x > 10 Then
                                    Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                                End If
                            End If
                        ' For codes 6 and 27, Graph, the box-plot members, the row words and
                        ' sVar_Flag are only read when field 10 is non-blank. With a blank field
                        ' 10, those members keep their default values and only Qtls is filled.
                        Case 6, 27
                            .CommandRowStock = 1
                            .CommandRows(1) = 6
                            .vCount = 0
                            .Qtls = bWords(8)

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            If VB.Len(VB.Trim(bWords(10))) > 0 Then
                                .Graph = CInt(bWords(4))
                                Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                                .sVar_Flag = bWords(10)
                            End If

                        ' Code 28 takes Qtls from field 6 instead of field 8, so its Qtls has no
                        ' record-number suffix. Otherwise it follows the same blank-field-10 rule
                        ' as 6 and 27.
                        Case 28
                            .CommandRowStock = 1
                            .CommandRows(1) = 17
                            .vCount = 0
                            .Qtls = bWords(6)

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            If VB.Len(VB.Trim(bWords(10))) > 0 Then
                                .Graph = CInt(bWords(4))
                                Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                                .sVar_Flag = bWords(10)
                            End If

                        ' Code 7 reads fields 11 to 14 without checking x, so its records must
                        ' have at least 15 fields. VarRow is first set by Strip_RowWords and then
                        ' overwritten with the CInt of field 14.
                        Case 7
                            .CommandRowStock = 1
                            .CommandRows(1) = 7
                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))

                            .RepeatRows = bWords(11)
                            .MnMxRows = CInt(bWords(12))
                            .MnMxRowsB = CInt(bWords(13))
                            .Val(0) = ChangeListofRowsD(bWords(9))
                            .VarRow = CInt(bWords(14))
                            .sVar_Flag = VB.Trim(bWords(10))

                            If x > 14 Then
                                Call FrameNavigator.LoadEntries(bWords(15), k, Words)
                            End If

                        ' Codes 8 to 12 share two command rows and a single value. Optional
                        ' entries come from field 11.
                        Case 8, 9, 10, 11, 12
                            .CommandRowStock = 2
                            .CommandRows(1) = 4
                            .CommandRows(2) = 14
                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(10))

                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        ' Rows differ by code: 35 gets row 10 only, 23 gets rows 10 and 11,
                        ' and 14 and 21 get rows 10, 11 and 3. All four keep four
                        ' values (0..3).
                        Case 14, 21, 23, 35
                            If .CommandStock = 35 Then
                                .CommandRowStock = 1
                                .CommandRows(1) = 10
                            ElseIf .CommandStock = 23 Then
                                .CommandRowStock = 2
                                .CommandRows(1) = 10
                                .CommandRows(2) = 11
                            Else
                                .CommandRowStock = 3
                                .CommandRows(1) = 10
                                .CommandRows(2) = 11
                                .CommandRows(3) = 3
                            End If

                            .vCount = 3
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            .Grp = CInt(bWords(7))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = ChangeListofRowsD(bWords(9))
                            .Val(1) = CStr(ColorConversion.ToDouble2(bWords(11)))
                            .Val(2) = bWords(12)
                            .Val(3) = bWords(13)

                            y = y + 1
                            If x > 13 Then
                                Call FrameNavigator.LoadEntries(bWords(14), k, Words)
                            End If

                        Case 15
                            .CommandRowStock = 2
                            .CommandRows(1) = 4
                            .CommandRows(2) = 15

                            .vCount = 5
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(10))
                            .Val(1) = bWords(11)
                            .Val(2) = CStr(ColorConversion.ToDouble2(bWords(12)))
                            .Val(3) = bWords(13)
                            .Val(4) = bWords(14)
                            .Val(5) = bWords(15)

                            If x > 15 Then
                                Call FrameNavigator.LoadEntries(bWords(16), k, Words)
                            End If

                        ' Code 32 sizes Val for two slots, but only Val(0) and ValLabel are filled
                        ' here, from field 9.
                        Case 32
                            .CommandRowStock = 2
                            .CommandRows(1) = 4
                            .CommandRows(2) = 14

                            .vCount = 1
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            Call SplitBracketed(bWords(9), .Val(0), .ValLabel)

                            .sVar_Flag = VB.Trim(bWords(10))

                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        Case 16
                            .CommandRowStock = 2
                            .CommandRows(1) = 10
                            .CommandRows(2) = 11

                            .vCount = 5
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(MathHelper.ParseIntegerPart(bWords(1)))
                            .Val(0) = ChangeListofRowsD(bWords(9))
                            .Val(1) = CStr(ColorConversion.ToDouble2(bWords(11)))
                            .Val(2) = bWords(12)
                            .Val(3) = CStr(ColorConversion.ToDouble2(bWords(13)))
                            .Val(4) = bWords(14)
                            .Val(5) = bWords(15)

                            y = y + 1
                            If x > 15 Then
                                Call FrameNavigator.LoadEntries(bWords(16), k, Words)
                            End If

                        ' Code 17 is the widest fixed layout apart from 39. Val(1) to Val(7) come
                        ' from fields 11 to 17, and optional entries come from 18 when x is above
                        ' 17.
                        Case 17
                            .CommandRowStock = 2
                            .CommandRows(1) = 9
                            .CommandRows(2) = 15

                            .vCount = 7
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(10))
                            .Val(1) = bWords(11)
                            .Val(2) = CStr(ColorConversion.ToDouble2(bWords(12)))
                            .Val(3) = bWords(13)
                            .Val(4) = bWords(14)
                            .Val(5) = bWords(15)
                            .Val(6) = bWords(16)
                            .Val(7) = bWords(17)

                            If x > 17 Then
                                Call FrameNavigator.LoadEntries(bWords(18), k, Words)
                            End If

                        Case 18
                            .CommandRowStock = 2
                            .CommandRows(1) = 10
                            .CommandRows(2) = 11

                            .vCount = 2
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = CStr(ColorConversion.ToDouble2(bWords(9)))
                            .Val(1) = bWords(11)
                            .Val(2) = bWords(12)

                            y = y + 1
                            If x > 12 Then
                                Call FrameNavigator.LoadEntries(bWords(13), k, Words)
                            End If

                        Case 19
                            .CommandRowStock = 2
                            .CommandRows(1) = 10
                            .CommandRows(2) = 11

                            .vCount = 4
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = CStr(ColorConversion.ToDouble2(bWords(9)))
                            .Val(1) = bWords(11)
                            .Val(2) = bWords(12)
                            .Val(3) = bWords(13)
                            .Val(4) = bWords(14)

                            y = y + 1
                            If x > 14 Then
                                Call FrameNavigator.LoadEntries(bWords(15), k, Words)
                            End If

                        ' Code 20 gets command rows 10 and 11, and code 34 only row 10. Both store
                        ' field 9 as a converted number in Val(0).
                        Case 20, 34
                            If .CommandStock = 20 Then
                                .CommandRowStock = 2
                                .CommandRows(1) = 10
                                .CommandRows(2) = 11
                            Else
                                .CommandRowStock = 1
                                .CommandRows(1) = 10
                            End If

                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = CStr(ColorConversion.ToDouble2(bWords(9)))

                            y = y + 1
                            If x > 10 Then
                                Call FrameNavigator.LoadEntries(bWords(11), k, Words)
                            End If

                        ' Code 22 uses a short layout with no command rows, Graph or row words.
                        ' Qtls comes from field 4, Fmt from field 1 and Val(0) from field 5.
                        Case 22
                            .CommandRowStock = 0
                            .vCount = 1
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)
                            .Qtls = bWords(4)
                            .Fmt = CInt(MathHelper.ParseIntegerPart(bWords(1)))

                            .Val(0) = bWords(5)
                            y = y + 1

                        ' Val(0) takes field 5, the same field already passed to OptionPairTV2.
                        ' Code 48 below keeps the same layout but stores an empty string in
                        ' Val(0).
                        Case 24, 97
                            .CommandRowStock = 1
                            .CommandRows(1) = 11
                            .vCount = 1
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Qtls = bWords(8)
                            .Fmt = CInt(MathHelper.ParseIntegerPart(bWords(1)))
                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)

                            .Val(0) = bWords(5)
                            y = y + 1

                        Case 48
                            .CommandRowStock = 1
                            .CommandRows(1) = 11
                            .vCount = 1
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Qtls = bWords(8)
                            .Fmt = CInt(MathHelper.ParseIntegerPart(bWords(1)))
                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)

                            .Val(0) = ""
                            y = y + 1

                        ' Codes 36 and 51 are identical, with VarNo taken from field 9. As with 6
                        ' and 27, nothing beyond the row setup is read when field 10 is blank.
                        Case 36
                            .CommandRowStock = 1
                            .CommandRows(1) = 12
                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            If VB.Len(VB.Trim(bWords(10))) > 0 Then
                                .Graph = CInt(bWords(4))
                                Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                                .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                                .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(9)))
                                .sVar_Flag = bWords(10)
                            End If

                        ' Code 37 reuses fields 8 to 11 as numeric row settings in place of Qtls,
                        ' flag and values. Field 10 must be both non-blank, which gates the block,
                        ' and numeric, because it feeds MnMxRows.
                        Case 37
                            .CommandRowStock = 1
                            .CommandRows(1) = 13
                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            If VB.Len(VB.Trim(bWords(10))) > 0 Then
                                .Graph = CInt(bWords(4))
                                Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                                .Stats = CInt(bWords(6))
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                                .RepeatRows = CInt(bWords(8))
                                .MnMxRowsB = CInt(bWords(9))
                                .MnMxRows = CInt(bWords(10))
                                .VarRow = CInt(bWords(11))
                            End If

                        ' Code 38 stores field 9 raw in Val(0) and the converted number from field
                        ' 11 in Val(1). Optional entries come from field 12.
                        Case 38
                            .CommandRowStock = 3
                            .CommandRows(1) = 10
                            .CommandRows(2) = 11
                            .CommandRows(3) = 3

                            .vCount = 1
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(10)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .Val(0) = bWords(9)
                            .Val(1) = CStr(ColorConversion.ToDouble2(bWords(11)))

                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If
                            y = y + 1

                        ' Code 39 takes its flag from field 9 and reads 22 values, Val(0) to
                        ' Val(21), from fields 10 to 31. For example, v = 21 reads bWords(31), and
                        ' entries are read from bWords(32) only when x is above 31. Changing
                        ' vCount moves both of these positions.
                        Case 39
                            .CommandRowStock = 2
                            .CommandRows(1) = 10
                            .CommandRows(2) = 11
                            .vCount = 21
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .sVar_Flag = bWords(9)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            y = y + 1

                            For v = 0 To .vCount
                                .Val(v) = bWords(v + 10)
                            Next v
                            If x > (.vCount + 10) Then
                                Call FrameNavigator.LoadEntries(bWords(.vCount + 10 + 1), k, Words)
                            End If

                        Case 42
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 0
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(11))

                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If

                        Case 100
                            .vCount = 0
                            .CommandRowStock = 1
                            .CommandRows(1) = 0
                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(11))
                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If

                        Case 43, 44
                            .CommandRowStock = 2
                            .CommandRows(1) = 1
                            .CommandRows(2) = 14

                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)
                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            .sVar_Flag = VB.Trim(bWords(11))

                            If x > 11 Then
                                Call FrameNavigator.LoadEntries(bWords(12), k, Words)
                            End If

                        Case 45
                            .CommandRowStock = 1
                            .CommandRows(1) = 1
                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Qtls = bWords(8)
                            .Fmt = CInt(bWords(1))
                            .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(10)))
                            .Val(0) = ChangeListofRowsD(bWords(9))

                            ' sVar_Flag is set only when field 11 is exactly "Frequency
                            ' Variable:", compared case-sensitively with no trimming. The flag's
                            ' value is then field 12, and optional entries start at field 14.
                            If bWords(11) = "Frequency Variable:" Then .sVar_Flag = VB.Trim(bWords(12))

                            If x > 13 Then
                                Call FrameNavigator.LoadEntries(bWords(14), k, Words)
                            End If

                        Case 51
                            .CommandRowStock = 1
                            .CommandRows(1) = 12
                            .vCount = 0

                            ReDim .chk_Vars(0)
                            ReDim .Val(0)

                            If VB.Len(VB.Trim(bWords(10))) > 0 Then
                                .Graph = CInt(bWords(4))
                                Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                                .Stats = CInt(MathHelper.ParseIntegerPart(bWords(6)))
                                Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                                .VarNo = CInt(MathHelper.ParseIntegerPart(bWords(9)))
                                .sVar_Flag = bWords(10)
                            End If

                            'Doubles
                        Case 46, 47, 50, 52, 53, 54, 56, 57, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67, 68, 69, 70, 71, 72, 73, 77, 78, 79, 80, 81, 82, 83, 84, 85, 86, 94, 95, 96
                            ' The "Doubles" codes all store field 9 raw in Val(0) and use no
                            ' command rows. MCARows is read from field 10 when present, and the
                            ' inner Select adds code-specific trailing fields. These guards use
                            ' ">=", so "x >= 11" is what allows bWords(11) to be read.
                            .CommandRowStock = 0
                            .vCount = 1
                            ReDim .chk_Vars(.vCount)
                            ReDim .Val(.vCount)
                            .Qtls = bWords(8)
                            .Fmt = CInt(MathHelper.ParseIntegerPart(bWords(1)))

                            .Graph = CInt(bWords(4))
                            Call OptionPairTV2(bWords(5), .BoxPlotVertical, .BoxPlotShade)
                            .Stats = CInt(bWords(6))
                            Call FrameNavigator.Strip_RowWords(bWords(7), .VarRow, .Grp)
                            .Val(0) = bWords(9)
                            y = y + 1
                            If x >= 10 Then
                                .MCARows = CInt(bWords(10))
                            End If

                            Select Case .CommandStock
                                ' For these codes, each of the four lengths falls back to 0 when
                                ' its field is past x. For example, a code 46 record with x = 12
                                ' parses ci1LenN and ci1LenP, and ci2LenN and ci2LenP become 0.
                                Case 46, 50, 52, 54, 58, 59
                                    If x >= 11 Then
                                        .ci1LenN = MathHelper.ParseIntegerPart(bWords(11))
                                    Else
                                        .ci1LenN = 0
                                    End If
                                    If x >= 12 Then
                                        .ci1LenP = MathHelper.ParseIntegerPart(bWords(12))
                                    Else
                                        .ci1LenP = 0
                                    End If
                                    If x >= 13 Then
                                        .ci2LenN = MathHelper.ParseIntegerPart(bWords(13))
                                    Else
                                        .ci2LenN = 0
                                    End If
                                    If x >= 14 Then
                                        .ci2LenP = MathHelper.ParseIntegerPart(bWords(14))
                                    Else
                                        .ci2LenP = 0
                                    End If
                                Case 47, 53, 56, 57, 71, 72, 79, 80, 84, 85, 86
                                    If x >= 11 Then
                                        .ci1LenN = MathHelper.ParseIntegerPart(bWords(11))
                                    Else
                                        .ci1LenN = 0
                                    End If

                                Case 60, 94
                                    If x >= 11 Then
                                        .ci1LenN = MathHelper.ParseIntegerPart(bWords(11))
                                    Else
                                        .ci1LenN = 0
                                    End If
                                    If x >= 12 Then
                                        .ci1LenP = MathHelper.ParseIntegerPart(bWords(12))
                                    Else
                                        .ci1LenP = 0
                                    End If

                                ' Any exception raised while reading field 11 or assigning it is
                                ' discarded, and sVar_Flag keeps its earlier value.
                                Case 61, 62, 63, 64, 65, 66, 67, 68, 69, 70, 77, 81, 82, 83, 95, 96
                                    Try
                                        If x >= 11 Then .sVar_Flag = bWords(11)
                                    Catch

                                    End Try

                                ' Code 73 adds nothing beyond the shared fields above.
                                Case 73
                                Case 78
                                    Try
                                        If x >= 11 Then .sVar_Flag = bWords(11)
                                    Catch

                                    End Try
                                    ' Code 78 has no Else, so when x is below 12, ci1LenN keeps
                                    ' its previous value instead of being reset to 0.
                                    If x >= 12 Then
                                        .ci1LenN = MathHelper.ParseIntegerPart(bWords(12))
                                    End If
                            End Select

                        Case Else
                            ' An unknown command code gets only CommandRowStock 0. vCount, Val and
                            ' chk_Vars are not set here, so they stay as the fresh array left
                            ' them.
                            .CommandRowStock = 0
                    End Select

                End With
            Else

                With Words(k)
                    ' A blank or one-character record gets the -1 markers and a single empty value
                    ' slot, so later code can still index Val(0) and chk_Vars(0).
                    .CommandStock = -1
                    .No_Vars_Req = -1
                    .vCount = 0

                    ReDim .chk_Vars(0)
                    ReDim .Val(0)
                End With
            End If
        Next k

		' sRecords belongs to this call. After parsing, only Words keeps the results, so the
		' record strings are released before returning.
		Erase sRecords

	End Sub

End Module
End Namespace
