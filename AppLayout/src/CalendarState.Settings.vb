Imports NCSS1
Imports TxTextControl
Imports System.Collections.Specialized
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Module CalendarState
    ''' <summary>
    ''' Every field it touches is overwritten rather than merged, so calling it again reloads the
    ''' stored values and discards anything set in memory since the last load.
    ''' </summary>
    Public Sub LoadSettings2()
        Dim fieldCount As Integer
        Dim slotText As String
        Dim fields() As String
        Dim x As Integer
        ' The With block only shortens the Caption assignment; every other target is written with
        ' its full SharedState or ScreenSettings path.
        With SharedState.Layout
            ' Every read below passes the same general section enum, a section name and a key from
            ' ResourceStrings, a default, and the same 500 as the last argument; settings are
            ' grouped by the section-name resource, 73995 for this first block.
            .Caption = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(87073), "", 500)
            ' Val reads only the leading numeric part of the text and returns 0 for empty or
            ' non-numeric text, so a damaged entry silently becomes 0 rather than raising an
            ' error.
            SharedState.StartupMode = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(301110), ResourceStrings.GetString(1976), 500))
            SharedState.StartupView = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(301135), ResourceStrings.GetString(1976), 500))
            ' The Trim calls strip leading and trailing spaces from the stored folder paths.
            SharedState.DataFolder = Trim(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100846), "", 500))
            SharedState.OutputFolder = Trim(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100634), ResourceStrings.GetString(20279), 500))
            ' Runs right after the read so that the normalizer sees the trimmed output folder
            ' together with its companion state field.
            ValueNormalizer.Normalize(SharedState.OutputFolder, SharedState.OutputFolderState)
            SharedState.PrecisionDigits = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100729), ResourceStrings.GetString(20279), 500))
            SharedState.ReportStyle = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(301158), ResourceStrings.GetString(20279), 500))
            SharedState.ReportFontSize = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100760), ResourceStrings.GetString(20279), 500))
            SharedState.ReportMargin = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100777), ResourceStrings.GetString(20279), 500))
            SharedState.DateFormat = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100800), ResourceStrings.GetString(301179), 500)
            SharedState.ShowGrid = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(301188), ResourceStrings.GetString(20279), 500))
            SharedState.ShowTitles = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100661), ResourceStrings.GetString(20279), 500))
            SharedState.ShowNotes = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100690), ResourceStrings.GetString(1976), 500))
            SharedState.ShowReferences = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100823), ResourceStrings.GetString(20279), 500))
            SharedState.ShowWarnings = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100615), ResourceStrings.GetString(20279), 500))
            SharedState.AutoSave = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(301221), ResourceStrings.GetString(1976), 500))
            SharedState.LogoSizeMode = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(74010), ResourceStrings.GetString(9038), 500))
            SharedState.LogoVisible = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(77479), ResourceStrings.GetString(20279), 500))
            SharedState.LogoPosition = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(74062), ResourceStrings.GetString(1976), 500))
            SharedState.BannerSizeMode = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(91360), ResourceStrings.GetString(9038), 500))
            ' These four grid and cell sizes go to ScreenSettings rather than SharedState, but
            ' they still come from the same general section.
            ScreenSettings.RowHeight = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100894), ResourceStrings.GetString(2023), 500))
            ScreenSettings.ColumnWidth = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100865), ResourceStrings.GetString(2002), 500))
            ScreenSettings.GridRows = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100954), ResourceStrings.GetString(301236), 500))
            ScreenSettings.GridColumns = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100923), ResourceStrings.GetString(65905), 500))
            SharedState.ToolbarStyle = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(100985), ResourceStrings.GetString(1976), 500))
            SharedState.ToolTipsOn = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(73995), ResourceStrings.GetString(220922), ResourceStrings.GetString(20279), 500))
            ' Each of the two series pairs reads its First and Second values from its own keys and
            ' defaults in the chart section (resource 22468).
            With SharedState.SeriesPair(0)
                .First = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301247), ResourceStrings.GetString(301284), 500))
                .Second = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301293), ResourceStrings.GetString(301328), 500))
            End With
            With SharedState.SeriesPair(1)
                .First = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301337), ResourceStrings.GetString(301374), 500))
                .Second = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301383), ResourceStrings.GetString(301418), 500))
            End With
            SharedState.ChartStyle = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301427), ResourceStrings.GetString(1976), 500))
            ' The counter is not stored in the INI file and is reset to 0 on every load.
            SharedState.ChartCounter = 0
            SharedState.ChartLegendMode = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101157), ResourceStrings.GetString(1976), 500))
            SharedState.ChartAxisMode = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101182), ResourceStrings.GetString(1976), 500))
            SharedState.ChartGridLines = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301452), ResourceStrings.GetString(1976), 500))
            SharedState.ChartBorder = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301473), ResourceStrings.GetString(1976), 500))
            SharedState.ChartShadow = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301494), ResourceStrings.GetString(1976), 500))
            SharedState.ChartLineWidth = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301513), ResourceStrings.GetString(8390), 500))
            SharedState.ChartFontName = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301530), ResourceStrings.GetString(28266), 500)
            ' The chart font object gets the name just read, so this line must stay after the
            ' ChartFontName assignment.
            SharedState.ChartFont.FontName = SharedState.ChartFontName
            SharedState.ChartNumberFormat = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301539), ResourceStrings.GetString(301558), 500)
            SharedState.MinExponent = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101097), ResourceStrings.GetString(301569), 500))
            ' The scale is ten raised to the stored exponent: an exponent of -3 gives 0.001 and an
            ' exponent of 2 gives 100. The same holds for MaxScale two lines down, so each Pow
            ' call must follow its exponent's read.
            SharedState.MinScale = Math.Pow(10.0#, SharedState.MinExponent)
            SharedState.MaxExponent = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101110), ResourceStrings.GetString(301569), 500))
            SharedState.MaxScale = Math.Pow(10.0#, SharedState.MaxExponent)
            ' Orientation, copies, header, active tab and print scale come from a separate section
            ' (resource 301576); the chart reads that follow return to resource 22468.
            SharedState.PrintOrientation = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(301576), ResourceStrings.GetString(301589), ResourceStrings.GetString(301618), 500))
            SharedState.PrintCopies = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(301576), ResourceStrings.GetString(301629), ResourceStrings.GetString(2041), 500))
            SharedState.PrintHeader = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(301576), ResourceStrings.GetString(301646), ResourceStrings.GetString(20279), 500))
            SharedState.ActiveTab = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(301576), ResourceStrings.GetString(301657), ResourceStrings.GetString(2002), 500))
            SharedState.PrintScale = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(301576), ResourceStrings.GetString(301686), ResourceStrings.GetString(2023), 500))
            SharedState.ChartWidth = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(22487), ResourceStrings.GetString(1976), 500))
            SharedState.ChartHeight = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(77588), ResourceStrings.GetString(1976), 500))
            SharedState.ChartColorScheme = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(28998), ResourceStrings.GetString(20279), 500))
            SharedState.ChartMarkerSize = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101026), ResourceStrings.GetString(1976), 500))
            SharedState.ChartPointCount = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101051), ResourceStrings.GetString(1976), 500))
            With SharedState.WindowPlacement
                ' Force00 is the only WindowPlacement member loaded here.
                .Force00 = NumericConverter.ToDouble(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301719), ResourceStrings.GetString(1976), 500))
            End With
            ' The zoom level has its own section and key, with resource 9038 as its default.
            SharedState.ZoomLevel = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294400), ResourceStrings.GetString(294415), ResourceStrings.GetString(9038), 500))
            ' Any value outside 1 to 9 is replaced by 4: a non-numeric entry (Val gives 0) or a
            ' stored 12 both end up as 4, while 9 is kept.
            If SharedState.ZoomLevel < 1 Or SharedState.ZoomLevel > 9 Then SharedState.ZoomLevel = 4
            SharedState.AxisMinimum = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101121), ResourceStrings.GetString(2041), 500))
            SharedState.AxisMaximum = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(101148), ResourceStrings.GetString(301734), 500))
            SharedState.AxisStep = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301749), ResourceStrings.GetString(301766), 500))
            SharedState.LabelAngle = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301777), ResourceStrings.GetString(301792), 500))
            SharedState.LabelOffset = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301811), ResourceStrings.GetString(301828), 500))
            SharedState.MarginLeft = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301851), ResourceStrings.GetString(301236), 500))
            SharedState.MarginRight = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301860), ResourceStrings.GetString(301869), 500))
            SharedState.MarginTop = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301886), ResourceStrings.GetString(301869), 500))
            SharedState.MarginBottom = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301901), ResourceStrings.GetString(2002), 500))
            SharedState.TickLength = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301914), ResourceStrings.GetString(2023), 500))
            SharedState.TickCount = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(22468), ResourceStrings.GetString(301935), ResourceStrings.GetString(2016), 500))
            ' The slot list is stored as a single text entry, its parts joined by the separator
            ' LoadFavoritesView writes. After splitting, fields(1) holds the count and fields(2)
            ' onward hold the values.
            slotText = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294600), ResourceStrings.GetString(294621), ResourceStrings.GetString(1976), 500)
            ' The returned field count is stored in fieldCount, but only the fields array is used
            ' afterwards.
            fieldCount = ColumnParser.SplitFields(slotText, ResourceStrings.GetString(33410), fields)
            ' Slot 0 of FavoriteIds holds the count itself, and the ids start at slot 1.
            SharedState.FavoriteIds(0) = Val(fields(1))
            ' A count of 0 or less leaves the array at its current size, with only slot 0 updated.
            If SharedState.FavoriteIds(0) > 0 Then
                ' ReDim Preserve keeps slot 0 and any existing ids while sizing the array to
                ' exactly 0..count. For example, a count of 3 gives slots 0 to 3, filled from
                ' fields(2), fields(3) and fields(4). The count must not exceed the number of
                ' values that follow it in the stored text.
                ReDim Preserve SharedState.FavoriteIds(SharedState.FavoriteIds(0))
                For x = 1 To SharedState.FavoriteIds(0)
                    SharedState.FavoriteIds(x) = Val(fields(x + 1))
                Next x
            End If
            ' Unlike FavoriteIds, RecentIds uses fixed slots 0 to 8, and slot 0 is read from its
            ' own key like the others, so no count is involved and the array is not resized here.
            SharedState.RecentIds(0) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(294657), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(1) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(82066), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(2) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(82081), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(3) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(301952), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(4) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(301967), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(5) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(301982), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(6) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(301997), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(7) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(302012), ResourceStrings.GetString(1976), 500))
            SharedState.RecentIds(8) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(294636), ResourceStrings.GetString(302027), ResourceStrings.GetString(1976), 500))
            ' RGB(255,255,255) is 255 + 255*256 + 255*65536 = 16777215. Str$ returns " 16777215"
            ' with a leading sign space for a positive number, and Trim removes it, so every color
            ' and brush entry defaults to the text "16777215".
            Dim defaultColor As String = Trim(Str$(RGB(255, 255, 255)))
            ' Colors and brushes share one section (resource 20699) and one lookup table. Each
            ' loop maps its position x through the theme's index array to the table slot it fills,
            ' and the brush loop runs second, so it wins if both maps name the same slot.
            For x = 1 To SharedState.Theme.ColorCount
                ' The key is a prefix followed by the position with Str$'s sign space trimmed off,
                ' so position 3 gives the prefix followed by "3".
                Dim keyName As String = ResourceStrings.GetString(105664) & Trim$(Str$(x))
                SharedState.LookupTable(SharedState.Theme.ColorIndex(x)) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(20699), keyName, defaultColor, 500))
            Next x
            For x = 1 To SharedState.Theme.BrushCount
                Dim keyName As String = ResourceStrings.GetString(20411) & Trim$(Str$(x))
                SharedState.LookupTable(SharedState.Theme.BrushIndex(x)) = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(20699), keyName, defaultColor, 500))
            Next x
            ' These two limits are fixed in code rather than read from the file.
            SharedState.RecentFileLimit = 8
            SharedState.OutputFormCount = 5
            ' ReDim without Preserve discards any existing output forms and creates slots 0 to 5,
            ' six in all.
            ReDim SharedState.OutputForms(SharedState.OutputFormCount)
            ' Read through Val like the other counts, so a missing entry (its default) gives 0.
            Dim recentCount As Integer = Val(IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(13310), ResourceStrings.GetString(302042), ResourceStrings.GetString(1976), 500))
            ' A new collection replaces any earlier list, so reloading never duplicates entries.
            SharedState.RecentFiles = New System.Collections.Specialized.StringCollection
            For x = 1 To recentCount
                ' These keys use the same prefix resource as the color keys but live in a
                ' different section (resource 13310). CStr adds no leading space, so the number is
                ' appended directly.
                Dim recentFile As String = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(13310), ResourceStrings.GetString(105664) & CStr(x), "", 500)
                ' Empty entries are skipped, so the collection can hold fewer names than
                ' recentCount: a count of 3 with an empty second entry yields two files, with the
                ' third moved up to the second position.
                If Len(recentFile) > 0 Then SharedState.RecentFiles.Add(recentFile)
            Next x
            ' The default is passed as the Boolean False rather than a resource string, and the
            ' returned value is converted implicitly to the type of ReopenLastFile.
            SharedState.ReopenLastFile = IniFile.ReadValue(IniFile.IniSections.General, ResourceStrings.GetString(13310), ResourceStrings.GetString(115334), False, 500)
        End With
    End Sub
End Module
