Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
	Inherits Form

	Private Sub OnFormLoad(ByVal d As Object, ByVal e As System.EventArgs)
		' Stays False until every label and heading is filled, so it shows whether loading has
		' finished.
		_initialized = False
		Me.BackColor = ReportSettings.ThemeColors.SystemColor
		Me.Width = 585
		Me.Height = 730
		' Scaling runs after the fixed size is set, so the 585 by 730 size is scaled too.
		DpiScaler.ScaleForm(Me, False)
		btnSaveMethod.Image = DpiScaler.ResizeImage(btnSaveMethod.Image, 1.0, True)

		' Placed after scaling, so the centering uses the final size.
		AppHelpers.PositionForm(AppHelpers.FormPosition.CenterOnGrid, AppContext.ChartFormFactory.ActiveForm(), Me)

		_columnIndex = ExportHelpers.GetActiveIndex()
		ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, _columnIndex, _varInfo)
		' An empty format shows the same text that PopulateOptions puts first in every list.
		If _varInfo.Format.Length = 0 Then
			lblCurFormat.Text = StringTable2.GetText(24269)
		Else
			lblCurFormat.Text = _varInfo.Format
		End If

		SizeDialogBox()

		HeadingUnderline1.LabelText = StringTable2.GetText(171126) & _columnIndex & StringTable2.GetText(49368) & FormatHelpers.BuildNameForDisplay(AppHelpers.ShortenName(_varInfo.Name, 10), False) & StringTable2.GetText(36886)

		HeadingUnderline2.LabelText = StringTable2.GetText(171169) & _columnIndex & StringTable2.GetText(49368) & FormatHelpers.BuildNameForDisplay(AppHelpers.ShortenName(_varInfo.Name, 10), False) & StringTable2.GetText(171222)

		ColorDataSection()

		_initialized = True
	End Sub

	Private Sub OnOptionChanged(ByVal d As Object, ByVal e As System.EventArgs)
		' CheckedChanged fires for the button losing its check as well as the one gaining it.
		' Acting only on the checked one keeps the list from being rebuilt twice.
		If CType(d, RadioButton).Checked Then
			If radNumeric.Checked Then
				' Clear drops the selection, so the saved index is applied only after refilling.
				' It must fit the new list: 0 to 6 numeric, 0 text, 0 to 4 date/time.
				PopulateOptions(0)
				lstDataTypeFormat.SelectedIndex = _savedIndices(0)
				_dateFormatOptions = ValueModule.DataKind.Ascending2
			ElseIf radTxtDates.Checked Then
				PopulateOptions(1)
				lstDataTypeFormat.SelectedIndex = _savedIndices(1)
				_dateFormatOptions = ValueModule.DataKind.Text2
			ElseIf radDateTime.Checked Then
				PopulateOptions(2)
				lstDataTypeFormat.SelectedIndex = _savedIndices(2)
				_dateFormatOptions = ValueModule.DataKind.Date2
			End If
		End If
	End Sub

	Private Sub UpdateControlLayout(ByVal d As Object, ByVal e As System.EventArgs)
		'Everything gets hidden and will be re-shown
		radnumerictrim.Visible = False
		radnumericround.Visible = False
		lblnumprecision.Visible = False
		radNumDenom.Visible = False
		radNumTrans.Visible = False
		lblDelimDInfo.Visible = False
		cmbDateList.Visible = False
		pnlDateWords.Visible = False
		pnlDateList.Visible = False
		lblDateTImeInfo.Visible = False

		If radNumeric.Checked Then
			' Stored before the layout changes, so switching kinds and back restores this choice.
			_savedIndices(0) = lstDataTypeFormat.SelectedIndex
			Select Case lstDataTypeFormat.SelectedIndex
				Case 0
					lblDateTImeInfo.Location = radnumerictrim.Location
					lblDateTImeInfo.Text = StringTable2.GetText(169137)
					lblDateTImeInfo.Visible = True
				Case 1
					radnumerictrim.Visible = True
					radnumericround.Visible = True
					lblnumprecision.Visible = True
				Case 2
					' The location is copied again before the offset, so the 4 pixel shift does
					' not build up on each call.
					radNumDenom.Location = radnumericround.Location
					radNumDenom.Top -= 4
					radnumerictrim.Visible = True
					lblnumprecision.Visible = True
					radNumDenom.Visible = True
				Case 3
					radNumTrans.Left = radnumericround.Left
					radnumerictrim.Visible = True
					lblnumprecision.Visible = True
					radNumTrans.Visible = True
				Case 4
					lblDelimDInfo.Left = radnumericround.Left
					radnumerictrim.Visible = True
					lblnumprecision.Visible = True
					lblDelimDInfo.Visible = True
				Case 5
					cmbDateList.Top = lblFormatTitle.Top
					cmbDateList.Left = radnumerictrim.Left
					cmbDateList.Visible = True
				Case 6
					pnlDateWords.Top = lblFormatTitle.Top
					pnlDateWords.Left = radnumerictrim.Left
					FormatHelpers.PopulateFormatList(0, True, lstDateWords)
					pnlDateWords.Visible = True
			End Select
		ElseIf radTxtDates.Checked Then
			_savedIndices(1) = lstDataTypeFormat.SelectedIndex
			lblDateTImeInfo.Location = radnumerictrim.Location
			lblDateTImeInfo.Text = StringTable2.GetText(171287)
			lblDateTImeInfo.Visible = True
		ElseIf radDateTime.Checked Then
			_savedIndices(2) = lstDataTypeFormat.SelectedIndex
			Select Case lstDataTypeFormat.SelectedIndex
				Case 0
					lblDateTImeInfo.Location = radnumerictrim.Location
					lblDateTImeInfo.Text = StringTable2.GetText(171439)
					lblDateTImeInfo.Visible = True
				Case 1
					pnlDateList.Top = lblFormatTitle.Top
					pnlDateList.Left = radnumerictrim.Left
					FormatHelpers.PopulateSampleDates(1, lvwDateList)
					pnlDateList.Visible = True
				Case 2
					pnlDateList.Top = lblFormatTitle.Top
					pnlDateList.Left = radnumerictrim.Left
					FormatHelpers.PopulateSampleDates(2, lvwDateList)
					pnlDateList.Visible = True
				Case 3
					pnlDateList.Top = lblFormatTitle.Top
					pnlDateList.Left = radnumerictrim.Left
					FormatHelpers.PopulateSampleDates(3, lvwDateList)
					pnlDateList.Visible = True
				Case 4
					pnlDateWords.Top = lblFormatTitle.Top
					pnlDateWords.Left = radnumerictrim.Left
					FormatHelpers.PopulateFormatList(1, True, lstDateWords)
					pnlDateWords.Visible = True
			End Select
		End If

		RefreshFormatPreview()
	End Sub

	Private Sub UpdateValueText(ByVal d As Object, ByVal e As System.EventArgs)
		Dim parts() As String
		If radNumeric.Checked Then
			txtTransform.Text = CStr(lstDateWords.SelectedItem)
		ElseIf radTxtDates.Checked Then
		ElseIf radDateTime.Checked Then
			Dim count As Integer
			' The selected entry must split into at least two fields; the second field is the
			' format text.
			count = LineParser.GetColumnCount(CStr(lstDateWords.SelectedItem), StringTable2.GetText(171779), parts)
			txtTransform.Text = parts(1)
		End If
	End Sub

	Private Sub OnSelectionChanged(ByVal d As Object, ByVal e As System.EventArgs)
		If lvwDateList.SelectedIndices IsNot Nothing Then
			' Descriptions are shown only for a single selected row.
			If lvwDateList.SelectedIndices.Count = 1 Then
				Dim firstText, secondText As String
				' List positions 1 to 3 match the sample sets filled by PopulateSampleDates(1..3).
				' Fixed descriptions cover the first rows, and other rows show their own text.
				If lstDataTypeFormat.SelectedIndex = 1 Then
					firstText = StringTable2.GetText(171782)
					secondText = StringTable2.GetText(2547)
					If lvwDateList.SelectedIndices(0) = 0 Then
						lblDesFormat.Text = firstText
					ElseIf lvwDateList.SelectedIndices(0) = 1 Then
						lblDesFormat.Text = secondText
					Else
						lblDesFormat.Text = lvwDateList.SelectedItems(0).Text
					End If
				ElseIf lstDataTypeFormat.SelectedIndex = 2 Then
					firstText = StringTable2.GetText(171785)
					secondText = StringTable2.GetText(171788)
					If lvwDateList.SelectedIndices(0) = 0 Then
						lblDesFormat.Text = firstText
					ElseIf lvwDateList.SelectedIndices(0) = 1 Then
						lblDesFormat.Text = secondText
					Else
						lblDesFormat.Text = lvwDateList.SelectedItems(0).Text
					End If
				ElseIf lstDataTypeFormat.SelectedIndex = 3 Then
					If lvwDateList.SelectedIndices(0) = 0 Then
						lblDesFormat.Text = StringTable2.GetText(171791)
					ElseIf lvwDateList.SelectedIndices(0) = 1 Then
						lblDesFormat.Text = StringTable2.GetText(171794)
					ElseIf lvwDateList.SelectedIndices(0) = 2 Then
						lblDesFormat.Text = StringTable2.GetText(171797)
					ElseIf lvwDateList.SelectedIndices(0) = 3 Then
						lblDesFormat.Text = StringTable2.GetText(171800)
					Else
						lblDesFormat.Text = lvwDateList.SelectedItems(0).Text
					End If
				End If
				RefreshFormatPreview()
			End If
		End If
	End Sub

	Private Sub PopulateOptions(ByVal d As Integer)
		' The order of items here sets the case numbers used in UpdateControlLayout and
		' OnSelectionChanged. Reordering them breaks those matches.
		lstDataTypeFormat.Items.Clear()
		Select Case d
			Case 0 'numeric
				lstDataTypeFormat.Items.Add(StringTable2.GetText(24269))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(132565))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171854))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171871))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171892))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171913))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(63822))
			Case 1
				lstDataTypeFormat.Items.Add(StringTable2.GetText(24269))
			Case 2 'datetime
				lstDataTypeFormat.Items.Add(StringTable2.GetText(24269))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171928))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171937))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(171946))
				lstDataTypeFormat.Items.Add(StringTable2.GetText(63822))
		End Select
	End Sub
End Class
End Namespace
