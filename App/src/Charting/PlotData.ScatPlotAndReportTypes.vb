Namespace Charting
Partial Module PlotData
''' <summary>
''' Options a scatter-type plot is built with. A copy is made field by field in Clone.
''' </summary>
<Serializable()> _
Public Structure ScatPlotMakeType
    Implements ICloneable

   '  Public Variables
    Public ConnectPoints As Integer
 
    Public GrandMin, GrandMax As Double
    Public GroupsActive As Integer
    Public GroupFlag As Integer 'groups plotted flag
    Public HortAxisTextType As Integer 'text or numeric in the horz axis
    Public HortAxisType As Integer 'way horizontal axis categories are computed (auto, given,or last)
    Public MLab As String
    Public NoNiceScale As Integer 'use nice scale

    Public NumRows, NumGroups As Integer    'Rows and groups (categories or raw data)
    Public PictureSizeFlag As Integer
    Public PlotType As Integer
    Public RadiusActive As Integer
    Public RadiusFactor As Double
    Public ResidLine As Integer 'display residual
    Public RowLabelsActive As Integer
    Public ShowPL As Integer 'censoring probability limits
    Public ShowPLCL As Integer 'plot probability limits
    Public ShowRowLabels As Integer 'show row lables
    Public ShowSurvivalCL As Integer 'plot confidence limits for survival plot
    Public ShowSurvival As Integer 'plot survival plot
    Public SLab As String
    Public Title2 As String
    Public TrendLine As Integer 'display trend line
    Public VDecimalActive As Integer
    Public VdecimalValue As Integer 'value to use if active
    Public VertAxisScaling As Integer

    Public XVarNo, YVarNo As Integer 'var numbers of x, y, and original x vars
    Public ZLabCancel As Integer 'true if user cancelled direction dialog
    Public ZLab As String 'z-axis variable long label
    ''' <summary>
    ''' Being Friend, this is reachable from outside the assembly only through ICloneable. It
    ''' returns the copy boxed as Object, so callers must CType it back to ScatPlotMakeType.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        ' Y starts with every field at its default (0 or Nothing), so a field left out of the
        ' assignments below comes back at that default rather than the source value. Keep the list
        ' in step with the field declarations.
        Dim Y As ScatPlotMakeType
        Y.ConnectPoints = ConnectPoints
        Y.GrandMin = GrandMin
        Y.GrandMax = GrandMax
        Y.GroupsActive = GroupsActive
        Y.GroupFlag = GroupFlag
        Y.HortAxisTextType = HortAxisTextType
        Y.HortAxisType = HortAxisType
        ' .NET strings are immutable, so the copy can share the reference. The same holds for
        ' every String field in these structures.
        Y.MLab = MLab
        Y.NoNiceScale = NoNiceScale
        Y.NumRows = NumRows
        Y.NumGroups = NumGroups
        Y.PictureSizeFlag = PictureSizeFlag
        Y.PlotType = PlotType
        Y.RadiusActive = RadiusActive
        Y.RadiusFactor = RadiusFactor
        Y.ResidLine = ResidLine
        Y.RowLabelsActive = RowLabelsActive
        Y.ShowPL = ShowPL
        Y.ShowPLCL = ShowPLCL
        Y.ShowRowLabels = ShowRowLabels
        Y.ShowSurvivalCL = ShowSurvivalCL
        Y.ShowSurvival = ShowSurvival
        Y.SLab = SLab
        Y.Title2 = Title2
        Y.TrendLine = TrendLine
        Y.VDecimalActive = VDecimalActive
        Y.VdecimalValue = VdecimalValue
        Y.VertAxisScaling = VertAxisScaling
        Y.XVarNo = XVarNo
        Y.YVarNo = YVarNo
        Y.ZLabCancel = ZLabCancel
        Y.ZLab = ZLab
        Return Y
    End Function
End Structure

