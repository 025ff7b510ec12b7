' Writes a three-part report of a solved mixed-integer program to the shared Section2 report
' section. The solution table lists each variable with its objective coefficient and solution
' value and ends with the weighted total. The constraints table lists each active constraint's
' constant beside its evaluated left side. The coefficient matrix table follows. All three read
' the Results array: rows 1 to NumConstraints hold constraints, and ObjectiveRow and SolutionRow
' point at the objective coefficients and the solution values. Run must store Panel before the
' tables are printed, and each table resets LineCount and SumTotal itself.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Public NotInheritable Class MILPcode

	Private VarIndex() As Integer
	Private VarNames() As String
	Private ColLabels() As String
	Private VarColumns() As Integer
	Private YVarNames() As String
	Private YVarColumns() As Integer
	Private DoubleSpacing As Integer
	Private Formats() As String
	Private ErrorMessage As String

	Private Panel As PanelFrm
	''' <summary>
	''' Report section that the solution, constraints and matrix tables all write into, in turn.
	''' </summary>
	Private Section2 As PlotData.HeType  'Heading type
	Private RowIndex() As Integer
	''' <summary>
	''' Rows printed on the current table page; zero makes the next row print the heading block
	''' again first.
	''' </summary>
	Private LineCount As Integer
	''' <summary>
	''' Rows 1 to NumConstraints are constraint records; ObjectiveRow and SolutionRow index the
	''' records whose Values hold the objective coefficients and the solution values.
	''' </summary>
	Private Results() As Context.DataRecord2
	Private ColIndex() As Integer
	''' <summary>
	''' Only 0 and 1 pick a title and total label; any other value prints neither.
	''' </summary>
	Private ObjectiveType As Integer
	Private NumConstraints As Integer
	Private NumVars As Integer
	Private NumIntVars As Integer
	Private NumBinVars As Integer
	Private MaxIterations As Integer
	Private MaxNodes As Integer
	Private NumEquations As Integer
	Private NumInequalities As Integer
	Private LastRow As Integer
	Private NumSolutions As Integer
	Private ReportOption1 As Integer
	Private ReportOption2 As Integer
	Private ReportOption3 As Integer
	Private ReportOption4 As Integer
	Private ReportOption5 As Integer
	Private ReportOption6 As Integer
	Private FieldTable() As PlotData.VariableInfo

	Private RowItems() As Object
	''' <summary>
	''' Running sum of coefficient times solution value, printed as the objective total.
	''' </summary>
	Private SumTotal As Double
	Private RulerIndex() As Integer 'Ruler
	Private RowLabels() As String
	Private ObjectiveRow As Integer
	Private SolutionRow As Integer
	Private NumFixed As Integer
	Private MessageTable() As String
	Private NumMessages As Integer
	''' <summary>
	''' Indexes 2, 3 and 4 are the rulers for the solution, constraints and matrix tables.
	''' </summary>
	Private RulerStops() As PlotData.RulerType
	Private SectionStart() As Integer
	Private SectionEnd() As Integer
	Private PageCount As Integer
	Private ReportCount As Integer
	Private SectionCount As Integer
	Private SectionList() As PlotData.SectionListType
	Private FirstRow As Integer
	Private FirstColumn As Integer
	Private StatusText As String
	Private VarTypes() As Integer
	Private NumValues As Integer
	Private ValueLabels() As String
	Private ValueItems() As ValueModule.ValueType
	Private CellItems() As Object

	Private Sub PrintSolution()
		Dim Vbg As Integer
		Dim user As PanelFrm

		ReportSettings.LayoutSettings.ReportStyle = 5 + NumVars
		LineCount = 0
		SumTotal = 0.0#

		'Set Section title
		Section2.FirstSectionTitle = 1

		ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 2.5, 4.0#, 5.5, 6.0#, 6.5, 7.0#, 0, 1, 1, 1, 1, 0, 0)

		For Vbg = 1 To NumVars
			' True on the first row and after each page break, so every page gets its own note,
			' heading and column titles.
			If LineCount = 0 Then
				user = Panel
				RichTextHelper.AppendNote(user.RichTextBox_Notes, StringTable2.GetText(711806))

				Section2.TitleRuler = RulerStops(2)
				ReportPrinter.PrintReport(Section2)
				ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)

				ReportPrinter.SetPosition(Section2, 1, 1)

				Select Case ObjectiveType
					Case 0
						ReportPrinter.WriteTitle(StringTable2.GetText(1005354), 0, Section2)
						ReportPrinter.Commit(Section2)
						ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(529827), 0, StringTable2.GetText(1005441), 0, StringTable2.GetText(1005464), 0, Section2)
						ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(529827), 0, StringTable2.GetText(1005479), 0, StringTable2.GetText(1005502), 0, Section2)
						ReportPrinter.WriteCell(StringTable2.GetText(403011), 0, StringTable2.GetText(290665), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(81886), 0, Section2)
					Case 1
						ReportPrinter.WriteTitle(StringTable2.GetText(1005517), 0, Section2)
						ReportPrinter.Commit(Section2)
						ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(529827), 0, StringTable2.GetText(1005441), 0, StringTable2.GetText(1005464), 0, Section2)
						ReportPrinter.WriteCell(StringTable2.GetText(530369), 0, StringTable2.GetText(529827), 0, StringTable2.GetText(1005479), 0, StringTable2.GetText(1005502), 0, Section2)
						ReportPrinter.WriteCell(StringTable2.GetText(403011), 0, StringTable2.GetText(290665), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(81901), 0, Section2)
				End Select
				ReportPrinter.SetPosition(Section2, 0, 0)
			End If

			' RowItems is rebuilt each row and uses indexes 1 to 4. RowItems(2) stays Nothing for
			' any type other than 3, 4 or 5.
			LineCount += 1
			ReDim RowItems(5)
			RowItems(1) = VarNames(Vbg)
			Select Case VarTypes(Vbg)
				Case 3
					RowItems(2) = StringTable2.GetText(423331)
				Case 4
					RowItems(2) = StringTable2.GetText(1022727)
				Case 5
					RowItems(2) = StringTable2.GetText(966108)
			End Select

			' Coefficients use Formats(1) and solution values use Formats(2); the total row also
			' uses Formats(2).
			RowItems(3) = FormatHelpers.FormatNumber(Results(ObjectiveRow).Values(Vbg), Formats(1))
			RowItems(4) = FormatHelpers.FormatNumber(Results(SolutionRow).Values(Vbg), Formats(2))

			'-----------------------------------------
			'Compute Sum Total
			'Do not move this code, or the totals will disagree slightly.
			SumTotal = SumTotal + Results(SolutionRow).Values(Vbg) * Results(ObjectiveRow).Values(Vbg)
			ReportPrinter.WriteCell(RowItems(1), 0, RowItems(2), 0, RowItems(3), 0, RowItems(4), 0, Section2)
			' The Vbg < NumVars test keeps a table from ending after the last variable. With
			' MaxCount 20 and 20 variables, no break occurs, so the total row follows on the same
			' page.
			If (LineCount >= ReportSettings.LayoutSettings.MaxCount And Vbg < NumVars) Then
				LineCount = 0
				ReportPrinter.EndTable(Section2)
			End If
		Next Vbg
		ReportPrinter.Commit(Section2)


		Select Case ObjectiveType
			Case 0
				ReportPrinter.WriteCell(StringTable2.GetText(1005604), 0, "", 0, "", 0, FormatHelpers.FormatNumber(SumTotal, Formats(2)), 0, Section2)
			Case 1
				ReportPrinter.WriteCell(StringTable2.GetText(1005663), 0, "", 0, "", 0, FormatHelpers.FormatNumber(SumTotal, Formats(2)), 0, Section2)
		End Select


		ReportPrinter.Commit(Section2)
		' Closing line: a fixed label followed by StatusText.
		ReportPrinter.WriteCell(StringTable2.GetText(810311) & StatusText, 0, Section2)
		ReportPrinter.Commit(Section2)
	End Sub
	Private Sub PrintConstraints()
		Dim Vbg As Integer
		Dim c As Integer
		Dim GetCrossProduct As Double
		Dim user As PanelFrm

		ReportSettings.LayoutSettings.ReportStyle = 3 + NumConstraints
		LineCount = 0
		SumTotal = 0.0#

		'Set Section title
		Section2.FirstSectionTitle = 1

		ReportPrinter.SetTabStops(RulerStops(3), 7, 0.5, 2.5, 4.0#, 5.5, 6.0#, 6.5, 7.0#, 0, 1, 1, 1, 1, 0, 0)

		For Vbg = 1 To NumConstraints
			' Constraints with Status 0 or below are skipped, and skipped rows do not count toward
			' LineCount.
			If Results(Vbg).Status > 0 Then
				If LineCount = 0 Then
					user = Panel
					RichTextHelper.AppendNote(user.RichTextBox_Notes, StringTable2.GetText(711806))
					Section2.TitleRuler = RulerStops(3)
					ReportPrinter.PrintReport(Section2)

					ReportPrinter.ApplyTabsToSelection(RulerStops(3), Section2)

					ReportPrinter.SetPosition(Section2, 1, 1)

					Select Case ObjectiveType
						Case 0
							ReportPrinter.WriteTitle(StringTable2.GetText(1022742), 0, Section2)
						Case 1
							ReportPrinter.WriteTitle(StringTable2.GetText(1022833), 0, Section2)
					End Select

					ReportPrinter.Commit(Section2)
					ReportPrinter.WriteCell(StringTable2.GetText(815035), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1005968), 0, Section2)
					ReportPrinter.WriteCell(StringTable2.GetText(1022924), 0, StringTable2.GetText(1006021), 0, StringTable2.GetText(749789), 0, Section2)

					ReportPrinter.SetPosition(Section2, 0, 0)
				End If
				LineCount = LineCount + 1
				'Write data items.
				ReDim RowItems(5)

				' Left side of the constraint at the solution: the dot product of its coefficients
				' with the solution values. Row (1, 2) with solution (4, 5) gives 14, printed
				' beside the row's Constant.
				GetCrossProduct = 0.0#
				For c = 1 To NumVars
					GetCrossProduct += Results(Vbg).Values(c) * Results(SolutionRow).Values(c)

				Next c

				RowItems(1) = Results(Vbg).Id.ToString & StringTable2.GetText(280137) & Results(Vbg).Name

				RowItems(2) = FormatHelpers.FormatNumber(Results(Vbg).Constant, Formats(1))
				RowItems(3) = FormatHelpers.FormatNumber(GetCrossProduct, Formats(2))

				ReportPrinter.WriteCell(RowItems(1), 0, RowItems(2), 0, RowItems(3), 0, Section2)
				' The break needs LineCount to equal MaxCount exactly while Vbg is below LastRow.
				If (LineCount = ReportSettings.LayoutSettings.MaxCount And Vbg < LastRow) Then
					LineCount = 0
					ReportPrinter.EndTable(Section2)
				End If
			End If

		Next Vbg
		ReportPrinter.Commit(Section2)

	End Sub

	Private Sub PrintCoefficients()
		'Place table in format.
		Dim TblTyp As MatrixPrinter.MatPrintType

		' Resets TblTyp before any of its fields are set below.
		MatrixPrinter.InitPrinter(TblTyp)
		TblTyp.Page = Section2.PageTitle
		Dim i As Integer
		Dim j As Integer

		ReportPrinter.SetTabStops(RulerStops(4), 7, 0.5, 2, 3.0#, 4.0#, 5.0#, 6.0#, 6.75, 0, 1, 1, 1, 1, 1, 1)
		ReportPrinter.AddSection(4, 4, SectionCount, SectionList)


		TblTyp.SectionTitle = StringTable2.GetText(679491)            'Set Section title

		TblTyp.Dbl = DoubleSpacing
		TblTyp.NumHeaders = 1                             'NumHead is # of headings lines for heading.
		TblTyp.BoldHeaders = True                        ' BoldHead (Bold Headings)
		TblTyp.UnderlineHeaders = False                  'do bold and underline above table method.
		TblTyp.CornerText1 = StringTable2.GetText(1022924)         'do not use Mat(1,1) to get first line.
		TblTyp.MaxRows = ReportSettings.LayoutSettings.MaxCount                       'No effect if dynamic option used.
		TblTyp.MaxColumns = 6
		TblTyp.LabelRuler = RulerStops(4)
		TblTyp.DataRuler = RulerStops(4)

		ReportSettings.LayoutSettings.ReportStyle = 4 + NumConstraints

		' One format per column, matching MaxColumns = 6.
		For i = 1 To 6
			TblTyp.ColFormat(i) = Formats(1)  'Set all formats equal to given format.
		Next i

		TblTyp.MatFormat = 1           'Always give format for rc.

		' The extra last column holds each row's Constant, labelled by ColLabels(NumVars + 1).
		TblTyp.NumColumns = NumVars + 1
		TblTyp.NumRows = NumConstraints

		ReDim RowLabels(NumConstraints)
		ReDim ColLabels(NumVars + 1)

		Dim RowNum As Integer

		RowNum = 0

		' First pass counts the constraints with Status 1, 2 or 3 and labels them, so mat can be
		' sized. Statuses above 3 still appear in the constraints table but not in this matrix.
		For j = 1 To NumConstraints

			Select Case Results(j).Status
				Case 1, 2, 3
					RowNum += 1
					RowLabels(RowNum) = Results(j).Id & StringTable2.GetText(280137) & Results(j).Name
			End Select
		Next j
		TblTyp.NumRows = RowNum

		ColLabels(NumVars + 1) = StringTable2.GetText(1006021)  'Setup Constant label.

		For i = 1 To NumVars
			ColLabels(i) = VarNames(i)
		Next i

		' Row 0 and column 0 stay zero; data starts at index 1 to match the 1-based labels.
		Dim mat(0 To RowNum, 0 To NumVars + 1) As Double
		' The second pass must use the same status filter as the first, or rows and labels fall
		' out of step. Example: statuses (1, 0, 3) give two rows, and constraint 3 lands in row 2
		' beside RowLabels(2).
		RowNum = 0
		For j = 1 To NumConstraints

			Select Case Results(j).Status
				Case 1, 2, 3
					RowNum += 1
					mat(RowNum, NumVars + 1) = Results(j).Constant
					For i = 1 To NumVars
						mat(RowNum, i) = Results(j).Values(i)
					Next i

			End Select
		Next j

		Call MatrixPrinter.PrintMatrixTable(0, TblTyp, mat, RowLabels, ColLabels, VarNames, Section2)

		ReportPrinter.Commit(Section2)
		ReportPrinter.Commit(Section2)

		' Zeroes the matrix once it has been printed.
		System.Array.Clear(mat, 0, mat.Length)

	End Sub

	''' <summary>
	''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
	''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
	''' their order (reading and set-up first).
	''' </summary>
	Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
		' The records are kept in FieldTable; the print steps below do not read them.
		FieldTable = Records
		' Must be set before PrintSolution and PrintConstraints, which write notes to Panel's
		' RichTextBox_Notes.
		Panel = Frm
		' This call order sets the report order: solution, then constraints, then coefficient
		' matrix.
		PrintSolution()
		PrintConstraints()
		PrintCoefficients()
	End Sub
End Class
End Namespace
