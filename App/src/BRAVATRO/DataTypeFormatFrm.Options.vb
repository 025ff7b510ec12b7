' Runs a dialog for choosing the data type and display format of the active column. On load it
' reads that column's variable info, shows its current format and checks the radio button for its
' data type. Checking a radio button rebuilds the category list, and choosing a category hides
' every option control, then shows and moves only the ones that category uses and refreshes the
' preview. _savedIndices keeps the last category index for each data type, so switching type and
' back brings that choice back.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
	Inherits Form

	Private Sub OnFormLoad(ByVal d As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' _initialized stays False while the controls are being set below and becomes True only at
		' the end of this handler.
		_initialized = False
		Me.BackColor = ReportSettings.ThemeColors.SystemColor
		' The base size is set before DpiScaler.ScaleForm, so scaling applies to these dimensions.
		Me.Width = 585
		Me.Height = 730
		DpiScaler.ScaleForm(Me, False)
		Btn_Video.Image = DpiScaler.ResizeImage(Btn_Video.Image, 1.0, True)

		' Positioning comes after scaling, so it works from the scaled size.
		AppHelpers.PositionForm(AppHelpers.FormPosition.CenterOnGrid, AppContext.ChartFormFactory.ActiveForm(), Me)

		_columnIndex = ExportHelpers.GetActiveIndex()
		ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, _columnIndex, _varInfo)
		' An empty stored format shows text 24269, which is also the first entry of every category
		' list.
		If _varInfo.Format.Length = 0 Then
			FormatWasLabel.Text = StringTable2.GetText(24269)
		Else
			FormatWasLabel.Text = _varInfo.Format
		End If

		SizeDialogBox()

		HeadingUnderline3.LabelText = StringTable2.GetText(171126) & _columnIndex & StringTable2.GetText(49368) & FormatHelpers.BuildNameForDisplay(AppHelpers.ShortenName(_varInfo.Name, 10), False) & StringTable2.GetText(36886)

		HeadingUnderline2.LabelText = StringTable2.GetText(171169) & _columnIndex & StringTable2.GetText(49368) & FormatHelpers.BuildNameForDisplay(AppHelpers.ShortenName(_varInfo.Name, 10), False) & StringTable2.GetText(171222)

		ColorDataSection()

		' The column's data type picks its option list, then its format sets the controls.
		ReDim _savedIndices(2)
		' Checking a button raises CheckedChanged, so OnOptionChanged fills the category list and
		' selects an index from the newly sized _savedIndices before ApplyFormatToControls runs.
		' Text2 maps to Text, Date2 to Date, and every other kind to General.
		Select Case _varInfo.DataType
			Case ValueModule.DataKind.Text2 : DataTypeRB_Text.Checked = True
			Case ValueModule.DataKind.Date2 : DataTypeRB_Date.Checked = True
			Case Else : DataTypeRB_General.Checked = True
		End Select
		ApplyFormatToControls()

		_initialized = True
	End Sub

	Private Sub OnOptionChanged(ByVal d As Object, ByVal e As System.EventArgs) Handles DataTypeRB_General.CheckedChanged, DataTypeRB_Text.CheckedChanged, DataTypeRB_Date.CheckedChanged
		' CheckedChanged fires for the button being unchecked as well as the one being checked.
		' Acting only for the checked one rebuilds the list once per switch.
		If CType(d, RadioButton).Checked Then
			If DataTypeRB_General.Checked Then
				PopulateOptions(0)
				FormatCategoryListBox.SelectedIndex = _savedIndices(0)
				' Records the kind that matches the chosen type: General gives Ascending2, Text
				' gives Text2 and Date gives Date2.
				_dateFormatOptions = ValueModule.DataKind.Ascending2
			ElseIf DataTypeRB_Text.Checked Then
				PopulateOptions(1)
				FormatCategoryListBox.SelectedIndex = _savedIndices(1)
				_dateFormatOptions = ValueModule.DataKind.Text2
			ElseIf DataTypeRB_Date.Checked Then
				PopulateOptions(2)
				FormatCategoryListBox.SelectedIndex = _savedIndices(2)
				_dateFormatOptions = ValueModule.DataKind.Date2
			End If
		End If
	End Sub

	''' <summary>
	''' Hiding every option control first means controls from the previous category never stay
	''' visible. Each case then shows only its own controls.
	''' </summary>
	Private Sub UpdateControlLayout(ByVal d As Object, ByVal e As System.EventArgs) Handles FormatCategoryListBox.SelectedIndexChanged
		'Everything gets hidden and will be re-shown
		FormatDecPlacesPanel.Visible = False
		FormatThousandsCB.Visible = False
		FormatNegNumPanel.Visible = False
		FormatCurrencySymPanel.Visible = False
		FormatPercentSpaceCB.Visible = False
		FormatScientificCharCB.Visible = False
		FormatSpecialPanel.Visible = False
		FormatCustomPanel.Visible = False
		FormatDatePanel.Visible = False
		GeneralLabel.Visible = False

		If DataTypeRB_General.Checked Then
			' The index is saved per type, so OnOptionChanged can restore it when this type is
			' chosen again.
			_savedIndices(0) = FormatCategoryListBox.SelectedIndex
			Select Case FormatCategoryListBox.SelectedIndex
				Case 0
					GeneralLabel.Location = FormatDecPlacesPanel.Location
					GeneralLabel.Text = StringTable2.GetText(169137)
					GeneralLabel.Visible = True
				Case 1
					FormatDecPlacesPanel.Visible = True
					FormatThousandsCB.Visible = True
					FormatNegNumPanel.Visible = True
				Case 2
					' Currency hides the thousands checkbox and takes its spot, 4 pixels higher.
					' For example, a checkbox at Top 120 puts the panel at Top 116.
					FormatCurrencySymPanel.Location = FormatThousandsCB.Location
					FormatCurrencySymPanel.Top -= 4
					FormatDecPlacesPanel.Visible = True
					FormatNegNumPanel.Visible = True
					FormatCurrencySymPanel.Visible = True
				Case 3
					' Only the horizontal position is copied, so the checkbox keeps its own Top.
					FormatPercentSpaceCB.Left = FormatThousandsCB.Left
					FormatDecPlacesPanel.Visible = True
					FormatNegNumPanel.Visible = True
					FormatPercentSpaceCB.Visible = True
				Case 4
					FormatScientificCharCB.Left = FormatThousandsCB.Left
					FormatDecPlacesPanel.Visible = True
					FormatNegNumPanel.Visible = True
					FormatScientificCharCB.Visible = True
				Case 5
					' The special and custom panels are moved up to the category label and over to
					' the decimal panel's left edge, so they fill the whole option area.
					FormatSpecialPanel.Top = FormatCategoryLabel.Top
					FormatSpecialPanel.Left = FormatDecPlacesPanel.Left
					FormatSpecialPanel.Visible = True
				Case 6
					FormatCustomPanel.Top = FormatCategoryLabel.Top
					FormatCustomPanel.Left = FormatDecPlacesPanel.Left
					' Set 0 is the numeric custom list. The date branch below uses set 1.
					FormatHelpers.PopulateFormatList(0, True, FormatCustomListBox)
					FormatCustomPanel.Visible = True
			End Select
		ElseIf DataTypeRB_Text.Checked Then
			' Text has a single category, so it always shows only the explanatory label.
			_savedIndices(1) = FormatCategoryListBox.SelectedIndex
			GeneralLabel.Location = FormatDecPlacesPanel.Location
			GeneralLabel.Text = StringTable2.GetText(171287)
			GeneralLabel.Visible = True
		ElseIf DataTypeRB_Date.Checked Then
			_savedIndices(2) = FormatCategoryListBox.SelectedIndex
			Select Case FormatCategoryListBox.SelectedIndex
				Case 0
					GeneralLabel.Location = FormatDecPlacesPanel.Location
					GeneralLabel.Text = StringTable2.GetText(171439)
					GeneralLabel.Visible = True
				Case 1
					FormatDatePanel.Top = FormatCategoryLabel.Top
					FormatDatePanel.Left = FormatDecPlacesPanel.Left
					' The sample set passed matches the selected date category: 1, 2 or 3.
					FormatHelpers.PopulateSampleDates(1, ListView_FormatDate)
					FormatDatePanel.Visible = True
				Case 2
					FormatDatePanel.Top = FormatCategoryLabel.Top
					FormatDatePanel.Left = FormatDecPlacesPanel.Left
					FormatHelpers.PopulateSampleDates(2, ListView_FormatDate)
					FormatDatePanel.Visible = True
				Case 3
					FormatDatePanel.Top = FormatCategoryLabel.Top
					FormatDatePanel.Left = FormatDecPlacesPanel.Left
					FormatHelpers.PopulateSampleDates(3, ListView_FormatDate)
					FormatDatePanel.Visible = True
				Case 4
					FormatCustomPanel.Top = FormatCategoryLabel.Top
					FormatCustomPanel.Left = FormatDecPlacesPanel.Left
					FormatHelpers.PopulateFormatList(1, True, FormatCustomListBox)
					FormatCustomPanel.Visible = True
			End Select
		End If

		' The preview is refreshed after every layout change, including when no category case
		' matches.
		RefreshFormatPreview()
	End Sub

	''' <summary>
	''' General copies the chosen entry directly and Text changes nothing. Date splits the entry on
	''' separator 171779 and takes the second field, so "A&lt;sep&gt;B" gives "B"; date entries need
	''' at least two fields.
	''' </summary>
	Private Sub UpdateValueText(ByVal d As Object, ByVal e As System.EventArgs) Handles FormatCustomListBox.SelectedIndexChanged
		Dim parts() As String
		If DataTypeRB_General.Checked Then
			FormatCustomTextBox.Text = CStr(FormatCustomListBox.SelectedItem)
		ElseIf DataTypeRB_Text.Checked Then
		ElseIf DataTypeRB_Date.Checked Then
			Dim count As Integer
			count = LineParser.GetColumnCount(CStr(FormatCustomListBox.SelectedItem), StringTable2.GetText(171779), parts)
			FormatCustomTextBox.Text = parts(1)
		End If
	End Sub

	Private Sub OnSelectionChanged(ByVal d As Object, ByVal e As System.EventArgs) Handles ListView_FormatDate.SelectedIndexChanged
		' The label is updated only when exactly one row is selected.
		If ListView_FormatDate.SelectedIndices IsNot Nothing Then
			If ListView_FormatDate.SelectedIndices.Count = 1 Then
				Dim firstText, secondText As String
				' In categories 1 and 2, rows 0 and 1 get fixed description texts and later rows
				' show their own text. Category 3 has four fixed rows, so for example row 5 shows
				' the item text.
				If FormatCategoryListBox.SelectedIndex = 1 Then
					firstText = StringTable2.GetText(171782)
					secondText = StringTable2.GetText(2547)
					If ListView_FormatDate.SelectedIndices(0) = 0 Then
						LabelNC7.Text = firstText
					ElseIf ListView_FormatDate.SelectedIndices(0) = 1 Then
						LabelNC7.Text = secondText
					Else
						LabelNC7.Text = ListView_FormatDate.SelectedItems(0).Text
					End If
				ElseIf FormatCategoryListBox.SelectedIndex = 2 Then
					firstText = StringTable2.GetText(171785)
					secondText = StringTable2.GetText(171788)
					If ListView_FormatDate.SelectedIndices(0) = 0 Then
						LabelNC7.Text = firstText
					ElseIf ListView_FormatDate.SelectedIndices(0) = 1 Then
						LabelNC7.Text = secondText
					Else
						LabelNC7.Text = ListView_FormatDate.SelectedItems(0).Text
					End If
				ElseIf FormatCategoryListBox.SelectedIndex = 3 Then
					If ListView_FormatDate.SelectedIndices(0) = 0 Then
						LabelNC7.Text = StringTable2.GetText(171791)
					ElseIf ListView_FormatDate.SelectedIndices(0) = 1 Then
						LabelNC7.Text = StringTable2.GetText(171794)
					ElseIf ListView_FormatDate.SelectedIndices(0) = 2 Then
						LabelNC7.Text = StringTable2.GetText(171797)
					ElseIf ListView_FormatDate.SelectedIndices(0) = 3 Then
						LabelNC7.Text = StringTable2.GetText(171800)
					Else
						LabelNC7.Text = ListView_FormatDate.SelectedItems(0).Text
					End If
				End If
				' The preview follows any single-row selection, even in a category with no label
				' case.
				RefreshFormatPreview()
			End If
		End If
	End Sub

	''' <summary>
	''' d 0 adds 7 numeric categories, 1 adds one text category and 2 adds 5 date categories. Their
	''' order must match the indices handled in UpdateControlLayout. Any other d leaves the list
	''' empty.
	''' </summary>
	Private Sub PopulateOptions(ByVal d As Integer)
		FormatCategoryListBox.Items.Clear()
		Select Case d
			Case 0 'numeric
				FormatCategoryListBox.Items.Add(StringTable2.GetText(24269))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(132565))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171854))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171871))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171892))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171913))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(63822))
			Case 1
				FormatCategoryListBox.Items.Add(StringTable2.GetText(24269))
			Case 2 'datetime
				FormatCategoryListBox.Items.Add(StringTable2.GetText(24269))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171928))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171937))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(171946))
				FormatCategoryListBox.Items.Add(StringTable2.GetText(63822))
		End Select
	End Sub
End Class
End Namespace