''' <summary>
''' Only Integer and Double fields, so the field-by-field Clone gives the same result as assigning
''' the structure. Unlike the others here, it has no Serializable attribute.
''' </summary>
Public Structure NumericRecord
    Implements ICloneable

    Public Measure01 As Integer
    Public Measure02 As Double
    Public Measure03 As Double
    Public Measure04 As Double
    Public Measure05 As Double
    Public Measure06 As Double
    Public Measure07 As Double
    Public Measure08 As Double
    Public Measure09 As Double
    Public Measure10 As Double
    Public Measure11 As Integer
    Public Measure12 As Double
    Public Measure13 As Double
    Public Measure14 As Double
    Public Measure15 As Double
    Public Measure16 As Double
    Public Measure17 As Double
    Public Measure18 As Double
    Public Measure19 As Double
    Public Measure20 As Double
    Public Measure21 As Double
    Public Measure22 As Double
    Public Measure23 As Double
    Public Measure24 As Double
    Public Measure25 As Integer
    Public Measure26 As Double
    ''' <summary>
    ''' This Clone is Public, so it can be called directly as well as through ICloneable.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Y As NumericRecord
        Y.Measure01 = Measure01
        Y.Measure02 = Measure02
        Y.Measure03 = Measure03
        Y.Measure04 = Measure04
        Y.Measure05 = Measure05
        Y.Measure06 = Measure06
        Y.Measure07 = Measure07
        Y.Measure08 = Measure08
        Y.Measure09 = Measure09
        Y.Measure10 = Measure10
        Y.Measure11 = Measure11
        Y.Measure12 = Measure12
        Y.Measure13 = Measure13
        Y.Measure14 = Measure14
        Y.Measure15 = Measure15
        Y.Measure16 = Measure16
        Y.Measure17 = Measure17
        Y.Measure18 = Measure18
        Y.Measure19 = Measure19
        Y.Measure20 = Measure20
        Y.Measure21 = Measure21
        Y.Measure22 = Measure22
        Y.Measure23 = Measure23
        Y.Measure24 = Measure24
        Y.Measure25 = Measure25
        Y.Measure26 = Measure26
        Return Y
    End Function
End Structure

''' <summary>
''' Covariate items. Clone gives the copy its own array and a copy of each element.
''' </summary>
<Serializable()> _
Public Structure CovItemType
    Implements ICloneable
    '  Public Variables
    Public NumCovItems As Integer
    Public CovItem() As CovItem1Type
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Y As CovItemType
        Dim I, Bnd As Integer
        ' Copied as stored, not recomputed from the array length, so the two can differ in the
        ' copy just as in the source.
        Y.NumCovItems = NumCovItems
        ' A Nothing array stays Nothing in the copy; no empty array is created.
        If CovItem IsNot Nothing Then
            ' The copy keeps the same length. For example, 3 elements give Bnd 2, and ReDim
            ' Y.CovItem(2) gives indices 0 to 2.
            Bnd = CovItem.GetUpperBound(0)
            ReDim Y.CovItem(Bnd)
            For I = 0 To Bnd
                ' Each element goes through CovItem1Type's own Clone. The copy therefore gets
                ' whatever copy that type makes, rather than the element assigned as is.
                Y.CovItem(I) = CType(CovItem(I).Clone(), CovItem1Type)
            Next I
        End If
        Return Y
    End Function
End Structure

''' <summary>
''' Grouping categories for one base variable. Its arrays are copied so the copy and the source do
''' not share them.
''' </summary>
<Serializable()> _
Public Structure ClassItemType
    Implements ICloneable
    '  Public Variables
    Public BaseId As Integer 'Variable ID for base variable
    Public Base As String 'Name of base variable
    Public Cat() As String 'array containing the category values for variable i
    Public C_Type As Integer 'category type, either text or value, for group label (1=Text 0=Value)

    Public Cust1() As Double 'bin mid point for interval
    Public Cust2() As Double 'custom boundaries for groups or width for intervals
    Public NCust1 As Integer 'number of Cust items
    Public NCust2 As Integer 'number of Cust items

    Public NumCat As Integer 'number of categories for variable i
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Y As New ClassItemType
        Y.BaseId = BaseId
        Y.Base = Base
        ' Array.Clone is shallow, but String elements are immutable and Double elements are
        ' values. The copied arrays share nothing that can change, and a Nothing array stays
        ' Nothing.
        If Cat IsNot Nothing Then Y.Cat = CType(Cat.Clone(), String())
        Y.C_Type = C_Type
        If Cust1 IsNot Nothing Then Y.Cust1 = CType(Cust1.Clone(), Double())
        If Cust2 IsNot Nothing Then Y.Cust2 = CType(Cust2.Clone(), Double())
        ' NCust1 and NCust2 are copied as stored, not taken from the lengths of Cust1 and Cust2.
        Y.NCust1 = NCust1
        Y.NCust2 = NCust2
        Y.NumCat = NumCat
        Return Y
    End Function
End Structure

''' <summary>
''' Color choices for the plot color window. Colors is copied element by element.
''' </summary>
<Serializable()> _
Public Structure ColorType
    Implements ICloneable
    'type for plot color selection window
    Public ColorCount As Integer 'factor: 1--color for points or bars
    '                                         2--color for lines
    '                                        0--otherwise
    Public Colors() As Color3Type
    Public ExtraValue As Integer 'picture no
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim Y As ColorType
        Y.ColorCount = ColorCount
        If Colors IsNot Nothing Then
            ' Same length as the source. An empty Nothing array is left as Nothing in the copy.
            Dim Bnd As Integer = Colors.GetUpperBound(0)
            ReDim Y.Colors(Bnd)
            For I As Integer = 0 To Bnd
                ' Each Color3Type goes through its own Clone rather than plain assignment.
                Y.Colors(I) = CType(Colors(I).Clone(), Color3Type)
            Next I
        End If
        Y.ExtraValue = ExtraValue
        Return Y
    End Function
