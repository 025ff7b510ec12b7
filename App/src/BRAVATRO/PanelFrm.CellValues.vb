' Keeps the form's per-field records in step with its checkbox, combobox, checked-list and
' spreadsheet controls, and rebuilds derived model text when inputs change. Each handler finds the
' control that fired by its position in its control array, writes the new value into the record at
' that same index, and, for controls placed on screen and enabled, passes the change to
' FrameNavigator. After that, for this program's own procedures only, ProcIdNum decides what
' follows: LoadCellValues or LoadSingleCell rebuild a model statement from several records into
' one textbox, while other cases refresh labels, results, rows or columns. Control index and
' record index are the same throughout, so the arrays must stay aligned.
Imports Charting
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the model statement for the current procedure. ModelBuilder.BuildModel reads the
	''' listed records, SubstituteLabels runs over the text, and the result goes to both the record
	''' and the textbox at BoxIdx. If any step throws, the textbox shows a string-table message and
	''' the record keeps its previous text. Procedures with no case here are left untouched.
	''' </summary>
	Private Sub LoadCellValues()
		'set some textbox boxes with variable info
		Select Case ProcIdNum
		  Case 157, 158, 159, 373
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 30
			Try
				ModelBuilder.BuildModel(Records, 204, 205, 247, 243, BoxIdx, 244, NewText)  'model statement
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		  Case 160, 383, 384
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 67
			Try
				ModelBuilder.BuildModel(Records, 1, 3, 98, 110, BoxIdx, 128, NewText)  'model statement
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		  ' Passes the same arguments as the 160, 383, 384 case, but as a separate case, so
		  ' changing one does not change the other.
		  Case 386, 389
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 67
			Try
				ModelBuilder.BuildModel(Records, 1, 3, 98, 110, BoxIdx, 128, NewText)  'model statement
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		  Case 161, 390
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 67
			Try
				ModelBuilder.BuildModel(Records, 1, 3, 21, 22, BoxIdx, 24, NewText)  'model statement
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		  Case 162
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 67
			Try
				ModelBuilder.BuildModel(Records, 1, 9, 10, 110, BoxIdx, 128, NewText)  'model statement
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		  Case 381
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 67
			Try
				ModelBuilder.BuildModel(Records, 4, 9, 10, 110, BoxIdx, 128, NewText)  'model statement
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		  Case 201, 202
			' Rebuilt only while IsDirtyFlag is set; otherwise box 168 keeps what it already
			' holds.
			If IsDirtyFlag Then
				Dim NewText As String = ""
				Dim BoxIdx As Integer = 168
				Dim FoundCount As Integer
				' The two index lists go to BuildModelFromLists together with the record indices
				' 0, 1, 167, 169 and 100.
				Dim FirstSet() As Integer = {27, 130, 60, 149, 150, 151, 152}
				Dim SecondSet() As Integer = {28, 148, 203, 205, 211, 216, 220}
				Try
					ModelBuilder.BuildModelFromLists(Records, 0, 1, FirstSet, SecondSet, 167, BoxIdx, 169, 100, NewText, FoundCount)
					NewText = ParserHelpers.SubstituteLabels(NewText)
					Records(BoxIdx).Text(0) = NewText
					Textbox1(BoxIdx).Text = NewText
				Catch ex As Exception
					Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
				End Try
				NewText = ""
			End If
		  Case 203
			If IsDirtyFlag Then
				Dim NewText As String = ""
				Dim BoxIdx As Integer = 168
				Dim FoundCount As Integer
				Dim FirstSet() As Integer = {27, 130, 60, 149, 150, 151, 152}
				' Identical to the 201, 202 case except that the first entry of SecondSet is -28
				' rather than 28.
				Dim SecondSet() As Integer = {-28, 148, 203, 205, 211, 216, 220}
				Try
					ModelBuilder.BuildModelFromLists(Records, 0, 1, FirstSet, SecondSet, 167, BoxIdx, 169, 100, NewText, FoundCount)
					NewText = ParserHelpers.SubstituteLabels(NewText)
					Records(BoxIdx).Text(0) = NewText
					Textbox1(BoxIdx).Text = NewText
				Catch ex As Exception
					Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
				End Try
				NewText = ""
			End If
		End Select

	End Sub

	''' <summary>
	''' Rebuilds a second model statement into box 165 for procedures 386 and 389, in the same way
	''' as LoadCellValues. OnComboIndexChanged calls it when combobox 161 changes.
	''' </summary>
	Private Sub LoadSingleCell()
		Select Case ProcIdNum
		  Case 386, 389
			Dim NewText As String = ""
			Dim BoxIdx As Integer = 165
			Try
				ModelBuilder.BuildModel(Records, 1, 70, 71, 161, BoxIdx, 162, NewText)
				NewText = ParserHelpers.SubstituteLabels(NewText)
				Records(BoxIdx).Text(0) = NewText
				Textbox1(BoxIdx).Text = NewText
			Catch ex As Exception
				Textbox1(BoxIdx).Text = StringTable2.GetText(402207)
			End Try
			NewText = ""
		End Select
	End Sub

	Private Sub OnCheckboxChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index, i As integer

		' The sender's position in CheckBox1 is used as the record index, which relies on the two
		' arrays being aligned.
		Index = System.Array.IndexOf(CheckBox1, eventSender)

		' Math.Abs over the CheckState value stores 0 for unchecked, 1 for checked and 2 for
		' indeterminate.
		Records(Index).Text(0) = System.Math.Abs(CheckBox1(Index).CheckState)

		' Records of PType 29 show their state through an image, which is swapped here to the true
		' or false checkbox picture scaled by DpiScaler.
		If Records(Index).PType = 29 Then
			With CheckBox1(Index)
				.Image = If(.Checked, DpiScaler.ResizeImage(ImageResources.Checkbox_True, 1, True), DpiScaler.ResizeImage(ImageResources.Checkbox_False, 1, True))
			End With
		End If

		If Records(Index).ScrnLoc > 0 Then
			' Enabled converted to Integer is -1 when True and 0 when False, so this only tests
			' the enabled state.
			If CType(Checkbox1(Index).Enabled, Integer) Then
				' Checkboxes use action code 3; the combobox handlers pass 1 for text changes and
				' 0 for selection changes.
				FrameNavigator.DispatchEntryAction(3, Index, Records, Me)
			End If
		End If

        ' The procedures below are this program's own (Mode 0); AppLayout's pages share their numbers.
        If ReportSettings.Mode <> 0 Then Exit Sub
        Select Case ProcIdNum
            Case 201, 202, 203
                Select Case Index
                    ' For these procedures, checkboxes 161 to 166 act as one group: ticking one
                    ' clears the record of any other that holds 1. For example, with 162 ticked,
                    ' ticking 165 sets record 162 to 0 and unchecks checkbox 162.
                    Case 161, 162, 163, 164, 165, 166
                        If Records(Index).Text(0) <> 0 Then
                            'We want only one to be checked
                            Dim SelectIdx = 0
                            For i = 161 To 166
                                If i <> Index Then
                                    If Records(i).Text(0) = 1 Then
                                        Records(i).Text(0) = 0
                                        SelectIdx = i
                                    End If
                                End If
                            Next
                            ' Only the last cleared index has its control unchecked. Because the
                            ' group rule keeps one box ticked at a time, at most one such index is
                            ' found.
                            If SelectIdx > 0 Then CheckBox1(SelectIdx).CheckState = System.Windows.Forms.CheckState.Unchecked

                        End If
                End Select

            Case 393
                Select Case Index
                    Case 2, 7
                        ' Checkboxes 2 and 7 carry a "  [Predictor]" suffix while their record
                        ' holds 1. Any other value, including indeterminate's 2, removes it, and
                        ' UpdateDisplay then runs with the new captions.
                        If Records(Index).Text(0) = 1 Then
                            Checkbox1(Index).Text += "  [Predictor]"
                        Else
                            Checkbox1(Index).Text = Replace(Checkbox1(Index).Text, "  [Predictor]", "")
                        End If
                        UpdateDisplay()
                End Select


        End Select

	End Sub

	''' <summary>
	''' Stores the combobox's typed text in its record and dispatches action 1. Both are skipped
	''' while LayoutInProgress is set, so values filled in during layout are not written back to the
	''' records.
	''' </summary>
	Private Sub OnComboTextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


		Dim Index As integer

		If Not LayoutInProgress Then
			Index = System.Array.IndexOf(ComboBox1, eventSender)
			Records(Index).Text(0) = ComboBox1(Index).Text

			If Records(Index).ScrnLoc > 0 Then
                If CType(Combobox1(Index).Enabled, Integer) Then
                    FrameNavigator.DispatchEntryAction(1, Index, Records, Me)
                End If
			End If
		End If

		' This runs even while LayoutInProgress is set, so the 332 to 338 and 339 to 351 results
		' refresh during layout too. Only this program's own procedures (Mode 0) have them.
		If ReportSettings.Mode <> 0 Then Exit Sub
		Select Case ProcIdNum
		  Case 332, 335, 336, 337, 338
				RefreshResults()
			Case 339, 351, 349, 350
				Set_Labels()
        ' For procedures 164 and 166, two comboboxes (124/125 or 105/106) drive the row and column
        ' refresh. The sheet at _sheetIndex is then serialized into its record unless ResizeFlag
        ' is set. CBool(1) is True.
        Case 164
            If Not LayoutInProgress Then
                Index = System.Array.IndexOf(ComboBox1, eventSender)
                Select Case Index
                    Case 124
                        RefreshRows(CBool(1))
                    Case 125
                        RefreshColumns(CBool(1))
                End Select
                If Not ResizeFlag Then
                    Records(_sheetIndex).Text(0) = SerializeData(_sheetIndex)
                End If
            End If
        Case 166
            If Not LayoutInProgress Then
                Index = System.Array.IndexOf(ComboBox1, eventSender)
                Select Case Index
                    Case 105
                        RefreshRows(CBool(1))
                    Case 106
                        RefreshColumns(CBool(1))
                End Select
                If Not ResizeFlag Then
                    Records(_sheetIndex).Text(0) = SerializeData(_sheetIndex)
                End If
            End If
        End Select
	End Sub

	''' <summary>
	''' Stores the selected position, which is -1 when nothing is selected, and dispatches action 0.
	''' For this program's procedures, a change in a combobox that feeds a model statement then
	''' reruns LoadCellValues or LoadSingleCell.
	''' </summary>
	Private Sub OnComboIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index, i As integer

		Index = System.Array.IndexOf(ComboBox1, eventSender)

		Records(Index).Text(0) = ComboBox1(Index).SelectedIndex
        If Records(Index).ScrnLoc > 0 Then
			If CType(Combobox1(Index).Enabled, Integer) Then
                FrameNavigator.DispatchEntryAction(0, Index, Records, Me)
			End If
		End If

		If ReportSettings.Mode <> 0 Then Exit Sub
		Select Case ProcIdNum
			Case 339, 351, 349, 350
                Select Case Index
                    Case 108
                        Set_Labels()
                End Select
			Case 332, 335, 336, 337, 338
				Select Case Index
				  Case 108
					  RefreshResults()
				End Select
			Case 157, 158, 159, 373
                Select Case Index
                    Case 243
                        LoadCellValues()
                End Select
                ' The cursor is reset to the default whenever one of these procedures is active,
                ' whichever combobox changed.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			Case 160, 383, 384
                Select Case Index
                    Case 110
                        LoadCellValues()
                End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 386, 389
                Select Case Index
                    Case 110
                        LoadCellValues()
                    Case 161
                        LoadSingleCell()
                End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 381
                Select Case Index
                    Case 110
                        LoadCellValues()
                End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			Case 161, 390
                Select Case Index
                    Case 22
                        LoadCellValues()
                End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 162
                 Select Case Index
                    Case 110
                        LoadCellValues()
                 End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 201, 202, 203
                Select Case Index
                    Case 27, 28, 167, 100
                        LoadCellValues()
                End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 393
                Select Case Index
                    Case 106, 107, 109, 111
                        UpdateDisplay()
                End Select
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 372
                ' Matches combobox indices that are multiples of 4 from 4 to 344 and refreshes the
                ' textbox just before each one. For example, combobox 8 updates textbox 7 through
                ' ButtonFactory.SetTextBoxValue.
                For i = 4 To 344 Step 4
                    If Index = i Then
                        ButtonFactory.SetTextBoxValue(Textbox1(Index - 1), Index - 1, Records, ProcIdNum, True, "")
                        Exit For
                    End If
                Next
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End Select

	End Sub

	''' <summary>
	''' Builds one entry per name in the record's column header, in header order. Each entry holds
	''' the entry number, 1 or 0 for checked, and the item's 1-based position in the list, joined by
	''' FieldSep, and entries are joined by ItemSep. For example, header names A and B shown in list
	''' order B, A with A ticked give 1,1,2 then 2,0,1.
	''' </summary>
	Private Function BuildCheckedListValue(ByVal ColNumIn As Integer) As String
        'Creates string of item number, checked state and position for each list item
        Dim ItemNames(0) As String
        Dim ItemIdx As Integer
        Dim ItemSep, FieldSep As String
        Dim ItemCount As Integer
        Dim StringOut As String = ""
        ItemSep = StringTable2.GetText(272517)
        FieldSep = StringTable2.GetText(37146)
        ' GetColumnCount splits the header chosen by HeaderIdx and fills ItemNames, which the loop
        ' below reads from index 1 onward.
        ItemCount = LineParser.GetColumnCount(ReportSettings.ColumnHeaders(Records(ColNumIn).HeaderIdx), StringTable2.GetText(76844), ItemNames)
        Dim LV As Integer
        With CheckedListbox1(ColNumIn)
            For LV = 1 To ItemCount
                ItemIdx = .Items.IndexOf(ItemNames(LV))
                ' No ItemSep follows the entry whose number equals the list's item count, so the
                ' last entry has no trailing separator.
                StringOut = StringOut & LV & FieldSep & If(.GetItemChecked(ItemIdx), 1, 0) & FieldSep & (ItemIdx + 1) & If(LV <> .Items.Count, ItemSep, "")
            Next
        End With
		Return StringOut
	End Function

