' Holds the program's shared state as a single VB Module, whose members any file in the project
' can use without qualification: numeric and text constants, number format strings, and public
' mutable fields for layout, charts, reports, windows, output forms and calculation settings. No
' methods are declared here, so other code reads and writes these fields directly, and a value
' assigned by one caller is what every later reader sees. Constants are substituted where they are
' used when the code is compiled. Fields with initializers are set in declaration order when the
' module's type is first initialized. One of those initializers calls IniFile, so a failure there
' surfaces on the first access to any field of the module.
Option Explicit On

Imports System.Math

Module SharedState
    Public Const MarginLarge As Short = 10
    Public Const MarginSmall As Short = 8

    ''' <summary>
    ''' Fields of types declared in other modules hold their type's default value until some caller
    ''' assigns them.
    ''' </summary>
    Public FirstSeriesStyle As Layouts.SeriesStyleType
    Public SecondSeriesStyle As Layouts.SeriesStyleType
    Public FirstChart As PlotDataTypes.ChartSettingsType
    Public SecondChart As PlotDataTypes.ChartSettingsType
    Public ImageCache As Layouts.ImageCacheType
    Public ReportTable As Layouts.ReportTableType
    Public ReportStyle As Layouts.ReportStyleType
    Public LeftBorder As Layouts.BorderType
    Public RightBorder As Layouts.BorderType
    Public Palette As Layouts.PaletteType
    Public RowCount As Integer
    Public SymbolText As PlotDataTypes.TextSymbolStructure
    Public ReportTitle As String
    Public ReportFooter As String
    Public ExportPath As String
    Public ChartFont As PlotDataTypes.FontType
    Public MetaKind As PlotDataTypes.MetaType
    ''' <summary>
    ''' Arrays declared with empty parentheses are Nothing until a caller assigns or ReDims them, so
    ''' reading the length or an element of RowHeights, ColumnWidths or PageBreaks before then
    ''' throws.
    ''' </summary>
    Public RowHeights() As Integer
    Public ColumnWidths() As Integer
    Public PageBreaks() As Integer
    Public ActiveDocument As SharedTypes.DoublePairType
    Public PageWidth As Integer
    Public PageHeight As Integer
    Public ScaleFactor As Double
    Public ProjectName As String
    Public SelectedIndex As Integer
    Public Const DefaultAngle As Double = 42
    Public Const TabWidth As Short = 39
    ''' <summary>
    ''' Equals the upper bound written literally for LookupTable, which therefore has MaxSamples + 1
    ''' slots, indexed 0 through 330.
    ''' </summary>
    Public Const MaxSamples As Short = 330
    Public Theme As SharedTypes.GridSpecType
    ''' <summary>
    ''' A constant expression, worked out at compile time to 0.12.
    ''' </summary>
    Public Const LowThreshold As Double = 12 / 100.0#
    ''' <summary>
    ''' HalfWeight and Half both hold 0.5, and UnitValue and One both hold 1, so using one in place
    ''' of the other gives the same results.
    ''' </summary>
    Public Const HalfWeight As Double = 0.5
    Public Const UnitValue As Double = 1.0#
    Public IsReady As Boolean
    Public Const CellPadding As Integer = 17
    Public Const GridStep As Integer = 5
    Public Const AlphabetSize As Integer = 26
    Public Const LabelLimit As Integer = 35
    Public Const ZeroValue As Integer = 0
    Public Const OneValue As Integer = 1
    ''' <summary>
    ''' The bit pattern 0x80070057 read as a signed Integer, which is the HRESULT that .NET sets on
    ''' ArgumentException.
    ''' </summary>
    Public Const InvalidArgumentCode As Integer = -2147024809
    Public ActiveTab As Integer
    Public AppFolder As String
    Public FooterText As String
    Public CaptionText As String
    Public TooltipText As String
    Public PrefixText As String
    Public SuffixText As String
    Public TemplateFolder As String
    Public WarningMessage As String
    Public InfoMessage As String
    Public UnitLabel As String
    Public FormatString As String
    Public DefaultName As String
    Public IsLoaded As Boolean

    ''' <summary>
    ''' These are typed Double, so Three / Two gives 1.5. Because Option Strict isn't set in this
    ''' file, assigning them to Integer targets converts them implicitly.
    ''' </summary>
    Public Const Zero As Double = 0
    Public Const One As Double = 1
    Public Const Two As Double = 2
    Public Const Three As Double = 3
    Public Const Four As Double = 4
    Public Const Five As Double = 5
    Public Const Six As Double = 6
    Public Const Seven As Double = 7
    Public Const Eight As Double = 8
    Public Const Nine As Double = 9
    Public Const Ten As Double = 10
    Public Const Eleven As Double = 11
    Public Const Twelve As Double = 12
    Public Const Twenty As Double = 20
    Public Const TwentyFour As Double = 24
    Public Const Thirty As Double = 30
    Public Const Sixty As Double = 60
    Public Const OneHundred As Double = 100
    Public Const OneEighty As Double = 180
    Public Const TwoFiftyFive As Double = 255
    Public Const ThreeHundred As Double = 300
    Public Const ThreeSixty As Double = 360
    Public Const OneThousandTen As Double = 1010
    Public Const NineThousand As Double = 9000
    Public Const HalfThousandth As Double = 0.0005
    Public Const OneHundredth As Double = 0.01
    Public Const FiveHundredths As Double = 0.05
    Public Const OneTenth As Double = 0.1
    Public Const TwoTenths As Double = 0.2
    Public Const Quarter As Double = 0.25
    Public Const ThreeTenths As Double = 0.3
    Public Const ThreeEighths As Double = 0.375
    Public Const FourTenths As Double = 0.4
    Public Const Half As Double = 0.5
    Public Const ThreeQuarters As Double = 0.75
    Public Const FifteenSixteenths As Double = 0.9375
    ''' <summary>
    ''' Stops at 15 digits, so OneThird * 3 comes to 0.999999999999999 and not 1.
    ''' </summary>
    Public Const OneThird As Double = 0.333333333333333
    ''' <summary>
    ''' PiValue, HalfPi and TwoPi are cut off after 15 significant digits. PiValue sits about 3E-15
    ''' below Math.PI, so mixing these constants with the imported Math.PI leaves differences of
    ''' that size.
    ''' </summary>
    Public Const PiValue As Double = 3.14159265358979
    Public Const HalfPi As Double = 1.57079632679489
    Public Const TwoPi As Double = 6.28318530717958
    ''' <summary>
    ''' Exp(709) is about 8.2E+307 and still fits a Double, while Exp(710) exceeds Double.MaxValue
    ''' and becomes Infinity. Exp(-743) is still a tiny positive subnormal rather than zero.
    ''' </summary>
    Public Const MaxExpArgument As Short = 709
    Public Const MinExpArgument As Short = -743
    ''' <summary>
    ''' LnTwo is about 3E-16 below LogTwoValue, which Log(2) computes to full Double precision when
    ''' the module initializes.
    ''' </summary>
    Public Const LnTen As Double = 2.30258509299405
    Public Const LnTwo As Double = 0.693147180559945
    ''' <summary>
    ''' Two distinct sentinels far above any ordinary data value, meant to be matched by exact
    ''' equality. Arithmetic on them overflows quickly: squaring MissingValue gives about 9.8E+601,
    ''' which becomes Infinity.
    ''' </summary>
    Public Const MissingValue As Double = 9.876E+300
    Public Const BlankValue As Double = 9.8888E+300
    ''' <summary>
    ''' NegativeHuge lies just inside Double.MinValue (about -1.797E+308), as do MinDouble and
    ''' MaxDouble at plus and minus 1E+308.
    ''' </summary>
    Public Const NegativeHuge As Double = -1.7E+308
    Public Const MaxIterations As Integer = 150
    ''' <summary>
    ''' AlmostOne is exactly 1 - TinyValue in decimal terms.
    ''' </summary>
    Public Const TinyValue As Double = 0.0000000001
    Public Const AlmostOne As Double = 0.9999999999
    Public Const LargeSentinel As Double = 99996789.0
    Public Const VerySmall As Double = 1.111111E-300
    Public Const Epsilon As Double = 0.000000000001
    Public Const NearlyOne As Double = 0.9999999912345
    ''' <summary>
    ''' 24 hours times 60 minutes.
    ''' </summary>
    Public Const MinutesPerDay As Short = 1440
    Public Const MinDouble As Double = -1.0E+308
    Public Const MaxDouble As Double = 1.0E+308
    Public Const NegativeLarge As Double = -1.0E+24

    Public SampleCount As Integer
    Public MeanValue As Double
    Public VarianceValue As Double
    ''' <summary>
    ''' Two-dimensional arrays that stay Nothing until ReDim. Nothing here ties their sizes to
    ''' Dimension.
    ''' </summary>
    Public MatrixA(,) As Double
    Public MatrixB(,) As Double
    Public Dimension As Integer

    Public ValueSeries() As Double

    ' ============================================================================
    '  Formats
    ' ============================================================================
    Public Const FormatSixDecimals As String = "#0.000000"
    ''' <summary>
    ''' In .NET custom formats a leading # never pads, so each wide format produces the same text as
    ''' a short one with the same count of decimal zeros. For example, 3.14159 gives "3.1" under
    ''' FormatOneDecimalWide, exactly as it would under "0.0".
    ''' </summary>
    Public Const FormatFourDecimals As String = "#0.0000"
    Public Const FormatOneDecimalWide As String = "###########0.0"
    Public Const FormatTwoDecimalsWide As String = "###########0.00"
    Public Const FormatThreeDecimals As String = "#########0.000"
    Public Const FormatFourDecimalsWide As String = "#########0.0000"
    Public Const FormatSixDecimalsWide As String = "#########0.000000"
    Public Const FormatEightDecimals As String = "#########0.00000000"
    Public Const FormatTenDecimals As String = "#########0.0000000000"
    ''' <summary>
    ''' With no comma in the pattern there is no group separator, so 1234.567 gives "1234.57".
    ''' </summary>
    Public Const FormatTwoDecimals As String = "###0.00"
    Public Const FormatInteger As String = "#########0"

    ''' <summary>
    ''' Sixteen decimals, with the exponent always signed and at least three digits long: 12345
    ''' gives "1.2345000000000000E+004", and 0.00012 gives "1.2000000000000000E-004".
    ''' </summary>
    Public Const FormatScientific As String = "0.0000000000000000E+000"


#Region "     Control Characters and String Characters"
    ' ============================================================================
    ' ============================================================================

    Public Const NullCharacter As String = vbNullChar
    Public Const StartOfHeading As String = vbStartOfHeading
    Public Const StartOfText As String = vbStartOfText
    Public Const EndOfText As String = vbEndOfText
    Public Const EndOfTransmission As String = vbEndOfTransmission
    Public Const Enquiry As String = vbEnquiry
    Public Const Acknowledge As String = vbAcknowledge
    Public Const Bell As String = vbBell
    Public Const chrLF As String = vbLf
    ''' <summary>
    ''' NewLineText is CR followed by LF, so splitting text on chrLF alone leaves a CarriageReturn
    ''' at the end of each piece.
    ''' </summary>
    Public Const CarriageReturn As String = vbCr

    Public Const SpaceText As String = " "
    ''' <summary>
    ''' Two characters long. .NET strings do not end at vbNullChar, so comparisons and Trim treat it
    ''' as an ordinary leading character.
    ''' </summary>
    Public Const NullAndSpace As String = vbNullChar & " "
    Public Const QuoteText As String = """"
    Public Const PeriodText As String = "."
    Public Const CommaText As String = ","
    Public Const SemicolonText As String = ";"
    Public Const TabText As String = vbTab
    Public Const NewLineText As String = vbCrLf
    Public Const BarLine As String = "||||||||||||||||||||||||||||||||||||||||"

#End Region

    Public IsBusy As Boolean


#Region "  The Loading System for General Commands Lines"
    ' ============================================================================
    ' ============================================================================
    Public CommandLines As ReportLayout.CommandLoader
    ''' <summary>
    ''' On is a VB keyword, which is why the member name is bracketed. It is written as
    ''' SwitchState.On or SwitchState.[On].
    ''' </summary>
    Public Enum SwitchState As Integer
        Off = 0
        [On] = 1
    End Enum

    ''' <summary>
    ''' Starts as Off, because Off is the enum's zero value.
    ''' </summary>
    Public SwitchMode As SwitchState

