' Runs the grid form's save workflow. SaveMaybe asks whether to keep changes before they would be
' lost, and sends a Yes to SaveCurrentFile or SaveFileAs. SaveCurrentFile writes back under the
' current name when it can and otherwise falls back to SaveFileAs. SaveFileAs chooses the scope
' (whole sheet or a row/column subset) and the file name, writes through SaveDataFile, and then
' updates the layout, the recent-file menu and the title. The methods share _isLocked (a failed
' write), _isUntitled (a cancel) and three dirty flags, and they return 0 for saved, -1 for
' cancelled and -2 for failed.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SaveFileAs resets this to 0 after each completed Standard save.
    ''' </summary>
    Public CompatibilityFlag As Integer

    ''' <summary>
    ''' Saves the open report under its current name and returns 0, or passes on the -1 or -2 from
    ''' SaveFileAs, or returns -2 when a write fails.
    ''' </summary>
    Private Function SaveCurrentFile() As Integer

        Dim FileName As String

        Try

            ExportHelpers.ShowStatus(StringTable2.GetText(270169), False, False)

            ' A save of the current file covers the whole sheet, so any subset choice left from an
            ' earlier export is dropped.
            ReportSettings.SheetState.SubsetActive = False
            FileName = ReportSettings.ReportLayout.Name(0)

            Select Case FileName
                ' The test is true for any non-empty name; a report that has never been named goes
                ' to Case Else, where SaveFileAs asks for a name.
                Case Is > ""

                    SaveCurrentFile = 0
                    Cursor.Current = Cursors.WaitCursor

                    ' Cleared before the write so that a failure left over from an earlier save
                    ' does not turn this save into -2.
                    _isLocked = False
                    ' Only a native library layout that is not an example is written in place;
                    ' imported types and examples go through SaveFileAs with a name prompt.
                    If ReportSettings.ReportLayout.Type = ValueModule._FileList.RENLEVO_8 And Not ReportSettings.ReportLayout.IsExample Then
                        ExportHelpers.WriteLibrary(FileName, _isLocked, False)
                    Else
                        SaveCurrentFile = SaveFileAs(ImportSettings.DataSection.Standard)
                    End If

                    ' A failed write or a nonzero SaveFileAs result skips the success status and
                    ' keeps the dirty flags set, and the result is returned unchanged unless
                    ' _isLocked is set.
                    If _isLocked = True Or SaveCurrentFile <> 0 Then Exit Try
                    ExportHelpers.ShowStatus(StringTable2.GetText(270192), False, False)
                    FileName = ""
                    ReportSettings.DataEntryMode = 0
                    Context.ProcessRefreshFlag = False
                    WorkbookState.IsTruncated = False

                Case Else
                    SaveCurrentFile = SaveFileAs(ImportSettings.DataSection.Standard)

            End Select

        Catch exk As Exception

            ' An exception sets _isLocked, so the handler below shows the message and returns -2.
            _isLocked = True


        End Try

        ' Error handler: a failed write or an exception returns -2, as SaveFileAs does.
        If _isLocked = True Then
            SaveCurrentFile = -2
            ExportHelpers.ShowStatus(StringTable2.GetText(270267), False, False)
            MessageBox.Show(StringTable2.GetText(270368), StringTable2.GetText(270498), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End If
    End Function
    ''' <summary>
    ''' Saves the sheet or a subset of it under a chosen name and returns 0, -1 when cancelled or
    ''' given an empty name, or -2 on error; _isUntitled acts as the cancel flag for the whole call.
    ''' </summary>
    Friend Function SaveFileAs(ByVal Section As ImportSettings.DataSection) As Short

        Dim FileName As String

        Try

            _isUntitled = False

            ' A nonzero SelectionCache.Mode skips both the subset dialog and the file dialog and
            ' saves straight to SelectionCache.FileName.
            If ReportSettings.SelectionCache.Mode = 0 Then

                ' Menu and SubsetExport let the user pick rows and columns, while Standard and
                ' Subset always export everything.
                If Section = ImportSettings.DataSection.Menu Or Section = ImportSettings.DataSection.SubsetExport Then

                    Dim SubsetForm As New ExportSubsetFrm(Section)
                    If SubsetForm.ShowDialog() = DialogResult.OK Then
                        ReportSettings.SheetState.SubsetActive = True
                        ReportSettings.SheetState.RowOption = SubsetForm.RowOption
                        ReportSettings.SheetState.ColumnOption = SubsetForm.ColumnOption
                    Else
                        _isUntitled = True
                    End If
                    ' Disposed before the cancel test so that the form is released on both paths.
                    SubsetForm.Dispose()

                    If _isUntitled Then Exit Try

                Else

                    ReportSettings.SheetState.SubsetActive = False
                    ReportSettings.SheetState.RowOption = ImportSettings.ExportOption.All
                    ReportSettings.SheetState.ColumnOption = ImportSettings.ExportOption.All

                End If

            End If

            ' If the user picks All rows and All columns, the result is not really a subset, so
            ' Menu becomes Standard and SubsetExport becomes Subset; that choice drives the
            ' status, the post-save branch and the error message below.
            If ReportSettings.SheetState.SubsetActive AndAlso (ReportSettings.SheetState.RowOption = ImportSettings.ExportOption.All And ReportSettings.SheetState.ColumnOption = ImportSettings.ExportOption.All) Then
                ReportSettings.SheetState.SubsetActive = False
                If Section = ImportSettings.DataSection.Menu Then Section = ImportSettings.DataSection.Standard
                If Section = ImportSettings.DataSection.SubsetExport Then Section = ImportSettings.DataSection.Subset
            End If

            Select Case Section
                Case ImportSettings.DataSection.Standard
                    ExportHelpers.ShowStatus(StringTable2.GetText(270529), False, False)
                Case ImportSettings.DataSection.Subset
                    ExportHelpers.ShowStatus(StringTable2.GetText(270558), False, False)
                Case ImportSettings.DataSection.Menu
                    ExportHelpers.ShowStatus(StringTable2.GetText(270593), False, False)
                Case ImportSettings.DataSection.SubsetExport
                    ExportHelpers.ShowStatus(StringTable2.GetText(270636), False, False)
            End Select

            SaveFileAs = 0

            If ReportSettings.SelectionCache.Mode = 0 Then
                FileName = ReportSettings.ReportLayout.Name(0)
            Else
                FileName = ReportSettings.SelectionCache.FileName
            End If

            If ReportSettings.SelectionCache.Mode = 0 Then
                ' In interactive mode the file dialog runs before any write, and _isUntitled is
                ' tested right after it, so a cancel there returns -1 without writing.
                ExportHelpers.ShowFileDialog(FileName, _isUntitled, Section, _exportTarget)
            End If

            If _isUntitled Then Exit Try

            ' An empty name counts as a cancel (the Else branch), not as an error.
            If FileName > "" Then

                Cursor.Current = Cursors.WaitCursor
                SaveDataFile(FileName)
                ' SaveDataFile reports a failed write through _isLocked, and raising sends control
                ' to the Catch block, so the caller gets -2 and the message for its section.
                If _isLocked Then Err.Raise(0)
                If _isUntitled Then Exit Try

                Select Case Section

                    Case ImportSettings.DataSection.Standard

                        ReportSettings.DataEntryMode = 0
                        Context.ProcessRefreshFlag = False
                        WorkbookState.IsTruncated = False
                        ' The current header is copied into _previousFileInfo, and then the whole
                        ' layout is replaced by a clone of it, so the working layout takes the
                        ' saved file's details but keeps the header in use; cloning keeps the two
                        ' objects separate afterwards.
                        _previousFileInfo.Header = CType(ReportSettings.ReportLayout.Header.Clone(), ImportSettings.ImportHeader)
                        ReportSettings.ReportLayout = CType(_previousFileInfo.Clone(), ImportSettings.FileInfoType)
                        SaveFileMenu(ReportSettings.ReportLayout.Name(0))
                        UpdateTitle()
                        CompatibilityFlag = 0
                        ExportHelpers.ShowStatus(StringTable2.GetText(270685), False, False)
                        ReportSettings.DataEntryMode = 0
                        Context.ProcessRefreshFlag = False
                        WorkbookState.IsTruncated = False

                    ' Subset saves leave the working layout, the title and the dirty flags
                    ' untouched and only tell the user which file was written.
                    Case ImportSettings.DataSection.Subset, ImportSettings.DataSection.SubsetExport

                        ExportHelpers.ShowStatus(StringTable2.GetText(270736), False, False)
                        MessageBox.Show(StringTable2.GetText(270791) & FormatHelpers.FileName2(_previousFileInfo.Name(0), False) & StringTable2.GetText(172067), StringTable2.GetText(270856), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Menu saves add the saved name to the recent-file menu but neither replace
                    ' ReportLayout nor clear the dirty flags.
                    Case ImportSettings.DataSection.Menu

                        ExportHelpers.ShowStatus(StringTable2.GetText(270685), False, False)
                        SaveFileMenu(_previousFileInfo.Name(0))

                End Select

            Else

                _isUntitled = True

            End If

        Catch ex As Exception

            SaveFileAs = -2
            ' Reset so that the next save is interactive even when a non-interactive save failed.
            ReportSettings.SelectionCache.Mode = 0
            Cursor.Current = Cursors.Default

            Select Case Section
                Case ImportSettings.DataSection.Standard, ImportSettings.DataSection.Menu
                    MessageBox.Show(StringTable2.GetText(270891), StringTable2.GetText(271023), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Case ImportSettings.DataSection.Subset, ImportSettings.DataSection.SubsetExport
                    MessageBox.Show(StringTable2.GetText(271062), StringTable2.GetText(271204), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Select

        End Try

        ' Tested after the Try so that every cancel (subset dialog, file dialog, empty name, or
        ' _isUntitled set during the write) ends here, and -1 overrides the 0 set earlier.
        If _isUntitled Then
            Select Case Section
                Case ImportSettings.DataSection.Standard, ImportSettings.DataSection.Menu
                    ExportHelpers.ShowStatus(StringTable2.GetText(271247), False, False)
                Case ImportSettings.DataSection.Subset, ImportSettings.DataSection.SubsetExport
                    ExportHelpers.ShowStatus(StringTable2.GetText(271314), False, False)
            End Select
            SaveFileAs = -1
        End If

    End Function
    ''' <summary>
    ''' Makes HD differ from the variable names by appending random letters; HD is changed in place.
    ''' </summary>
    Public Sub CheckTempName(ByRef HD As String)

        '  This program appends a random letter to HD if it equals any other
        '     page name.
        Dim I, MatchFound, LoopCount As Integer

        LoopCount = 0
