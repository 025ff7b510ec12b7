' Loads one sheet or table of the input file through the native transfer library and adds its
' variables' names and labels to the form's variable list. The environment is opened first, then
' the input file, then the sheet or member is chosen and the dictionary is read. New entries go
' after any already in _variables. The cleanup after the ExitSub label closes the files and then
' the environment, whether loading succeeded, failed or threw.
Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    Private Sub LoadSheet(ByVal sheetNumber As Integer)
        ' fnum becomes 1 once the environment is open and NumType becomes 1 once the input file is
        ' open, so the cleanup closes only what was actually opened, even after the GoTo or an
        ' exception.
        Dim fName As Integer = 0
        Dim fnum As Integer = 0
        Dim NumType As Integer = 0
        Dim strError As String
        Dim varIndex As Integer
        Dim labelText, nameText As String
        Dim row, ret, a As Integer
        Dim BinaryData(255) As Byte
        Dim col As Integer

        Try

            fnum = 0

            fName = StatTransferNative.OpenEnvironment()

            fnum = 1
            ShowStatus(_statusPrefix & StringTable2.GetText(280367))
            NumType = 0

            If StatTransferNative.OpenInputFile(fName, ImportInfo.Type, StatTransferNative.ToCString(_filePath)) = -1 Then
                ' Space(255) gives the native call a 255-character buffer to fill. CleanText then
                ' tidies it before the length check decides between that message and the fallback
                ' text.
                strError = Space(255)
                StatTransferNative.CopyErrorMsg(fName, strError)

                strError = LineParser.CleanText(strError)
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

                If Len(strError) > 0 Then
                    MsgBox(strError)
                Else
                    MsgBox(StringTable2.GetText(280193))
                End If
                HasError = True
                GoTo ExitSub
            End If
            NumType = 1

            ' sheetNumber counts from 1 while the page index and _tableNames count from 0, so
            ' sheet 1 selects page 0 or _tableNames(0). With no sheets and at most one table,
            ' nothing is selected here.
            If ImportInfo.HasSheets Then
                ret = StatTransferNative.SetWksPage(fName, sheetNumber - 1)
            ElseIf _tableCount > 1 Then
                ret = StatTransferNative.SetMember(fName, _tableNames(sheetNumber - 1))
            End If

            StatTransferNative.GetWksStartRow(fName)
            StatTransferNative.SetWksUseNullCol(fName, 1)
            StatTransferNative.SetWksMinStrWidth(fName, 255)
            a = StatTransferNative.ReadDict(fName)

            ' With _columnCount 3 and a = 2, row starts at 3, entries 4 and 5 are filled, and
            ' ReDim Preserve keeps the earlier entries.
            If a > 0 Then
                row = _columnCount
                _columnCount = _columnCount + a
                ReDim Preserve _variables(_columnCount)

                For col = 1 To a
                    If col Mod 20 = 0 Then
                        ShowStatus(_statusPrefix & StringTable2.GetText(280408) & CStr(col))
                    End If

                    varIndex = col - 1
                    StatTransferNative.SetVarSelect(fName, varIndex, 1)

                    BinaryData = New Byte(255) {}
                    ret = StatTransferNative.CopyVarName(fName, varIndex, BinaryData)
                    nameText = StatTransferNative.FromCString(BinaryData)
                    nameText = LineParser.CleanText(nameText)

                    nameText = Replace(nameText, StringTable2.GetText(50052), StringTable2.GetText(77092))

                    row = row + 1
                    ' ret is used as the name length. A name equal to the prefix plus its column
                    ' number is renumbered by row, so column 2 at row 5 gets the prefix plus 5.
                    ' Any other returned name sets _hasDuplicate.
                    If ret > 0 Then
                        _variables(row).Name = Trim(Microsoft.VisualBasic.Left(nameText, ret))
                        If UCase(_variables(row).Name) = StringTable2.GetText(2584) & CStr(col) Then
                            _variables(row).Name = StringTable2.GetText(2584) & CStr(row)
                        Else
                            _hasDuplicate = True
                        End If
                    Else
                        _variables(row).Name = StringTable2.GetText(2584) & CStr(row)
                    End If

                    ' Labels get a 32001-byte buffer, far larger than the 256 bytes used for
                    ' names.
                    BinaryData = New Byte(32000) {}
                    ret = StatTransferNative.CopyVarLabel(fName, varIndex, BinaryData)
                    If ret > 0 Then
                        labelText = StatTransferNative.FromCString(BinaryData)
                        labelText = LineParser.CleanText(labelText)

                        _variables(row).Label = Trim(Microsoft.VisualBasic.Left(labelText, ret))
                    Else
                        _variables(row).Label = ""
                    End If

                Next
            End If
        Catch ex As Exception
            ' Exceptions set the flag (a missing transfer library is reported); execution then falls through to the cleanup below.
            ReportMissingLibrary(ex)
            HasError = True
        End Try
ExitSub:
        ' A failed close also sets HasError, so callers see the error even when reading succeeded.
        If NumType = 1 Then
            If StatTransferNative.CloseFiles(fName) = -1 Then
                HasError = True
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                MsgBox(ReportSettings.Messages(485))
            End If

        End If
        ' The environment is released last, after its files are closed.
        If fnum = 1 Then
            StatTransferNative.CloseEnvironment(fName)
            fnum = 0
        End If

    End Sub
End Class
End Namespace