#End Region

#Region "======================================= FManFile"

    Public LicenseKey As String
    Public LicenseMode As Integer
    Public LicenseSeats As Integer
    Public LicenseUser As String
    Public LicenseState As Integer
    Public LicenseCode As String
#End Region

#Region "=======================================  Global security variables"
    Public Store As ReportModule.ExportOptions
#End Region

#Region "=======================================  Global Version Variables"
    Public Const VersionYear As Double = 2017
    Public Const TrialCodeAlpha As String = "TRIAL_CODE_ALPHA_PLACEHOLDER"
    Public Const VersionNumber As Double = 15
    Public Const TrialCodeBeta As String = "TRIAL_CODE_BETA_PLACEHOLDER"
    Public Const ProductKeyA As String = "PRODUCT_KEY_A_PLACEHOLDER"
    Public Const ProductKeyB As String = "PRODUCT_KEY_B_PLACEHOLDER"
    Public Const ProductKeyC As String = "PRODUCT_KEY_C_PLACEHOLDER"
#End Region

    Public ScreenLeft As Integer
    Public ScreenTop As Integer
    Public ScreenState As Integer
    Public IsMaximized As Boolean
    Public IsMinimized As Boolean
    Public SavedWindowState As Integer
    Public WindowPlacement As SharedTypes.WindowPlacementType
    Public CurrentSeries As SharedTypes.NamedSeriesType
    Public IsRestored As Boolean
    Public FileIndex As Integer
    Public OutputFolder As String
    Public InputFolder As String
    Public DataFolder As String
    Public HelpFolder As String
    Public TempFolder As String
    Public ProgramFolder As String
    Public FloatSettings As SharedTypes.FloatSettingsType
    Public CurrentMatrix As ReportModule.MatrixData

