' Reads the current variable's stored format string and sets the format dialog's controls to match
' it. For the numeric data kind, the string is split into sections and classified into category
' codes 0 to 6. For codes 1 to 4, a canonical format is rebuilt from the detected options and
' compared with the stored string; only an exact match sets the option controls, and a mismatch
' falls back to the custom category. Date formats are matched first against fixed strings, then
' against sample rows loaded group by group into ListView_FormatDate. FormatSpecialListView,
' FormatCurrencySymBox and FormatCustomListBox are searched, so they must be filled before this
' runs.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
    Inherits System.Windows.Forms.Form

#Region " Private Variables "

#End Region

#Region " ApplyFormatToControls "

    ''' <summary>
    ''' Produces no return value; its result is the state of the dialog's controls. Any exception
    ''' leaves the controls already set as they are and only resets the category selection.
    ''' </summary>
    Private Sub ApplyFormatToControls()
        ' FormatCode is both the detected category and the index later given to
        ' FormatCategoryListBox.SelectedIndex.
        Dim FormatCode As Integer
        Dim WrapFlag As Boolean, MarkFlag As Boolean
        ' SubCount2 becomes the decimal-place count written to FormatDecimalPlacesBox, and UserPtr
        ' is the row of the matching FormatSpecialListView entry.
        Dim SubCount2 As Integer, UserPtr As Integer
        Dim UserList As Boolean, IntegerFlag As Boolean, SameByOther As Boolean
        Dim ListBoxIndex As Integer
        Dim FormatFound As Boolean
        Dim DelimCh As String
        ' Comparisons use this trimmed copy, while the numeric custom fallback writes the
        ' untrimmed _varInfo.Format into the text box.
        Dim FormatStr As String = Trim(_varInfo.Format)
        ' DelimCh is filled only by the currency loop, the same place that sets FormatCode to 2,
        ' so case 2 always sees a non-empty symbol.
        DelimCh = ""
        Dim NewFormat As String
        Dim Test As Integer, Test2 As Integer
        Dim SubStr() As String, SubStr2() As String
        Dim ListString As String
        Dim TempItem As ListViewItem
        Dim TempFlag As Boolean
        Dim UseAltSymbol As Boolean
        Dim SymbolStr As String, MarkerStr As String
        Dim UseAltMarker As Boolean
        Dim Index As Integer, ItemIndex As Integer

        Try
            Select Case _varInfo.DataType
                Case ValueModule.DataKind.Ascending2
                    ' Both arrays are only seeds for GetColumnCount; every later read starts at
                    ' index 1, so the code relies on that call filling pieces from index 1 up to
                    ' the returned count.
                    ReDim SubStr(0)
                    ReDim SubStr2(0)
                    FormatCode = 6
                    ' Test is the number of sections split on GetText(76844). Three or more
                    ' sections skip all parsing and go straight to the custom category with the
                    ' raw format.
                    Test = LineParser.GetColumnCount(FormatStr, StringTable2.GetText(76844), SubStr)
                    If Test > 2 Then
                        FormatCode = 6
                        FormatCustomTextBox.Text = _varInfo.Format
                    Else
                        ' An empty format or either keyword, compared case-insensitively, selects
                        ' category 0 and sets no other control.
                        If UCase(FormatStr) = StringTable2.GetText(171991) Or _
                           UCase(FormatStr) = StringTable2.GetText(171976) Or _
                           FormatStr = "" Then
                            FormatCode = 0
                        ElseIf InStr(SubStr(1), StringTable2.GetText(29083)) <> 0 Then
                            FormatCode = 3
                        ElseIf InStr(UCase(SubStr(1)), StringTable2.GetText(172022)) <> 0 Then
                            FormatCode = 4
                        Else
                            'Is it in a UserList
                            For Each TempItem In FormatSpecialListView.Items
                                ' The whole trimmed format, not only its first section, is
                                ' compared with column 1 after StripSymbols. The first matching
                                ' row wins and is remembered in UserPtr.
                                ListString = FormatHelpers.StripSymbols(TempItem.SubItems(1).Text)
                                If ListString = FormatStr Then
                                    UserList = True
                                    FormatCode = 5
                                    UserPtr = TempItem.Index
                                    Exit For
                                End If
                            Next
                            If Not UserList Then
                                ' Code 1 is only provisional; a currency symbol found by the loop
                                ' below overrides it with code 2. With neither found, FormatCode
                                ' stays at its initial 6.
                                If InStr(SubStr(1), StringTable2.GetText(5584)) <> 0 Then
                                    FormatCode = 1
                                End If
                                For Each DelimItem As Object In FormatCurrencySymBox.Items
                                    If InStr(SubStr(1), CStr(DelimItem)) <> 0 Then
                                        DelimCh = CStr(DelimItem)
                                        FormatCurrencySymBox.SelectedItem = DelimItem
                                        FormatCode = 2
                                        ' A match selects the item and normally stops the scan. A
                                        ' match on the GetText(172031) entry keeps scanning, so a
                                        ' later matching item replaces it.
                                        If DelimItem <> StringTable2.GetText(172031) Then Exit For
                                    End If
                                Next
                            End If
                        End If

                        ' Only a two-section format has a negative part. If it contains
                        ' GetText(172034) in any case, three texts are stripped and FormatStr is
                        ' rebuilt without them, because the canonical NewFormat never contains
                        ' them and could not otherwise match.
                        If Test = 2 Then
                            If InStr(UCase(SubStr(2)), StringTable2.GetText(172034)) <> 0 Then
                                MarkFlag = True
                                SubStr(2) = Replace(SubStr(2), StringTable2.GetText(172045), "")
                                SubStr(2) = Replace(SubStr(2), StringTable2.GetText(172056), "")
                                SubStr(2) = Replace(SubStr(2), StringTable2.GetText(172034), "")
                                FormatStr = SubStr(1) + StringTable2.GetText(76844) + SubStr(2)
                            End If
                        End If

                        ' Codes 1 to 4 share one pattern: build NewFormat from the detected
                        ' options, add the negative section, and compare it with FormatStr.
                        ' Equality sets the option controls; a difference downgrades to code 6.
                        Select Case FormatCode
                            Case 0

                            Case 1
                                ' IntegerFlag is both passed to AddIntegerPart and later used to
                                ' tick FormatThousandsCB, so the thousands option is shown only
                                ' when the rebuilt format includes it.
                                If InStr(SubStr(1), StringTable2.GetText(171969)) <> 0 Then
                                    IntegerFlag = True
                                End If
                                NewFormat = AddIntegerPart(IntegerFlag)
                                ' The first section is split on GetText(172067), and its last
                                ' piece is treated as the decimals. Example: a last piece of three
                                ' characters, all GetText(5584), appends that character three
                                ' times and later sets the decimal box to 3. Any other character
                                ' in the piece means no decimals are appended.
                                Test2 = LineParser.GetColumnCount(SubStr(1), StringTable2.GetText(172067), SubStr2)
                                If Test2 > 1 Then
                                    SubCount2 = Len(SubStr2(Test2))
                                    SubStr2(Test2) = Replace(SubStr2(Test2), StringTable2.GetText(5584), "")
                                    If Len(SubStr2(Test2)) = 0 Then
                                        NewFormat = NewFormat + StringTable2.GetText(172067) + StrDup(SubCount2, StringTable2.GetText(5584))
                                    End If
                                End If
                                ' The negative section must repeat the positive pattern exactly.
                                ' With GetText(37187) present it is wrapped between
                                ' GetText(172070) and GetText(36886); otherwise it is joined by
                                ' the section separator.
                                If Test = 2 Then
                                    If InStr(SubStr(2), StringTable2.GetText(37187)) <> 0 Then
                                        WrapFlag = True
                                        NewFormat = NewFormat + StringTable2.GetText(172070) + NewFormat + StringTable2.GetText(36886)
                                    Else
                                        NewFormat = NewFormat + StringTable2.GetText(76844) + NewFormat
                                    End If
                                End If
                                If FormatStr = NewFormat Then
                                    If IntegerFlag Then
                                        FormatThousandsCB.Checked = True
                                    End If
                                    ' The radio choice follows the two flags: both set gives RB4,
                                    ' MarkFlag only gives RB3, WrapFlag only gives RB2, and
                                    ' neither gives RB1. Cases 2 to 4 repeat this mapping.
                                    If MarkFlag Then
                                        If WrapFlag Then
                                            FormatNegRB4.Checked = True
                                        Else
                                            FormatNegRB3.Checked = True
                                        End If
                                    ElseIf WrapFlag Then
                                        FormatNegRB2.Checked = True
                                    Else
                                        FormatNegRB1.Checked = True
                                    End If
                                    ' SubCount2 stays 0 when the first section has no decimal
                                    ' piece. A count outside the NumericUpDown range throws, and
                                    ' the Catch then resets the category.
                                    FormatDecimalPlacesBox.Value = SubCount2
                                Else
                                    FormatCode = 6
                                    FormatCustomTextBox.Text = _varInfo.Format
                                End If

                            Case 2
                                ' A symbol at the end of the first section means "after"
                                ' (TempFlag). One extra GetText(50052) character touching the
                                ' symbol on its inner side sets SameByOther, and DelimCh is
                                ' widened to include it so the Replace below removes both.
                                If Strings.Right(SubStr(1), Len(DelimCh)) = DelimCh Then
                                    TempFlag = True
                                    If Strings.Right(SubStr(1), Len(DelimCh) + 1) = StringTable2.GetText(50052) + DelimCh Then
                                        SameByOther = True
                                        DelimCh = StringTable2.GetText(50052) + DelimCh
                                    End If
                                Else
                                    TempFlag = False
                                    If Strings.Left(SubStr(1), Len(DelimCh) + 1) = DelimCh + StringTable2.GetText(50052) Then
                                        SameByOther = True
                                        DelimCh = DelimCh + StringTable2.GetText(50052)
                                    End If
                                End If

                                ' The currency canonical form starts from GetText(171969), the
                                ' same text that sets IntegerFlag for code 1.
                                NewFormat = StringTable2.GetText(171969)
                                ' Replace removes every occurrence of DelimCh, so a symbol on both
                                ' sides is stripped twice but put back only once, and the
                                ' comparison then fails.
                                SubStr(1) = Replace(SubStr(1), DelimCh, "")

                                Test2 = LineParser.GetColumnCount(SubStr(1), StringTable2.GetText(172067), SubStr2)
                                If Test2 > 1 Then
                                    SubCount2 = Len(SubStr2(Test2))
                                    SubStr2(Test2) = Replace(SubStr2(Test2), StringTable2.GetText(5584), "")
                                    If Len(SubStr2(Test2)) = 0 Then
                                        NewFormat = NewFormat + StringTable2.GetText(172067) + StrDup(SubCount2, StringTable2.GetText(5584))
                                    End If
                                End If

                                ' The symbol, with its optional GetText(50052), is put back on the
                                ' side it was found, before the negative section doubles the whole
                                ' pattern.
                                If TempFlag Then
                                    NewFormat = NewFormat + DelimCh
                                Else
                                    NewFormat = DelimCh + NewFormat
                                End If

                                If Test = 2 Then
                                    If InStr(SubStr(2), StringTable2.GetText(37187)) <> 0 Then
                                        WrapFlag = True
                                        NewFormat = NewFormat + StringTable2.GetText(172070) + NewFormat + StringTable2.GetText(36886)
                                    Else
                                        NewFormat = NewFormat + StringTable2.GetText(76844) + NewFormat
                                    End If
                                End If

                                ' FormatStr here may be the copy rebuilt without the mark texts,
                                ' so a marked negative part can still match.
                                If FormatStr = NewFormat Then
                                    If SameByOther Then FormatCurrencySpaceCB.Checked = True
                                    If TempFlag Then
                                        Me.FormatCurrencyAfterRB.Checked = True
                                    Else
                                        Me.FormatCurrencyBeforeRB.Checked = True
                                    End If

                                    'Based on the DelimCh, set the nested lists
                                    For Each DelimItem2 As Object In FormatCurrencySymBox.Items
                                        If InStr(SubStr(1), CStr(DelimItem2)) <> 0 Then
                                            DelimCh = CStr(DelimItem2)
                                            FormatCode = 2
                                            Exit For
                                        End If
                                    Next

                                    If MarkFlag Then
                                        If WrapFlag Then
                                            FormatNegRB4.Checked = True
                                        Else
                                            FormatNegRB3.Checked = True
                                        End If
                                    ElseIf WrapFlag Then
                                        FormatNegRB2.Checked = True
                                    Else
                                        FormatNegRB1.Checked = True
                                    End If

                                    FormatDecimalPlacesBox.Value = SubCount2
                                Else
                                    FormatCode = 6
                                    FormatCustomTextBox.Text = _varInfo.Format
                                End If

                            Case 3
                                If InStr(SubStr(1), StringTable2.GetText(172075)) <> 0 Then
                                    ' The alternative symbol is tested first. When present, it is
                                    ' the one removed and appended again, and FormatPercentSpaceCB is checked.
                                    UseAltSymbol = True
                                    SymbolStr = StringTable2.GetText(172075)
                                Else
                                    UseAltSymbol = False
                                    SymbolStr = StringTable2.GetText(29083)
                                End If

                                ' Unlike currency, the percent form starts from GetText(5584), and
                                ' the symbol is removed wherever it appears but appended only at
                                ' the end. As a result, only first sections ending with the symbol
                                ' can match.
                                NewFormat = StringTable2.GetText(5584)
                                SubStr(1) = Replace(SubStr(1), SymbolStr, "")

                                Test2 = LineParser.GetColumnCount(SubStr(1), StringTable2.GetText(172067), SubStr2)
                                If Test2 > 1 Then
                                    SubCount2 = Len(SubStr2(Test2))
                                    SubStr2(Test2) = Replace(SubStr2(Test2), StringTable2.GetText(5584), "")
                                    If Len(SubStr2(Test2)) = 0 Then
                                        NewFormat = NewFormat + StringTable2.GetText(172067) + StrDup(SubCount2, StringTable2.GetText(5584))
                                    End If
                                End If

                                ' The symbol goes after the decimals and before the negative
                                ' section is added, so both sections carry it.
                                NewFormat = NewFormat + SymbolStr

                                If Test = 2 Then
                                    If InStr(SubStr(2), StringTable2.GetText(37187)) <> 0 Then
                                        WrapFlag = True
                                        NewFormat = NewFormat + StringTable2.GetText(172070) + NewFormat + StringTable2.GetText(36886)
                                    Else
                                        NewFormat = NewFormat + StringTable2.GetText(76844) + NewFormat
                                    End If
                                End If

                                ' UseAltSymbol is reflected only on a match; with a mismatch, the
                                ' custom fallback shows the raw format instead.
                                If FormatStr = NewFormat Then
                                    If UseAltSymbol Then
                                        Me.FormatPercentSpaceCB.Checked = True
                                    End If

                                    If MarkFlag Then
                                        If WrapFlag Then
                                            FormatNegRB4.Checked = True
                                        Else
                                            FormatNegRB3.Checked = True
                                        End If
                                    ElseIf WrapFlag Then
                                        FormatNegRB2.Checked = True
                                    Else
                                        FormatNegRB1.Checked = True
                                    End If

                                    FormatDecimalPlacesBox.Value = SubCount2
                                Else
                                    FormatCode = 6
                                    FormatCustomTextBox.Text = _varInfo.Format
                                End If

                            Case 4
                                If InStr(SubStr(1), StringTable2.GetText(172080)) <> 0 Then
                                    ' The alternative marker is tested first. When present, it is
                                    ' the one removed and appended again, and FormatScientificCharCB is checked.
                                    UseAltMarker = True
                                    MarkerStr = StringTable2.GetText(172080)
                                Else
                                    UseAltMarker = False
                                    MarkerStr = StringTable2.GetText(172022)
                                End If

                                ' The scientific form is rebuilt the same way as the percent form,
                                ' with the chosen marker placed after the decimals. A first
                                ' section with anything after the marker cannot match.
                                NewFormat = StringTable2.GetText(5584)
                                SubStr(1) = Replace(SubStr(1), MarkerStr, "")

                                Test2 = LineParser.GetColumnCount(SubStr(1), StringTable2.GetText(172067), SubStr2)
                                If Test2 > 1 Then
                                    SubCount2 = Len(SubStr2(Test2))
                                    SubStr2(Test2) = Replace(SubStr2(Test2), StringTable2.GetText(5584), "")
                                    If Len(SubStr2(Test2)) = 0 Then
                                        NewFormat = NewFormat + StringTable2.GetText(172067) + StrDup(SubCount2, StringTable2.GetText(5584))
                                    End If
                                End If

                                NewFormat = NewFormat + MarkerStr

                                If Test = 2 Then
                                    If InStr(SubStr(2), StringTable2.GetText(37187)) <> 0 Then
                                        WrapFlag = True
                                        NewFormat = NewFormat + StringTable2.GetText(172070) + NewFormat + StringTable2.GetText(36886)
                                    Else
                                        NewFormat = NewFormat + StringTable2.GetText(76844) + NewFormat
                                    End If
                                End If

                                If FormatStr = NewFormat Then
                                    If UseAltMarker Then
                                        Me.FormatScientificCharCB.Checked = True
                                    End If

                                    If MarkFlag Then
                                        If WrapFlag Then
                                            FormatNegRB4.Checked = True
                                        Else
                                            FormatNegRB3.Checked = True
                                        End If
                                    ElseIf WrapFlag Then
                                        FormatNegRB2.Checked = True
                                    Else
                                        FormatNegRB1.Checked = True
                                    End If

                                    FormatDecimalPlacesBox.Value = SubCount2
                                Else
                                    FormatCode = 6
                                    FormatCustomTextBox.Text = _varInfo.Format
                                End If

                            Case 5
                                ' UserPtr was set by the search above, and code 5 is reached only
                                ' from there, so the row index is valid for the list as it was
                                ' searched.
                                FormatSpecialListView.Items(UserPtr).Selected = True
                                FormatSpecialListView.Items(UserPtr).Focused = True
                                AppHelpers.ListViewSelected(UserPtr, FormatSpecialListView)

                            Case 6
                                ' Reached when the first section held none of the tested texts and
                                ' no user entry matched, leaving FormatCode at its initial 6.
                                FormatCustomTextBox.Text = _varInfo.Format
                        End Select
                    End If

                    ' FormatCode doubles as the index into FormatCategoryListBox, so its entries must
                    ' follow the order of codes 0 to 6 for this data kind.
                    FormatCategoryListBox.SelectedIndex = FormatCode
                    ' A custom format that equals one of FormatCustomListBox's entries also selects that
                    ' entry.
                    If FormatCode = 6 Then
                        For Each FormatItem As Object In FormatCustomListBox.Items
                            If FormatCustomTextBox.Text = FormatItem Then
                                FormatCustomListBox.SelectedItem = FormatItem
                                Exit For
                            End If
                        Next
                    End If

                Case ValueModule.DataKind.Text2
                    ' The text kind leaves every control, including the category selection, as it
                    ' was.
                    Exit Sub

                Case ValueModule.DataKind.Date2
                    ' Each fixed string maps to a category code 1 to 3 and a row in
                    ' ListView_FormatDate; for example, GetText(171797) gives category 3 and row
                    ' 2. These matches do not reload the list.
                    If UCase(FormatStr) = StringTable2.GetText(171976) Or FormatStr = "" Then
                        FormatCode = 0
                        ' ListBoxIndex -1 means no ListView_FormatDate row is selected; only code 0
                        ' uses it.
                        ListBoxIndex = -1
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171782) Then
                        FormatCode = 1
                        ListBoxIndex = 0
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(2547) Then
                        FormatCode = 1
                        ListBoxIndex = 1
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171785) Then
                        FormatCode = 2
                        ListBoxIndex = 0
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171788) Then
                        FormatCode = 2
                        ListBoxIndex = 1
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171791) Then
                        FormatCode = 3
                        ListBoxIndex = 0
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171794) Then
                        FormatCode = 3
                        ListBoxIndex = 1
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171797) Then
                        FormatCode = 3
                        ListBoxIndex = 2
                        FormatFound = True
                    ElseIf FormatStr = StringTable2.GetText(171800) Then
                        FormatCode = 3
                        ListBoxIndex = 3
                        FormatFound = True
                    End If

                    ' Each pass refills ListView_FormatDate with the sample rows for group 1, 2 or
                    ' 3, and Index counts those rows. Leaving the outer loop on a match keeps the
                    ' matched group's rows in the list for the selection below. With no match, the
                    ' list is left holding group 3.
                    If Not FormatFound Then
                        For ItemIndex = 1 To 3
                            Index = 0
                            FormatHelpers.PopulateSampleDates(ItemIndex, ListView_FormatDate)
                            For Each CheckItem As Object In ListView_FormatDate.Items
                                ' CallByName reads, by late binding, the item property named by
                                ' GetText(45174) and compares it with the trimmed format.
                                If CallByName(CheckItem, StringTable2.GetText(45174), CallType.Get) = FormatStr Then
                                    FormatFound = True
                                    FormatCode = ItemIndex
                                    ListBoxIndex = Index
                                    Exit For
                                End If
                                ' Index counts rows as they are visited, so on a match it equals
                                ' the matched item's position in the refilled list.
                                Index = Index + 1
                            Next
                            If FormatFound Then Exit For
                        Next
                    End If

                    If FormatFound Then
                        ' Category 0, from an empty or keyword format, keeps ListBoxIndex at -1
                        ' and so selects no row.
                        FormatCategoryListBox.SelectedIndex = FormatCode
                        If ListBoxIndex >= 0 Then
                            ' This assumes ListView_FormatDate holds more than ListBoxIndex rows at
                            ' this point. Otherwise the indexer throws and the Catch resets the
                            ' choice to index 0.
                            ListView_FormatDate.Items(ListBoxIndex).Selected = True
                            ListView_FormatDate.Items(ListBoxIndex).Focused = True
                            AppHelpers.ListViewSelected(ListBoxIndex, ListView_FormatDate)
                        End If
                    Else
                        ' An unmatched date format selects category 4. Unlike the numeric path, it
                        ' writes the trimmed FormatStr into the custom text box, then selects an
                        ' identical FormatCustomListBox entry if one exists.
                        FormatCategoryListBox.SelectedIndex = 4
                        FormatCustomTextBox.Text = FormatStr
                        For Each TimeItem As Object In FormatCustomListBox.Items
                            If FormatCustomTextBox.Text = TimeItem Then
                                FormatCustomListBox.SelectedItem = TimeItem
                                Exit For
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception
            ' This covers parsing and control updates alike, such as an out-of-range decimal count
            ' or a missing row, and only the category list is reset.
            FormatCategoryListBox.SelectedIndex = 0
        End Try
    End Sub

#End Region

End Class
End Namespace
