' Writes the row heights of the active chart form's data sheet to a DataFile, converts formula
' separators between the local settings and a fixed set of string-table characters, builds file
' dialog filter lists, and drives the open and save dialogs held in ReportSettings.
' ChooseExportFile calls BuildFilters to get both the filter array and the joined filter string.
' It then uses the dialog's FilterIndex to look up the chosen entry in that array. This works only
' because the array is filled from index 1, matching the dialog's 1-based FilterIndex. Results go
' back through ByRef parameters, and exceptions become a Cancel result or a set close flag.
Namespace Charting
Partial Module ExportHelpers


#Region "     Save - Export"


    ' Append the number of rows whose height differs from the default row height,
    ' followed by the row number and the height of each of these rows
    Public Sub ExportRowHeights(ByVal PackedData As DataFile)
        ' Counts the rows that get written. Entries are stored from index 1 upward, so slot 0 of
        ' both arrays is never used.
        Dim AppliedRowCount As Integer
        Dim LastRowNbr As Integer
        Dim RowIndex As Integer
        Dim CaseNum As Integer
        Dim RowNum As Integer
        Dim SingleColArray() As Single
        Dim RowNbr() As Integer

        Dim ExportSheet As FarPoint.Win.Spread.SheetView
        ExportSheet = AppContext.ChartFormFactory.ActiveForm().DataSheet

        ' Index of the last non-empty row. For an empty sheet this is -1, both loops are skipped,
        ' and only a count of 0 is written.
        LastRowNbr = ExportSheet.NonEmptyRowCount - 1

        ' Sized LastRowNbr + 1 because entries start at index 1 and there can be at most
        ' LastRowNbr + 1 of them.
        ReDim SingleColArray(LastRowNbr + 1)
        ReDim RowNbr(LastRowNbr + 1)

        ' Not transposed, or exporting in Original mode: every row is checked and written under
        ' its own sheet index.
        If Not ReportSettings.SheetState.IsTransposed Or ReportSettings.SheetState.ExportMode = ImportSettings.ExportOption.Original Then
            For RowIndex = 0 To LastRowNbr
                If Not ExportSheet.Rows(RowIndex).Height = ExportSheet.Rows.Default.Height Then
                    AppliedRowCount = AppliedRowCount + 1
                    RowNbr(AppliedRowCount) = RowIndex
                    SingleColArray(AppliedRowCount) = ExportSheet.Rows(RowIndex).Height
                End If
            Next
        Else
            ' Otherwise, rows that fail the filter are skipped, and RowNum counts them. Each
            ' written row number is shifted down by the rows skipped so far, so it matches the
            ' filtered output. Example: if only row 1 fails the filter and row 3 has a custom
            ' height, the written row number is 3 - 1 = 2.
            For CaseNum = 0 To LastRowNbr
                ' PassesFilter is given a 1-based case number, hence CaseNum + 1.
                If ConditionChecker.PassesFilter(CaseNum + 1) Then
                    If Not ExportSheet.Rows(CaseNum).Height = ExportSheet.Rows.Default.Height Then
                        AppliedRowCount = AppliedRowCount + 1
                        RowNbr(AppliedRowCount) = CaseNum - RowNum
                        SingleColArray(AppliedRowCount) = ExportSheet.Rows(CaseNum).Height
                    End If
                Else
                    RowNum = RowNum + 1
                End If
            Next
        End If
        ' The count is written before the pairs, so a reader knows how many row-number and height
        ' pairs follow.
        PackedData.Write(AppliedRowCount)

        For RowIndex = 1 To AppliedRowCount
            PackedData.Write(RowNbr(RowIndex))
            ' Each height is passed through DpiScaler.ToStandardDpi and written as a Single.
            PackedData.Write(CSng(DpiScaler.ToStandardDpi(SingleColArray(RowIndex))))
        Next

        ' Shrinks the working arrays once the data has been written.
        ReDim SingleColArray(0)
        ReDim RowNbr(0)
        ExportSheet = Nothing
    End Sub

    ' Convert the separators of a formula string between the local and the English form.
    ' Separators inside quoted text are left unchanged.
    Friend Function ReplaceDelimiters(ByVal Source As String, _
                                      ByVal LocalToEnglish As Boolean, _
                                      Optional ByVal IsGridFrm As Boolean = False) As String
        Dim Result As String
        Dim i As Integer
        Dim ParenCount As Integer
        Dim FoundParen As Boolean
        Dim QuoteOn As Boolean
        Dim StringLen As Integer
        Dim CurrentChar As String

        ' Local to English walks the string one character at a time so it can track quoted
        ' regions. The reverse direction uses plain Replace calls and does not look at quoting.
        If LocalToEnglish Then
            Result = ""
            StringLen = Len(Source)
            For i = 1 To StringLen
                CurrentChar = Mid(Source, i, 1)
                ' The string-table character 175864 opens a quoted region on first sight, with
                ' ParenCount set to 1. While quoted, each further occurrence adds 1 if no other
                ' character has been seen yet (FoundParen False) and subtracts 1 otherwise, and
                ' the region closes at 0. Example: marker, X, marker opens with count 1, X sets
                ' FoundParen, and the second marker brings the count to 0. FoundParen is never
                ' reset within a call.
                If CurrentChar = StringTable2.GetText(175864) Then
                    If QuoteOn Then
                        If Not FoundParen Then
                            ParenCount = ParenCount + 1
                        Else
                            ParenCount = ParenCount - 1
                        End If
                        If ParenCount = 0 Then
                            QuoteOn = False
                        End If
                    Else
                        QuoteOn = True
                        ParenCount = 1
                    End If
                    Result = Result & StringTable2.GetText(175864)
                ElseIf CurrentChar = ReportSettings.Separator Then
                    If QuoteOn Then
                        Result = Result & CurrentChar
                    Else
                        Result = Result & StringTable2.GetText(313064)
                    End If
                ElseIf CurrentChar = ValueModule.DefaultCode Then
                    If QuoteOn Or IsGridFrm Then
                        Result = Result & CurrentChar
                    Else
                        Result = Result & StringTable2.GetText(185261)
                    End If
                ElseIf CurrentChar = ValueModule.Separator Then
                    If QuoteOn Or IsGridFrm Then
                        Result = Result & CurrentChar
                    Else
                        Result = Result & StringTable2.GetText(175692)
                    End If
                Else
                    ' Any other character inside a quoted region sets FoundParen, which changes
                    ' how later markers adjust ParenCount. The character itself is copied
                    ' unchanged in both branches.
                    If QuoteOn Then
                        FoundParen = True
                        Result = Result & CurrentChar
                    Else
                        Result = Result & CurrentChar
                    End If
                End If
            Next i
        Else
            ' The replacements run one after another on the whole string, so text produced by an
            ' earlier Replace can be matched by a later one. With IsGridFrm set, only the list
            ' separator is restored, mirroring the forward direction.
            Result = Replace(Source, StringTable2.GetText(313064), ReportSettings.Separator)
            If Not IsGridFrm Then
                Result = Replace(Result, StringTable2.GetText(185261), ValueModule.DefaultCode)
                Result = Replace(Result, StringTable2.GetText(175692), ValueModule.Separator)
            End If
        End If

        ReplaceDelimiters = Result
    End Function

    ' Load the array FormatStr() with the file dialog filters and join them into Header
    Public Sub BuildFilters(ByRef FormatStr() As String, _
                            ByRef Header As String, _
                            ByVal FileType As ImportSettings.LoadMode)
        Dim Index As Integer
        Dim Nmax As Integer
        Dim i As Integer

        ' Filling starts at index 1 so that FormatStr(n) matches dialog FilterIndex n. Element 0
        ' stays empty.
        Index = 1
        Nmax = 100
        ' 100 slots is a working upper bound. At most 25 are filled, then the array is trimmed
        ' below.
        ReDim FormatStr(Nmax)

        ' CreateDataset puts an extra entry ahead of the common entry 321966. That makes the
        ' common entry position 2 in this mode and position 1 in all others.
        If FileType = ImportSettings.LoadMode.CreateDataset Then
            FormatStr(Index) = StringTable2.GetText(1228443)
            Index = Index + 1
        End If
        FormatStr(Index) = StringTable2.GetText(321966)
        Index = Index + 1

        ' CreateDataset adds 23 more entries, making 25 in total with Index ending at 26. Other
        ' modes fill only one entry, with Index ending at 2.
        If FileType = ImportSettings.LoadMode.CreateDataset Then
            FormatStr(Index) = StringTable2.GetText(1228562)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228635)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228706)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228799)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228848)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228903)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228982)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229031)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229076)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229127)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229210)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229261)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229314)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229363)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229476)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229525)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229669)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229718)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229791)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229840)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229899)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229980)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230057)
            Index = Index + 1
        End If

        ' Index is one past the last filled slot, so the trimmed array keeps one empty trailing
        ' element. The join loop stops on that empty string.
        Nmax = Index
        ReDim Preserve FormatStr(Nmax)
        Header = FormatStr(1)
        ' Skip the first entry
        For i = 2 To Nmax
            If Len(FormatStr(i)) < 1 Then Exit For
            ' Appends each remaining entry to Header with table string 272517 between them. In
            ' non-CreateDataset modes the loop sees only the empty FormatStr(2), and Header equals
            ' FormatStr(1).
            Header = Header & StringTable2.GetText(272517) & FormatStr(i)
        Next
    End Sub

    ' Load the array FormatStr() with the file dialog filters and join them into Header
    Public Sub BuildExtendedFilters(ByRef FormatStr() As String, _
                                    ByRef Header As String, _
                                    ByVal FileType As ImportSettings.DataSection)
        Dim Index As Integer
        Dim Nmax As Integer
        Dim i As Integer

        ' Filling starts at index 1, as in BuildFilters, so positions match the dialog's
        ' FilterIndex.
        Index = 1
        Nmax = 100
        ReDim FormatStr(Nmax)

        ' Unlike BuildFilters, the common entry 321966 is always first here, whatever the section.
        FormatStr(Index) = StringTable2.GetText(321966)
        Index = Index + 1

        ' Subset and SubsetExport add 30 entries, for 31 in total with Index ending at 32. Any
        ' other section yields the single common entry.
        If FileType = ImportSettings.DataSection.Subset Or FileType = ImportSettings.DataSection.SubsetExport Then
            FormatStr(Index) = StringTable2.GetText(1228562)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228635)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230156)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230223)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230282)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230373)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228848)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230424)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230489)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1228982)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230542)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229031)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229076)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230619)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229210)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229261)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229314)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230668)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230729)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230802)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230847)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229669)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230912)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1230959)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229791)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229840)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1229899)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1231024)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1231075)
            Index = Index + 1
            FormatStr(Index) = StringTable2.GetText(1231146)
            Index = Index + 1
        End If

        ' Trims to one past the last entry, leaving an empty final slot that ends the join loop
        ' below.
        Nmax = Index
        ReDim Preserve FormatStr(Nmax)
        Header = FormatStr(1)
        ' Skip the first entry
        For i = 2 To Nmax
            If Len(FormatStr(i)) < 1 Then Exit For
            Header = Header & StringTable2.GetText(272517) & FormatStr(i)
        Next
    End Sub