#Region "------------------    Select Subroutine"
    Public SelectStart As Integer
    Public SelectEnd As Integer
    Public SelectCount As Integer
#End Region

#Region "------------------    OpenSpread Subroutine"
    Public SourceFileName As String
#End Region

#Region " Key Private PASS Variables"
    ''' <summary>
    ''' Nothing until a caller creates the array of panel forms.
    ''' </summary>
    Public PanelForms() As BRAVATRO.PanelFrm
    Public PanelValue As Double
    Public PanelIndex As Integer
    Public PanelCount As Integer
    Public PanelTop As Integer
    Public PanelLeft As Integer
    Public PanelScale As Double
    Public PanelTitle As String
    Public PanelCaption As String
    Public TextLine As PlotDataTypes.TextLineStructure
    Public LineIndex As Integer
    Public LineCount As Integer
    Public LineStart As Integer
    Public LineEnd As Integer
    Public LineWidth As Integer
    Public LineText As String
    Public ItemIndex As Integer
    Public ItemCount As Integer
    Public ItemStart As Integer
    Public ItemEnd As Integer
    Public MinimumValue As Double
    Public MaximumValue As Double
#End Region

#Region " Key Private PASS Variables"
    Public ProcedureIndex As Integer
    Public ProcedureCount As Integer
    Public ProcedureId As Integer
    Public ProcedureName As String
    Public ProcedureTitle As String
    Public LowerBound As Double
    Public UpperBound As Double
    Public StepCount As Integer
    Public StepIndex As Integer
    Public GroupCount As Integer
    Public GroupIndex As Integer
    Public LevelCount As Integer
    Public ShowGrid As Boolean
    Public ShowLegend As Boolean
    ''' <summary>
    ''' Both fields default to PictureBoxSizeMode.Normal, the enum's zero value, until they are
    ''' assigned.
    ''' </summary>
    Public PictureSizeMode As PictureBoxSizeMode
    Public ThumbnailSizeMode As PictureBoxSizeMode
#End Region

#Region " Key Private PASS Variables"
    Public AlphaLevel As Double
    Public Sides As Integer
    Public FirstResult As Double
    Public SecondResult As Double
    Public ThirdResult As Double
    Public FourthResult As Double
    Public FifthResult As Double
    Public SixthResult As Double
    Public SeventhResult As Double
    Public ElapsedTicks As Long
    Public IntPair As SharedTypes.IntPair2Type
#End Region

#Region " Key Private PASS Variables"
    Public PlotIndex As Integer
    Public PlotVisible As Boolean
    Public PlotCount As Integer
    Public PlotWidth As Integer
    Public PlotHeight As Integer
#End Region

#Region " Key Private PASS Variables"
    Public ClipboardText As String
    Public CurrentDisplayMode As DisplayModes.DisplayMode
    Public CurrentDisplayOption As DisplayModes.DisplayOption
    Public IterationState As SharedTypes.ScaleSettingsType
    Public IterationCount As Integer
    Public IterationIndex As Integer
#End Region

#Region " Key Private PASS Variables"
    ''' <summary>
    ''' Defaults to Color.Empty, whose IsEmpty is True and whose ARGB value is 0.
    ''' </summary>
    Public HighlightColor As System.Drawing.Color
