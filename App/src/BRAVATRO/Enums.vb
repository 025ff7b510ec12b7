Namespace BRAVATRO
''' <summary>
''' The program's shared enumerations. _ButtonType members carry their value in the suffix of
''' their name.
''' </summary>
Public Module Enums
    Public Const _False As Integer = 0
    Public Const _True As Integer = 1

    Public Enum _ActivateType
        Inactive = 0
    End Enum

    Public Enum _ActiveType
        Active = 1
    End Enum

    ''' <summary>Alternative of a one-sample test: not equal, less than, greater than.</summary>
    Public Enum _AltHypo
        TwoSided = 0
        OneSidedLeft = 1
        OneSidedRight = 2
    End Enum

    Public Enum _Ax
        L = 0
        R = 1
        T = 2
        B = 3
    End Enum

    Public Enum _Axis
        X = 0
        Y = 1
    End Enum

    ''' <summary>
    ''' 1 is the unit type the other charts' axes start with.
    ''' </summary>
    Public Enum _AxisRefUnitType
        PerVert = 1
    End Enum

    Public Enum _BarFillDirection
        Zero = 0
        Up = 1
        Down = 2
    End Enum

    ''' <summary>
    ''' 10 is the legend position every other chart starts with.
    ''' </summary>
    Public Enum _BarLegendPosition
        TopRight = 10
    End Enum

    Public Enum _BarOrDot
        Bar = 0
        Dot = 1
    End Enum

    Public Enum _ButtonType
        TextBoxVarsMultiLine_0 = 0
        List_1 = 1
        CheckBox_2 = 2
        TextBox_3 = 3
        Combo_4 = 4
        TextBoxSingleVar_5 = 5
        Label_6 = 6
        Spin_7 = 7
        OldTextBoxPlotStyles_8 = 8
        OldTextBoxPlotStyles_9 = 9
        OldTextBoxPlotStyles_10 = 10
        OldTextBoxPlotStyles_11 = 11
        OldTextBoxPlotStyles_12 = 12
        TextBoxSingleVar_13 = 13
        CheckBoxPicButton_14 = 14
        TextBox_15 = 15
        PicBoxSymbols_16 = 16
        ButtonTickRef_17 = 17
        PicBoxAxis_18 = 18
        PicBoxTickGrid_19 = 19
        PicBoxSingleColor_20 = 20
        CheckBoxPicButton_21 = 21
        OldButtonSaveStyle_22 = 22
        PicBoxLines_23 = 23
        ButtonTools_24 = 24
        RadioButton_25 = 25
        SubHeadingPanel_26 = 26
        LabelTitle_27 = 27
        VertSpacer_28 = 28
        CheckBoxButton_29 = 29
        TextBoxVarsMultiLine_30 = 30
        TextBoxSingleVar_31 = 31
        TextBoxDataBaseName_32 = 32
        TextBoxScroll_33 = 33
        PicBoxSingleColorNoButton_34 = 34
        PicBoxLines_35 = 35
        HeadingPanel_36 = 36
        OldShape_37 = 37
        CheckBoxPicBoxButton_38 = 38
        PicBoxButton_Blend_39 = 39
        List_40 = 40
        Combo_41 = 41
        List_42 = 42
        ComboVarSel_43 = 43
        ComboVarSel_44 = 44
        Combo_45 = 45
        ButtonScatterPlot_46 = 46
        ButtonHistogram_47 = 47
        ButtonSpreadSheet_48 = 48
        TextBoxSingleVarOutput_49 = 49
        ButtonScatterPlotGS_50 = 50
        Line_51 = 51
        ButtonScatterPlot3D_52 = 52
        ButtonSurfacePlot3D_53 = 53
        ButtonScatterPlotError_54 = 54
        ButtonLevelPlot_55 = 55
        Button3DBarChart1_56 = 56
        Button3DBarChart2_57 = 57
        ButtonDemingRegPlot_58 = 58
        ButtonBlandAltman_59 = 59
        ButtonProbPlot_60 = 60
        ButtonBoxPlot1_61 = 61
        ButtonBoxPlot2_62 = 62
        ButtonDensityPlot1_63 = 63
        ButtonDensityPlot2_64 = 64
        ButtonDotPlot1_65 = 65
        ButtonDotPlot2_66 = 66
        ButtonErrorBarPlot1_67 = 67
        ButtonErrorBarPlot2_68 = 68
        ButtonPercentilePlot1_69 = 69
        ButtonPercentilePlot2_70 = 70
        ButtonBarChart1_71 = 71
        ButtonBarChart2_72 = 72
        ButtonParetoChart_73 = 73
        ButtonParallelCoordinateChart_75 = 75
        ButtonStatisticLineChart_76 = 76
        ButtonPieChart_77 = 77
        ButtonContourPlot_78 = 78
        ButtonLinePlot_79 = 79
        ButtonRosePlot_80 = 80
        ButtonHistogram1_81 = 81
        ButtonHistogram2_82 = 82
        ButtonDendrogram_83 = 83
        ButtonForestPlot_84 = 84
        ButtonQCPlot_85 = 85
        ButtonMosaicPlot_86 = 86
        ButtonErrorBarPlot3_87 = 87
        ButtonRegressionSerial_89 = 89
        ButtonScatterPlotMR_90 = 90
        ButtonWireFramePlot_91 = 91
        ButtonControlChart_92 = 92
        ButtonGScorePlot_93 = 93
        ButtonCFPlot_94 = 94
        ButtonComboPlot1_95 = 95
        ButtonComboPlot2_96 = 96
        ButtonAction_97 = 97
        DateTimeBox_98 = 98
        TextBoxVarsMultiLineOutput_99 = 99
        SolveForList_100 = 100
        Spreadsheet_101 = 101
        CheckedListBox_102 = 102
        ' Names without the number, as one layout file writes them.
        TextBoxVarsMultiLine = TextBoxVarsMultiLine_0
        List = List_1
        Combo = Combo_4
        TextBoxSingleVar = TextBoxSingleVar_5
        TextBoxScroll = TextBoxScroll_33
        TextBoxSingleVarOutput = TextBoxSingleVarOutput_49
    End Enum

    Public Enum _ChartOrientationType
        NorthSouth = 0
        EastWest = 1
    End Enum

    Public Enum _ContourSubType
        Plot = 0
    End Enum

    Public Enum _CustomLabelType
        Label = 0
        Value = 1
        Percent = 2
    End Enum

    Public Enum _DateFormatCategory
        None = 0
        [Date] = 1
        Time = 2
        DateTime = 3
        Custom = 4
    End Enum

    Public Enum _DefColors
        None = 0
    End Enum

    Public Enum _Display
        Show_3D = 0
    End Enum

    Public Enum _EBarDirection
        Both = 0
        Up = 1
        Down = 2
    End Enum

    Public Enum _ErrorBarType
        SD = 0
        SE = 1
        CI = 2
        Range = 3
        Percentiles = 4
    End Enum

    Public Enum _FillType
        Base = 0
    End Enum

    Public Enum _ForestSubType
        Means = 0
        PropsRD = 1
        PropsRR = 2
        PropsOR = 3
    End Enum

    Public Enum _FormType
        BarChart3DFrm1 = 0
        BarChart3DFrm2 = 1
        BarChartFrm1 = 2
        BarChartFrm2 = 3
        BarChartObjFRM1 = 4
        BarChartObjFRM2 = 5
        BoxPlotFrm1 = 6
        BoxPlotFrm2 = 7
        CFPlotFrm = 8
        ComboFrm1 = 9
        ComboFrm2 = 10
        ContourPlotFrm = 11
        DemingRegPlotFrm = 12
        DensityPlotFrm1 = 13
        DensityPlotFrm2 = 14
        DotPlotFrm1 = 15
        DotPlotFrm2 = 16
        ErrorBarFrm1 = 17
        ErrorBarFrm2 = 18
        ForestPlotFrm = 19
        HistogramFrm = 20
        HistogramFrm1 = 21
        HistogramFrm2 = 22
        HtmlRTF = 23
        KMPlotFrm = 24
        MosaicPlotFrm = 25
        ParetoFrm = 26
        PercentileFrm1 = 27
        PercentileFrm2 = 28
        PieChartFrm = 29
        ProbPlotFrm = 30
        QCPlotFrm = 31
        ScatPlotFrm1 = 32
        SurfacePlot3DFrm = 33
        vbPanelForm = 34
    End Enum

    Public Enum _GLabSymCode
        GLabSym = 0
    End Enum

    Public Enum _GradientRangeType
        MinToMax = 0
        Actual = 1
        Custom = 2
    End Enum

    ''' <summary>
    ''' How a chart's settings were set up: 0 for the procedure panel without data, 1 from a
    ''' procedure run, 2 when a chart is reopened (its axes are kept, values are not rescaled).
    ''' </summary>
    Public Enum _GraphicsInitType
        PanelFrmNoData = 0
        Lines = 1
        ResetPage = 2
        SameAxis = 2
    End Enum

    ''' <summary>
    ''' Reference marks of an axis: 0 counts them automatically, 1 takes the count given (one
    ''' interval gives none).
    ''' </summary>
    Public Enum _GridType
        Auto = 0
        None = 1
    End Enum

    Public Enum _HistoPlotSubType
        Regular = 0
    End Enum

    Public Enum _HorizontalAlign
        Left = 0
        Right = 1
    End Enum

    ''' <summary>
    ''' Procedure ids, named by their number.
    ''' </summary>
    Public Enum ParamKind
        P164_CrossTab = 164
        P166_FreqTables = 166
    End Enum

    Public Enum _InternalType
        Numeric = 0
        Text = 1
        [Date] = 2
        TextOrNumeric = 3
    End Enum

    Public Enum _ItemLoc
        Auto = 0
        Row = 1
        Column = 2
        SubRow = 3
        Table = 4
        NotUsed = 5
    End Enum

    Public Enum _Justification
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum _LabelLayType
        Hor = 0
        Vert = 1
    End Enum

    Public Enum _LabelPosition
        Left = 0
        Top = 1
        Bottom = 2
        Outside = 3
    End Enum

    Public Enum _LabelPositionScatter
        Center = 0
        Left = 1
        Right = 2
        Above = 3
        Below = 4
    End Enum

    Public Enum _LegendDisplaySymbols
        Symbols = 0
        Squares = 1
        LabelOnly = 2
    End Enum

    Public Enum _LegendLabsColorSource
        SameAsData = 0
    End Enum

    Public Enum _LegendLabsWidthSource
        SameAsData = 0
    End Enum

    Public Enum _LegendPanelsSymText
        Text = 0
    End Enum

    Public Enum _LegendSpacingType
        User = 0
    End Enum

    Public Enum _LegendSymbolSize
        Actual = 0
        Font = 1
    End Enum

    Public Enum _LegPosOrderable
        NotSpecified = 0
        Right_5 = 5
    End Enum

    Public Enum _LightOffsetType
        None = 0
    End Enum

    Public Enum _LineDirection
        Horizontal = 0
        Vertical = 1
        Verticle = 1
        Diagonal = 2
    End Enum

    ''' <summary>
    ''' The log base is the id plus 2 (ChartHelpers reads it so), so base 10 has id 8.
    ''' </summary>
    Public Enum _LogBase
        Ten = 8
    End Enum

    Public Enum _NumberFormat
        Value = 0
        Label = 1
        Letter = 2
    End Enum

    Public Enum _NumFormatCategory
        None = 0
        Number = 1
        Currency = 2
        Percentage = 3
        Scientific = 4
        Special = 5
        Custom = 6
    End Enum

    Public Enum _ObjectFillChangeAllType
        Defaults = 0
        Groups = 1
        SingleCustom = 2
    End Enum

    Public Enum _ObjectFormatSource
        One = 0
        Group = 1
        Multiple = 2
        Axis = 3
        SingleBase = 4
    End Enum

    Public Enum _ObjectNumType
        One = 0
        Group = 1
    End Enum

    Public Enum _OnOffType
        Off = 0
    End Enum

    Public Enum _OutLineTop
        Analysis = 0
        Favorites = 1
        Graphics = 2
        Tools = 3
    End Enum

    Public Enum _ParetoScale
        Individual = 0
        Cumulative = 1
    End Enum

    Public Enum _Plot_Order
        Axis_Labels = 0
        Contour_Lines = 1
        Contour_Value_Labels = 2
        Data_Symbols = 3
        Extra_Comments = 4
        Extra_Symbols = 5
        Gradient_Fill = 6
        Horizontal_Grid_Lines = 7
        Horizontal_Reference_Box = 8
        Horizontal_Reference_Line = 9
        Horizontal_Tick_Marks = 10
        Legend = 11
        Titles = 12
        Vertical_Grid_Lines = 13
        Vertical_Reference_Box = 14
        Vertical_Reference_Line = 15
        Vertical_Tick_Marks = 16
        e1D_Lines = 17
    End Enum

    Public Enum _PlotLegendSymbolFrom
        BasePlot = 0
    End Enum

    ''' <summary>
    ''' Scatter plot subtypes. ScatterPlotType.Initialize also tests the numbers: 15 to 17 start
    ''' with the regression line, 18 and 23 with the 45-degree line, 19 shows data labels instead of
    ''' symbols and 22 gets the function symbols.
    ''' </summary>
    Public Enum _PlotSubType
        OneGroup = 0
        ManyGroups = 1
        OneGroupConnected = 2
        ManyGroupsConnected = 3
        ResidvsX = 4
        RStudentvsX = 5
        ResidvsRow = 6
        ResidvsXwLoess = 7
        ResidvsXwMdlwLoess = 8
        AbsResidvsX = 9
        SerialCorr = 10
        LagPlot = 11
        PCA = 12
        RidgeReg = 13
        VIF = 14
        OneGroupTrendLine = 15
        ManyGroupsTrendLine = 16
        ManyGroupsTrendLineNoLegend = 17
        DiagonalLine = 18
        Radial = 19
        BoxCoxLambda = 20
        NonDetects = 21
        MichaelisMenten = 22
        L_Abbe = 23
        CurveFitManyGroups = 24
    End Enum

    Public Enum _POrder
        AxisHRef = 0
        AxisTickMajorH = 1
        AxisTickMajorN = 2
        Bands = 3
        Curve = 4
        DotPlot = 5
        Ext = 6
        Extra = 7
        ExtraSym = 8
        GridLinesHMajor = 9
        GridLinesNMajor = 10
        Histo = 11
        Labels = 12
        Legend = 13
        Lines = 14
        Means = 15
        Median = 16
        NumAxisHMajor = 17
        NumAxisHNumAxisN = 18
        NumAxisNMajor = 19
        Text = 20
        Titles = 21
    End Enum

    ''' <summary>
    ''' A list position is cast to this type, so the distributions follow the order in which the
    ''' probability plot dialog lists them.
    ''' </summary>
    Public Enum _ProbPlotSubType
        None = 0
        Normal = 1
        Weibull = 2
        LogNormal = 3
        Exponential = 4
        Uniform = 5
        HalfNormal = 6
        Gamma = 7
        ChiSquare = 8
        ManyGroups = 9
        WithDataLabels = 10
        FromProcedure = 11
    End Enum

    ''' <summary>
    ''' 4: the procedure gives summaries with user-entered error bars (PanelFrm sets it for those
    ''' procedures).
    ''' </summary>
    Public Enum _ProcDataInputType
        Summary = 4
        XYUserEr = 4
    End Enum

    Public Enum _PtileSegType
        None = 0
        Rectangle = 1
        Diamond = 2
        TriangleUp = 3
        TriangleDown = 4
        TrapezoidUp = 5
        TrapezoidDown = 6
    End Enum

    Public Enum _RatioType
        OneAppOneSale = 0
        SumAppSumSale = 1
    End Enum

    Public Enum _SortOrder
        Ascending = 0
        Descending = 1
    End Enum

    Public Enum _SourceType
        Lines = 0
        Fills = 1
    End Enum

    ''' <summary>
    ''' Shape codes as LineRenderer.SymbolShapeEnum numbers them: -1 draws nothing, -3 is the
    ''' circle, -4 the square, -6 and -8 the triangles pointing up and down.
    ''' </summary>
    Public Enum _SymbolShapes
        Invisible = -1
        Circle = -3
        Square = -4
        FilledSquare = -4
        TriangleUp = -6
        UpTriangle = -6
        TriangleDown = -8
    End Enum

    ''' <summary>
    ''' What a slot of a data table holds; G1 and G2 are the grouping variables, also called
    ''' Group1 and Group2.
    ''' </summary>
    Public Enum _TableContents
        NotSet = 0
        Data = 1
        Stats = 2
        DataAndStats = 3
        G1 = 4
        Group1 = 4
        G2 = 5
        Group2 = 5
        [Error] = 6
        ErrorNoRow = 7
        ErrorG1G2Table = 8
    End Enum

    Public Enum _ToolButton
        SDMeans = 0
        StdDev = 1
        ChiSquare = 2
        OddsRatio = 3
        Survival = 4
    End Enum

    Public Enum _UpDown
        Up = 0
        Down = 1
    End Enum

    Public Enum _UserErrorInputType
        None = 0
        Delta = 1
        ConstantDelta = 1
        Bounds = 2
        UpperAndLowerBounds = 2
    End Enum

    Public Enum _VertHort
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum _VertSpacingType
        Equal = 0
        Exact = 1
    End Enum

    Public Enum _WidthSource
        Actual = 0
    End Enum

    Public Enum _YesNo
        No = 0
        Yes = 1
    End Enum

    ''' <summary>
    ''' The next four are only declared, stored and cast by the files; no member is named in them.
    ''' </summary>
    Public Enum _BarStyle
        None = 0
    End Enum

    Public Enum _InputType
        None = 0
    End Enum

    Public Enum _LineStartType
        None = 0
    End Enum

    ''' <summary>
    ''' Whether a line takes its settings from its parent or its own custom ones.
    ''' </summary>
    Public Enum _ParentCustom
        Parent = 0
        Custom = 1
    End Enum

End Module
End Namespace
