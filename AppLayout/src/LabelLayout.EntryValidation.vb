' Checks and classifies text typed into panel fields by the field's numeric type code, and colours
' each field's text to show whether it parses. TryParseEntry is the core: it picks a parser by
' type code, treats an empty error message as success, and sets the entry kind (List, Series,
' Spreadsheet, Text, TextList). ValidateEntry wraps it for a plain yes or no. ResolveEntryType
' builds on it to expand an entry into a 1-based string item array. IsInQuickList lets a
' non-numeric entry pass when it matches one of the field's enumerated choices, and ColorizeFields
' walks a panel form from SharedState.PanelForms, sending each field to MarkFieldValidity.
Partial Module LabelLayout
	
	''' <summary>
	''' Returns the entry kind and fills items as a 1-based array whose slot 0 is unused, with
	''' itemCount entries. Type codes without a branch below keep the kind TryParseEntry chose and
	''' return no items.
	''' </summary>
	Friend Function ResolveEntryType(ByVal entryText As String, ByVal field As SharedTypes.PanelObjType, ByRef itemCount As Integer, ByRef items As String(), ByRef errorMsg As String, ByVal panelIndex As Integer) As PASS_15.Enums._ParmEntryType
		Dim parsed As Boolean
		Dim numCount, extraCount As Integer
		Dim entryType As PASS_15.Enums._ParmEntryType
		Dim unbounded As SharedTypes.PanelObjType
		entryType = PASS_15.Enums._ParmEntryType.Unknown
		Dim values(0) As Double
		Dim extraValues(0) As Double
		
		itemCount = 0
		ReDim items(itemCount)
		
		' The first parse uses the field's own range, and its result sets both entryType and the
		' values copied out below.
		parsed = TryParseEntry(entryText, numCount, extraCount, values, extraValues, entryType, field, errorMsg, panelIndex)
		
		
		Select Case field.Type
			Case 83
				Try
					' For type 83 the raw text is split into items directly. A parser exception
					' just leaves the list empty, and the kind is forced to TextList either way.
					ColumnParser.ParseTextList(itemCount, entryText, items)
				Catch ex As Exception
					itemCount = 0
					ReDim items(itemCount)
				End Try
				entryType = PASS_15.Enums._ParmEntryType.TextList
			Case 44, 43
				Select Case entryType
					Case PASS_15.Enums._ParmEntryType.List, PASS_15.Enums._ParmEntryType.Series
						' A failed List or Series is parsed again on a copy whose range spans all
						' of Double. Values rejected only for their range are still expanded,
						' while field keeps its own limits.
						If Not parsed Then
							' TryParseEntry judges success by an empty message, so the first
							' failure's text is cleared before the retry.
							errorMsg = ""
							unbounded = CType(ObjectUnwrapper.CloneObject(field), SharedTypes.PanelObjType)
							unbounded.RangeMin = Double.MinValue
							unbounded.RangeMax = Double.MaxValue
							parsed = TryParseEntry(entryText, numCount, extraCount, values, extraValues, entryType, unbounded, errorMsg, panelIndex)
						End If
						If parsed Then
							itemCount = numCount
							ArrayFiller.Fill(itemCount, values)
							ReDim items(itemCount)
							' With numCount 3, items becomes items(0..3), and items(1) to items(3)
							' take CStr of values(1) to values(3).
							For n As Integer = 1 To itemCount
								items(n) = CStr(values(n))
							Next n
						Else
							itemCount = 0
							ReDim items(itemCount)
						End If
					' A blank or unclassified entry is reported as List with no items.
					Case PASS_15.Enums._ParmEntryType.Unknown
						entryType = PASS_15.Enums._ParmEntryType.List
					' Single, and kinds with no case here such as Spreadsheet or Text, keep their
					' kind and return no items for these types.
					Case PASS_15.Enums._ParmEntryType.[Single]
				End Select
			Case 80, 45
				Select Case entryType
					Case PASS_15.Enums._ParmEntryType.List, PASS_15.Enums._ParmEntryType.Series
						If Not parsed Then
							errorMsg = ""
							unbounded = CType(ObjectUnwrapper.CloneObject(field), SharedTypes.PanelObjType)
							unbounded.RangeMin = Double.MinValue
							unbounded.RangeMax = Double.MaxValue
							parsed = TryParseEntry(entryText, numCount, extraCount, values, extraValues, entryType, unbounded, errorMsg, panelIndex)
						End If
						If parsed Then
							itemCount = numCount
							ArrayFiller.Fill(itemCount, values)
							ReDim items(itemCount)
							For n As Integer = 1 To itemCount
								items(n) = CStr(values(n))
							Next n
						Else
							itemCount = 0
							ReDim items(itemCount)
						End If
					' For types 80 and 45, a quick-list match becomes one item holding the entry
					' text exactly as typed, untrimmed.
					Case PASS_15.Enums._ParmEntryType.Text
						itemCount = 1
						ReDim items(itemCount)
						items(itemCount) = entryText
					Case PASS_15.Enums._ParmEntryType.Unknown
						entryType = PASS_15.Enums._ParmEntryType.List
				End Select
		End Select
		Return entryType
	End Function
	
	
	''' <summary>
	''' Matches the trimmed entry against the field's enumerated values without regard to case.
	''' QuickListVals takes precedence over the GroupNames combo list, and with neither source count
	''' stays 0, so the result is False.
	''' </summary>
	Public Function IsInQuickList(ByVal entryText As String, ByVal field As SharedTypes.PanelObjType) As Boolean
		Dim items(0) As String
		Dim idx, count As Integer
		Dim found As Boolean = False
		
		'REDIM the array for enumerated lists
		If Not (field.QuickListVals Is Nothing) Then
			count = field.QuickListVals.Length
			ReDim items(count)
			For idx = 1 To count
				' items is 1-based, so QuickListVals(0) lands in items(1); two values fill
				' items(1) and items(2).
				items(idx) = CStr(field.QuickListVals(idx - 1))
			Next idx
		ElseIf SharedState.GroupNames IsNot Nothing AndAlso field.ComboList <= UBound(SharedState.GroupNames) Then
			' The combo lists are not in the files (GroupNames stays empty): no list, no match.
			count = ColumnParser.SplitToArray(SharedState.GroupNames(field.ComboList), StringTable.Lookup(33410), items)
		End If
		
		
		
		' For example, the entry " abc " becomes "ABC" and matches a list value "Abc".
		entryText = Trim(UCase(entryText))
		For idx = 1 To count
			If entryText = UCase(items(idx)) Then
				found = True
				Exit For
			End If
		Next idx
		IsInQuickList = found
	End Function
	
	
	''' <summary>
	''' Reports validity only; the counts, values and entry kind produced by TryParseEntry are
	''' discarded.
	''' </summary>
	Public Function ValidateEntry(ByVal entryText As String, ByRef field As SharedTypes.PanelObjType, ByRef errorMsg As String, ByVal panelIndex As Integer) As Boolean
		Dim numCount, extraCount As Integer
		Dim entryType As PASS_15.Enums._ParmEntryType
		Dim values(0) As Double
		Dim extraValues(0) As Double
		
		' Cleared first because TryParseEntry treats an empty errorMsg after parsing as success.
		errorMsg = ""
		ValidateEntry = TryParseEntry(entryText, numCount, extraCount, values, extraValues, entryType, field, errorMsg, panelIndex)
	End Function
	
	
	'---------------------------------------------------------------------
	' Purpose: determine if Source string can be properly converted to
	'          defined variable type (RangeMin and RangeMax considered)
	' Accepts: source string
	'          object location
	' Returns: true or false
	'---------------------------------------------------------------------
	Public Function TryParseEntry(ByVal entryText As String, ByRef numCount As Integer, ByRef extraCount As Integer, ByRef values As Double(), ByRef extraValues As Double(), ByRef entryType As PASS_15.Enums._ParmEntryType, ByRef field As SharedTypes.PanelObjType, ByRef errorMsg As String, ByVal panelIndex As Integer) As Boolean
		Dim isValid As Boolean = False
		Dim upperText As String
		
		upperText = UCase(entryText)
		' entryType stays Unknown, and the result is False, for blank text and for type codes with
		' no branch, such as 46 to 79.
		entryType = PASS_15.Enums._ParmEntryType.Unknown
		If Trim(entryText) <> "" Then
			Select Case field.Type
				Case 83
					' Passes half the range width as text, so RangeMin 0 and RangeMax 10 give "5".
					' An empty errorMsg afterwards marks a valid TextList.
					Call CovarianceSolver.ParseEntry(field.KMtype, field.KMBaseLetter, CStr((field.RangeMax - field.RangeMin) / 2.0#), Trim(entryText), 1, 2, numCount, extraCount, values, extraValues, errorMsg)
					If errorMsg = "" Then
						entryType = PASS_15.Enums._ParmEntryType.TextList
						isValid = True
					End If
					
					
				Case 43, 44, 81, 82
					Try
						Call RangeParser.VerifyAndConvertToValues(Trim(entryText), "", field.RangeMax, field.RangeMin, 1, 2, "", values, numCount, 0, errorMsg, SharedState.PanelForms(panelIndex), False)
						' After a clean parse, the kind comes from marker strings. The spreadsheet
						' marker, searched in the original text, wins over the two series markers,
						' which are searched in the upper-cased text; otherwise the entry is a
						' List.
						If errorMsg = "" Then
							If InStr(entryText, StringTable.Lookup(84756)) > 0 Then
								entryType = PASS_15.Enums._ParmEntryType.Spreadsheet
							ElseIf InStr(upperText, StringTable.Lookup(225136)) > 0 Or InStr(upperText, StringTable.Lookup(225141)) > 0 Then 'Or is data var series (X,Y)
								entryType = PASS_15.Enums._ParmEntryType.Series
							Else
								entryType = PASS_15.Enums._ParmEntryType.List
							End If
							isValid = True
						Else
							' After a failed numeric parse, a spreadsheet reference or a
							' quick-list choice is still accepted. Anything else is still labelled
							' Series or List, which lets ResolveEntryType retry it without range
							' limits, but it stays invalid.
							If InStr(entryText, StringTable.Lookup(84756)) > 0 Then 'Spreadsheet
								entryType = PASS_15.Enums._ParmEntryType.Spreadsheet
								isValid = True
							ElseIf IsInQuickList(entryText, field) Then
								entryType = PASS_15.Enums._ParmEntryType.Text
								isValid = True
							ElseIf InStr(upperText, StringTable.Lookup(225136)) > 0 Or InStr(upperText, StringTable.Lookup(225141)) > 0 Then 'Or is data var series (X,Y)
								entryType = PASS_15.Enums._ParmEntryType.Series
							Else
								entryType = PASS_15.Enums._ParmEntryType.List
							End If
						End If
					Catch ex As Exception
						' A thrown parse is reported as an invalid Spreadsheet entry with a fixed
						' message.
						errorMsg = StringTable.Lookup(320138)
						entryType = PASS_15.Enums._ParmEntryType.Spreadsheet
						isValid = False
					End Try
				Case 45, 80
					Try
						' Here numCount is the parser's return value. An exception becomes an
						' error message, so the entry falls through to the quick-list check.
						numCount = ParameterParser.VerifyAndConvertToValues(Trim(entryText), field.RangeMax, field.RangeMin, values, 1, 2, errorMsg, "", False)
					Catch ex As Exception
						errorMsg = StringTable.Lookup(320163)
					End Try
					If errorMsg = "" Then
						isValid = True
					Else
						If IsInQuickList(entryText, field) Then
							entryType = PASS_15.Enums._ParmEntryType.Text
							isValid = True
						End If
					End If
					' Unless it matched as Text, the kind becomes Series or List whether or not
					' the parse succeeded, so a range failure still reaches ResolveEntryType's
					' unbounded retry.
					If entryType <> PASS_15.Enums._ParmEntryType.Text Then
						If InStr(upperText, StringTable.Lookup(225136)) > 0 Or InStr(upperText, StringTable.Lookup(225141)) > 0 Then 'Or is data var series (X,Y)
							entryType = PASS_15.Enums._ParmEntryType.Series
						Else
							entryType = PASS_15.Enums._ParmEntryType.List
						End If
					End If
				Case 46 To 79
			End Select
		Else
			isValid = False
		End If
		TryParseEntry = isValid
	End Function
	
	
	''' <summary>
	''' The Off pass checks textbox types 43, 44, 45, 80 and 83 and combobox types 81 and 82. The On
	''' pass rechecks only 43/44 textboxes and 81/82 comboboxes. Fields are indexed 1 to NumFields.
	''' </summary>
	Public Sub ColorizeFields(ByVal target As PanelTarget, ByVal panelIndex As Integer)
		Dim vIdx, hIdx As Integer
		Dim form As BRAVATRO.PanelFrm
		form = SharedState.PanelForms(panelIndex)
		Select Case target
			Case PanelTarget.Off
				
				With form
					For vIdx = 1 To .NumFields
						Select Case .Field(vIdx).Type
							Case 43, 44, 45, 80, 83
								Call MarkFieldValidity(.Textbox1(vIdx), .Field(vIdx), .ProcIdNum)
								
							Case 81, 82
								Call MarkFieldValidity(.Combobox1(vIdx), .Field(vIdx), .ProcIdNum)
								
						End Select
					Next vIdx
				End With
			Case PanelTarget.[On]
				
				With form
					For hIdx = 1 To .NumFields
						Select Case .Field(hIdx).Type
							Case 44, 43
								Call MarkFieldValidity(.Textbox1(hIdx), .Field(hIdx), .ProcIdNum)
							Case 82, 81
								Call MarkFieldValidity(.Combobox1(hIdx), .Field(hIdx), .ProcIdNum)
						End Select
					Next hIdx
				End With
		End Select
		form = Nothing
		
	End Sub
	
	
	'Worksheet object methods for verification and conversion
	Public Sub ColorizeInputFields(ByVal dataType As PASS_15.SpreadsheetDataType, ByVal panelIndex As Integer)
		' Only the Input data type triggers the narrower On pass; other types change nothing.
		If dataType = PASS_15.SpreadsheetDataType.Input Then
			Call ColorizeFields(PanelTarget.[On], panelIndex)
		End If
	End Sub
	

	''' <summary>
	''' Entries that ValidateEntry rejects get red text, and valid ones return to the system
	''' window-text colour. Pass errorMsg to receive the parser's message.
	''' </summary>
	Public Sub MarkFieldValidity(ByRef box As System.Windows.Forms.TextBox, ByRef field As SharedTypes.PanelObjType, ByVal procId As Integer, Optional ByRef errorMsg As String = "")
		Dim valid As Boolean
		valid = ValidateEntry(box.Text, field, errorMsg, procId)
		If valid Then
			box.ForeColor = SystemColors.WindowText
		Else
			box.ForeColor = Color.Red
		End If
	End Sub
	
	''' <summary>
	''' Applies the same rule as the TextBox overload to the combobox's current text.
	''' </summary>
	Public Sub MarkFieldValidity(ByRef box As System.Windows.Forms.ComboBox, ByRef field As SharedTypes.PanelObjType, ByVal procId As Integer, Optional ByRef errorMsg As String = "")
		Dim valid As Boolean
		
		valid = ValidateEntry(box.Text, field, errorMsg, procId)
		If valid Then
			box.ForeColor = SystemColors.WindowText
		Else
			box.ForeColor = Color.Red
		End If
	End Sub
	
	
	Public Sub LoadEntryValues(ByVal pageKind As Layouts.PageKinds, ByVal scope As EntryScope, ByRef labels As String(), ByRef state As PanelState)
		' Passes scope through to FillButtonRow unchanged.
		Call FillButtonRow(pageKind, scope, labels, state)
	End Sub
	
	Public Sub LoadEntryValues(ByVal pageKind As Layouts.PageKinds, ByRef labels As String(), ByRef state As PanelState)
		Dim scope As EntryScope
		' scope is never assigned, so FillButtonRow receives the default EntryScope value.
		FillButtonRow(pageKind, scope, labels, state)
	End Sub
End Module