#End Region

#Region " Key Private PASS Variables"
    Public StatusText As String
    Public StatusCode As Integer
    Public StatusVisible As Boolean
#End Region

#Region "       Form OUTPUT"
    Public OutputForms() As BRAVATRO.OutputFrm
    Public MainOutputForm As BRAVATRO.OutputFrm
    Public SecondaryOutputForm As BRAVATRO.OutputFrm
    ''' <summary>
    ''' Nothing until a StringCollection is created and assigned. RecentCount and RecentIndex are
    ''' separate integers that this module never derives from it.
    ''' </summary>
    Public RecentFiles As Collections.Specialized.StringCollection
    Public RecentCount As Integer
    Public RecentIndex As Integer
    Public OutputChanged As Boolean
    Public OutputSaved As Boolean
    Public OutputPrinted As Boolean
#End Region

#Region "------------------   Variables which were placed here by Power Analysis"
    Public ProcedureNumber As Integer
    Public SeedValue As Long
    Public SimulationCount As Integer
    Public Dimension2 As Integer
    Public ScenarioName As String
    Public ScenarioCount As Integer
    Public ScenarioIndex As Integer
    Public ReportCount As Integer
    Public ReportIndex As Integer
    Public ColumnNames() As String
    Public ColumnTotal As Integer
    Public RowNames() As String
    Public RowTotal As Integer
    Public GroupNames() As String
    Public GroupTotal As Integer
    Public VariableNames() As String
    Public LevelNames() As String
    Public VariableTotal As Integer
    Public LevelTotal As Integer
    Public IsInitialized As Integer
    Public NormalityTests() As PassTypes.NormalityTestType
    Public LowerLimits() As Double
    Public UpperLimits() As Double
    Public ProbabilityCount As Integer
    Public ProbabilityModes() As PASS_15.ProbCalcType
    Public ModeIndex As Integer
    Public ModeCount As Integer
    Public ModeOption As Integer
    Public UseSimulation As Boolean
    Public UseApproximation As Boolean
    Public UseContinuity As Boolean
    Public UseExact As Boolean
    Public DecimalPlaces As Integer
    Public InputText As String
    Public OutputText As String
    Public NodeCount As Integer
    Public NodeIndex As Integer
    ''' <summary>
    ''' Upper bound 330, matching MaxSamples, gives 331 slots.
    ''' </summary>
    Public LookupTable(330) As Integer
    ''' <summary>
    ''' Initializers from this line down run in declaration order during module initialization.
    ''' Fields without one start at 0, False or Nothing.
    ''' </summary>
    Public MinimumGroups As Integer = 2
    ''' <summary>
    ''' Runs IniFile.ReadCapacity during module initialization, passing 100. Whatever it returns, or
    ''' any exception it throws, takes effect before any other field of the module can be read.
    ''' </summary>
    Public InitialCapacity As Integer = IniFile.ReadCapacity(100)
    ''' <summary>
    ''' 101 equals the slot count of FlagTable, whose upper bound is 100.
    ''' </summary>
    Public CapacityLimit As Integer = 101
    Public VarianceCount As Integer = 1
    Public SelectedOption As Integer = 1
    Public SelectedMethod As Integer = 1
    Public SelectedDesign As Integer = 1
    Public SelectedTest As Integer = 1