End Structure

''' <summary>
''' Axis, tick, legend and placement settings shared by scatter, line, bar, regression and survival
''' plots.
''' </summary>
<Serializable()> _
Public Structure ScatPlotInType
    Implements ICloneable
    ' Used for Scatter, Line, Bar, Regr, Survv plots in PLOTVALU

    Public Offset As Integer 'data file position of box plot
    Public Defaultt As Integer 'default return
    Public Title1() As Integer 'plot title 1, for line, scatter, prob plot, survival plot
    Public Title2() As Integer 'plot title 2, for bar plot

    Public VlLab As Integer 'vertical axis (long label--z) variable number
    Public HlLab As Integer 'horizontal axis (long label) variable number
    Public RefLineFlag As Integer 'plot reference line (0=no, 1=yes)
    Public VRef As Integer 'position of vertical reference line
    Public HRef As Integer 'position for horizontal reference line
    Public VMin As Integer 'vertical axis minimum
    Public VMax As Integer 'vertical axis maximum
    Public HMin As Integer 'horizontal axis minimum
    Public HMax As Integer 'horizontal axis maximum
    Public VAxisSet As Integer 'vertical axis limits set
    Public HAxisSet As Integer 'horizontal axis limits set
    Public HAxisData As Integer 'from bar plot, order of axis data
    Public VAxisData As Integer 'from bar plot, order of axis data (not used)
    Public VLogScale As Integer 'plot vertical axis as log scale
    Public HLogScale As Integer 'plot horizontal axis as log scale

    'plot placement
    Public vAxisPos As Integer 'vertical axis
    Public hAxisPos As Integer 'horizontal axis
    Public vLabelPos As Integer 'vertical axis label
    Public hLabelPos As Integer 'horizontal axis label
    Public vRefPos As Integer 'vertical reference line position
    Public hRefPos As Integer 'horizontal reference line position
    Public vTickPos As Integer 'vertical tick position
    Public hTickPos As Integer 'horizontal tick position
    Public hline1 As Integer 'vertical axis title horizonta; position
    Public vline1 As Integer 'vertical axis title vertical position
    Public HLine2 As Integer 'horizontal axis title horizontal pos--bar plots
    Public VLine2 As Integer 'horizontal axis vertical title vertical pos--bar plots
    Public ConnectLine As Integer 'connect line (boxplot option)

    Public vMjrTickNum As Integer 'vertical major ticks number
    Public hMjrTickNum As Integer 'horizontal major ticks number
    Public vMjrTickSet As Integer
    Public hMjrTickSet As Integer
    Public vMjrGrid As Integer
    Public hMjrGrid As Integer
    Public vMnrTickNum As Integer 'vertical minor ticks number
    Public hMnrTickNum As Integer 'horizontal minor ticks number
    Public vMnrTickSet As Integer
    Public hMnrTickSet As Integer
    Public vMnrGrid As Integer
    Public hMnrGrid As Integer
    Public LegendText As Integer 'longest legend text
    Public ShowLegend As Integer 'minor values flag for plot legend

    Public Symbol() As Integer 'markers for groups
    Public NumBars As Integer 'includes NumBars
    Public vdecimals As Integer 'vertical axis decimal places including NumDecimals
    Public hdecimals As Integer 'horizontal axis decimal places including NumDecimals

    ' Picture size
    Public PictureSizeFlag As Integer

    Public HLineValue As Double 'override for reference line in horizontal axis
    Public VLineValue As Double 'override for reference line in vertical axis

    Public FontSizeData As Integer 'font size of data values
    Public RadiusFactor As Double
    Public FillColor As Integer 'color for plot fill (bar plot only)
    Public LineColor As Integer 'color for plot lines
    Public AdjType As Integer
    Public AdjLine As Integer
    Public AdjTick As Integer 'sometimes adjusts tick (when moving axis)
    Public PercentSpace As Integer 'percent space when DisplaySpace=1
    Public Loess As Integer

    Public LoessOrder As Integer
    Public LoessN As Integer
    Public LoessPts As Integer
    Public LoessNoGroups As Integer
    ' legend5 variables
    Public LegendRef As Integer
    Public LegendTicks As Integer
    Public LegendShow As Integer

    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim Y As ScatPlotInType

        Y.Offset = Offset
        Y.Defaultt = Defaultt


        ' Title1, Title2 and Symbol hold Integer elements, so a shallow Array.Clone gives fully
        ' separate arrays. A Nothing array is kept as Nothing.
        If Title1 IsNot Nothing Then Y.Title1 = CType(Title1.Clone(), Integer())
        If Title2 IsNot Nothing Then Y.Title2 = CType(Title2.Clone(), Integer())
        Y.VlLab = VlLab
        Y.HlLab = HlLab
        Y.RefLineFlag = RefLineFlag
        Y.VRef = VRef
        Y.HRef = HRef
        Y.VMin = VMin
        Y.VMax = VMax
        Y.HMin = HMin
        Y.HMax = HMax
        Y.VAxisSet = VAxisSet
        Y.HAxisSet = HAxisSet
        Y.HAxisData = HAxisData
        Y.VAxisData = VAxisData
        Y.VLogScale = VLogScale
        Y.HLogScale = HLogScale

        'plot placement
        Y.vAxisPos = vAxisPos
        Y.hAxisPos = hAxisPos
        Y.vLabelPos = vLabelPos
        Y.hLabelPos = hLabelPos
        Y.vRefPos = vRefPos
        Y.hRefPos = hRefPos
        Y.vTickPos = vTickPos
        Y.hTickPos = hTickPos
        Y.hline1 = hline1
        Y.vline1 = vline1
        Y.HLine2 = HLine2
        Y.VLine2 = VLine2
        Y.ConnectLine = ConnectLine

        Y.vMjrTickNum = vMjrTickNum
        Y.hMjrTickNum = hMjrTickNum
        Y.vMjrTickSet = vMjrTickSet
        Y.hMjrTickSet = hMjrTickSet
        Y.vMjrGrid = vMjrGrid
        Y.hMjrGrid = hMjrGrid
        Y.vMnrTickNum = vMnrTickNum
        Y.hMnrTickNum = hMnrTickNum
        Y.vMnrTickSet = vMnrTickSet
        Y.hMnrTickSet = hMnrTickSet
        Y.vMnrGrid = vMnrGrid
        Y.hMnrGrid = hMnrGrid
        Y.LegendText = LegendText
        Y.ShowLegend = ShowLegend

        If Symbol IsNot Nothing Then Y.Symbol = CType(Symbol.Clone(), Integer())
        Y.NumBars = NumBars
        Y.vdecimals = vdecimals
        Y.hdecimals = hdecimals

        '  Picture size
        Y.PictureSizeFlag = PictureSizeFlag

        Y.HLineValue = HLineValue
        Y.VLineValue = VLineValue

        Y.FontSizeData = FontSizeData

        Y.RadiusFactor = RadiusFactor
        Y.FillColor = FillColor
        Y.LineColor = LineColor

        Y.AdjType = AdjType
        Y.AdjLine = AdjLine
        Y.AdjTick = AdjTick
 
        Y.PercentSpace = PercentSpace
        Y.Loess = Loess
        Y.LoessOrder = LoessOrder

        Y.LoessN = LoessN
        Y.LoessPts = LoessPts
        Y.LoessNoGroups = LoessNoGroups
        ' legend5 variables
        Y.LegendRef = LegendRef
        Y.LegendTicks = LegendTicks
        Y.LegendShow = LegendShow

        Return Y
    End Function
