Namespace Global.PASS_15
''' <summary>
''' The enumerations of the power and sample-size program. Imported as a module, so its types are
''' used unqualified. 002's BRAVATRO.Enums has types of the same names with other values: the two
''' sets are kept apart.
''' </summary>
Public Module Enums

    ''' <summary>The range a panel value must lie in. Written into control strings as its number.</summary>
    Public Enum _RangeType
        Unbounded = 0
        AUC
        Alpha
        Alpha_LTE1
        AtLeastOne
        CL
        CL_GT0_LT100_Large
        COV
        CR_COV
        CR_CV1
        CR_CV2
        CohenD
        CohenE
        CohenF
        CohenF2
        CohenH
        Corr_GE0
        Corr_GE0_LT1
        Corr_GE0_LT1_Small
        Corr_GT0_LT1
        Corr_GT0_LT2
        Corr_GT0_LTP5
        Corr_GTNeg1_LT1
        Corr_GTNeg1_LT1_CA1
        Corr_GT_P5
        Corr_Kappa
        Corr_Kappa_NE0
        Corr_LT_AbsP5
        Corr_LT_P5
        CoverageProb
        DoseSet
        FC0
        FC1
        GE0
        GE0_Accrual
        GE0_Accrual_Int
        GE0_LE1000
        GE1_LE3
        GEP5_LE2
        GT0
        GT0_NIM
        GT1
        HR
        HR_No1
        Int_0to100
        Int_1to100
        Int_2to100
        Int_2to500
        Int_2to500_K1
        Int_2to500_M1
        LogHaz
        NCHaz_H1
        NCHaz_H2
        NCHaz_M1
        NCHaz_M2
        NCHaz_S1
        NCHaz_S2
        NCHaz_T1
        NCHaz_T2
        NGroup
        NGroup2
        NGroup_Controls
        NGroup_GT0
        NGroup_GT1
        NGroup_Small
        NGroup_UseR
        NGroup_n1k
        NGroup_n2k
        N_GE0
        N_GE2
        N_GE2_K1
        N_GE2_N1
        N_GE3
        N_GE4
        N_GE4_1000s
        N_GE4_100s
        NotEq0
        PDiff_Full
        PDiff_Full_LEP5
        PDiff_Full_LEP5_NE0
        PDiff_Full_NE0
        PDiff_Neg_D0U
        PDiff_Pos_LTEP5
        Pcnt_GT0_LT100_Large
        Pcnt_GT0_LT100_Small
        Percent
        Power
        Prop01
        Prop_GE0_LE1
        Prop_GE0_LT1
        Prop_GT0_LE1
        R2_GE0
        R2_GT0
        RE
        RateDiff
        RateRatio
        Ratio_Alloc
        Ratio_Diff
        Ratio_GE0
        Ratio_GT0
        Ratio_GT1
        Ratio_GT1_RU
        Ratio_LT1
        Ratio_LT1_OR0U
        Ratio_LT1_R0U
        Ratio_LT1_RL
        Ratio_NE1
        Rho2_GE0
        Rho2_GT0
        SD
        SD_S1
        SD_Sigma1
        SD_SigmaT
        SD_V1
        Times
        Times_FollowUp
        Times_Total_Int
        Unbounded_LL
        WeibullK
    End Enum

    ''' <summary>
    ''' Control kinds of a panel line. The number after the underscore is the value; the layout
    ''' parser (LabelLayout.3) reads MultiLineTextBox as 0, ListBox as 1, TextBox2 as 3 and ComboBox2 as 4.
    ''' </summary>
    Public Enum _ButtonType
        MultiLineTextBox = 0
        ListBox = 1
        CheckBox_2 = 2
        TextBox2 = 3
        ComboBox2 = 4
        TextBoxSingleVar_5 = 5
        Label_6 = 6
        Spin_7 = 7
        TextBoxSingleVar_13 = 13
        TextBox_15 = 15
        ButtonTools_24 = 24
        RadioButton_25 = 25
        TextBoxVarsMultiLine_30 = 30
        TextBoxSingleVar_31 = 31
        TextBoxDataBaseName_32 = 32
        TextBoxScro1l_33 = 33
        HeadingPanel_36 = 36
        List_40 = 40
        Combo_41 = 41
        List_42 = 42
        ComboMultVal_VarSel_N_43 = 43
        ComboMultVal_VarSel_1_44 = 44
        ComboPowerBeta_45 = 45
        ButtonScatterPlot_46 = 46
        ButtonHistogram_47 = 47
        ButtonSpreadSheet_48 = 48
        TextBoxSingleVar_49 = 49
        ButtonScatterPlotGS_50 = 50
        ButtonScatterPlot_60 = 60
        Button3DScatterPlot_61 = 61
        SolveForList_70 = 70
        SubHeadingPanel_71 = 71
        LabelTitle_72 = 72
        VertSpacer_73 = 73
        ComboMultVal_80 = 80
        Combo_VarSel_N_81 = 81
        Combo_VarSel_1_82 = 82
        ComboMultValKM_83 = 83
        ComboPairChiSq_83 = 83
    End Enum

    ''' <summary>
    ''' Top groups of the procedure catalogue. The groups are numbered in the order CatalogBuilder
    ''' fills them; Favorites is the user's own list.
    ''' </summary>
    Public Enum _OutLineTop
        Favorites = 0
        ClusterRandomized
        ConditionalPower
        ConfidenceIntervals
        Correlation
        DOE
        Equivalence
        GroupSequential
        Means
        MicroArray
        NonInferiority
        Nonparametric
        Normality
        Proportions
        QualityControl
        Rates
        Regression
        DiagnosticTests
        Simulation
        Superiority
        Survival
        ToleranceIntervals
        Variances
        Tools
    End Enum

    ''' <summary>What a control string lays out; NoSet adds no gap and leaves the tracking state.</summary>
    Public Enum _PanelControlType
        NoSet = 0
        TextBox
        MultValTextBox
        ComboBox
        CheckBox
        Label
        Label_Title
        RadioButton
        Heading
        SubHeading
        SolveForSection
        PlotButton
        ToolButton
        VertSpacer
    End Enum

    ''' <summary>The tool buttons a panel can carry.</summary>
    Public Enum _ToolButton
        InputSpreadsheet = 0
        OutputSpreadsheet
        ChiSquare
        OddsRatio
        Survival
        SDMeans
        StdDev
        Kappa
    End Enum

    ''' <summary>How the text of a parameter entry is read.</summary>
    Public Enum _ParmEntryType
        Unknown = 0
        Text
        TextList
        List
        Series
        Spreadsheet
        [Single]
    End Enum

    ''' <summary>Direction of the alternative, two-sided first as in BRAVATRO.Enums._AltHypo.</summary>
    Public Enum _AltHypoDirection2
        TwoSided = 0
        Up = 1
        Down = 2
        UpAndDown = 3
    End Enum

    Public Enum _AltHypo2
        TwoSided = 0
        OneSided = 1
    End Enum

    ''' <summary>Procedure numbers (the Pass number of a panel).</summary>
    Public Enum ProcedureId
        P157_MultComp = 157
        P185_WilliamsTest = 185
    End Enum

    ''' <summary>The files name no value of these five enums yet; each field starts at NotSet.</summary>
    Public Enum _AltHypoDirection3
        NotSet = 0
    End Enum

    Public Enum _UseRType
        NotSet = 0
    End Enum

    Public Enum _Search
        NotSet = 0
    End Enum

    Public Enum _SampleSizeType
        NotSet = 0
    End Enum

    Public Enum _PlotDataInputType
        NotSet = 0
    End Enum

    ''' <summary>
    ''' The procedures that DialogFactory.BuildControls lays out; each value is the procedure
    ''' number that LabelLayout.3 sends there (148, 204 to 207, 351 to 354).
    ''' </summary>
    Public Enum _listOfChoices
        BasicAnovaWithOneWayTests = 204
        BasicAnovaWithTukey = 205
        BasicAnovaWithConfidenceIntervalsForDifferences = 206
        BasicAnovaWith_CI_and_CGE = 207
        SlrWith_Tests_and_CIs = 148
        SlrWith_Predictor_Tests_and_CIs = 351
        MlrWith_Predictors_Tests_and_CIs = 352
        MlrWith_Missing_Tests_and_CIs = 353
        SlrWith_Tolerance_Bounds_Tests_and_CIs = 354
    End Enum

    ''' <summary>Kind of the first row of a dialog; the suffix is the value.</summary>
    Public Enum _boxType
        Choice_1 = 1
    End Enum

End Module
End Namespace