#End Region


#Region "     File menu - General"

    ' Displays the Windows Open file dialog, the user selects a file, if the user clicks OK the mFileName parameter returns the full file name to the calling sub
    Public Function ShowOpenDialog(ByRef mFileName As String, _
                                   ByRef mFilterIndex As Integer, _
                                   ByVal FileList As ValueModule._FileList) As System.Windows.Forms.DialogResult
        Dim Directory As String
        Dim ShortFileNameAndExt As String
        Dim ReturnVal As DialogResult
        Try
            With ReportSettings.LoadDlg
                ' Value_Label gets its own title and filter. RENLEVO_8 and every other list get
                ' the same title and the common filter.
                Select Case FileList
                    Case ValueModule._FileList.Value_Label
                        .Title = StringTable2.GetText(1231221)
                        .Filter = StringTable2.GetText(1231272)
                    Case ValueModule._FileList.RENLEVO_8
                        .Title = StringTable2.GetText(1231333)
                        .Filter = StringTable2.GetText(321966)
                    Case Else
                        .Title = StringTable2.GetText(1231333)
                        .Filter = StringTable2.GetText(321966)
                End Select

                ' The caller's filter index is preselected. It is written back only when the user
                ' confirms.
                .FilterIndex = mFilterIndex
                .DereferenceLinks = True ' shortcut resolution is turned on, returns the target path
                .AddExtension = True ' adds the extension if omitted
                .CheckFileExists = True
                ' Let MSFT determine the defaults and use its updates
                .AutoUpgradeEnabled = True

                ' Set the filename
                FileHelpers.SplitPath(mFileName, Directory, ShortFileNameAndExt)
                .FileName = ShortFileNameAndExt

                If FileHelpers.IsValidDirectoryPath(Directory) Then
                    .InitialDirectory = Directory
                Else
                    .InitialDirectory = ReportSettings.RENLEVODataDirectory
                End If
                ReturnVal = .ShowDialog()

                ' On any result other than OK, mFileName and mFilterIndex are left exactly as the
                ' caller passed them.
                If ReturnVal = Windows.Forms.DialogResult.OK Then
                    mFilterIndex = .FilterIndex
                    ' The selected path goes through LineParser.CleanText before being returned.
                    mFileName = LineParser.CleanText(.FileName)
                End If
            End With
            Return ReturnVal

        Catch ex As System.Exception
            ' Any exception during setup or display is reported as Cancel, so callers handle it
            ' the same way as the user backing out.
            ShowOpenDialog = System.Windows.Forms.DialogResult.Cancel
        End Try
    End Function

    ' Displays the Windows Save file dialog, the user selects or names a destination file, if the user clicks OK the mFileName parameter returns the full file name to the calling sub
    Public Function ShowSaveDialog(ByRef mFileName As String, _
                                   ByRef mFilterIndex As Integer, _
                                   ByVal FileList As ValueModule._FileList) As System.Windows.Forms.DialogResult

        Dim Directory As String
        Dim ShortFileNameAndExt As String
        Dim ReturnVal As DialogResult
        Try
            ' Same flow as ShowOpenDialog, but CheckFileExists is not set here and OverwritePrompt
            ' asks before replacing an existing file.
            With ReportSettings.SaveFileDlg
                ' Both branches set the same title and filter, so every file list gets the common
                ' filter.
                Select Case FileList
                    Case ValueModule._FileList.RENLEVO_8
                        .Title = StringTable2.GetText(1231372)
                        .Filter = StringTable2.GetText(321966)
                    Case Else
                        .Title = StringTable2.GetText(1231372)
                        .Filter = StringTable2.GetText(321966)
                End Select

                ' The preselected filter index is returned updated only on OK.
                .FilterIndex = mFilterIndex
                .DereferenceLinks = True ' shortcut resolution is turned on, returns the target path
                .AddExtension = True ' adds the extension if omitted
                ' Let MSFT determine the defaults and use its updates
                .AutoUpgradeEnabled = True
                .OverwritePrompt = True

                ' Set the filename
                FileHelpers.SplitPath(mFileName, Directory, ShortFileNameAndExt)
                .FileName = ShortFileNameAndExt

                If FileHelpers.IsValidDirectoryPath(Directory) Then
                    .InitialDirectory = Directory
                Else
                    .InitialDirectory = ReportSettings.RENLEVODataDirectory
                End If
                ReturnVal = .ShowDialog()

                ' Outside OK, the ByRef arguments keep their incoming values.
                If ReturnVal = Windows.Forms.DialogResult.OK Then
                    mFilterIndex = .FilterIndex
                    mFileName = LineParser.CleanText(.FileName)
                End If
            End With
            Return ReturnVal

        Catch ex As System.Exception
            ' Exceptions are reported as Cancel.
            ShowSaveDialog = System.Windows.Forms.DialogResult.Cancel
        End Try
    End Function