#Region "API Functions"

    ''' <summary>
    ''' When events are enabled and ModeFlagA is clear, copies each column's width into
    ''' Grid.ColumnStr, where position i holds sheet column i-1, then serializes the sheet into its
    ''' record. Nothing happens while the spreadsheet is in edit mode.
    ''' </summary>
    Private Sub OnColumnWidthChanged(ByVal eventSender As System.Object, ByVal eventArgs As FarPoint.Win.Spread.ColumnWidthChangedEventArgs)
        If EventsEnabled And Not ModeFlagA Then
            Dim Index As Integer = System.Array.IndexOf(Spreadsheet, eventSender)
            If Spreadsheet(Index).EditMode Then
            Else
                For i As Integer = 1 To Spreadsheet(Index).Sheets(0).ColumnCount
                    Grid.ColumnStr(i) = Spreadsheet(Index).Sheets(0).Columns(i - 1).Width
                Next
                Records(Index).Text(0) = SerializeData(Index)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Writes the check state of the list of field Row into its record (BuildCheckedListValue's
    ''' item string). While ResizeFlag is set (a tick-all or untick-all loop) nothing is written;
    ''' the loop calls this once when it ends.
    ''' </summary>
    Private Sub CheckedListbox1_SelectedIndexChanged(ByVal Row As Integer)
        If Not ResizeFlag Then
            Records(Row).Text(0) = BuildCheckedListValue(Row)
        End If
    End Sub

End Class
End Namespace
