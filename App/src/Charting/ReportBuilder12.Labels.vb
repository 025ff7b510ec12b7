' Builds the label list and then counts, for each label, how many four-character labels have it as
' a one-step-lower neighbour. BuildLabels fills Labels from _listedCount, from the diagonal of
' Cube01, and from the terms stored for each off-diagonal cell, which ParseTerm splits into a row
' level and a column level. Each pair candidate is placed in TextOption17 and screened by
' CheckLabelListed. IntOption63 holds the label count, and Assignments is indexed in parallel with
' Labels. Matrix01 supplies a limit for each row and is emptied at the end, unless a limit check
' stops the build with _errorMessage set.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12
#Region " Methods "

	Private Sub BuildLabels()
		'count i'th order submaximals

		ReDim Labels(130)
		' IntOption47 is both the running count and the index of the last label written.
		IntOption47 = 0 : '//starter

		If _listedCount > 0 Then
			' Numbered labels come first, one for each listed entry from 1 to _listedCount.
			For IntOption103 = 1 To _listedCount
				IntOption47 = IntOption47 + 1
				Labels(IntOption47) = StringTable2.GetText(413408) & Format(IntOption103)
			Next
		End If
		' Chr(48 + _rowIndex) turns an index into a single character, '1' for 1 through '9' for 9,
		' which the tally at the end reads back with Val.
		For _rowIndex = 1 To _size
			IntOption47 = IntOption47 + 1
			Labels(IntOption47) = Chr(48 + _rowIndex) & StringTable2.GetText(5766)
		Next
		For _rowIndex = 1 To _size
			' Cube01(i, i, 1) is the level held for row i. A row gets a second label at level 2 or
			' more and a third at level 3 or more, and each group is added only after the whole
			' previous group.
			If Cube01(_rowIndex, _rowIndex, 1) >= 2 Then
				IntOption47 = IntOption47 + 1
				Labels(IntOption47) = Chr(48 + _rowIndex) & StringTable2.GetText(5817)
			End If
		Next
		For _rowIndex = 1 To _size
			If Cube01(_rowIndex, _rowIndex, 1) >= 3 Then
				IntOption47 = IntOption47 + 1
				Labels(IntOption47) = Chr(48 + _rowIndex) & StringTable2.GetText(5837)
			End If
		Next
		' When both sides have the same level, IntOption53 starts at _rowIndex so each unordered
		' pair is visited once. Cube01(i, j, 0) gives how many terms cell (i, j) holds, stored in
		' slots 1 upward.
		For _rowIndex = 1 To _size
			For IntOption53 = _rowIndex To _size
				If _rowIndex <> IntOption53 Then
					IntOption71 = Cube01(_rowIndex, IntOption53, 0)
					For IntOption46 = 1 To IntOption71
						Call ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption45, IntOption44)
						If IntOption45 >= 1 And IntOption44 >= 1 Then
							TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(28068) & Chr(48 + IntOption53) & StringTable2.GetText(28068)
							' A label is kept only when CheckLabelListed leaves LabelListed at 0.
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
					Next
				End If
			Next
		Next
		AppHelpers.Tick()
		' Mixed levels loop over every ordered pair, because cells (3, 1) and (1, 3) can hold
		' different terms. The lower index is always written first, and each index keeps its own
		' suffix.
		For _rowIndex = 1 To _size
			For IntOption53 = 1 To _size
				If _rowIndex <> IntOption53 Then
					IntOption71 = Cube01(_rowIndex, IntOption53, 0)
					For IntOption46 = 1 To IntOption71
						Call ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption45, IntOption44)
						If IntOption45 >= 1 And IntOption44 >= 2 Then
							If _rowIndex < IntOption53 Then
								TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(28068) & Chr(48 + IntOption53) & StringTable2.GetText(20294)
							Else   '//i>j
								' For row 3, column 1 with IntOption45 = 1 and IntOption44 = 2,
								' this gives '1' with the 20294 text and then '3' with the 28068
								' text. That is the same label that row 1, column 3 produces with
								' the levels swapped.
								TextOption17 = Chr(48 + IntOption53) & StringTable2.GetText(20294) & Chr(48 + _rowIndex) & StringTable2.GetText(28068)
							End If
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
						If IntOption45 >= 2 And IntOption44 >= 1 Then
							If _rowIndex < IntOption53 Then
								'//i<j
								TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(20294) & Chr(48 + IntOption53) & StringTable2.GetText(28068)
							Else
								'//i>j
								TextOption17 = Chr(48 + IntOption53) & StringTable2.GetText(28068) & Chr(48 + _rowIndex) & StringTable2.GetText(20294)
							End If
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
					Next
				End If
			Next
		Next

		' Groups are added in a fixed order of levels, so a label's position in Labels, and
		' therefore in Assignments, depends on this order.
		For _rowIndex = 1 To _size
			For IntOption53 = _rowIndex To _size
				If _rowIndex <> IntOption53 Then
					IntOption71 = Cube01(_rowIndex, IntOption53, 0)
					For IntOption46 = 1 To IntOption71
						Call ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption45, IntOption44)
						If IntOption45 >= 2 And IntOption44 >= 2 Then
							TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(20294) & Chr(48 + IntOption53) & StringTable2.GetText(20294)
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
					Next
				End If
			Next
		Next

		AppHelpers.Tick()
		For _rowIndex = 1 To _size
			For IntOption53 = 1 To _size
				If _rowIndex <> IntOption53 Then
					IntOption71 = Cube01(_rowIndex, IntOption53, 0)
					For IntOption46 = 1 To IntOption71
						Call ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption45, IntOption44)
						If IntOption45 >= 1 And IntOption44 >= 3 Then
							If _rowIndex < IntOption53 Then
								TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(28068) & Chr(48 + IntOption53) & StringTable2.GetText(20300)
							Else
								TextOption17 = Chr(48 + IntOption53) & StringTable2.GetText(20300) & Chr(48 + _rowIndex) & StringTable2.GetText(28068)
							End If
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
						If IntOption45 >= 3 And IntOption44 >= 1 Then
							If _rowIndex < IntOption53 Then
								TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(20300) & Chr(48 + IntOption53) & StringTable2.GetText(28068)
							Else
								TextOption17 = Chr(48 + IntOption53) & StringTable2.GetText(28068) & Chr(48 + _rowIndex) & StringTable2.GetText(20300)
							End If
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
					Next
				End If
			Next
		Next

		AppHelpers.Tick()
		For _rowIndex = 1 To _size
			For IntOption53 = 1 To _size
				If _rowIndex <> IntOption53 Then
					IntOption71 = Cube01(_rowIndex, IntOption53, 0)
					For IntOption46 = 1 To IntOption71
						Call ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption45, IntOption44)
						If IntOption45 >= 2 And IntOption44 >= 3 Then
							If _rowIndex < IntOption53 Then
								TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(20294) & Chr(48 + IntOption53) & StringTable2.GetText(20300)
							Else
								TextOption17 = Chr(48 + IntOption53) & StringTable2.GetText(20300) & Chr(48 + _rowIndex) & StringTable2.GetText(20294)
							End If
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
						If IntOption45 >= 3 And IntOption44 >= 2 Then
							If _rowIndex < IntOption53 Then
								TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(20300) & Chr(48 + IntOption53) & StringTable2.GetText(20294)
							Else
								TextOption17 = Chr(48 + IntOption53) & StringTable2.GetText(20294) & Chr(48 + _rowIndex) & StringTable2.GetText(20300)
							End If
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
					Next
				End If
			Next
		Next

		For _rowIndex = 1 To _size
			For IntOption53 = _rowIndex To _size
				If _rowIndex <> IntOption53 Then
					IntOption71 = Cube01(_rowIndex, IntOption53, 0)
					For IntOption46 = 1 To IntOption71
						Call ParseTerm(Cube01(_rowIndex, IntOption53, IntOption46), IntOption45, IntOption44)
						If IntOption45 >= 3 And IntOption44 >= 3 Then
							TextOption17 = Chr(48 + _rowIndex) & StringTable2.GetText(20300) & Chr(48 + IntOption53) & StringTable2.GetText(20300)
							Call CheckLabelListed()
							If LabelListed = 0 Then
								IntOption47 = IntOption47 + 1
								Labels(IntOption47) = TextOption17
							End If
						End If
					Next
				End If
			Next
		Next
		AppHelpers.Tick()
		' IntOption63 keeps the final label count for the tally below.
		IntOption63 = IntOption47

		ReDim Assignments(IntOption63 + 1)
		For IntOption55 = 1 To IntOption63
			TextOption17 = Labels(IntOption55)
			' Only labels of exactly four characters are read, as row digit, row level, column
			' digit and column level. Numbered labels and labels of any other length are left
			' uncounted.
			If Len(TextOption17) = 4 Then
				TextOption16 = Mid(TextOption17, 1, 1)
				TextOption15 = Mid(TextOption17, 3, 1)
				TextOption14 = Mid(TextOption17, 2, 1)
				TextOption13 = Mid(TextOption17, 4, 1)
				IntOption41 = CInt(Val(TextOption14))
				IntOption40 = CInt(Val(TextOption13))
				_rowIndex = CInt(Val(TextOption16))
				' Val gives 0 for a character that is not a digit, which is why the column check
				' below tests IntOption53 > 0.
				IntOption53 = CInt(Val(TextOption15))
				' A level must stay below Matrix01(row, 0). For example, with Matrix01(row, 0) = 2
				' a level of 2 fails because 2 < 3. The message names the row by letter, 'A' for
				' 1, and quotes the value and the value minus one.
				If Matrix01(_rowIndex, 0) < IntOption41 + 1 Then '//up
					_errorMessage = ReportSettings.Messages(450) & StringTable2.GetText(50052) & Chr(64 + _rowIndex) & StringTable2.GetText(1174542) & Matrix01(_rowIndex, 0) & StringTable2.GetText(1174561) & Matrix01(_rowIndex, 0) - 1 & StringTable2.GetText(172067)
					' Leaving here skips the tally for the remaining labels and leaves Matrix01
					' filled.
					Exit Sub
				End If
				If IntOption53 > 0 And Matrix01(IntOption53, 0) < IntOption40 + 1 Then '//up
					_errorMessage = ReportSettings.Messages(450) & StringTable2.GetText(50052) & Chr(64 + IntOption53) & StringTable2.GetText(1174542) & Matrix01(IntOption53, 0) & StringTable2.GetText(1174561) & Matrix01(IntOption53, 0) - 1 & StringTable2.GetText(172067)
					Exit Sub
				End If
				' TextOption12 is the label with its column level lowered by one character code.
				' If that character equals the 5584 text, the column part is dropped and the
				' 1174652 text is appended after the row part.
				TextOption12 = TextOption16 & TextOption14 & TextOption15 & Chr(Asc(TextOption13) - 1)
				If Mid(TextOption12, 4, 1) = StringTable2.GetText(5584) Then TextOption12 = Mid(TextOption12, 1, 2) & StringTable2.GetText(1174652)
				' TextOption11 lowers the row level the same way. When that character hits the
				' 5584 text, the row part is dropped and the column part moves to the front.
				TextOption11 = TextOption16 & Chr(Asc(TextOption14) - 1) & TextOption15 & TextOption13
				If Mid(TextOption11, 2, 1) = StringTable2.GetText(5584) Then TextOption11 = Mid(TextOption11, 3, 2) & StringTable2.GetText(1174652)

				' IntOption41 and IntOption40 are reused here as found flags for the two
				' neighbours.
				IntOption41 = 0
				IntOption40 = 0
				For IntOption42 = 1 To IntOption63
					If TextOption12 = Labels(IntOption42) Then
						IntOption41 = 1
						Assignments(IntOption42) = Assignments(IntOption42) + 1
					End If
					If TextOption11 = Labels(IntOption42) Then
						Assignments(IntOption42) = Assignments(IntOption42) + 1
						IntOption40 = 1
					End If
					' The scan stops once both neighbours have matched at least once.
					If IntOption41 + IntOption40 = 2 Then Exit For
				Next
			End If
		Next
		' Matrix01 is shrunk to a single element after the tally, so its row limits are gone for
		' later calls.
		ReDim Matrix01(0, 0)
	End Sub

#End Region
End Class
End Namespace