' Each retry scans again from the first name, because the lengthened name may now equal an entry
' already checked.
DoLoop1:
        MatchFound = 0

        ' Variable names are 1-based. If SortColumnIndex is zero or less, nothing is compared and HD
        ' is left as it is.
        For I = 1 To ReportSettings.SortColumnIndex

            If HD = ReportSettings.VarNames(I) Then
                ' For a value of 0.5 from NextSingle, 0.5 * 25 = 12.5, which CInt rounds to 12,
                ' and 12 + 65 gives Chr(77), "M"; if NextSingle stays in 0 to 1, the letter falls
                ' in "A" to "Z".
                HD = HD & Chr((CInt(RandomSource.NextSingle() * 25) + 65))
                MatchFound = 1
                LoopCount = LoopCount + 1
                Exit For
            End If

        Next I

        ' LoopCount is 5 after the fifth append, so at most five letters are added, and the result
        ' may still match a name.
        If MatchFound <> 0 And LoopCount <= 4 Then GoTo DoLoop1

    End Sub
    ''' <summary>
    ''' Asks before the current report is discarded and returns 0 to go on, -1 to stop, or the
    ''' result of the save the user chose.
    ''' </summary>
    Friend Function SaveMaybe() As Short

        Dim Response As DialogResult
        Dim Msg As String
        Dim Label As MessageBoxButtons

        SaveMaybe = 0

        ' Layouts that are neither native nor untitled always get a prompt, whatever the dirty
        ' flags say.
        If ReportSettings.ReportLayout.Type <> ValueModule._FileList.RENLEVO_8 And ReportSettings.ReportLayout.Type <> ValueModule._FileList.Untitled Then

            Msg = StringTable2.GetText(271373) & FormatHelpers.FileName2(ReportSettings.ReportLayout.Name(6), False) & StringTable2.GetText(271444)
            Msg = Msg & StringTable2.GetText(271507)
            Msg = Msg & StringTable2.GetText(271651)

            ' With TempFlag set there is no Cancel button, so the user must choose Yes or No.
            If ReportSettings.TempFlag Then
                Label = MessageBoxButtons.YesNo
            Else
                Label = MessageBoxButtons.YesNoCancel
            End If

            Response = MessageBox.Show(Msg, StringTable2.GetText(271744), Label, MessageBoxIcon.Exclamation)

            Select Case Response

                Case System.Windows.Forms.DialogResult.Yes

                    ' A Yes here goes through SaveFileAs with a name prompt rather than saving in
                    ' place.
                    SaveMaybe = SaveFileAs(ImportSettings.DataSection.Standard)
                    ReportSettings.DataEntryMode = 0
                    Context.ProcessRefreshFlag = False
                    WorkbookState.IsTruncated = False

                Case System.Windows.Forms.DialogResult.No

                    SaveMaybe = 0
                    ReportSettings.DataEntryMode = 0
                    Context.ProcessRefreshFlag = False
                    WorkbookState.IsTruncated = False

                Case Else

                    SaveMaybe = -1

            End Select

            ' This reset runs on every answer, including Cancel and a failed save; the type test
            ' above ignores these flags, so the prompt comes back on the next call while the type
            ' stays the same.
            ReportSettings.DataEntryMode = 0
            Context.ProcessRefreshFlag = False
            WorkbookState.IsTruncated = False

        ElseIf ReportSettings.DataEntryMode = 1 Or Context.ProcessRefreshFlag = True Or WorkbookState.IsTruncated = True Then

            ' Native or untitled reports get a prompt only when at least one of the three dirty
            ' flags is set; a clean report returns 0 without asking.
            Msg = StringTable2.GetText(271783) & FormatHelpers.FileName2(ReportSettings.ReportLayout.Name(6), False) & StringTable2.GetText(269294)

            If ReportSettings.TempFlag Then
                Label = MessageBoxButtons.YesNo
            Else
                Label = MessageBoxButtons.YesNoCancel
            End If

            Response = MessageBox.Show(Msg, StringTable2.GetText(271882), Label, MessageBoxIcon.Exclamation)

            Select Case Response

                Case System.Windows.Forms.DialogResult.Yes

                    ' SaveCurrentFile returns only 0, -1 or -2, so the conversion to Short cannot
                    ' overflow.
                    SaveMaybe = CShort(SaveCurrentFile())
                    ' A failed or cancelled save keeps the flags, so the next New, Open or Exit asks again.
                    If SaveMaybe = 0 Then
                        ReportSettings.DataEntryMode = 0
                        Context.ProcessRefreshFlag = False
                        WorkbookState.IsTruncated = False
                    End If
                    Exit Function

                Case System.Windows.Forms.DialogResult.No

                    SaveMaybe = 0
                    ReportSettings.DataEntryMode = 0
                    Context.ProcessRefreshFlag = False
                    WorkbookState.IsTruncated = False
                    Exit Function

            End Select

            ' Cancel, or any answer other than Yes or No, falls through to here and leaves the
            ' dirty flags set.
            SaveMaybe = -1

        End If

    End Function


End Class
End Namespace
