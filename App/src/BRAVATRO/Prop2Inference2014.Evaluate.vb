' Walks ten fixed groups of numbered condition values held on _options. For each group it writes
' one result for every nonzero condition, then prints the group as a section. Each group runs the
' same steps: clear _options.Pending, load the group's values into _offsets, set _options.StartRow
' to baseRow plus DimLen of that array, call Charting.ReportWriter3.FillResult with each nonzero
' condition's number in listed order, and call Charting.ReportPrinter.PrintSection only when
' Pending equals 1. Every call shares _options, _bootOptions and _heReport, so FillResult sees the
' StartRow and Pending set for the current group.
Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

	''' <summary>
	''' Takes no arguments and returns nothing; all of its work is done through the fields it passes
	''' on. Groups run in the order written, not in numeric order, so PrintSection calls come in
	''' that order too. For example, the 147 to 152 group is printed before the 115 to 120 group and
	''' the 37 to 42 group. Condition numbers such as 43 to 54 and 61 to 114 are not checked
	''' anywhere in this method.
	''' </summary>
	Private Sub Evaluate()
		' Every group starts from this same base, so StartRow does not build up from one group to
		' the next. If DimLen returns 3 for a group, its StartRow is 8 + 3 = 11, whatever
		' earlier groups got.
		Dim baseRow As Integer = 8
		Dim msgId As Integer

		' Pending is cleared before each group's FillResult calls. Without this, a 1 left by an
		' earlier group would print this group as a section even when none of its conditions is
		' nonzero.
		_options.Pending = 0
		' The array lists the group's conditions in the same order as the If checks below,
		' starting with 7 and 6 and then 1 through 5. Condition8 is converted with CInt so it fits
		' the Integer array, while its If check below compares its own value with 0.
		_offsets = New Integer() {_options.Condition7, _options.Condition6, _options.Condition1, _options.Condition2, _options.Condition3, _options.Condition4, _options.Condition5, CInt(_options.Condition8), _options.Condition9, _options.Condition10}
		' StartRow is set before any FillResult call, and FillResult receives the same _options
		' object. Every result in the group is therefore written with this group's StartRow, not
		' the previous group's.
		_options.StartRow = baseRow + DimLen(_offsets)
		' msgId is set to the number in the condition's name and passed to FillResult. A zero
		' condition is skipped entirely, and a group whose conditions are all zero makes no
		' FillResult call.
		If _options.Condition7 <> 0 Then
			msgId = 7
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition6 <> 0 Then
			msgId = 6
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition1 <> 0 Then
			msgId = 1
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition2 <> 0 Then
			msgId = 2
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition3 <> 0 Then
			msgId = 3
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition4 <> 0 Then
			msgId = 4
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition5 <> 0 Then
			msgId = 5
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		' Condition8 is tested in its own type here, not through the CInt value stored in
		' _offsets.
		If _options.Condition8 <> 0 Then
			msgId = 8
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition9 <> 0 Then
			msgId = 9
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition10 <> 0 Then
			msgId = 10
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		' Printing depends on Pending being exactly 1. This method only ever assigns 0, so the 1
		' can only come from code run during the FillResult calls, which are handed _options. Any
		' other value, such as 2, leaves the section unprinted. PrintSection runs at most once per
		' group, after all of that group's results.
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		' The reset repeats for each group, so the print decision for the 11 to 22 group depends
		' only on its own FillResult calls.
		_options.Pending = 0
		' _offsets is overwritten for each group. After Evaluate ends it holds only the last
		' group's array, Condition55 through Condition60.
		_offsets = New Integer() {_options.Condition11, _options.Condition12, _options.Condition13, _options.Condition14, _options.Condition15, _options.Condition16, _options.Condition17, _options.Condition18, _options.Condition19, _options.Condition20, _options.Condition21, _options.Condition22}
		_options.StartRow = baseRow + DimLen(_offsets)
		' If only Condition13 and Condition20 are nonzero in this group, FillResult runs twice,
		' with 13 and then 20. Both calls see the same StartRow, and the section prints once
		' afterward if Pending ends at 1.
		If _options.Condition11 <> 0 Then
			msgId = 11
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition12 <> 0 Then
			msgId = 12
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition13 <> 0 Then
			msgId = 13
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition14 <> 0 Then
			msgId = 14
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition15 <> 0 Then
			msgId = 15
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition16 <> 0 Then
			msgId = 16
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition17 <> 0 Then
			msgId = 17
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition18 <> 0 Then
			msgId = 18
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition19 <> 0 Then
			msgId = 19
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition20 <> 0 Then
			msgId = 20
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition21 <> 0 Then
			msgId = 21
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition22 <> 0 Then
			msgId = 22
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		' As in the first group, the print check follows every FillResult call for conditions 11
		' to 22.
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		' This group and the next hold seven conditions each, so DimLen gets a seven-element
		' array. StartRow is still computed from baseRow alone.
		_offsets = New Integer() {_options.Condition23, _options.Condition24, _options.Condition25, _options.Condition26, _options.Condition27, _options.Condition28, _options.Condition29}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition23 <> 0 Then
			msgId = 23
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition24 <> 0 Then
			msgId = 24
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition25 <> 0 Then
			msgId = 25
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition26 <> 0 Then
			msgId = 26
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition27 <> 0 Then
			msgId = 27
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition28 <> 0 Then
			msgId = 28
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition29 <> 0 Then
			msgId = 29
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		_offsets = New Integer() {_options.Condition30, _options.Condition31, _options.Condition32, _options.Condition33, _options.Condition34, _options.Condition35, _options.Condition36}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition30 <> 0 Then
			msgId = 30
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition31 <> 0 Then
			msgId = 31
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition32 <> 0 Then
			msgId = 32
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition33 <> 0 Then
			msgId = 33
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition34 <> 0 Then
			msgId = 34
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition35 <> 0 Then
			msgId = 35
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition36 <> 0 Then
			msgId = 36
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		' The groups from here on hold six conditions each, and their numbers jump to 147 to 152
		' and then 163 to 168.
		_offsets = New Integer() {_options.Condition147, _options.Condition148, _options.Condition149, _options.Condition150, _options.Condition151, _options.Condition152}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition147 <> 0 Then
			msgId = 147
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition148 <> 0 Then
			msgId = 148
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition149 <> 0 Then
			msgId = 149
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition150 <> 0 Then
			msgId = 150
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition151 <> 0 Then
			msgId = 151
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition152 <> 0 Then
			msgId = 152
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		_offsets = New Integer() {_options.Condition163, _options.Condition164, _options.Condition165, _options.Condition166, _options.Condition167, _options.Condition168}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition163 <> 0 Then
			msgId = 163
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition164 <> 0 Then
			msgId = 164
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition165 <> 0 Then
			msgId = 165
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition166 <> 0 Then
			msgId = 166
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition167 <> 0 Then
			msgId = 167
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition168 <> 0 Then
			msgId = 168
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		' The 115 to 120 group runs after the 163 to 168 group, so its section is printed later
		' even though its numbers are lower.
		_offsets = New Integer() {_options.Condition115, _options.Condition116, _options.Condition117, _options.Condition118, _options.Condition119, _options.Condition120}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition115 <> 0 Then
			msgId = 115
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition116 <> 0 Then
			msgId = 116
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition117 <> 0 Then
			msgId = 117
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition118 <> 0 Then
			msgId = 118
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition119 <> 0 Then
			msgId = 119
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition120 <> 0 Then
			msgId = 120
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		_offsets = New Integer() {_options.Condition131, _options.Condition132, _options.Condition133, _options.Condition134, _options.Condition135, _options.Condition136}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition131 <> 0 Then
			msgId = 131
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition132 <> 0 Then
			msgId = 132
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition133 <> 0 Then
			msgId = 133
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition134 <> 0 Then
			msgId = 134
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition135 <> 0 Then
			msgId = 135
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition136 <> 0 Then
			msgId = 136
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		' Conditions 37 to 42 come after the three-digit groups, so their results are written
		' after those sections.
		_offsets = New Integer() {_options.Condition37, _options.Condition38, _options.Condition39, _options.Condition40, _options.Condition41, _options.Condition42}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition37 <> 0 Then
			msgId = 37
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition38 <> 0 Then
			msgId = 38
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition39 <> 0 Then
			msgId = 39
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition40 <> 0 Then
			msgId = 40
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition41 <> 0 Then
			msgId = 41
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition42 <> 0 Then
			msgId = 42
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If

		_options.Pending = 0
		' Last group. Its array stays in _offsets, and its StartRow stays on _options, after the
		' method returns.
		_offsets = New Integer() {_options.Condition55, _options.Condition56, _options.Condition57, _options.Condition58, _options.Condition59, _options.Condition60}
		_options.StartRow = baseRow + DimLen(_offsets)
		If _options.Condition55 <> 0 Then
			msgId = 55
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition56 <> 0 Then
			msgId = 56
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition57 <> 0 Then
			msgId = 57
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition58 <> 0 Then
			msgId = 58
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition59 <> 0 Then
			msgId = 59
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		If _options.Condition60 <> 0 Then
			msgId = 60
			Charting.ReportWriter3.FillResult(msgId, _options, _bootOptions, _heReport)
		End If
		' If Pending is not 1 here, Evaluate ends without printing this group. No later step
		' prints it.
		If _options.Pending = 1 Then
			Charting.ReportPrinter.PrintSection(_heReport)
		End If
	End Sub

End Class
End Namespace
