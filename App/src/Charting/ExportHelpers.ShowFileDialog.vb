' Shows the shared data-file dialog, turns the chosen path into a file-info record, and finds the
' filter position of a preferred extension. ShowFileDialog sets up ReportSettings.DataFileDialog
' (start folder, a title chosen by section, and the filter from BuildExtendedFilters), then loops
' until a name is accepted or the user cancels. It then resets the active form's _previousFileInfo
' from DefaultFile and has FillFileInfo fill it from the cleaned name and the extension of the
' chosen filter. FillFileInfo records the directory in ReportSettings.LastDirectory, which the
' next ShowFileDialog call may use as its start folder.
Namespace Charting
Partial Module ExportHelpers


  ''' <summary>
  ''' fileName and cancelled are outputs. On a cancel, a declined overwrite warning or any
  ''' exception, fileName gets back its value on entry and cancelled is True.
  ''' </summary>
  Public Sub ShowFileDialog(ByRef fileName As String, ByRef cancelled As Boolean, ByVal section As ImportSettings.DataSection, ByVal defaultExtension As String)
    ' Holds the entry value so that every exit path can restore fileName.
    Dim previousName As String = fileName
    Dim fileInfo As ImportSettings.FileInfoType
    Dim extension As String
    Dim extensions() As String
    Dim filter As String = ""
    ReDim extensions(0)

    Try
      'If the file already has a directory, start there.
      'If not, start in the last file's directory.
      If ReportSettings.ReportLayout.Directory <> "" And ReportSettings.ReportLayout.IsExample = False Then
        ReportSettings.DataFileDialog.InitialDirectory = ReportSettings.ReportLayout.Directory
      Else
        ReportSettings.DataFileDialog.InitialDirectory = ReportSettings.LastDirectory
      End If

      ' A section not listed here keeps whatever title the shared dialog last had.
      If section = ImportSettings.DataSection.Standard Then
        ReportSettings.DataFileDialog.Title = StringTable2.GetText(1231372)
      ElseIf section = ImportSettings.DataSection.Menu Then
        ReportSettings.DataFileDialog.Title = StringTable2.GetText(1231487)
      ElseIf section = ImportSettings.DataSection.Subset Then
        ReportSettings.DataFileDialog.Title = StringTable2.GetText(1231526)
      ElseIf section = ImportSettings.DataSection.SubsetExport Then
        ReportSettings.DataFileDialog.Title = StringTable2.GetText(1231555)
      End If

      Call BuildExtendedFilters(extensions, filter, section)
      ReportSettings.DataFileDialog.Filter = filter

      ' The loop repeats only when exporting in the Menu section, the chosen name matches the open
      ' layout's full name, and the user clicks OK on the warning. The dialog then reopens with
      ' its settings applied again.
      Do
        ' Reset on every pass, so a reopened dialog starts again at the default extension's
        ' filter.
        ReportSettings.DataFileDialog.FilterIndex = FindColumnIndex(extensions, defaultExtension)
        ReportSettings.DataFileDialog.DereferenceLinks = True
        ReportSettings.DataFileDialog.AddExtension = True
        ReportSettings.DataFileDialog.AutoUpgradeEnabled = True

        'Initialize filename.
        If ReportSettings.ReportLayout.Name(7) <> "" Then
          If ReportSettings.SheetState.IsExporting = False Then
            ReportSettings.DataFileDialog.FileName = ReportSettings.ReportLayout.Name(7)
          Else
            ReportSettings.DataFileDialog.FileName = ReportSettings.ReportLayout.Name(7) & StringTable2.GetText(1231598)
          End If
        Else
          If Not ReportSettings.SheetState.IsExporting Then
            ReportSettings.DataFileDialog.FileName = StringTable2.GetText(272235)
          Else
            ReportSettings.DataFileDialog.FileName = StringTable2.GetText(1231617)
          End If
        End If


        ' When a sync is pending, no dialog is shown. The layout's full name is reused, and
        ' FilterIndex keeps the value set above, which then selects the extension.
        If AppContext.ChartFormFactory.ActiveForm().PendingSync = True Then
          ReportSettings.DataFileDialog.FileName = ReportSettings.ReportLayout.Name(0)
        Else
          If ReportSettings.DataFileDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            cancelled = True
            fileName = previousName
            previousName = ""
            Exit Sub
          End If
        End If
        'Get file extension corresponding with filterindex.
        extension = extensions(ReportSettings.DataFileDialog.FilterIndex)
        fileName = LineParser.CleanText(ReportSettings.DataFileDialog.FileName)

        If ReportSettings.SheetState.IsExporting And section = ImportSettings.DataSection.Menu Then
          ' The comparison ignores case and surrounding spaces, so " C:\A.X" matches "c:\a.x".
          If UCase(Trim(fileName)) = UCase(Trim(ReportSettings.ReportLayout.Name(0))) Then
            Dim message As String
            message = StringTable2.GetText(1231652)
            message = message & StringTable2.GetText(278581)
            message = message & StringTable2.GetText(1231775)
            message = message & StringTable2.GetText(1231909)
            If MsgBox(message, MsgBoxStyle.OkCancel, StringTable2.GetText(1231986)) = MsgBoxResult.Cancel Then
              cancelled = True
              fileName = previousName
              previousName = ""
              Exit Sub
            End If
          Else
            Exit Do
          End If
        Else
          Exit Do
        End If
      Loop

      ' _previousFileInfo always starts from the default record, so fields that FillFileInfo does
      ' not set come from DefaultFile and not from an earlier file.
      AppContext.ChartFormFactory.ActiveForm()._previousFileInfo = CType(AppContext.ChartFormFactory.ActiveForm().DefaultFile.Clone(), ImportSettings.FileInfoType)
      Call FillFileInfo(fileName, AppContext.ChartFormFactory.ActiveForm()._previousFileInfo, extension)
      previousName = ""
      cancelled = False
      ' The filter index is remembered, both in ReportSettings and in the saved settings, only for
      ' the two subset sections.
      If section = ImportSettings.DataSection.Subset Or section = ImportSettings.DataSection.SubsetExport Then
        ReportSettings.LastFilterIndex = ReportSettings.DataFileDialog.FilterIndex
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(175044), _
        StringTable2.GetText(1221511), CStr(ReportSettings.LastFilterIndex), True)
      End If
      Exit Sub
    Catch ex As Exception
      cancelled = True
      fileName = previousName
      previousName = ""
      Exit Sub
    End Try
  End Sub

  ''' <summary>
  ''' Fills info from a full path. It relies on LineParser.GetColumnCount returning the piece count
  ''' and filling parts from index 1.
  ''' </summary>
  Public Sub FillFileInfo(ByVal fileName As String, ByRef info As ImportSettings.FileInfoType, ByVal filterExtension As String)
    Dim parts(0) As String
    Dim fileExtension As String
    Dim count As Integer
    Dim index As Integer

    count = LineParser.GetColumnCount(fileName, StringTable2.GetText(172067), parts)
    ' The extension is the last piece after splitting on the extension separator, trimmed and
    ' upper-cased for the Select below.
    fileExtension = UCase(Trim(parts(count)))

    'Array element 0 is full name.
    info.Name(0) = fileName
    ' Name(1) to Name(5) hold the path wrapped at widths 100, 80, 60, 40 and 20, for example 100 -
    ' 20 * (3 - 1) = 60 for Name(3).
    For index = 1 To 5
      info.Name(index) = CStr(FileHelpers.WrapText(fileName, 100 - 20 * (index - 1)))
    Next

    'Array element [6] is filename without path'
    count = LineParser.GetColumnCount(fileName, StringTable2.GetText(148695), parts)
    info.Name(6) = parts(count)

    info.Directory = parts(1)
    ' The path pieces are rejoined without the last one. For pieces A, B, C, Directory becomes A,
    ' separator, B and Name(6) is C. With one piece the loop does not run, and Directory equals
    ' Name(6).
    For index = 2 To count - 1
      info.Directory = info.Directory & StringTable2.GetText(148695) & parts(index)
    Next

    count = LineParser.GetColumnCount(info.Name(6), StringTable2.GetText(172067), parts)
    ' Likewise rejoins all but the last piece of the short name, so pieces a, b, c give a base
    ' name of a, separator, b.
    info.Name(7) = parts(1)
    For index = 2 To count - 1
      info.Name(7) = info.Name(7) & StringTable2.GetText(172067) & parts(index)
    Next
    info.Type = ValueModule._FileList.Untitled
    info.Extension = fileExtension
    info.HasSheets = False
    info.HasTables = False
    info.NeedsEncoding = False

    Select Case fileExtension
      Case StringTable2.GetText(173115)
        info.Type = ValueModule._FileList.RENLEVO_8

      Case StringTable2.GetText(272230)
        info.Type = ValueModule._FileList.Standard
      Case StringTable2.GetText(272223)
        info.Type = ValueModule._FileList.Compressed
      Case StringTable2.GetText(1232031), StringTable2.GetText(1232038)
        info.Type = ValueModule._FileList.Access
        info.HasTables = True
      Case StringTable2.GetText(1232049)
        info.Type = ValueModule._FileList.dBase
        info.NeedsEncoding = True
      Case StringTable2.GetText(1232056)
        info.Type = ValueModule._FileList.Epi_Info
        info.NeedsEncoding = True
      Case StringTable2.GetText(1232063)
        info.Type = ValueModule._FileList.Excel_XLS
        info.HasSheets = True
      Case StringTable2.GetText(1232070)
        info.Type = ValueModule._FileList.Excel_XLSX
        info.HasSheets = True
      ' This extension is shared by two types, so the filter text chosen in the dialog decides
      ' between them. If neither marker is found, the type stays Untitled while Extension keeps
      ' the file's own extension.
      Case StringTable2.GetText(1232079)
        Dim filterText As String
        filterText = UCase(Trim(filterExtension))
        If InStr(filterText, StringTable2.GetText(1232086)) <> 0 Then
          info.Type = ValueModule._FileList.Gauss
          info.Extension = StringTable2.GetText(1232086)
          info.NeedsEncoding = True
        ElseIf InStr(filterText, StringTable2.GetText(1232097)) <> 0 Then
          info.Type = ValueModule._FileList.SPLUS
          info.Extension = StringTable2.GetText(1232097)
          info.NeedsEncoding = True
        End If

      Case StringTable2.GetText(1232108), StringTable2.GetText(1232117)
        info.Type = ValueModule._FileList.Html
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232124)
        info.Type = ValueModule._FileList.JMP
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232131)
        info.Type = ValueModule._FileList.LimDep
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232138), StringTable2.GetText(1232145)
        info.Type = ValueModule._FileList.Lotus123
        info.HasSheets = True
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232152)
        info.Type = ValueModule._FileList.Matlab
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232159)
        info.Type = ValueModule._FileList.Minitab
        info.NeedsEncoding = True

      Case StringTable2.GetText(401918)
        info.Type = ValueModule._FileList.Paradox
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232166)
        info.Type = ValueModule._FileList.Quattro
        info.HasSheets = True
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232173)
        info.Type = ValueModule._FileList.R
        info.NeedsEncoding = True

      Case StringTable2.GetText(1204787)
        info.Type = ValueModule._FileList.SAS
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232184)
        info.Type = ValueModule._FileList.SAS_7to9
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232201), StringTable2.GetText(1232208)
        info.Type = ValueModule._FileList.SAS_Transport
        info.HasTables = True
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232215)
        info.Type = ValueModule._FileList.SPSS
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232222)
        info.Type = ValueModule._FileList.SPSS_Portable
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232229)
        info.Type = ValueModule._FileList.Stata
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232236)
        info.Type = ValueModule._FileList.Statistica
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232243), StringTable2.GetText(1232250)
        info.Type = ValueModule._FileList.Symphony
        info.NeedsEncoding = True

      Case StringTable2.GetText(1232257), StringTable2.GetText(1232264)
        info.Type = ValueModule._FileList.Systat
        info.NeedsEncoding = True

      ' Here too the filter text decides: fixed-width if it contains the marker, otherwise
      ' delimited.
      Case StringTable2.GetText(1232271)
        Dim asciiText As String
        asciiText = UCase(Trim(filterExtension))
        If InStr(asciiText, StringTable2.GetText(1232278)) <> 0 Then
          info.Type = ValueModule._FileList.ASCII_Fixed
        Else
          info.Type = ValueModule._FileList.ASCII_Delimited
        End If
      Case StringTable2.GetText(1232289)
        info.Type = ValueModule._FileList.ASCII_Fixed
      Case StringTable2.GetText(1232296)
        info.Type = ValueModule._FileList.ASCII_CSV
    End Select

    ' A case-insensitive match against the example folder marks the file as an example.
    If UCase(info.Directory) = UCase(ReportSettings.ExampleDirectory) Then
      info.IsExample = True
    Else
      info.IsExample = False
    End If

    ' Only a recognised, non-example file updates the folder that ShowFileDialog falls back to.
    If info.IsExample = False And info.Type <> ValueModule._FileList.Untitled Then
      'Save the current directory'
      ReportSettings.LastDirectory = info.Directory
    End If
  End Sub

  ''' <summary>
  ''' Returns a 1-based filter position for the dialog, defaulting to 1 when no case or element
  ''' matches.
  ''' </summary>
  Public Function FindFilterIndex(ByVal extensions() As String, ByVal extension As String) As Integer
    'Return index of preferred file extension'
    Dim index As Integer = 1
    Dim upper As Integer
    Dim target As String = ""
    Dim counter As Integer
    Dim selected As String

    upper = extensions.GetUpperBound(0)
    selected = extension

    Select Case selected
      Case StringTable2.GetText(173115)
        target = StringTable2.GetText(1232303)
      Case StringTable2.GetText(1232320)
        target = StringTable2.GetText(1232333)
      Case StringTable2.GetText(1232348)
        target = StringTable2.GetText(1232359)
      Case StringTable2.GetText(1232370)
        ' This case does no search: target stays empty, and the run number is returned directly,
        ' with 0 mapped to 1.
        index = ReportSettings.RunNumber
        If index = 0 Then
          index = 1
        End If
      Case StringTable2.GetText(272230)
        target = StringTable2.GetText(1232381)
      Case StringTable2.GetText(272223)
        target = StringTable2.GetText(1232394)
      Case StringTable2.GetText(513717)
        target = StringTable2.GetText(1232409)
    End Select

    'Search through all extensions in filter to find a default
    'extension'
    If target <> "" Then
      ' Starts at 1 to line up with the dialog's 1-based FilterIndex. The first element whose
      ' trimmed, upper-cased text contains target wins.
      For counter = 1 To upper
        If InStr(UCase(Trim(extensions(counter))), target) <> 0 Then
          index = counter
          Return index
        End If
      Next
    End If
    Return index
  End Function
End Module
End Namespace
