Namespace Charting

''' <summary>
''' Numeric tolerances, the delimiters of the saved chart settings, the report page state and the
''' last font and color written to the report. A delimiter that ReportSettings also has is the
''' same character here, so text written under one name is read back under the other.
''' </summary>
Module Tolerances

    ''' <summary>The page state of the report being written.</summary>
    Public Class PageLayoutType
        Public ActiveTab As Integer
        Public ColumnCount As Integer
        Public LineCount As Integer
        Public MaxHeight As Integer
        Public PageIndex As Integer
        Public TwipsPerPoint As Double
    End Class

    ''' <summary>A fit kept for reuse: its intercept and slope, used when UseSavedFit is set.</summary>
    Public Class RegressionStateType
        Public Intercept As Double
        Public Slope As Double
        Public UseSavedFit As Integer
    End Class

    ''' <summary>An operator or function of the formula language: its code, name and precedence.</summary>
    Public Structure FunctionEntry
        Public Code As String
        Public Name As String
        Public Precedence As Integer
    End Structure

    ''' <summary>The default fill color of each group, by group index.</summary>
    Public Class GroupSizeTableType
        Public Sizes() As Color
    End Class

    ''' <summary>A variable of a formula: its name and its number of values.</summary>
    Public Structure FormulaVariable
        Public Name As String
        Public NumValues As Integer
    End Structure

    Public MinimumWeight As Double = 0.0000000001
    Public UnsetValue As Integer = -1

    Public Separator As String = ReportSettings.Separator
    Public LineSeparator As String = ReportSettings.LineSeparator
    Public Delimiter As String = ReportSettings.Delimiter
    Public ValueSeparator As String = ReportSettings.ValueSeparator
    Public SymbolSeparator As String = ReportSettings.SymbolSeparator
    Public FieldSeparator As String = ReportSettings.FieldSeparator
    Public FieldDelimiter As String = ReportSettings.FieldDelimiter
    Public DataLimitsDelimiter As String = ReportSettings.DataLimitsDelimiter
    Public MetaSeparator As String = ReportSettings.MetaSeparator
    Public ActiveLineDelimiter As String = ChrW(&HE100)
    Public AxisParmsDelimiter As String = ChrW(&HE101)
    Public Bar0Delimiter As String = ReportSettings.BarDelimiter
    Public DensityDelimiter As String = ChrW(&HE102)
    Public FillFormatDelimiter As String = ChrW(&HE103)
    Public FillGroupsDelimiter As String = ChrW(&HE104)
    Public FillListDelimiter As String = ChrW(&HE105)
    Public GridParmsSeparator As String = ChrW(&HE106)
    Public LegendBPSeparator As String = ChrW(&HE107)
    Public Line1Separator As String = ChrW(&HE108)
    Public LineGroupsSeparator As String = ChrW(&HE109)
    Public RecordSeparator As String = ChrW(&HE10A)
    Public SettingDivider As String = ReportSettings.PlotDelimiter
    Public SubFieldDelimiter As String = ChrW(&HE10C)

    Public PageLayout As New PageLayoutType
    Public CachedRegressionState As New RegressionStateType
    Public GroupSizeTable As New GroupSizeTableType
    Public Functions() As FunctionEntry
    Public VarList() As FormulaVariable
    Public OperatorChars As String = ""
    Public NFUN As Integer
    Public NumFunctions As Integer
    Public NumVars As Integer

    Public ColumnLabels() As String
    Public UpperColumnLabels() As String
    Public MessageTable() As String
    Public PaletteSlots() As Integer
    Public ColorName As String
    Public ErrorText As String
    Public CellFormatMode As Integer
    Public CurveColorGroupNumLevels As Integer
    Public GroupTypeCount As Integer
    ''' <summary>The number of variables: the same setting as ReportSettings.SortColumnIndex.</summary>
    Public ReadOnly Property MaxColumns As Integer
        Get
            Return ReportSettings.SortColumnIndex
        End Get
    End Property
    ''' <summary>The same setting as ReportSettings.PageOrientation.</summary>
    Public Property PageOrientation As Integer
        Get
            Return ReportSettings.PageOrientation
        End Get
        Set(value As Integer)
            ReportSettings.PageOrientation = value
        End Set
    End Property
    Public ReportRowLimit As Integer
    Public ReverseOrder As Integer
    Public TechMethod As Integer
    Public ThinBorders As Boolean
    ''' <summary>The same setting as ReportSettings.DefaultRadius.</summary>
    Public Property DefaultRadius As Double
        Get
            Return ReportSettings.DefaultRadius
        End Get
        Set(value As Double)
            ReportSettings.DefaultRadius = value
        End Set
    End Property
    Public HasStarted As Boolean

    Public LastBold As Integer
    Public LastColor As System.Drawing.Color
    Public LastFontName As String
    Public LastFontSize As Integer
    Public LastUnderline As Integer

End Module
End Namespace
