Namespace Charting

''' <summary>
''' The program's shared state: the current report layout, the data sheet's export and subset
''' state, the procedure entries, the open forms, the dialogs, the delimiters of the saved settings
''' and the licence data. Members are reached as ReportSettings.Name; within the Charting namespace
''' the bare name (LayoutSettings ...) means the member here.
''' </summary>
Module ReportSettings

    ''' <summary>The layout state of the report being written.</summary>
    Public Class LayoutSettingsType
        Public ColumnCount As Integer
        Public CurrentCount As Integer
        Public EntireCorrelations As Integer
        Public FactorCh As Integer
        Public FontType As Integer
        Public iGraph As Integer
        Public Indent As Integer
        Public LabelFlag As Integer
        Public LineNumber As Integer
        Public LineSpacing As Integer
        Public MaxCount As Integer
        Public NewPage As Integer
        Public NumPlots As Integer
        Public PageIndex As Integer
        Public PictureSizeFlag As Integer
        Public ReportStyle As Integer
        Public SectionCount As Integer
        Public SectionSpacing As Integer
        Public TitleCount As Integer
        Public TitleFontSize As Integer
        Public TitleFormat As Integer
        Public ColumnWidth As Integer
        Public TwipsPerPoint As Double
    End Class

    ''' <summary>Which rows and columns of the data sheet are exported or used, and how.</summary>
    Public Class SheetStateType
        Public ColumnCount As Integer
        Public ColumnIndexes() As Integer
        Public ColumnOption As ImportSettings.ExportOption
        Public ColumnText As String
        Public ExportMode As ImportSettings.ExportOption
        Public ExtraCount As Integer
        Public FilterByRowActive As Boolean
        Public FilterByRowIncludeNRanges As Integer
        Public FilterByRowIncludeRowEnd() As Integer
        Public FilterByRowIncludeRowStart() As Integer
        Public FilterByRowType As Integer
        Public IsExporting As Boolean
        Public IsTransposed As Boolean
        Public MENU_PARAM_FLAG As Boolean
        Public NumColumns As Integer
        Public NumDataColumns As Integer
        Public NumRowRanges As Integer
        Public NumRows As Integer
        Public NumSkippedColumns As Integer
        Public OutputColumnCount As Integer
        Public OutputRowCount As Integer
        Public QuickWrite As Boolean
        Public RowEnds() As Integer
        Public RowOption As ImportSettings.ExportOption
        Public RowStarts() As Integer
        Public RowText As String
        Public Saved As Boolean
        Public SubsetActive As Boolean
        Public UseSubset As Boolean
        Public UseSummary As Boolean

        ''' <summary>ColumnIndices is the name some callers use for ColumnIndexes.</summary>
        Public Property ColumnIndices As Integer()
            Get
                Return ColumnIndexes
            End Get
            Set(value As Integer())
                ColumnIndexes = value
            End Set
        End Property
    End Class

    ''' <summary>One remembered selection: its label and its items.</summary>
    Public Class SelectionEntry
        Public Label As String
        Public Items() As String
    End Class

    ''' <summary>The remembered selections and the file broadcast state.</summary>
    Public Class SelectionCacheType
        Public BroadcastFile As String
        Public BroadcastTempId As Integer
        Public CurrentIndex As Integer
        Public Entries() As SelectionEntry
        Public FileName As String
        Public inputTemplate As String
        Public IsBroadcasting As Integer
        Public LastSortAscending() As Boolean
        Public LastSortColumns() As Integer
        Public Mode As Integer
        Public outputTemplate As String
        Public StartupPath As String
        Public templateDir As String
        ' AppendMode 1 appends each run to the output; ClearState 1 clears it once, then 2.
        Public AppendMode As Integer
        Public ClearState As Integer
        ' The title count and heading of the selection's own report at a Level above 0.
        Public Level As Integer
        Public TitleCount As Integer
        Public Heading As String
    End Class

    ''' <summary>The colors of the program's forms, lines and tables.</summary>
    Public Class ThemeColorsType
        Public BackgroundColor As System.Drawing.Color
        Public Bck As System.Drawing.Color
        Public Col() As Integer
        Public Col2() As Integer
        Public Col3() As Integer
        Public DataFntValues() As Double
        Public FormBackColor As System.Drawing.Color
        Public GenFormColor As System.Drawing.Color
        Public intTablePages As Integer
        Public intTableRows As Integer
        Public LineColorCount As Integer
        Public LineColorCount2 As Integer
        Public LineColorCount3 As Integer
        Public LineColors() As Integer
        Public LineColors2() As Integer
        Public LineColors3() As Integer
        Public SystemColor As System.Drawing.Color
        Public VariableFntValues() As Double
    End Class

    ''' <summary>What the program knows about the screen and the system it runs on.</summary>
    Public Class PlatformFlagsType
        Public AvoidCursorUpdateBug As Boolean
        Public DPI As Single
        Public IsHighDpi As Boolean
        Public IsMac As Boolean
        Public MaxDPI_Horiz As Single
        Public MaxDPI_Vert As Single
        Public Page_Home_RecentOption As Boolean
        Public ReplaceText As Boolean
        Public ScaleForDpi As Boolean
        Public ShiftTextDown As Boolean
        Public UseDpiScaling As Boolean

        ''' <summary>96 over the screen's DPI: what a length measured in this screen's pixels is at 96 DPI.</summary>
        Public ReadOnly Property ScaleFactor As Double
            Get
                Return 1 / DpiScaler.DpiFactor
            End Get
        End Property
    End Class

    ''' <summary>One procedure of the program: its names, help pages, state and panel.</summary>
    Public Class ProcEntry
        Public AdditionalCaption As String
        Public ChapterPage As Integer
        Public Description As String
        Public DocumentPage As Integer
        Public Icon As String
        Public ProcName As String
        Public ProcPanelCategory As Integer
        Public ProcTitle As String
        Public RuleText As String
        ' Status is 1 once ShowProcedure has opened the procedure; State and Loaded read it.
        Public Status As Integer
        Public ReadOnly Property State As Integer
            Get
                Return Status
            End Get
        End Property
        Public ReadOnly Property Loaded As Integer
            Get
                Return Status
            End Get
        End Property
        Public TutorialId As Integer
        Public VarName As String
        Public VideoKind As Integer
        Public WidthCode As Integer
    End Class

    ''' <summary>The text symbol tables of the symbol drop-downs: D(0) to D(N).</summary>
    Public Class SymbolTableType
        Public N As Integer
        Public D() As ChartStructures.TextSymbolDetailStructure
    End Class

    ''' <summary>An operator of the formula language.</summary>
    Public Structure SymbolEntry
        Public Code As String
        Public Name As String
        Public Priority As Integer
    End Structure

    ''' <summary>A command of the formula language.</summary>
    Public Structure CommandEntry
        Public CommandName As String
        Public CommandType As Integer
    End Structure

    ''' <summary>A function of the formula language and the number of its arguments.</summary>
    Public Structure FunctionEntry
        Public Name As String
        Public Label As String
        Public Category As Integer
        Public ArgumentCount As Integer
    End Structure

    ''' <summary>A variable of the formula language and its kind.</summary>
    Public Structure VariableEntry
        Public Name As String
        Public Kind As Integer
    End Structure

    ''' <summary>The edges of the plot area.</summary>
    Public Structure PlotBoundsType
        Public Bottom As Integer
        Public RightEdge As Integer
    End Structure

    ''' <summary>Whether the data sheet stands alone, and its name.</summary>
    Public Class SheetInfoType
        Public IsStandalone As Boolean
        Public SheetName As String
    End Class

    Public AbbreviateRanges As Boolean
    Public ActiveEntries() As String
    Public Batch As Boolean
    Public BatchMode As Boolean
    Public BrushDelimiter As String = ChrW(&HE000)
    Public CancelledFlag As Boolean
    ''' <summary>Marks a reference line left at its default; differs from the unset marker -1.7E+308.</summary>
    Public Const cConstDEFAULTSPLINTERSECT1 As Double = -1.68E+308
    Public ChDel As String = ChrW(&HE001)
    Public ChDel2 As String = ChrW(&HE002)
    Public CheckListboxVal As Object
    Public ClipboardOutFlag As Boolean
    Public clrBlack() As System.Drawing.Color
    Public ColNumber As Integer
    Public ColumnHeaders() As String
    Public ColumnKinds() As ValueModule.DataKind
    Public ColumnLabels() As String
    Public ColumnNames() As String
    Public ColumnOrder() As Integer
    Public ColumnTypes() As ValueModule.DataKind
    Public CommandCount As Integer
    Public CONST_TEXT_RENDERING_HINT As Integer
    Public ContinuousVarList() As String
    Public ContinuousVarNames() As String
    Public Control As String
    Public CountGroups As Integer
    Public CountSSFields As Integer
    Public cPasteMark As String = ChrW(&HE003)
    Public CurrCol() As Integer
    Public CurrentFileName As String
    Public CurrentProjectIndex As Integer
    Public CurrentTabState As Integer
    Public CurrNRow As Integer
    Public CurrOneVar() As String
    Public CurrVarName() As String
    Public DatabaseAnyChanges As Integer
    Public DataDelimiter As String = ChrW(&HE004)
    Public DataDirectory As String
    Public DataEditStep As Integer
    Public DataEntryMode As Integer
    Public DataFolder As String
    Public DataLimitsDelimiter As String = ChrW(&HE005)
    Public DataUnloaded As Boolean
    Public DecimalFormats() As String
    Public DefaultColumnIndex As Integer
    Public DefaultDirectory As String
    ' The size of a new data sheet: 256 variables (the count ParserHelpers takes when none is set); the files
    ' give no row count, so a new sheet has 1000 rows.
    Public DefaultMV As Integer = 256
    Public DefaultNR As Integer = 1000
    Public DefaultNumSyms As Integer
    Public DefaultRadius As Double
    Public DefaultRowCount As Integer
    Public DefaultSortColumnIndex As Integer = DefaultMV
    Public DefaultSortRowIndex As Integer
    Public DelimChar As String = ChrW(&HE006)
    Public Delimiter As String = ChrW(&HE007)
    Public DialogCnt As Integer
    Public DialogOutcome As Integer
    Public DownloadFlag As Boolean
    Public DPass As Integer
    Public EditorHost As BRAVATRO.OutputFrm
    Public EncodingIndex As Integer
    Public EntryCount As Integer = ProcedureCount
    Public ErrorCheck As Integer
    Public ExampleDirectory As String
    Public ExcelFilterIndex As Integer
    Public ExportCount As Integer
    Public ExportPending As Boolean
    Public ExtendedPlotDelimiter As String = ChrW(&HE008)
    Public FavList() As String = StoredFavorites()
    Public FieldDelimiter As String = ChrW(&HE009)
    Public FieldSeparator As String = ChrW(&HE00A)
    Public FieldSeparator2 As String = ChrW(&HE00B)
    Public FillDelimiter As String = ChrW(&HE00C)
    Public FixedGroupKind As Integer
    Public FixedTextFileFormat As Integer
    Public FlagAll As Boolean
    Public FontDelimiter As String = ChrW(&HE00D)
    Public FormatSeparator As String = ChrW(&HE00E)
    Public FormulaAreaString() As String
    Public frml_ColorsSpecified As Integer
    Public FunctionCount As Integer
    Public GeneralDataDirectory As String
    Public GettingStartedFlag As Integer
    Public GFormIsEvaluating As Boolean
    Public GradientDelimiter As String = ChrW(&HE00F)
    Public GridChangedPending As Boolean
    Public GridPass As Integer
    Public GridType() As String
    Public GroupLimit As Integer
    Public GroupTypeCount As Integer
    Public gTemplate As Integer
    Public GVDelimiter As String = ChrW(&HE010)
    Public HighestRow As Integer
    Public ImageBits As Integer
    Public IncludeAll As Boolean
    Public IndexName() As String
    Public InputOK As Boolean
    Public IsAscending As Boolean
    Public IsAsia As Boolean
    Public IsClosing As Boolean
    Public IsOpening As Boolean
    Public IsPreviewEnabled As Boolean
    Public ItemDelimiter As String = ChrW(&HE011)
    Public ItemListPage As Integer
    Public KeepSelection As Boolean
    Public L_COLOR_TEXT_AXES() As System.Drawing.Color
    Public LastDirectory As String
    Public LastFilterIndex As Integer
    Public LastGraphElementIndex As Integer
    Public LastMajorRange As Integer
    Public LastSymbolButtonIndex As Integer
    Public LastSymbolIndex As Integer
    Public LimitsDelimiter As String = ChrW(&HE012)
    Public LinesDelimiter As String = ChrW(&HE013)
    Public LineSeparator As String = ChrW(&HE014)
    Public ListDelimiter As String = ChrW(&HE015)
    Public ListSeparator As String = ChrW(&HE016)
    Public MainPanelForms(ProcedureCount) As BRAVATRO.PanelFrm
    Public MAX_GROUP_SIZE As Integer
    Public MaxGroups As Integer
    Public MaxItems As Integer
    Public MaxLegendGroups As Integer
    Public MaxListValues As Integer
    Public MaxNumPerSample As Integer
    Public MAXRC3 As Integer
    Public MaxRows As Integer
    Public MaxSymbolIndex As Integer
    Public MaxSymbols As Integer
    ' The program's messages (slots up to 591 are read), filled at start; their texts are not in the files, so
    ' each slot holds the token that the string lookups give for its index.
    Public Messages() As String = System.Linq.Enumerable.Range(0, 592).Select(Function(i) StringTable2.GetText(i)).ToArray()
    Public MetaSeparator As String = ChrW(&HE017)
    Public MissingValue As Double
    Public Mode As Integer
    Public msAppDir As String
    Public MSV_NumSyms As Integer
    Public NameFormatIndex As Integer
    Public ncLegendByNum As Integer
    Public Negligible As Double = 0.0000000001
    Public NewLineText As String = vbCrLf
    Public NoDataWarningShown As Boolean
    Public NoMoreOnStart As Integer
    Public NoticeShown1 As Boolean
    Public NoticeShown2 As Boolean
    Public NoticeShown3 As Boolean
    Public NoticeShown4 As Boolean
    Public NoticeShown5 As Boolean
    Public NR As Integer
    Public NumberFormats() As String
    Public NumFunctionSymbols As Integer
    Public NumG1s As Integer
    Public NumGroups As Integer
    Public NumOfSolutionButtons As Integer
    Public NumPanelForms As Integer = ProcedureCount
    Public NumPlotSyms As Integer
    Public NumProcs As Integer = ProcedureCount
    Public NumSymbolGroups As Integer
    Public NumSymbols As Integer
    Public OutputCount As Integer = ReportPrinter.MaxOutputForms
    Public OutputForms(ReportPrinter.MaxOutputForms) As BRAVATRO.OutputFrm
    Public OutputMode As Integer
    Public PageHeaders() As String
    Public PageLimit As Integer
    Public PageLineMax As Integer
    Public PageOrientation As Integer
    ' The panels FrameNavigator.ShowProcedure stores in MainPanelForms, under the names their readers use.
    Public PanelForms() As BRAVATRO.PanelFrm = MainPanelForms
    Public Panels() As BRAVATRO.PanelFrm = MainPanelForms
    Public PanelState As Integer
    Public ParmDelimiter As String = ChrW(&HE018)
    Public ParseMode As Integer
    Public PenSeparator As String = ChrW(&HE019)
    Public PercentSign As String
    Public PieLineDelimiter As String = ChrW(&HE01A)
    Public PlotDataDelimiter As String = ChrW(&HE01B)
    Public PlotDelimiter As String = ChrW(&HE01C)
    Public PlotSeparator As String = ChrW(&HE01D)
    Public PowerOption As Integer
    Public PriceFormats() As String
    Public PrimaryParseKey As Integer
    Public PrintedRowCnt As Integer
    Public ProcActiveFlag As Boolean
    Public ProcCount As Integer = ProcedureCount
    Public ProgramMode As Integer
    Public ReadWriteMode As Integer
    Public RecentItems() As String = StoredRecentItems()
    Public ReduceRes As Integer
    Public ReferencePrefix As String
    Public ReferenceSeparator As String = ChrW(&HE01E)
    Public RefSeparator As String = ChrW(&HE01F)
    Public Registry_Renlevo As String
    Public Renlevo81ExampleDir As String
    Public RENLEVODataDirectory As String
    Public ResetDefaults As Integer
    Public RowCount As Integer
    Public RunMode As Integer
    Public RunningProcFlag As Integer
    Public RunNumber As Integer
    Public SavedColumn As Integer
    Public SavedLine As Integer
    Public SaveFileCounter As String
    Public SaveProcessId As Integer
    Public SecondaryParseKey As Integer
    Public SegmentIndex As Integer
    Public SelectFormState As Integer
    Public Separator As String = ChrW(&HE020)
    Public sFieldDelimit As String = ChrW(&HE021)
    Public ShowColumnNumbers As Integer
    Public ShowColumnValues As Integer
    Public ShowHidden As Boolean
    Public ShowLabels As Boolean
    Public ShowNotes As Integer
    Public ShutDownFlag As Integer
    Public SortColumnIndex As Integer
    Public SortRowIndex As Integer
    Public SpdMax As Integer
    Public SpreadSkin As Integer
    Public StandardColors() As System.Drawing.Color
    Public StartupMode As Integer
    Public SummaryDelimiter As String = ChrW(&HE022)
    Public SummaryOutput As BRAVATRO.OutputFrm
    Public SuppressColumnTypeCheck As Boolean
    Public SuppressGridChanged As Boolean
    Public SuppressOutput As Boolean
    Public SymbolChars As String
    Public SymbolCount As Integer
    Public SymbolSeparator As String = ChrW(&HE023)
    Public TAB As String = vbTab
    Public TempFlag As Integer
    Public TempSkin As Integer
    Public TestMode As Integer
    Public TextHint As Integer
    Public TextRendering As Integer
    Public TextRenderingHintValue As Integer
    Public TextRenderingMode As Integer
    Public TextX As String
    Public TextY As String
    Public TickmarkDelimiter As String = ChrW(&HE024)
    ' The windows' tooltip texts (slots 28 to 37 are read); their texts are not in the files, so they stay empty.
    Public TipTexts(37) As String
    Public TitleL As String
    Public TitlePrefix As String
    Public TitlesDelimiter As String = ChrW(&HE025)
    Public TitlesSeparator As String = ChrW(&HE026)
    Public Tolerance As Double = 0.0000000001
    Public ToolTipTexts() As String = TipTexts
    Public TotalWt As Double
    Public TwoDigitYearCutoff As Integer = (Globalization.CultureInfo.CurrentCulture.Calendar.TwoDigitYearMax Mod 100) + 1
    Public UnattendedMode As Boolean
    Public UpperColumnLabels() As String
    Public UpperVarNames() As String
    Public ValueDelimiter As String = ChrW(&HE027)
    Public ValueGroupsSeparator As String = ChrW(&HE028)
    Public ValueSeparator As String = ChrW(&HE029)
    Public VariableCount As Integer
    Public VariableInformationFPSSheetTextDataChangeMessage As Integer
    Public VariableLabels() As String
    Public VariableNames() As String
    Public VariableOrder() As Integer
    Public VariablesEdited As Boolean
    Public VarListPage As Integer
    Public VarNames() As String
    Public vbmaxsym As Integer
    Public ViewOption As Integer
    Public VName() As String
    Public WhichSpread As Integer

    Public AppPath As String
    Public BarDelimiter As String = ChrW(&HE030)
    Public BarWidthDelimiter As String = ChrW(&HE031)
    Public BoxPlotDelimiter As String = ChrW(&HE032)
    Public DataFileExtension As String
    Public DefaultIncludeAll As Boolean
    Public DefaultIsClosing As Boolean
    Public DefaultKeepSelection As Boolean
    Public DefaultPreviewEnabled As Boolean
    Public DefaultShowHidden As Boolean
    Public GroupColorIndex As Integer
    Public LoadedFunctionCount As Integer
    Public Message2 As String
    Public MultiSelectCount As Integer
    Public SingleSelectCount As Integer
    Public PageView As Integer
    Public ProgramName As String
    ' The folder of this session's temporary files (data files written for outside tools), made at start.
    Public SessionFolder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    Public StandardRadius As Double
    Public UsageCount As Integer
    Public Variable_Names() As String
    ''' <summary>Marks a reference line fixed at the axis end; differs from the unset marker -1.7E+308.</summary>
    Public Const cdEND_FIXED As Double = -1.69E+308

    Public ColumnCount As Integer
    Public LayoutSettings As New LayoutSettingsType
    Public SheetState As New SheetStateType
    Public SelectionCache As New SelectionCacheType
    Public ThemeColors As New ThemeColorsType
    Public LineColors As New ThemeColorsType
    Public LineColumnColors As New ThemeColorsType
    Public LinkMatrixColors As New ThemeColorsType
    Public PlatformFlags As New PlatformFlagsType
    Public Entries() As ProcEntry = ProcedureCatalogue()
    Public ActiveEntry As New ProcEntry
    Public SymbolTable As New SymbolTableType
    Public Symbols() As SymbolEntry
    Public Commands() As CommandEntry
    Public Functions() As FunctionEntry
    Public Variables() As VariableEntry
    Public PlotBounds As PlotBoundsType
    Public SheetInfo As New SheetInfoType
    Public ViewPort As System.Drawing.Rectangle
    Public IsSelect As Integer
    Public LibraryName As String = ""
    Public ProcIdIndex() As Integer = {0}
    Public DataFileDialog As New OpenFileDialog
    Public LoadDlg As New OpenFileDialog
    Public OpenDialog As New OpenFileDialog
    Public VlcDlg As New OpenFileDialog
    Public SaveFileDlg As New SaveFileDialog

End Module
End Namespace