End Structure

''' <summary>
''' Up to five title lines, each with an a and b part and a bold flag, plus a main title.
''' </summary>
<Serializable()> _
Public Structure PageTitleType
    Implements ICloneable
    ' typical title is of the form
    ' 'The RATX7 File
    ' Top Center Bold,
    ' 'The ANALINGRAM: A GRAPHICAL REPRESENTATION FOR AMINO ACID ANALYSES'
    ' Bellow Top Center Not Bold

    ' type variables for page title information

    Public Title As String 'main subtitle

    '#1 in relestate Title1         strings should be left justified, with no leading spaces!
    ' line1 in TXText  Line1Top     left or center, depending on bold
    Public Line1a As String

    '     #2 in relestate Title2       line 1 or 2 can be made, depending upon blank or nonblank
    '   line2 in TXText   Line1To    centered
    Public Line1b As String

    'line1 in TXText     Line2Top tops on left, bottom on right
    Public Line2a As String
    'Line1 in TXText
    Public Line2b As String

    Public Line3a As String
    Public Line3b As String
    Public Line4a As String
    Public Line4b As String
    Public Line5a As String
    Public Line5b As String

    Public Bold1 As Integer
    Public Bold2 As Integer  'becomes section title for precision data.
    Public Bold3 As Integer 'ident and Stat line
    Public Bold4 As Integer
    Public Bold5 As Integer

    Friend Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a String or an Integer, so copying by assignment leaves nothing shared
        ' that can change.
        Dim Y As PageTitleType

        Y.Title = Title

        Y.Line1a = Line1a
        Y.Line1b = Line1b

        Y.Line2a = Line2a
        Y.Line2b = Line2b

        Y.Line3a = Line3a
        Y.Line3b = Line3b
        Y.Line4a = Line4a
        Y.Line4b = Line4b
        Y.Line5a = Line5a
        Y.Line5b = Line5b

        Y.Bold1 = Bold1
        Y.Bold2 = Bold2
        Y.Bold3 = Bold3
        Y.Bold4 = Bold4
        Y.Bold5 = Bold5
        Return Y
    End Function

End Structure

''' <summary>
''' One output block's font, picture size, ruler and page title settings. Nested structures are
''' copied through their own Clone.
''' </summary>
<Serializable()> _
Public Structure HeType
    Implements ICloneable
    'Interface file only type variables

    'Used by GetBlock for Output File Setup (GETFILSW).  Other module use their own GetBlock's


    Public Id As Integer
    Public Arg1 As Integer

    Public Bold As Integer
    Public Italics As Integer
    Public Underline As Integer

    Public Size As Integer               'font size
    Public Color As Integer
    Public WmfName As String
    Public BeforeTab As Integer 'Enabled carriage control reqd (testing for C in first column and a 1 after it
    Public AfterLF As Integer
    Public PictureHeight As Double
    Public PictureWidth As Double
    Public DisplayRatio As Double

    Public PictureSizeFlag As Integer
    ' This block is used to hold pica-line information.
    ' One HeBlock has one ruler. same as RULEDEF
    Public TitleRuler As RulerType
    Public SkipBlankLine As Integer
    'identf type file
    Public PageTitle As PageTitleType
    Public FirstTopTitle As Integer 'flag to show whether first time through with new name
    Public FirstSectionTitle As Integer
    ''' <summary>
    ''' Friend, so from outside the assembly it is reached through ICloneable. The boxed copy must
    ''' be CType'd back to HeType.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim Y As HeType
        Y.Id = Id
        Y.Arg1 = Arg1
        Y.Bold = Bold
        Y.Italics = Italics
        Y.Underline = Underline

        Y.Size = Size
        Y.Color = Color
        Y.WmfName = WmfName
        Y.BeforeTab = BeforeTab
        Y.AfterLF = AfterLF
        Y.PictureHeight = PictureHeight
        Y.PictureWidth = PictureWidth
        Y.DisplayRatio = DisplayRatio

        Y.PictureSizeFlag = PictureSizeFlag
        ' pica-line information.
        Y.TitleRuler = CType(TitleRuler.Clone(), RulerType)
        Y.SkipBlankLine = SkipBlankLine
        'identf type file
        Y.PageTitle = CType(PageTitle.Clone(), PageTitleType)
        Y.FirstTopTitle = FirstTopTitle
        Y.FirstSectionTitle = FirstSectionTitle
        Return Y
    End Function
End Structure

End Module
End Namespace
