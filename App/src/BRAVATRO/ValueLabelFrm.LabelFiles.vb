' Shows a preview of a value label file, imports all value label lists from a file chosen in an
' open dialog, and finds which variables use a given list. ApplyValueLabelInput sets the caption
' and preview for a path. LoadValueLabelsFromFile is Shared, so it runs without a form instance;
' it renames the lists it reads so no names clash, and can list them in a ListBox.
' FindMatchingLabels scans variable rows up to ReportSettings.SortColumnIndex and adds matches to
' arrays owned by the caller.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks
Imports Charting
Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
	Inherits System.Windows.Forms.Form
#Region "Local Subroutines"
	''' <summary>
	''' Three cases: an existing file gets a caption and a preview; an empty path gets the default
	''' caption and a cleared preview; a path to no file gets the caption plus a fixed message in
	''' place of a preview.
	''' </summary>
	Private Sub ApplyValueLabelInput(ByVal LName As String)
		Dim Min_, Max_ As String
		LName = Trim(LName)
		If FileHelpers.FileExists(LName) Then
			FileHelpers.SplitPath(LName, Min_, Max_)
			ListLabel.Text = StringTable2.GetText(275789) & FormatHelpers.JustFile(Max_, False) & StringTable2.GetText(318739)
			FilePreviewTextBox.Text = LabelHelpers.ValueLabelFilePreview(LName, False)
		Else
			If LName = "" Then
				ListLabel.Text = StringTable2.GetText(317775)
				FilePreviewTextBox.Text = ""
			Else
				FileHelpers.SplitPath(LName, Min_, Max_)
				ListLabel.Text = StringTable2.GetText(275789) & FormatHelpers.JustFile(Max_, False) & StringTable2.GetText(318739)
				FilePreviewTextBox.Text = StringTable2.GetText(321820)
			End If
		End If
	End Sub

	Friend Shared Sub LoadValueLabelsFromFile(Optional ByRef LabelCombo As ListBox = Nothing)
		Dim I As Integer
		Dim InfoString As ImportSettings.FileInfoType
		' Slots 0 to 10 are filled with a default text first, so the reads of Name(6) in the
		' messages still have a value if the dialog or FillFileInfo fails.
		ReDim InfoString.Name(10)
		For I = 0 To 10
			InfoString.Name(I) = StringTable2.GetText(272235)
		Next I
		Dim FileName As String
		Dim Reason As Boolean
		Dim File_Info As ImportSettings.ValueLabelSet
		Dim CurrentRow As Integer = 1
		Try
			' An empty directory leaves the dialog's previous initial folder in place.
			If ReportSettings.ReportLayout.Directory <> "" Then
				ReportSettings.VlcDlg.InitialDirectory = ReportSettings.ReportLayout.Directory
			End If
			ReportSettings.VlcDlg.Title = StringTable2.GetText(321853)
			ReportSettings.VlcDlg.Filter = StringTable2.GetText(321966)
			ReportSettings.VlcDlg.DereferenceLinks = True
			ReportSettings.VlcDlg.AddExtension = True
			ReportSettings.VlcDlg.CheckFileExists = True
			ReportSettings.VlcDlg.AutoUpgradeEnabled = True
			ReportSettings.VlcDlg.FileName = ""
			' Display the Open dialog box
			If ReportSettings.VlcDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				FileName = LineParser.CleanText(ReportSettings.VlcDlg.FileName)
				ExportHelpers.FillFileInfo(FileName, InfoString, StringTable2.GetText(173115))
				ExportHelpers.ReadValueLabelLists(File_Info, FileName, Reason)
				' Reason set means ReadValueLabelLists failed, and the read-error message is shown.
				If Not (Reason) Then
					With AppContext.ChartFormFactory.GetMainForm()
						If File_Info.LabelCount > 0 Then
							For I = 1 To File_Info.LabelCount
								' Resetting here makes each list's counter start again at 2.
								CurrentRow = 1
								' A list saved as "Sex" first becomes "Sex" plus the separator and
								' the file name. If that name exists, the counter text 2, then 3,
								' goes in after "Sex".
								Dim LName As String = File_Info.LabelLists(I).Name & StringTable2.GetText(322027) & FormatHelpers.JustFile(InfoString.Name(6), True)
								' Each clash bumps a counter, starting at 2, until
								' LabelNameExists finds no list of that name. The counter goes between
								' the saved name and the file suffix.
								Do While LabelHelpers.LabelNameExists(0, LName)
									CurrentRow = CurrentRow + 1
									LName = File_Info.LabelLists(I).Name & StringTable2.GetText(77092) & CurrentRow & StringTable2.GetText(322027) & FormatHelpers.JustFile(InfoString.Name(6), True)
								Loop
								File_Info.LabelLists(I).Name = LName
								LabelHelpers.AddValueLabelList(LName)
								' The clone goes into the last index. This relies on
								' AddValueLabelList having just added the slot for LName.
								.WorkbookState.LabelLists(.WorkbookState.LabelCount) = File_Info.LabelLists(I).Clone
								If LabelCombo IsNot Nothing Then
									LabelCombo.Items.Add(.WorkbookState.LabelLists(.WorkbookState.LabelCount).Name)
								End If
							Next I
							' Set only when at least one list was imported.
							.WorkbookState.IsTruncated = True
							MsgBox(File_Info.LabelCount & StringTable2.GetText(322040) & FormatHelpers.JustFile(InfoString.Name(6), False) & StringTable2.GetText(172067))
						Else
							MsgBox(StringTable2.GetText(322111) & FormatHelpers.JustFile(InfoString.Name(6), False) & StringTable2.GetText(172067))
						End If
					End With
				Else
					MsgBox(StringTable2.GetText(175695) & FormatHelpers.JustFile(InfoString.Name(6), False) & StringTable2.GetText(172067))
				End If
			End If
		Catch ex As System.Exception
			' Any exception ends the import, and lists added before it stay in the workbook.
			MsgBox(StringTable2.GetText(175695) & FormatHelpers.JustFile(InfoString.Name(6), False) & StringTable2.GetText(172067))
		End Try
	End Sub

	''' <summary>
	''' Num_Found and VlsFoundList build up across calls. Each match grows the array with ReDim
	''' Preserve, so if the count starts at 0, names start at index 1.
	''' </summary>
	Private Sub FindMatchingLabels(ByVal Name1 As String, ByRef Num_Found As Integer, ByRef VlsFoundList() As String)
		Dim Vi As ImportSettings.VarInfoType
		Dim I As Integer
		For I = 1 To ReportSettings.SortColumnIndex
			ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Row2, I, Vi)
			Vi.ValueLabel = CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Row2, I))
			' A cheap substring test comes before the exact match below.
			If Not (InStr(Vi.ValueLabel, Name1) = 0) Then
				' The first five characters must match a fixed prefix, ignoring case. The rest,
				' minus one trailing marker character, must equal Name1, ignoring case.
				If UCase(Strings.Left(Vi.ValueLabel, 5)) = StringTable2.GetText(322182) Then
					Dim Name2 As String = Strings.Right(Vi.ValueLabel, Vi.ValueLabel.Length - 5)
					If Strings.Right(Name2, 1) = StringTable2.GetText(36886) Then
						Name2 = Strings.Left(Name2, Name2.Length - 1)
					End If
					If UCase(Name2) = UCase(Name1) Then
						Num_Found = Num_Found + 1
						ReDim Preserve VlsFoundList(Num_Found)
						' The variable's name comes from its Column2 field, not from the label
						' row.
						ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Column2, I, Vi)
						VlsFoundList(Num_Found) = Vi.Name
					End If
				End If
			End If
		Next I
	End Sub
#End Region
End Class
End Namespace
