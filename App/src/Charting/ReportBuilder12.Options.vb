' Copies the saved option values in GraphItemArray into the builder's working fields and arrays.
' The chosen variables are compacted and then checked; any failure sets _errorMessage and returns
' before later steps run. The chosen variables, the parsed index list and _dependentVar are merged
' into one slot list, and per-slot labels and ValueArray variable numbers are built from it. Label
' arrays indexed by variable number are filled next. The row range is then checked against the
' data before the output form is reset and the rulers are set up.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12
	
	''' <summary>
	''' Reads the saved options for the procedure into working fields and exits early with _errorMessage
	''' set when the chosen variables cannot be used; the output form is reset only when every check
	''' passes.
	''' </summary>
	Private Sub ReadOptions(ByVal procedureId As Integer)
		' Fills _messageTexts for this procedure, and entries 14, 22 and 28 are read below, so
		' this call must come first.
		LookupTables.RouteByCode(procedureId, _messageTexts)
		With _panelForm
			RichTextHelper.AppendNote(.RichTextBox_Notes, _messageTexts(14))
		End With

		ReDim IntArray12(0)
		ReDim IntArray12(6)
		ReDim IntArray10(21)
		_dependentVar = ParserHelpers.ParseVariable(1, GraphItemArray(1).Values(0))
		IntOption108 = ParserHelpers.ParseVariable(0, GraphItemArray(129).Values(0))
		IntOption107 = ParserHelpers.ParseVariable(0, GraphItemArray(128).Values(0))
		IntArray12(1) = ParserHelpers.ParseVariable(0, GraphItemArray(2).Values(0))
		IntArray12(2) = ParserHelpers.ParseVariable(0, GraphItemArray(3).Values(0))
		IntArray12(3) = ParserHelpers.ParseVariable(0, GraphItemArray(4).Values(0))
		IntArray12(4) = ParserHelpers.ParseVariable(0, GraphItemArray(5).Values(0))
		IntArray12(5) = ParserHelpers.ParseVariable(0, GraphItemArray(6).Values(0))
		IntArray12(6) = ParserHelpers.ParseVariable(0, GraphItemArray(7).Values(0))

		IntOption106 = GraphItemArray(134).Values(0)
		IntOption105 = GraphItemArray(73).Values(0)

		'initialize the variable order array
		AppHelpers.Tick()
		For IntOption104 = 1 To 21
			' Cuts the looked-up text into 21 three-character fields: pass 1 reads characters 1 to
			' 3 and pass 21 reads characters 61 to 63. Each field is the GraphItemArray index
			' whose value fills that order position.
			IntOption103 = CInt(Val(Mid(StringTable2.GetText(1174222), (IntOption104 * 3) - 2, 3)))
			Select Case IntOption103
				Case 44, 45, 46, 47, 48, 49
					' Values from items 44 to 49 are stored one higher than saved, and every other
					' item is stored unchanged.
					IntArray10(IntOption104) = GraphItemArray(IntOption103).Values(0) + 1
				Case Else
					IntArray10(IntOption104) = GraphItemArray(IntOption103).Values(0)
			End Select
		Next 
		ReDim SeriesArray04(6)
		ReDim TextArray04(6)
		ReDim TextArray05(6)
		IntOption102 = CInt(MathHelper.ReadDouble(GraphItemArray(10).Values(0)))
		For IntOption104 = 0 To 6
			' Each index uses a stride of four items, so index 0 reads items 8 and 9, and index 2
			' reads items 15, 16 and 17.
			TextArray04(IntOption104) = GraphItemArray(IntOption104 * 4 + 8).Values(0)
			FormatHelpers.ApplyDefaultText(TextArray04(IntOption104), StringTable2.GetText(50052))
			TextArray05(IntOption104) = GraphItemArray(IntOption104 * 4 + 9).Values(0)
			FormatHelpers.ApplyDefaultText(TextArray05(IntOption104), StringTable2.GetText(50052))
			If IntOption104 > 0 Then
				TextOption25 = GraphItemArray(IntOption104 * 4 + 7).Values(0)
				If TextOption25 > "" Then
					SeriesArray04(IntOption104) = MathHelper.ParseIntegerPart(TextOption25)
				Else
					' A blank entry is marked with a value near the most negative Double rather
					' than zero.
					SeriesArray04(IntOption104) = -1.7E+308
				End If
			End If
		Next 
		IntOption101 = GraphItemArray(67).Values(0)
		RealOption75 = MathHelper.ReadDouble(GraphItemArray(68).Values(0))
		IntOption100 = (GraphItemArray(69).Values(0) = 1)
		IntOption99 = (GraphItemArray(70).Values(0) = 1)
		IntOption98 = GraphItemArray(71).Values(0)
		RealOption74 = MathHelper.ReadDouble(GraphItemArray(72).Values(0))

		IntOption97 = GraphItemArray(75).Values(0)
		IntOption96 = GraphItemArray(76).Values(0)
		IntOption95 = GraphItemArray(77).Values(0)
		IntOption94 = GraphItemArray(78).Values(0)
		IntOption93 = GraphItemArray(79).Values(0)
		IntOption92 = GraphItemArray(80).Values(0)

		ReDim IntArray15(2)
		IntArray15(1) = GraphItemArray(132).Values(0)
		IntArray15(2) = GraphItemArray(133).Values(0)

		IntOption91 = GraphItemArray(74).Values(0)
		' A saved value of 1 passes 0 to GetNumberFormat, and any other value passes 2.
		If IntOption91 = 1 Then
			IntOption91 = 0
		Else
			IntOption91 = 2
		End If
		TextOption27 = FormatHelpers.GetNumberFormat(GraphItemArray(135).Values(0), IntOption91)
		TextOption26 = FormatHelpers.GetNumberFormat(GraphItemArray(136).Values(0), IntOption91)

		IntOption90 = NextStepSize(CInt(MathHelper.ReadDouble(GraphItemArray(122).Values(0))))
		IntOption89 = NextStepSize(CInt(MathHelper.ReadDouble(GraphItemArray(123).Values(0))))
		IntOption88 = CInt(MathHelper.ReadDouble(GraphItemArray(124).Values(0)))

		ReDim IntArray16(6)
		_size = 0
		For IntOption104 = 1 To 6
			' Compaction stops at the first entry that is not positive, so a chosen variable
			' placed after an empty slot is dropped. Each copied entry is zeroed so that only the
			' copy-back below refills IntArray12.
			If IntArray12(IntOption104) <= 0 Then Exit For
			_size = _size + 1
			IntArray16(_size) = IntArray12(IntOption104)
			IntArray12(IntOption104) = 0
		Next 

		' When option 71 is 1, at least two chosen variables are required.
		If IntOption98 = 1 And _size < 2 Then
			_errorMessage = StringTable2.GetText(1174349)
			Exit Sub
		End If
		If _size > 0 Then
			For IntOption104 = 1 To _size
				IntArray12(IntOption104) = IntArray16(IntOption104)
			Next 
		Else
			_errorMessage = _messageTexts(22)
			Exit Sub
		End If

		BuildTransitionTable()
		' BuildTransitionTable can set _errorMessage, and this check stops the procedure at that
		' point.
		If Len(_errorMessage) > 0 Then Exit Sub

		AppHelpers.Tick()
		' Slots are the chosen variables, then the index list, then _dependentVar last, e.g. 3
		' chosen and 2 listed gives 6 slots.
		_slotCount = 1 + _size
		ParserHelpers.ParseIndexList(0, GraphItemArray(35).Values(0), ReportSettings.SortColumnIndex, _listedCount, _listedVars, False, "")
		ReDim IntArray04(0)
		ParserHelpers.ParseIndexList(0, GraphItemArray(130).Values(0), ReportSettings.SortColumnIndex, IntOption84, IntArray04, False, "")
		_slotCount = _slotCount + _listedCount
		ReDim _slotVarNumbers(_slotCount)
		For IntOption104 = 1 To _size
			_slotVarNumbers(IntOption104) = IntArray12(IntOption104)
		Next 
		If _listedCount > 0 Then
			For IntOption104 = 1 To _listedCount
				_slotVarNumbers(_size + IntOption104) = _listedVars(IntOption104)
			Next 
		End If
		ReDim TextArray07(_slotCount)
		ReDim SeriesArray16(_slotCount)
		' The last slot is reserved for _dependentVar, because _slotCount was sized as chosen plus
		' listed plus one.
		_slotVarNumbers(_slotCount) = _dependentVar
		_maxVarNumber = 0
		ReDim ValueArray(_slotCount)
		For IntOption104 = 1 To _slotCount
			' Each slot gets its own random value.
			SeriesArray16(IntOption104) = RandomSource.NextDouble()
			'get data for all objects by their variable names
			TextArray07(IntOption104) = Trim(ExportHelpers.BuildLabel(IntOption105, 0, 0, _slotVarNumbers(IntOption104)))
			ValueArray(IntOption104).VarNo = _slotVarNumbers(IntOption104)
			If _maxVarNumber < _slotVarNumbers(IntOption104) Then
				_maxVarNumber = _slotVarNumbers(IntOption104)
			End If
		Next 
		' These arrays are indexed by variable number rather than slot, so they are sized to the
		' largest number found above.
		ReDim TextArray10(_maxVarNumber)
		ReDim TextArray11(_maxVarNumber)
		For IntOption104 = 1 To _slotCount
			TextArray10(_slotVarNumbers(IntOption104)) = TextArray07(IntOption104)
			TextArray11(_slotVarNumbers(IntOption104)) = Trim(ExportHelpers.BuildLabel(0, 0, 0, _slotVarNumbers(IntOption104)))
		Next 

		ReDim SeriesArray12(_size)
		ReDim SeriesArray17(_size)

		AppHelpers.Tick()
		_lastDataRow = ExportHelpers.GetLastDataRow()
		AppHelpers.Tick()

		_firstRow = 1
		_lastRow = _lastDataRow
		' There must be at least as many data rows as chosen variables. For example, 3 chosen
		' variables and 2 rows stops here with message 28.
		If _lastDataRow < _size Then
			_errorMessage = _messageTexts(28)
			Exit Sub
		End If

		ReportPrinter.ResetOutputForm(ReportBlock)
		InitializeRulers()

	End Sub

End Class
End Namespace