#End Region


#Region "     File menu - Save"


    ' Initialize the file dialog properties, let the user choose the file and
    ' update the file information of the active grid
    Public Sub ChooseExportFile(ByRef mFileName As String, _
                                ByRef CloseFlag As Boolean, _
                                ByVal mFileType As ImportSettings.LoadMode, _
                                ByVal DefaultExt As String)

        Dim Filename As String
        Dim FilterArr() As String
        Dim FilterAll As String = ""
        ReDim FilterArr(0)

        Try
            ' Starts in the current layout's directory unless that directory is empty or the
            ' layout is an example. In those cases it starts in the data directory.
            If ReportSettings.ReportLayout.Directory <> "" And Not ReportSettings.ReportLayout.IsExample Then
                ReportSettings.LoadDlg.InitialDirectory = ReportSettings.ReportLayout.Directory
            Else
                ReportSettings.LoadDlg.InitialDirectory = ReportSettings.RENLEVODataDirectory
            End If

            ' Example files open again in the Examples directory
            If mFileType = ImportSettings.LoadMode.ExampleSave Then
                ReportSettings.LoadDlg.InitialDirectory = ReportSettings.Renlevo81ExampleDir
            End If

            ' Title is set only for SaveAs and CreateDataset. Other modes show whatever title
            ' LoadDlg already holds.
            If mFileType = ImportSettings.LoadMode.SaveAs Then
                ReportSettings.LoadDlg.Title = StringTable2.GetText(1231397)
            ElseIf mFileType = ImportSettings.LoadMode.CreateDataset Then
                ReportSettings.LoadDlg.Title = StringTable2.GetText(1231440)
            End If

            ' Fills an array with the filter choices based on the file type
            BuildFilters(FilterArr, FilterAll, mFileType)

            ReportSettings.LoadDlg.Filter = FilterAll
            ' FindFilterIndex picks the position of DefaultExt in FilterArr, which uses the same
            ' 1-based numbering as the dialog.
            ReportSettings.LoadDlg.FilterIndex = FindFilterIndex(FilterArr, DefaultExt)

            ReportSettings.LoadDlg.DereferenceLinks = True ' shortcut resolution is turned on, returns the target path
            ReportSettings.LoadDlg.AddExtension = True
            ' CheckFileExists is True, so the dialog accepts only a file that already exists.
            ReportSettings.LoadDlg.CheckFileExists = True
            ' Let MSFT determine the defaults and use its updates
            ReportSettings.LoadDlg.AutoUpgradeEnabled = True
            ' Initialize the file name
            ReportSettings.LoadDlg.FileName = ""

            ' Only Cancel is tested. Any other dialog result carries on as a selection.
            If (ReportSettings.LoadDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
                CloseFlag = True
                mFileName = ""
                Exit Sub
            End If

            ' FilterIndex indexes FilterArr directly because both are 1-based. Filename receives
            ' the chosen filter entry, not the selected path.
            Filename = FilterArr(ReportSettings.LoadDlg.FilterIndex)
            mFileName = LineParser.CleanText(ReportSettings.LoadDlg.FileName)

            ' CurrentFile is replaced by a clone of DefaultFile, so nothing from the previous file
            ' carries over and later edits do not touch DefaultFile.
            AppContext.ChartFormFactory.ActiveForm().CurrentFile = CType(AppContext.ChartFormFactory.ActiveForm().DefaultFile.Clone(), ImportSettings.FileInfoType)

            If mFileType = ImportSettings.LoadMode.ExampleSave Then
                AppContext.ChartFormFactory.ActiveForm().CurrentFile.IsExample = True
            ElseIf mFileType = ImportSettings.LoadMode.CreateDataset Then
                ' The selected filter index is remembered for the next time
                ReportSettings.ExcelFilterIndex = ReportSettings.LoadDlg.FilterIndex

                ' Stores the remembered filter index through DpiScaler.SaveSetting under the two
                ' table-provided keys.
                DpiScaler.SaveSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(175044), StringTable2.GetText(1221540), CStr(ReportSettings.ExcelFilterIndex), True)
            End If

            ' FillFileInfo fills CurrentFile from the cleaned path and the chosen filter entry.
            ' CloseFlag is cleared only after this succeeds.
            FillFileInfo(mFileName, AppContext.ChartFormFactory.ActiveForm().CurrentFile, Filename)
            CloseFlag = False

        Catch ex As System.Exception
            ' Any exception is treated like Cancel, setting CloseFlag and clearing the file name.
            CloseFlag = True
            mFileName = ""
            Exit Sub
        End Try
    End Sub

#End Region


End Module
End Namespace