#End Region

#Region "   SUBROUTINE UNWIND DATA; Vector and Matrix"

    Public UnwindLower As Double
    Public UnwindUpper As Double

#End Region

#Region "       Input Ranges"

    ''' <summary>
    ''' The two bounds sit symmetrically about 0.5, since 1 - 0.15 = 0.85.
    ''' </summary>
    Public Const RangeLow As Double = 0.15
    Public Const RangeHigh As Double = 0.85

    Public RangeType As PASS_15.Enums._RangeType
    Public RangeStep As Double

#End Region

#Region "       Removal of Iteration Ineffective Trials"
    Public RemoveIneffective As Boolean
    Public IneffectiveCount As Integer
#End Region

#Region "       Check of satisfaction of four predictors"
    ''' <summary>
    ''' A Single holding 5.0, which widens exactly when compared with Double values.
    ''' </summary>
    Public PredictorLimit As Single = 5.0
    Public PredictorSeed As Double = 8012252554.242
#End Region

    Public LogTwoValue As Double = Log(2)
    ''' <summary>
    ''' DBNull.Value is not Nothing: IsDBNull(NullValue) is True, while NullValue Is Nothing is
    ''' False.
    ''' </summary>
    Public NullValue As Object = DBNull.Value
    Public SqrtTwo As Double = Sqrt(2)
    ''' <summary>
    ''' DigitCount and MaxDigits both start at 6 but are separate fields, so changing one leaves the
    ''' other as it is.
    ''' </summary>
    Public DigitCount As Integer = 6
    Public MinimumDigits As Integer = 2
    ''' <summary>
    ''' The numbers are upper bounds, so each of these arrays holds 17 labels. SeriesPair has two
    ''' entries, FavoriteIds one, each counter and RecentIds nine, and OpenProcedureIds 21.
    ''' </summary>
    Public LabelsA(16) As String
    Public LabelsB(16) As String
    ''' <summary>
    ''' Must stay above RecordTable. Because initializers run in order, SlotCount is already 439
    ''' when RecordTable is sized. If it were moved below RecordTable, it would still be 0 at that
    ''' point and RecordTable would get only 51 slots.
    ''' </summary>
    Public SlotCount As Integer = 439
    Public SeriesPair(1) As SharedTypes.IntPair2Type
    Public MaxDigits As Integer = 6
    Public FlagTable(100) As Boolean
    ''' <summary>
    ''' Upper bound 439 + 50 = 489, so 490 slots. The size is fixed at initialization; a later
    ''' change to SlotCount does not resize the array.
    ''' </summary>
    Public RecordTable(SlotCount + 50) As ReportModule.ReportPage
    Public CounterA(8) As Integer
    Public CounterB(8) As Integer
    Public FavoriteIds(0) As Integer
    Public RecentIds(8) As Integer
    Public OpenProcedureIds(20) As Integer

#Region "       Settings and state kept for the whole program"
    ''' <summary>
    ''' A value type: assigning ScreenMetrics to a local variable copies it, and changes made to
    ''' that copy never reach the module field.
    ''' </summary>
    Public Structure ScreenMetricsType
        ''' <summary>The dpi the panels are laid out for (120).</summary>
        Public DesignDpiX As Single
        Public DesignDpiY As Single
        Public DpiX As Single
        Public DpiY As Single
        Public ScaleX As Double
        Public ScaleY As Double
        Public NeedsScaling As Boolean
    End Structure

    ''' <summary>
    ''' Holds only a caption, and it is a value type like ScreenMetricsType.
    ''' </summary>
    Public Structure MainLayoutType
        Public Caption As String
    End Structure

    ''' <summary>
    ''' To change one member, write it through the field, as in ScreenMetrics.ScaleX = value.
    ''' Editing a copy leaves the shared state unchanged.
    ''' </summary>
    Public ScreenMetrics As ScreenMetricsType
    Public Layout As MainLayoutType
    Public ApplicationTitle As String
    Public CommandLine As String
    Public ReleaseNumber As Integer
    Public StartupLimit As Integer
    Public StartupMode As Integer
    Public StartupView As Integer
    Public IsClosing As Boolean
    Public OutputFormCount As Integer
    Public OutputFolderState As Integer
    Public RecentFileLimit As Integer
    Public ReopenLastFile As Boolean
    Public LastSavedFile As String
    ''' <summary>The absolute-level mode that panel files are saved under.</summary>
    Public LevelMode As Integer
    Public CurrentDirId As Long
    Public KeepTaxClusters As Integer
    ''' <summary>The alpha or confidence level given to an item disabled in the trial.</summary>
    Public DefaultAlpha As Double

    Public PrecisionDigits As Integer
    Public ReportFontSize As Integer
    Public ReportMargin As Integer
    Public DateFormat As String
    Public ShowTitles As Boolean
    Public ShowNotes As Boolean
    Public ShowReferences As Boolean
    Public ShowWarnings As Boolean
    Public AutoSave As Boolean
    Public LogoSizeMode As Integer
    Public LogoVisible As Boolean
    Public LogoPosition As Integer
    Public BannerSizeMode As Integer
    Public ToolbarStyle As Integer
    Public ToolTipsOn As Boolean
    Public ZoomLevel As Integer

    Public ChartStyle As Integer
    Public ChartCounter As Integer
    Public ChartLegendMode As Integer
    Public ChartAxisMode As Integer
    Public ChartGridLines As Boolean
    Public ChartBorder As Boolean
    Public ChartShadow As Boolean
    Public ChartLineWidth As Integer
    Public ChartFontName As String
    Public ChartNumberFormat As String
    Public ChartWidth As Double
    Public ChartHeight As Double
    Public ChartColorScheme As Integer
    Public ChartMarkerSize As Double
    Public ChartPointCount As Integer
    ''' <summary>Powers of ten: MinScale is 10 ^ MinExponent, MaxScale 10 ^ MaxExponent.</summary>
    Public MinExponent As Double
    Public MaxExponent As Double
    Public MinScale As Double
    Public MaxScale As Double
    Public AxisMinimum As Double
    Public AxisMaximum As Double
    Public AxisStep As Double
    Public LabelAngle As Double
    Public LabelOffset As Double
    Public MarginLeft As Double
    Public MarginRight As Double
    Public MarginTop As Double
    Public MarginBottom As Double
    Public TickLength As Double
    Public TickCount As Integer

    ''' <summary>
    ''' Print settings start at zero or False. PrintCopies and PrintScale stay 0 until some caller
    ''' sets them.
    ''' </summary>
    Public PrintOrientation As Integer
    Public PrintCopies As Integer
    Public PrintHeader As Boolean
    Public PrintScale As Double
#End Region

End Module
