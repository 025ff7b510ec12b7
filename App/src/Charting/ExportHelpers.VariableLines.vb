Namespace Charting
Partial Module ExportHelpers
	''' <summary>
	''' Classifies one data value as Text2, Date2 or Ascending2.
	''' </summary>
	Function GetFieldType(ByVal data As Object) As ValueModule.DataKind
		'
		' ##############################################################
		'  Determines the VariableType of a Data Element
		' ##############################################################
		'
		'   VARIABLE 									DESCRIPTION
		'	data		 				Any string of data
		'
		Dim dataText As String
		Dim dataValue As Object
		'
		If IsNumeric(data) Then
			' Check to see if number is continuous ...
			' ... else set it as an ordinal variable
			dataValue = data
			' A number is compared with the numeric values of the DataKind members themselves. A
			' number equal to Text2 yields Text2, one equal to Date2 yields Date2, and any other
			' number is Ascending2.
			If dataValue = ValueModule.DataKind.Text2 Then
				Return ValueModule.DataKind.Text2
			ElseIf dataValue = ValueModule.DataKind.Date2 Then
				Return ValueModule.DataKind.Date2
			Else
				Return ValueModule.DataKind.Ascending2
			End If
		Else
			dataText = CStr(data)
		End If
		' Check to see if string is categorical ...
		' ... else set it as ordinal string


		Select Case UCase(dataText)

			' The text is upper-cased before matching, so these entries match any input case only
			' if they are stored upper case.
			Case Is = ResourceStrings.GetString(171788), ResourceStrings.GetString(513717), ResourceStrings.GetString(2624), ResourceStrings.GetString(1232916), ResourceStrings.GetString(513717)
				Return ValueModule.DataKind.Text2

			Case ResourceStrings.GetString(2547), ResourceStrings.GetString(1232927), ResourceStrings.GetString(1232932), ResourceStrings.GetString(1232941), ResourceStrings.GetString(1232958), ResourceStrings.GetString(1232977), ResourceStrings.GetString(1233000), ResourceStrings.GetString(1233021), ResourceStrings.GetString(1233042), ResourceStrings.GetString(1233051), ResourceStrings.GetString(1233074), ResourceStrings.GetString(1233093), ResourceStrings.GetString(1233114)
				Return ValueModule.DataKind.Date2

			Case Else
				Return ValueModule.DataKind.Ascending2
		End Select

	End Function


	''' <summary>
	''' Builds one value per variable for the chosen field, then hands off to SortAndSplitRows for
	''' prefixing and ordering.
	''' </summary>
	Friend Sub AppendVariableLines(ByRef names() As String, ByRef lines() As String, ByVal useLabels As Boolean, ByVal field As ImportSettings.VariableField)
		'
		' ##############################################################
		'
		'  This subroutine changes the filter conditions to the form
		'
		'		(varlabel="")
		'
		'	sorts the conditions alphabetically (varlabel first and then variables)
		'	and then returns the list of filter conditions in the array lines()
		'
		'   VARIABLE 									DESCRIPTION
		'	names() 			string array that contains the variable names or labels
		'	lines() 			string array that contains the comparison information 
		'	useLabels	 		true if comparing using labels, false if using varname
		'	field				The variable field whose values are listed
		'
		'
		' ##############################################################
		'
		Dim prefix As String
		Dim Conds(Tolerances.MaxColumns) As String
		Dim index As Integer
		Dim value As String
		'
		prefix = If(useLabels, "label", "")
		'
		Select Case field
			' These fields fill no values, so every variable is listed with an empty value.
			Case ImportSettings.VariableField.Column2, ImportSettings.VariableField.Hidden
			Case ImportSettings.VariableField.ColumnSpan
				'
				For index = 1 To Tolerances.MaxColumns
					' ColumnSpan entries show the data kind name. SortAndSplitRows always puts
					' them in the second group.
					Conds(index) = DataKindName(GetFieldValue(field, index))
				Next index

			Case Else
				For index = 1 To Tolerances.MaxColumns
					'
					value = CStr(GetFieldValue(field, index))
					'
					If (value <> "") Then
						' Values are cut to 30 characters before wrapping. Empty values stay
						' Nothing.
						Conds(index) = ResourceStrings.GetString(1032267) & AppHelpers.Truncate(value, 30) & ResourceStrings.GetString(177008)
					End If
				Next index

		End Select
		'
		' ##############################################################
		'  Now sort the variables ...
		' ##############################################################
		'
		SortAndSplitRows(names, lines, Conds, prefix, field)
	End Sub


	''' <summary>
	''' Joins each variable's active filter conditions into one entry, then lists them through
	''' SortAndSplitRows with the "label" prefix.
	''' </summary>
	Friend Sub AppendFilterLines(ByRef names() As String, ByRef lines() As String, ByRef filterInfo As ImportSettings.FilterType)
		'
		' ##############################################################
		'
		'  This subroutine returns a list of the conditions in the form e = value
		'  in the array lines().  It then returns the sorted list of conditions
		'  in the array lines() and the list of variables in names()
		'
		'   VARIABLE 									DESCRIPTION
		'	names() 			string array that contains the variable names or labels
		'	lines() 			string array that contains the comparison information 
		'	filterInfo			filter information
		'
		'
		' ##############################################################
		'
		Dim conditionText(Tolerances.MaxColumns) As String
		Dim condition As String
		Dim column, conditionIndex, index As Integer
		'
		For conditionIndex = 1 To filterInfo.NumConditions
			With filterInfo.Conditions(conditionIndex)
				' Conditions of type None2 add nothing.
				If .ConditionType <> ImportSettings.ConditionKind.None2 Then
					' Conditions on the same variable build up in one entry, each preceded by the
					' separator.
					column = FindVariableIndex(.VarName)
					'
					condition = ConditionChecker.BuildFilterCondition(filterInfo.Conditions(conditionIndex), ImportSettings.ConditionFormat.Raw)
					If (condition <> "") Then
						conditionText(column) = conditionText(column) & ValueModule.Separator & condition
					End If
				End If
			End With
		Next conditionIndex
		'
		For index = 1 To Tolerances.MaxColumns
			If (conditionText(index) <> "") Then
				' This strips only the first character. It removes the whole leading separator
				' only while ValueModule.Separator is one character long.
				conditionText(index) = conditionText(index).Remove(0, 1)
				conditionText(index) = ResourceStrings.GetString(1032267) & AppHelpers.Truncate(conditionText(index), 30) & ResourceStrings.GetString(177008)
			End If
		Next index
		'
		' ##############################################################
		'  Now sort the variables ...
		' ##############################################################
		'
		SortAndSplitRows(names, lines, conditionText, "label", ImportSettings.VariableField.Filter2)
	End Sub


	''' <summary>
	''' Fills names with prefixed labels plus values, and lines with the sorted first group followed
	''' by the sorted second group, from index 1.
	''' </summary>
	Private Sub SortAndSplitRows(ByRef names() As String, ByRef lines() As String, ByVal values() As String, ByVal prefix As String, ByVal field As ImportSettings.VariableField)
		' ##############################################################
		'
		'  This subroutine sorts the categorical filter list into alphabetical
		'  order.  It returns a list of the following form ...
		'
		'				( language="Eng")
		'
		'	It also makes sure that any variables with multiple selected values using OR are
		'	listed at the top of the list.
		'
		'	names() is filled with the variable names, each preceded by prefix.
		'
		'	values() is an array that contains the filter values that are to be appended to
		'	variables in names ... as listed in values().
		'
		'	In the output the varaibles listed first will be those with multiple values
		'	selected using OR (within the variable), then variables with single values for all.
		'	Within each section, it ordered alphabeticly based on the name in names().
		'
		' ##############################################################
		'
		Dim hasOr As Boolean
		Dim withValues(), withoutValues() As String
		Dim column, row, extraColumn, firstIndex, secondIndex As Integer
		Dim columnCount, withCount, withoutCount As Integer
		'
		columnCount = AppContext.ActiveForm.ActiveForm().DataSheet().NonEmptyColumnCount
		withCount = 0
		withoutCount = 0
		Dim NonEmptyRowCount As Integer
		NonEmptyRowCount = AppContext.ActiveForm.ActiveForm().DataSheet().NonEmptyRowCount
		Dim ToRow As Integer
		' Only the first 50 rows, or fewer on a shorter sheet, are scanned for cell values.
		ToRow = MathHelper.Min(NonEmptyRowCount, 50)
		ReDim withValues(Tolerances.MaxColumns), withoutValues(Tolerances.MaxColumns)
		' ##############################################################
		'  Fix up variable List by adding in the filter value that was
		'  selected for each variable and sort so that the variables
		'  that have multiple items selected (separated by OR)
		'  get put first.
		' ##############################################################
		'
		names = CType(ReportSettings.ColumnLabels.Clone, String())
		For column = 1 To columnCount
			hasOr = False
			For row = 1 To ToRow
				If GetCellValue(AppContext.ActiveForm.ActiveForm().DataSheet(), row, column) IsNot Nothing Then
					hasOr = True
					Exit For
				End If
			Next row
			If Not hasOr Then
				' The row number from CInt is used as a Boolean, so any nonzero last filled row
				' marks the column as multi-valued.
				If CInt(FindLastFilledRow(column, NonEmptyRowCount)) Then
					hasOr = True
				End If
			End If
			names(column) = prefix & names(column)
			If Not hasOr Then
				names(column) &= " Is " & values(column)
				' A variable goes in the first group only when it has a value and the field is not
				' ColumnSpan. Nothing compares equal to "", so unset entries count as empty.
				If (values(column) <> "") And (field <> ImportSettings.VariableField.ColumnSpan) Then
					withCount += 1
					withValues(withCount) = names(column)
				Else
					withoutCount += 1
					withoutValues(withoutCount) = names(column)
				End If
			Else
				' Multi-valued columns get their value appended without " Is ". They always go to
				' the first group, even with an empty value or for ColumnSpan.
				names(column) &= values(column)
				' Variables with a OR listed.
				withCount += 1
				withValues(withCount) = names(column)
			End If
		Next column
		' Columns past the used ones skip the multi-valued test and always take the " Is " form.
		For extraColumn = columnCount + 1 To Tolerances.MaxColumns
			names(extraColumn) = prefix & names(extraColumn) & " Is " & values(extraColumn)
			If (values(extraColumn) <> "") And (field <> ImportSettings.VariableField.ColumnSpan) Then
				withCount += 1
				withValues(withCount) = names(extraColumn)
			Else
				withoutCount += 1
				withoutValues(withoutCount) = names(extraColumn)
			End If
		Next extraColumn
		'
		ReDim Preserve withValues(withCount), withoutValues(withoutCount)
		' ##############################################################
		'  Sort the two parts of the list that are arrays so that they
		'  are both sorted.
		' ##############################################################
		Array.Sort(withValues)
		' Element 0 is never filled and stays Nothing. The default comparer orders Nothing before
		' any string, so after sorting it stays at index 0 and the names remain at 1 to count.
		' String order follows the current culture.
		Array.Sort(withoutValues)
		' ##############################################################
		'  Create the combined array of sorted arrays.
		' ##############################################################
		ReDim lines(Tolerances.MaxColumns)
		For firstIndex = 1 To withCount
			lines(firstIndex) = withValues(firstIndex)
		Next firstIndex
		For secondIndex = 1 To withoutCount
			' The second group follows the first. With withCount 3, it starts at lines(4).
			lines(withCount + secondIndex) = withoutValues(secondIndex)
		Next secondIndex
	End Sub


	''' <summary>
	''' k stays 0 when the name is unchanged, is 1 when it was altered, and is 2 when a duplicate
	''' forces another pass.
	''' </summary>
	Public Sub MakeUniqueName(ByRef name As String, ByVal varNumber As Integer, ByVal skipDuplicateCheck As Boolean, ByVal nameCount As Integer, ByRef upperNames() As String, ByVal updateGrid As Boolean)
		'
		' ##############################################################
		'
		'  This subroutine is used to check for illegal characters
		'  before being entered into the variable name ... it checks
		'  the first character of the variable name and then
		'  each of the remaining characters ...
		'
		'  It also checks to see if the data item is a duplicate.
		'   If so, the item is set to itself & "_2"
		' 
		'  On output, if the string was altered from what was in the
		'  grid, it sets the flow variable to 1 ...
		'
		'  Finally, the procedure enters the variable name into the grid
		'   if the variable name was altered.
		'
		'   VARIABLE 									DESCRIPTION
		'	name		 				DESC/VAR name changed or checked in this subroutine
		'	varNumber					Variable number matching with name
		'	skipDuplicateCheck			True if the name is not checked against the other names
		'	nameCount					Number of names in upperNames() to check against
		'	upperNames()				Upper case names of the other variables
		'	updateGrid					True if an altered name is written into the grid
		'
		' ##############################################################
		'
		Const aDupChars As String = " "
		Dim nameLength As Integer
		Dim k As Short = 0
		Dim position As Integer
		Dim upperName As String
		Dim q As Integer
		Dim savedFlag As Boolean
		Dim prefixed As Boolean
		'
		Do
			nameLength = Len(name)
			If (nameLength > 0) Then
				' The prefix stands for a valid first character: a prefixed name is not prefixed again
				' (else a prefix that does not start with a letter would be added without end).
				If prefixed OrElse SpreadHelpers.IsIdentifierChar(Left(name, 1), 1) Then
					For position = 2 To nameLength
						If SpreadHelpers.IsIdentifierChar(Mid(name, position, 1), 0) = 0 Then
							' Each invalid character after the first becomes a space, so the
							' length is unchanged.
							Mid(name, position, 1) = aDupChars
							k = 1
						End If
					Next position
				Else
					' The prefixed name goes back through the loop so its other characters are
					' checked. The duplicate check waits for that next pass.
					name = ResourceStrings.GetString(413408) & name
					k = 1
					prefixed = True
					Continue Do
				End If
			Else
				' An empty name becomes "#" and the variable number. For varNumber 7 that gives
				' "#7".
				name = "#" & Trim(CStr(varNumber))
				k = 1
			End If
			If Not skipDuplicateCheck Then
				upperName = UCase(name)
				'
				For q = 1 To nameCount
					' upperNames must already be upper case. The variable's own entry, at q =
					' varNumber, is skipped.
					If (upperName = upperNames(q)) And (q <> varNumber) Then
						' Each further clash appends another suffix and rechecks. If "AGE" and
						' "AGE_2" both exist, "age" becomes "age_2_2".
						name &= "_2"
						k = 2
						Exit For
					End If
				Next q
			End If
			If (k <> 2) Then
				Exit Do
			End If
			' After a suffix is added, the name counts as altered for the grid write below.
			k = 1
		Loop
		' ##############################################################
		'  If the name was altered and updateGrid is set,
		'  this subroutine inserts the new variable name into the grid
		' ##############################################################
		'
		If CBool(k And updateGrid) Then
			' Store current state of the flag - False when the form is loaded, but starts as true when the form is initially created (i.e., New is clicked).
			savedFlag = AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag
			' The flag is cleared only around this one write, then restored.
			AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag = False
			ApplyCellChange(name, ImportSettings.VariableField.Column2, varNumber)
			AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag = savedFlag
		End If
	End Sub


	''' <summary>
	''' Writes one field, or a set of fields, of a variable into grid column index.
	''' </summary>
	Sub WriteVariableField(ByVal field As ImportSettings.VariableField, ByVal index As Integer, ByRef info As ImportSettings.VarInfoType)
		'   VARIABLE 									DESCRIPTION
		'	field									Grid column being entered
		'	index									Column in the grid

		Const FLAG As Integer = 1
		' ##############################################################
		'  Copy all the information to the grid
		'  WHERE THERE IS A UNIQUE KEY TRAP, DOING IT FIRST HELPED
		'  KEEP THE SAME VARIABLES IN THE SAME ROW NUMBERS WHEN THE
		'  OUTPUT WAS REREAD.  WHEN SORTING STARTED WORKING, THIS
		'  MODIFICATION NO LONGER WAS NEEDED.
		' ##############################################################

		Try
			' Any exception from a write is discarded. Writes already made stay, and the rest of
			' that case is skipped. A field with no case writes nothing.
			Select Case field
				Case ImportSettings.VariableField.All
					ApplyCellChange(info.Name, ImportSettings.VariableField.Column2, index)
					ApplyCellChange(info.Label, ImportSettings.VariableField.ColumnHeader2, index)
					ApplyCellChange(info.DataType, ImportSettings.VariableField.ColumnSpan, index)
					ApplyCellChange(info.Format, ImportSettings.VariableField.Format2, index)
					ApplyCellChange(info.ValueLabel, ImportSettings.VariableField.Row2, index)
					ApplyCellChange(info.ValueOrder, ImportSettings.VariableField.Footer, index)
					ApplyCellChange(info.Transform, ImportSettings.VariableField.Header2, index)
					ApplyCellChange(info.Note, ImportSettings.VariableField.Label3, index)
				' This is the same as All but leaves the name unchanged.
				Case ImportSettings.VariableField.LabelSet
					ApplyCellChange(info.Label, ImportSettings.VariableField.ColumnHeader2, index)
					ApplyCellChange(info.DataType, ImportSettings.VariableField.ColumnSpan, index)
					ApplyCellChange(info.Format, ImportSettings.VariableField.Format2, index)
					ApplyCellChange(info.ValueLabel, ImportSettings.VariableField.Row2, index)
					ApplyCellChange(info.ValueOrder, ImportSettings.VariableField.Footer, index)
					ApplyCellChange(info.Transform, ImportSettings.VariableField.Header2, index)
					ApplyCellChange(info.Note, ImportSettings.VariableField.Label3, index)
				Case ImportSettings.VariableField.Column2
					ApplyCellChange(info.Name, ImportSettings.VariableField.Column2, index)
				Case ImportSettings.VariableField.ColumnHeader2
					ApplyCellChange(info.Label, ImportSettings.VariableField.ColumnHeader2, index)
				Case ImportSettings.VariableField.ColumnSpan
					ApplyCellChange(info.DataType, ImportSettings.VariableField.ColumnSpan, index)
				Case ImportSettings.VariableField.Format2
					ApplyCellChange(info.Format, ImportSettings.VariableField.Format2, index)
				Case ImportSettings.VariableField.Row2
					ApplyCellChange(info.ValueLabel, ImportSettings.VariableField.Row2, index)
				Case ImportSettings.VariableField.Footer
					ApplyCellChange(info.ValueOrder, ImportSettings.VariableField.Footer, index)
				Case ImportSettings.VariableField.Header2
					ApplyCellChange(info.Transform, ImportSettings.VariableField.Header2, index)
				Case ImportSettings.VariableField.Label3
					ApplyCellChange(info.Note, ImportSettings.VariableField.Label3, index)
				Case ImportSettings.VariableField.Filter2
					ApplyCellChange(info.Filter, ImportSettings.VariableField.Filter2, index)
				Case ImportSettings.VariableField.AdvancedFilter
					' The advanced filter is always written at position FLAG, whatever index is
					' passed.
					ApplyCellChange(info.AdvancedFilter, ImportSettings.VariableField.AdvancedFilter, FLAG)
			End Select
		Catch ex As Exception
		End Try
	End Sub

End Module
End Namespace
