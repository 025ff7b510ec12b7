Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.Menu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tools = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tracing = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_UpdateNotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Close = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_File_SaveTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_File_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Panel_Calculate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem53 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem57 = New System.Windows.Forms.ToolStripSeparator()
        Me.MainToolTip = New System.Windows.Forms.ToolTip(Me.Components)
        Me.Menu_Help_GuideMe = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Run_Abort = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_LoadExample = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_SidePanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_ProcInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_ThisProc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Support = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_LicenseKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_GuideMe_Start = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_GuideMe_Forward = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_GuideMe_Backward = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_LoadExample = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_MoreHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_ProcWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_MoreHelp_QuickStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_MoreHelp_References = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Help_Citation = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Help_Updates = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_PurchaseInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_PASSHome = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Window_Output = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_OutputGallery = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Spreadsheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Window_OutputSaved1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_OutputSaved2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_OutputSaved3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_OutputSaved4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_OutputSaved5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator54 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Window_Favorites = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Recent = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Separator = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Window_Last1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Last2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Last3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Last4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Last5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Last6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_ContactUs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_File_Options = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Tools_Calculators = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_072_ProbCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem71 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_138_ChiSquareESCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_144_ORPropCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_137_SDCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_139_SurvParmConvTool_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tools_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_093_DataReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_023_DataScreening = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem72 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_287_DataSim = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem74 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_260_DataMerge = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem76 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_299_DataMatchGreedy = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_297_DataMatchOptimal = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_298_PropensityStrat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem77 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_184_TimeCalc_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tools_Macros = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_200_MacroHome = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tools_Macros_Play = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_ProcWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Help_Videos_GettingStarted = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Help_Videos_AllVideos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_GettingStartedWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Help_HelpCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_GraphicsIntroduction = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_ThisProcVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_DemoVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_FeaturesVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_PlotFillsColorsGradients = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_PlotAxesGridLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_PlotGroupsSymbols = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_PlotLegends = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Videos_PlotTitlesLabels = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Spreadsheet = New System.Windows.Forms.ContextMenuStrip(Me.Components)
        Me.cMnuPanelUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuPanelRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spreadsheet_Menu_Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cMnuPanelCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuPanelCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuPanelPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuSp2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cMnuPanelAutoSum = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spreadsheet_Menu_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuPanelReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tools_BoxCoxTransformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_300_BoxCoxSingle3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_301_BoxCoxMultiGroup3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_302_BoxCoxLinReg3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_ANOVA = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_005_ANOVA1W_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_301_BoxCox1Way = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem66 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_001_ANOVA = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_002_GLM = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_108_RMANOVA = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_004_MANOVA_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_027_DOE2LD_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_262_NonDetects_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_106_AUC_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_MASSAppraisal = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_370_AppRatios1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_372_HybridMdl1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_371_CompSales1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_024_DescStat_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_393_DescTables_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_397_DSSList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem64 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_153_LinReg1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator100 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_373_MultRegApp1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_382_BasMultReg1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_157_MultReg_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_286_MultRegSC1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator94 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_015_NonLinReg_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator97 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_096_AppraisalRatio = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_136_Comparables = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_171_Hybrid_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Clustering = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_007_FCluster = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_006_HCluster_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_008_KCluster = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_009_MCluster = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_010_RCluster = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Correlation = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_374_Corr1f = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_153_LinReg_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_056_CorrMat_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_303_PtBiserialCorr9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator109 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_302_BoxCoxLinReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator35 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_044_CanCorr_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_049_ItemAn1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_307_BlandAltman81 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_121_LinsCCC = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator103 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_398_CircCorr1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_CurveFitting = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_177_CurveFitGen_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_394_FracPolyReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_306_MicMent1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_017_CurveFitRPF = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_018_CurveFitRPS = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_020_CurveFitSF = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator110 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_356_RefInt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_015_NonLinReg_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_013_CurveFitRPFM = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_014_CurveFitRPSM = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_011_FunctionPlot_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_019_ScatPlotMatCF_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_DescriptiveStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_024_DescStat_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_393_DescTables_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_397_DSSL2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_164_CrossTab_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_166_FreqTables_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem68 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_300_BoxCox_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_023_DataScreening_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_287_DataSim_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_311_OutlierTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_331_NormalityTests = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator64 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_106_AUC_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_261_Circular_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_186_TolInt_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator69 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_165_DescTables_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_DOE = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_304_RandLists = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_104_DOEBIB = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_029_DOEFF = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_099_DOELS = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_030_DOERS = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_031_DOESD = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_032_DOET = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_033_DOE2L = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_086_DOEDG = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_105_DOEDO = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_027_DOE2LD_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_028_RSReg_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_DiagnosticTests = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_172_BinDiagSingle1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_175_BinDiagClus1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_173_BinDiag2Sam1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_174_BinDiagPair1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator118 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_377_ROC_One1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator113 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_379_TwoROCpaired1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_378_TwoROCIndGrp1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator114 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_182_ROC1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_DistFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_101_BetaFit1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_102_DistFit1f = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_100_GammaFit1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator101 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_311_GrubbsTest1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_331_NormTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator115 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem92 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_340_PPNorm = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_341_PPWei = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator46 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_345_PPCS = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_343_PPEx = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_344_PPGam = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_346_PPHalfNorm = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_347_PPLN = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_342_PPUni = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator116 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_348_PPComp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator92 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Forecasting = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_034_ARIMA_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_036_AutoARMA_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_035_AutoCorr_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_037_CrossCorr_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_038_TSDecomp_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_039_TSESH_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_040_TSEST_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_041_TSESTS_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator45 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_318_PReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem65 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_334_RunsAnalysis_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_ItemAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_049_ItemAn1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_050_IRA1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_MetaAnal = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_179_MetaCProp_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_181_MetaHazRat_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_180_MetaMeans_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_178_MetaProp_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_MethodComp = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_307_BlandAlt1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator82 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_308_DemReg1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_395_PasBabReg1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator111 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_121_LinsCCC1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator83 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_311_Grubbs1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_331_NormTest1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_MixedModels = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_288_MixModGen = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_201_MixModNoRM = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_202_MixModRM = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_203_MixModRC_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Multivariate = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_048_Factor = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_053_PCA = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator112 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_044_CanCorr_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_047_ECov = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_046_Discrim_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_155_Hotell1_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_154_Hotell2_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_004_MANOVA_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_045_CA = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_003_LogLin1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_052_MDS = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_NonDetects = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_262_NDAnova1e = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_263_NDReg1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator105 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_OperRes = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_361_LP = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_084_LinProg = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_362_MILP = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_363_QP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator66 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_365_Assign = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_368_MF = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_369_MCCF = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_366_MST = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_367_SR = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_364_Transport = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_380_Transship = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Proportions = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_057_Prop1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator56 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_332_Prop2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_335_Prop2NI = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_336_Prop2Sup = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_338_Prop2Eq = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_337_Prop2TwoSided = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator55 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_339_McNemar = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_351_CPropNI = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_349_CpropSup = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_350_CPropEQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_164_CrossTab_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_166_FreqTables_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_305_CochransQ_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_003_LogLin_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_070_MHTest_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_QC = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_321_XbarRChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_322_XbarSChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_323_XbarChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator58 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_324_RChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_325_sChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator59 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_326_CUSUMChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_328_EWMAChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_327_MoveAveChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator60 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_329_IndMoveRangeChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_187_LevJenChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator61 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_352_PChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_353_NPChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_354_CChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_355_UChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator62 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_334_RunsAnalysis_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_330_Capability2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_333_LagPlot_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_063_ParetoCharts2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_085_RRStudy = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_186_TolInt_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator98 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_375_AccSamp1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_376_AccptSamOCC1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator99 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_RefIntervals = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_399_RefInt1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_356_RefIntOneX1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator108 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_396_PassBabMedReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator104 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_186_TolInt1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Linear = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_153_LinReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_302_BoxCoxLReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_396_PasBabReg21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Multiple = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_157_MultReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_382_BasMultReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator75 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_098_PrinCompR1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_263_NonDetReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_028_RSReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_097_RidR1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_158_RobReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator76 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_373_MultRegApp1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_286_MultRegSC1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator71 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_156_MR20131 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Logistic = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_390_LogReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_381_ConLogReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator74 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_046_Discrim1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_083_Probit1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator70 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_161_LogReg20091 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Cox = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_162_CoxReg1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_103_WeiReg1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator79 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_083_Probit1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator72 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Regression_Count = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_160_PoiReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_389_ZIPoiReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator107 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_383_NegBinReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_386_ZINBReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator77 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_384_GeoReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_MethodComp = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_308_DemReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_395_PasBabReg11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_263_NDReg1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Nonlinear = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_015_NonLinReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator80 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_177_CurveFitGen1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_306_MicMent1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_020_CurveFitSumFunc1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator73 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_394_FracPoly1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_017_CurveFitRPF1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_018_CurveFitRPS1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_318_HarmReg1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator81 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_013_RatioPolyFitM1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_014_RatioPolySearchM1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Survival = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_162_CoxReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_103_WeiReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator78 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_083_Probit1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_Subset = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_054_APReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_061_SWReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_159_SubSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_058_VarSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_381_CLR0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_162_CoxReg_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_046_Discrim_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_384_GeoReg0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_390_LogReg_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_383_NegBinReg0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_160_PoiReg_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Regression_TimeSeries = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_286_MultRegSC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_318_HarmReg1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator96 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_385_TSLS1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Reliability = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_147_CumInc1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_150_KapMeier1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_151_LifeTable1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator88 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_162_CoxReg1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_103_WeibullReg1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator89 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_101_BetaFit1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_102_WeibullFit1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_100_GammaFit1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator90 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_070_MHTest1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_083_Probit1e = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator91 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_186_TolInt1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator128 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_139_SurvParmConvTool1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_184_TimeCalc1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_ROC = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_377_ROC_One1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator106 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_379_TwoROCpaired = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_378_TwoROCIndGrp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator95 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_182_ROC1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Survey = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_164_ConTables1a = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_166_FreqTables1g = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_305_CochransQ1g = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator119 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_393_SummaryTables1f = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_397_SumLists123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator120 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_003_LogLin1f = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator121 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_049_ItemAnal1f = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator102 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_023_Screen1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator122 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_165_DescTablesRetired = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Survival = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_147_CumInc = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_150_KapMeier_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_151_LifeTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_162_CoxReg_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_103_WeibullReg_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_101_BetaFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_102_WeibullFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_100_GammaFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_070_MHTest_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_083_Probit_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSpacer = New System.Windows.Forms.ToolStripSeparator()
        Me.P_186_TolInt_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator129 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_139_SurvParmConvTool_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_184_TimeCalc_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_TimeSeries = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_034_AIRMA1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_036_AutoARMA1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TheoARMA1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator84 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_035_AutoCorr1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_037_CrossCorr1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_SpecAnalysis1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator85 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_038_Decomp1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_039_ExpSmth1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_040_ExpSmthTrnd1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_041_ExpSmthTrndSeas1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator86 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_318_HarmReg1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator87 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_334_Runs1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_TTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_051_TTest1_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator39 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_021_TTestPaired_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_313_PairedTNI = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_312_PairedTEq = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator40 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_012_TTest2_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_016_TTest2MSD = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_316_TTest2NI = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_317_TTestEQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_301_BoxCox1Way_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_307_BlandAltman82 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_155_Hotell1_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_154_Hotell2_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_027_DOE2LD_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_145_CrossOver = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_TwoWayTables = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_164_CrossTabs1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_166_FreqTables_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator93 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_305_CochQ1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_003_LogLin1e = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_070_ManHan1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem79 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_FindProc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_BarCharts = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_087_BarChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_109_BarChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_309_3DBarChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_310_3DBarChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_063_ParetoCharts_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_307_BlandAltman7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_BoxPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_074_BoxPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_110_BoxPlot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_116_CombPlot_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_117_CombPlot2_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_Circular = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_261_Circular_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_261_Circular_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem69 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_089_PieChart_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Contour = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_075_ContourPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_092_3DSurfacePlot_1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_028_RSReg1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_CurveFitting = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_177_CurveFitGen_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_306_MicMent2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_019_ScatPlotMatCF_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_011_FunctionPlot_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_006_HCluster_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_DensityPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_082_DensityPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_114_DensityPlot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_116_CombPlot_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_117_CombPlot2_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_DotPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_076_DotPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_112_DotPlot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_116_CombPlot_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_117_CombPlot2_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_ErrorBarCharts = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_088_ErrorBarCharts = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_111_ErrorBarCharts2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_391_ErrorBarChartsSum = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_392_ErrorBarCharts2Sum = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator47 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_387_ScatPlotError_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_388_ScatPlotErrorSummary_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator68 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_116_CombPlot_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_117_CombPlot2_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_Forecasting = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Autocorr = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_035_AutoCorr_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_034_ARIMA_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_036_AutoARMA_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Crosscorr = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_037_CrossCorr_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_035_AutoCorr_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_037_CrossCorr_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Decomp = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_038_TSDecomp_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Forecast = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_034_ARIMA_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_036_AutoARMA_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_038_TSDecomp_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_039_TSESH_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_040_TSEST_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_041_TSESTS_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_333_LagPlot_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_PartialAutocorr = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_035_AutoCorr_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Periodograms = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Runs = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_334_RunsAnalysis_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_SerialCorrelation = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_153_LinReg1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem86 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_157_MultReg1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_382_BasMultReg1e = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_286_MultRegSC1e = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_158_RobReg1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_159_SubSel2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_Forecasting_Spectrum = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_ForestPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_179_MetaCProp_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_181_MetaHazRat_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_180_MetaMeans_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_178_MetaProp_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_011_FunctionPlot_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_Histograms = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_078_Histogram = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_176_HistogramComp = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_115_HistogramComp2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem70 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_116_CombPlot_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_117_CombPlot2_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem73 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_261_Circular_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_330_Capability3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_150_KapMeier_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_LinePlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_118_LinePlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_119_LinePlot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator41 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_314_3DLineChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_315_3DLineChart2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_120_MosaicPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_PercentilePlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_079_PctPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_113_PctPlot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_116_CombPlot_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_117_CombPlot2_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_089_PieChart_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem63 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_ProbabilityPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_340_NormProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_341_WeibullProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_345_ChiSquareProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_343_ExponentialProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_344_GammaProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_346_HalfNormalProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_347_LognormalProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_342_UniformProbPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem80 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_348_ProbPlotCompare = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_QCCharts = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_321_XbarRChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_322_XbarSChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_323_XbarChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_324_RChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_325_sChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem81 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_326_CUSUMChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_327_MoveAveChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_328_EWMAChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem82 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_329_IndMoveRangeChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_187_LevJenChart_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem83 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_352_PChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_353_NPChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_354_CChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_355_UChart1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem84 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_330_Capability1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_333_LagPlot_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_063_ParetoCharts_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_334_RunsAnalysis_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_ROC = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_377_ROC_One1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_379_TwoROCpaired2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_378_TwoROCIndGrp2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator130 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_182_ROCCurve_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_ScatterPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_081_ScatPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_091_3DScatPlot_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem54 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_387_ScatPlotError_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_388_ScatPlotErrorSummary_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem44 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_107_ScatPlotMat = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_019_ScatPlotMatCF_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator67 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_333_LagPlot_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_StemLeaf = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_319_StemLeaf0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_320_StemLeafBB3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_SurfacePlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_092_3DSurfacePlot_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_075_ContourPlot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_028_RSReg1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator49 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_TimeSeries = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Autocorr = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_035_AutoCorr_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator48 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_034_ARIMA_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_036_AutoARMA_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Crosscorr2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_037_CrossCorr_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_035_AutoCorr_4b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_037_CrossCorr_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Decomp = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_038_TSDecomp_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Forecast = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_034_ARIMA_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_036_AutoARMA_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_038_TSDecomp_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_039_TSESH_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_040_TSEST_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_041_TSESTS_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_333_LagPlot_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_PartialAutocorr = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_035_AutoCorr_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Periodograms = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_4b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Runs = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_334_RunsAnalysis_3b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_SerialCorrelation = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_153_LinReg1c2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator131 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_157_MultReg1c2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_382_BasMultReg1e2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_286_MultRegSC1e2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_158_RobReg1c2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_159_SubSel2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Graphics_TimeSeries_Spectrum = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_042_TSSA_2b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_043_TSARMA_4b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator63 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_3DPlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_091_3DScatPlot_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_092_3DSurfacePlot_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator43 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_309_3DBarChart_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_310_3DBarChart2_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator42 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_314_3DLineChart_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_315_3DLineChart2_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator57 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Graphics_FindProc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Nonparametrics = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_305_CochransQ_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_005_OneWay23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_147_CumInc_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator132 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_005_OneWay2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_005_OneWay4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator133 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_001_ANOVA2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator44 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_150_KapMeier_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Nonparametrics_KTau = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_374_Corr1h = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_164_CrossTabs1c = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Nonparametrics_KS = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_012_TTest2_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem85 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_024_DescStat_1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_331_NormalityTests_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_186_TolInt_1b = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_005_ANOVA1W_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator117 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_150_KapMeier_5b = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem75 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Nonparametrics_MWU = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_012_TTest2_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_316_TTest2NI2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_317_TTestEQ2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Nonparametrics_McNemar = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_339_McNemar_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_350_CPropEQ_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_164_CrossTabs1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_305_CochransQ_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator37 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_262_NonDetects_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Nonparametrics_Rand = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_051_1STTest123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_021_PrdTTest123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_012_2STtest123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator126 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_153_LinReg123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator123 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_177_CFGen12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_306_MicMen122 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator124 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_155_Hotel1s123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_154_Hotel2123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator125 = New System.Windows.Forms.ToolStripSeparator()
        Me.P_150_KapMir123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Nonparametrics_ROC = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_377_ROC_One1d = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_379_TwoROCpaired_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_378_TwoROCIndGrp_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_334_RunsAnalysis_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem78 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Nonparametrics_Sign = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_051_TTest23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_021_PairTest23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Analysis_Nonparametrics_Spearman = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_374_Corr1g = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_056_CorrMat_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_153_LinReg_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator127 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Analysis_Nonparametrics_Wilcoxon = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_051_TTest1_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_021_TTestPaired_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecentList = New System.Windows.Forms.ContextMenuStrip(Me.Components)
        Me.FavoritesList = New System.Windows.Forms.ContextMenuStrip(Me.Components)
        Me.CurrentsList = New System.Windows.Forms.ContextMenuStrip(Me.Components)
        Me.MnuEditProjAddOns_ComputationDemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_InputData = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_ExportData = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_CopyToClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCalculateTextOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Manual = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Index = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Search = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_SpreadsheetTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuWindow17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainerTabs = New RENLEVO1.SplitContainerNC()
        Me.SidePanel = New RENLEVO1.PanelNC()
        Me.MenuBar = New System.Windows.Forms.MenuStrip()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.SplitContainerNC1 = New RENLEVO1.SplitContainerNC()
        Me.PanelCurved_HelpCenter = New RENLEVO1.PanelCurvedNC()
        Me.CategoryTab = New RENLEVO1.SplitContainerNC()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabButtonBackPanel = New RENLEVO1.PanelNC()
        Me.Panel_TabControlBack = New RENLEVO1.PanelNC()
        Me.CategoryTitlePanel = New RENLEVO1.PanelNC()
        Me.TabButtonHostPanel = New RENLEVO1.PanelNC()
        Me.HeadingPanelTitle = New RENLEVO1.HeadingUnderline()
        Me.TabTopSpacer = New RENLEVO1.PanelNC()
        Me.TabSpacerSilverInside = New RENLEVO1.PanelNC()
        Me.TopTabButtonPanel1 = New RENLEVO1.PanelCurvedNC()
        Me.Panel_ProcTabs = New RENLEVO1.PanelNC()
        Me.PanelCurved_TabsLightGrayBack = New RENLEVO1.PanelCurvedNC()
        Me.TopTabButton1 = New RENLEVO1.ButtonNC()
        Me.Panel_TabSectionBack = New RENLEVO1.PanelNC()
        Me.Panel_ProcInfo = New RENLEVO1.PanelNC()
        Me.PanelTopLabel1 = New RENLEVO1.LabelNC()
        Me.PanelCurved45 = New RENLEVO1.PanelCurvedNC()
        Me.Panel_LeftBottom = New RENLEVO1.PanelNC()
        Me.Label_ProcName = New RENLEVO1.LabelNC()
        Me.Label_ProcNum = New RENLEVO1.LabelNC()
        Me.Label_OptNum = New RENLEVO1.LabelNC()
        Me.Panel_Analysis_NumBox = New RENLEVO1.LabelNC()
        Me.PanelNC3 = New RENLEVO1.PanelNC()
        Me.HelpBox = New RENLEVO1.PanelNC()
        Me.HelpPopup_Textbox1 = New RENLEVO1.TextBoxNC()
        Me.PanelNC14 = New RENLEVO1.PanelNC()
        Me.PanelCurvedNC5 = New RENLEVO1.PanelCurvedNC()
        Me.Panel_WingLineCover = New RENLEVO1.PanelNC()
        Me.PanelCurvedNC7 = New RENLEVO1.PanelCurvedNC()
        Me.LayoutHostPanel = New RENLEVO1.PanelNC()
        Me.Panel_ButtonList_Layout = New RENLEVO1.PanelNC()
        Me.Panel32 = New RENLEVO1.PanelCurvedNC()
        Me.Panel37 = New RENLEVO1.PanelNC()
        Me.PanelPin = New RENLEVO1.ButtonNC()
        Me.PanelOptionsPinButton = New RENLEVO1.CheckBoxNC()
        Me.PanelCurvedNC1 = New RENLEVO1.PanelCurvedNC()
        Me.TabButton_Tab = New RENLEVO1.ButtonNC()
        Me.TabButton_Help = New RENLEVO1.ButtonNC()
        Me.ButtonBar = New RENLEVO1.PanelNC()
        Me.btnOutput = New RENLEVO1.ButtonNC()
        Me.PanelGrayBack = New RENLEVO1.PanelNC()
        Me.Label_Initialize = New RENLEVO1.LabelNC()
        Me.LabelBase = New RENLEVO1.LabelNC()
        Me.TextBoxBase = New RENLEVO1.TextBoxNC()
        Me.ComboBoxBase = New RENLEVO1.ComboBoxNC()
        Me.ButtonBase = New RENLEVO1.ButtonNC()
        Me.ListBoxBase = New RENLEVO1.ListBoxNC()
        Me.CheckBoxBase = New RENLEVO1.CheckBoxNC()
        Me.CheckedListBoxBase = New System.Windows.Forms.CheckedListBox()
        Me.PictureBoxBase = New RENLEVO1.PictureBoxNC()
        Me.RadioButtonBase = New RENLEVO1.RadioButtonNC()
        Me.Panel_SolveForBase = New RENLEVO1.PanelNC()
        Me.spread = New FarPoint.Win.Spread.FpSpread()
        Me.RichTextBox_TextOutput = New System.Windows.Forms.RichTextBox()
        Me.wholeoutput = New System.Windows.Forms.RichTextBox()
        Me.layout = New RENLEVO1.PanelNC()
        Me.chart = New Nevron.Chart.WinForm.NChartControl()
        Me.ThreeDChart = New Nevron.Chart.WinForm.NChartControl()
        Me.c1ExcelBook1 = New FarPoint.Win.Spread.FpSpread()
        Me.C1TabControl = New RENLEVO1.TabControlNC()
        Me.Panel_RunButton = New RENLEVO1.PanelNC()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button_RunNow = New RENLEVO1.ButtonGreen()
        Me.Button_StopNow = New RENLEVO1.ButtonRed()
        Me.Button_Help = New RENLEVO1.ButtonNC()
        Me.Label_Status = New RENLEVO1.LabelNC()
        Me.HelpPanel = New RENLEVO1.PanelNC()
        Me.Panel_NotesBack = New RENLEVO1.PanelCurvedNC()
        Me.Panel_HelpCenterBack = New RENLEVO1.PanelCurvedNC()
        Me.PanelNC5 = New RENLEVO1.PanelNC()
        Me.PanelCurved_Info = New RENLEVO1.PanelCurvedNC()
        Me.LabelNC4 = New RENLEVO1.LabelNC()
        Me.PanelNC108 = New RENLEVO1.PanelNC()
        Me.LabelNC6 = New RENLEVO1.LabelNC()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.PanelNC4 = New RENLEVO1.PanelNC()
        Me.PanelNC1 = New RENLEVO1.PanelNC()
        Me.Panel_GuideMe_Controller = New RENLEVO1.PanelNC()
        Me.Panel_GuideMe_Start = New RENLEVO1.PanelNC()
        Me.DocumentButton = New RENLEVO1.ButtonOrange()
        Me.Btn_HelpCenter_Examples = New RENLEVO1.ButtonOrange()
        Me.Btn_HelpCenter_Validation = New RENLEVO1.ButtonOrange()
        Me.ChapterButton = New RENLEVO1.ButtonOrange()
        Me.HelpThisProcButton = New RENLEVO1.ButtonOrange()
        Me.LabelNC1 = New RENLEVO1.LabelNC()
        Me.OpenExampleButton = New RENLEVO1.ButtonOrange()
        Me.LoadExampleButton = New RENLEVO1.ButtonOrange()
        Me.QuickStartButton = New RENLEVO1.ButtonOrange()
        Me.ManualButton = New RENLEVO1.ButtonOrange()
        Me.IndexButton = New RENLEVO1.ButtonOrange()
        Me.SearchButton = New RENLEVO1.ButtonOrange()
        Me.LabelNC2 = New RENLEVO1.LabelNC()
        Me.VideoButton = New RENLEVO1.ButtonOrange()
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction = New RENLEVO1.ButtonOrange()
        Me.Btn_HelpCenter_Videos_GettingStarted = New RENLEVO1.ButtonOrange()
        Me.Btn_HelpCenter_Videos_All = New RENLEVO1.ButtonOrange()
        Me.LabelNC3 = New RENLEVO1.LabelNC()
        Me.GuideMeBackButton = New RENLEVO1.ButtonOrange()
        Me.GuideMeForwardButton = New RENLEVO1.ButtonOrange()
        Me.GuideMeStartButton = New RENLEVO1.ButtonOrange()
        Me.GuideMeButton = New RENLEVO1.ButtonOrange()
        Me.RadioBtn_GuideMe_Backward = New RENLEVO1.RadioButtonNC()
        Me.RadioBtn_GuideMe_Forward = New RENLEVO1.RadioButtonNC()
        Me.Button_GuideMe_start = New RENLEVO1.ButtonNC()
        Me.PanelHeaderD = New RENLEVO1.PanelNC()
        Me.Label_GuideMe = New RENLEVO1.LabelNC()
        Me.ControlBox_left = New RENLEVO1.PanelNC()
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox()
        Me.PanelNC6 = New RENLEVO1.PanelNC()
        Me.Panel_Help = New RENLEVO1.PanelNC()
        Me.SidePanelPinButton = New RENLEVO1.ButtonOrange()
        Me.HelpCenterButton = New RENLEVO1.ButtonNC()
        Me.UtilitiesButton = New RENLEVO1.ButtonOrange()
        Me.OutputGalleryButton = New RENLEVO1.ButtonOrange()
        Me.OutputButton = New RENLEVO1.ButtonOrange()
        Me.WindowButton = New RENLEVO1.ButtonOrange()
        Me.SpreadsheetButton = New RENLEVO1.ButtonOrange()
        Me.TracingButton = New RENLEVO1.ButtonOrange()
        Me.ViewButton = New RENLEVO1.ButtonOrange()
        Me.EditButton = New RENLEVO1.ButtonOrange()
        Me.RegisterProcButton = New RENLEVO1.ButtonOrange()
        Me.CurrentButton = New RENLEVO1.DropDownButtonOrange()
        Me.FavoritesButton = New RENLEVO1.DropDownButtonOrange()
        Me.RecentButton = New RENLEVO1.DropDownButtonOrange()
        Me.Btn_SaveTemplate = New RENLEVO1.ButtonOrange()
        Me.Btn_OpenTemplate = New RENLEVO1.ButtonOrange()
        Me.Btn_NewTemplate = New RENLEVO1.ButtonOrange()
        Me.FileButton = New RENLEVO1.ButtonOrange()
        Me.SpacerTop = New RENLEVO1.PanelNC()
        Me.PanelMenuStrip = New RENLEVO1.PanelNC()
        Me.Panel_SeparatorTop = New RENLEVO1.PanelNC()
        Me.ProcHelpButton = New RENLEVO1.ButtonOrange()
        Me.Btn_HelpVideos = New RENLEVO1.ButtonOrange()
        Me.PurchaseButton = New RENLEVO1.ButtonOrange()
        Me.Context_Edit_Spreadsheet.SuspendLayout()
        Me.SplitContainerTabs.Panel1.SuspendLayout()
        Me.SplitContainerTabs.Panel2.SuspendLayout()
        Me.SplitContainerTabs.SuspendLayout()
        Me.SidePanel.SuspendLayout()
        Me.MenuBar.SuspendLayout()
        Me.SplitContainerNC1.Panel1.SuspendLayout()
        Me.SplitContainerNC1.Panel2.SuspendLayout()
        Me.SplitContainerNC1.SuspendLayout()
        Me.PanelCurved_HelpCenter.SuspendLayout()
        Me.CategoryTab.Panel1.SuspendLayout()
        Me.CategoryTab.Panel2.SuspendLayout()
        Me.CategoryTab.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabButtonBackPanel.SuspendLayout()
        Me.Panel_TabControlBack.SuspendLayout()
        Me.CategoryTitlePanel.SuspendLayout()
        Me.TabButtonHostPanel.SuspendLayout()
        Me.TopTabButtonPanel1.SuspendLayout()
        Me.Panel_ProcInfo.SuspendLayout()
        Me.PanelCurved45.SuspendLayout()
        Me.Panel_LeftBottom.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.HelpBox.SuspendLayout()
        Me.PanelNC14.SuspendLayout()
        Me.PanelCurvedNC5.SuspendLayout()
        Me.Panel_WingLineCover.SuspendLayout()
        Me.LayoutHostPanel.SuspendLayout()
        Me.Panel_ButtonList_Layout.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.ButtonBar.SuspendLayout()
        Me.PanelGrayBack.SuspendLayout()
        Me.Panel_RunButton.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.HelpPanel.SuspendLayout()
        Me.Panel_NotesBack.SuspendLayout()
        Me.Panel_HelpCenterBack.SuspendLayout()
        Me.PanelNC5.SuspendLayout()
        Me.PanelCurved_Info.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.Panel_GuideMe_Controller.SuspendLayout()
        Me.Panel_GuideMe_Start.SuspendLayout()
        Me.PanelHeaderD.SuspendLayout()
        Me.Panel_Help.SuspendLayout()
        Me.SuspendLayout()
        '
        'Menu_File
        '
        Me.Menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File_New, Me.Menu_File_Open, Me.Menu_File_Close, Me.MenuSeparator1, Me.Menu_File_SaveTemplate, Me.MenuSeparator2, Me.Menu_File_Exit, Me.Menu_File_LoadExample, Me.Menu_File_Options, Me.ToolStripMenuItem6, Me.Menu_File_InputData, Me.Menu_File_ExportData, Me.Menu_File_CopyToClipboard})
        Me.Menu_File.Name = "Menu_File"
        Me.Menu_File.Size = New System.Drawing.Size(47, 20)
        Me.Menu_File.Text = "&File"
        '
        'Menu_Edit
        '
        Me.Menu_Edit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEditProjAddOns_ComputationDemo})
        Me.Menu_Edit.Name = "Menu_Edit"
        Me.Menu_Edit.Size = New System.Drawing.Size(47, 20)
        Me.Menu_Edit.Text = "&Edit"
        '
        'Menu_View
        '
        Me.Menu_View.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_View_SidePanel, Me.Menu_View_ProcInfo})
        Me.Menu_View.Name = "Menu_View"
        Me.Menu_View.Size = New System.Drawing.Size(47, 20)
        Me.Menu_View.Text = "&View"
        '
        'MenuPanel
        '
        Me.MenuPanel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Panel_Calculate, Me.ToolStripMenuItem53, Me.ToolStripMenuItem57, Me.Menu_Run_Abort, Me.MenuSpacer, Me.MnuCalculateTextOut})
        Me.MenuPanel.Name = "MenuPanel"
        Me.MenuPanel.Size = New System.Drawing.Size(82, 20)
        Me.MenuPanel.Text = "&MenuPanel"
        '
        'Menu_Analysis
        '
        Me.Menu_Analysis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Analysis_ANOVA, Me.Menu_Analysis_MASSAppraisal, Me.Menu_Analysis_Clustering, Me.Menu_Analysis_Correlation, Me.Menu_Analysis_CurveFitting, Me.Menu_Analysis_DescriptiveStats, Me.Menu_Analysis_DOE, Me.Menu_Analysis_DiagnosticTests, Me.Menu_Analysis_DistFit, Me.Menu_Analysis_Forecasting, Me.Menu_Analysis_ItemAnalysis, Me.Menu_Analysis_MetaAnal, Me.Menu_Analysis_MethodComp, Me.Menu_Analysis_MixedModels, Me.Menu_Analysis_Multivariate, Me.Menu_Analysis_NonDetects, Me.Menu_Analysis_OperRes, Me.Menu_Analysis_Proportions, Me.Menu_Analysis_QC, Me.Menu_Analysis_RefIntervals, Me.Menu_Analysis_Regression, Me.Menu_Analysis_Reliability, Me.Menu_Analysis_ROC, Me.Menu_Analysis_Survey, Me.Menu_Analysis_Survival, Me.Menu_Analysis_TimeSeries, Me.Menu_Analysis_TTest, Me.Menu_Analysis_TwoWayTables, Me.Menu_Analysis_FindProc, Me.Menu_Analysis_Nonparametrics})
        Me.Menu_Analysis.Name = "Menu_Analysis"
        Me.Menu_Analysis.Size = New System.Drawing.Size(75, 20)
        Me.Menu_Analysis.Text = "&Analysis"
        '
        'Menu_Graphics
        '
        Me.Menu_Graphics.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Graphics_BarCharts, Me.Menu_Graphics_BoxPlots, Me.Menu_Graphics_Circular, Me.Menu_Graphics_Contour, Me.Menu_Graphics_CurveFitting, Me.Menu_Graphics_DensityPlots, Me.Menu_Graphics_DotPlots, Me.Menu_Graphics_ErrorBarCharts, Me.Menu_Graphics_Forecasting, Me.Menu_Graphics_ForestPlots, Me.Menu_Graphics_Histograms, Me.Menu_Graphics_LinePlots, Me.Menu_Graphics_PercentilePlots, Me.Menu_Graphics_ProbabilityPlots, Me.Menu_Graphics_QCCharts, Me.Menu_Graphics_ROC, Me.Menu_Graphics_ScatterPlots, Me.Menu_Graphics_StemLeaf, Me.Menu_Graphics_SurfacePlots, Me.Menu_Graphics_TimeSeries, Me.Menu_Graphics_3DPlots, Me.Menu_Graphics_FindProc})
        Me.Menu_Graphics.Name = "Menu_Graphics"
        Me.Menu_Graphics.Size = New System.Drawing.Size(75, 20)
        Me.Menu_Graphics.Text = "&Graphics"
        '
        'Menu_Tools
        '
        Me.Menu_Tools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Tools_Calculators, Me.Menu_Tools_Data, Me.Menu_Tools_Macros, Me.Menu_Tools_BoxCoxTransformation})
        Me.Menu_Tools.Name = "Menu_Tools"
        Me.Menu_Tools.Size = New System.Drawing.Size(54, 20)
        Me.Menu_Tools.Text = "&Tools"
        '
        'Menu_Tracing
        '
        Me.Menu_Tracing.Name = "Menu_Tracing"
        Me.Menu_Tracing.Size = New System.Drawing.Size(68, 20)
        Me.Menu_Tracing.Text = "&Tracing"
        '
        'Menu_Window
        '
        Me.Menu_Window.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Window_PASSHome, Me.ToolStripMenuItem5, Me.Menu_Window_Output, Me.Menu_Window_OutputGallery, Me.Menu_Window_Spreadsheet, Me.Menu_Window_Separator2, Me.Menu_Window_OutputSaved1, Me.Menu_Window_OutputSaved2, Me.Menu_Window_OutputSaved3, Me.Menu_Window_OutputSaved4, Me.Menu_Window_OutputSaved5, Me.ToolStripSeparator54, Me.Menu_Window_Favorites, Me.Menu_Window_Recent, Me.Menu_Window_Separator, Me.Menu_Window_Last1, Me.Menu_Window_Last2, Me.Menu_Window_Last3, Me.Menu_Window_Last4, Me.Menu_Window_Last5, Me.Menu_Window_Last6, Me.Menu_Window_SpreadsheetTools, Me.MnuWindow17})
        Me.Menu_Window.Name = "Menu_Window"
        Me.Menu_Window.Size = New System.Drawing.Size(61, 20)
        Me.Menu_Window.Text = "&Window"
        '
        'Menu_Help
        '
        Me.Menu_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Help_GuideMe, Me.Menu_Help_ThisProc, Me.Menu_Help_About, Me.Menu_Help_Support, Me.Menu_Help_LicenseKey, Me.Menu_Help_LoadExample, Me.Menu_Help_MoreHelp, Me.Menu_Help_ProcWindow, Me.Menu_Help_Citation, Me.ToolStripMenuItem4, Me.Menu_Help_Updates, Me.Menu_Help_PurchaseInfo, Me.Menu_Help_ContactUs, Me.ToolStripMenuItem2, Me.Menu_Help_Videos_ProcWindow, Me.ToolStripSeparator17, Me.Menu_Help_Videos_GettingStarted, Me.ToolStripSeparator18, Me.Menu_Help_Videos_AllVideos, Me.Menu_Help_GettingStartedWindow, Me.ToolStripSeparator19, Me.Menu_Help_HelpCenter, Me.Menu_Help_Videos_GraphicsIntroduction, Me.Menu_Help_Videos_ThisProcVideo, Me.Menu_Help_DemoVideo, Me.Menu_Help_FeaturesVideo, Me.Menu_Help_Videos_PlotFillsColorsGradients, Me.Menu_Help_Videos_PlotAxesGridLines, Me.Menu_Help_Videos_PlotGroupsSymbols, Me.Menu_Help_Videos_PlotLegends, Me.Menu_Help_Videos_PlotTitlesLabels, Me.Menu_Help_Manual, Me.Menu_Help_Index, Me.Menu_Help_Search})
        Me.Menu_Help.Name = "Menu_Help"
        Me.Menu_Help.Size = New System.Drawing.Size(47, 20)
        Me.Menu_Help.Text = "&Help"
        '
        'Menu_UpdateNotes
        '
        Me.Menu_UpdateNotes.Name = "Menu_UpdateNotes"
        Me.Menu_UpdateNotes.Size = New System.Drawing.Size(96, 20)
        Me.Menu_UpdateNotes.Text = "&UpdateNotes"
        '
        'Menu_File_New
        '
        Me.Menu_File_New.Name = "Menu_File_New"
        Me.Menu_File_New.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_New.Text = "New"
        '
        'Menu_File_Open
        '
        Me.Menu_File_Open.Name = "Menu_File_Open"
        Me.Menu_File_Open.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Open.Text = "Open"
        '
        'Menu_File_Close
        '
        Me.Menu_File_Close.Name = "Menu_File_Close"
        Me.Menu_File_Close.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Close.Text = "Close"
        '
        'MenuSeparator1
        '
        Me.MenuSeparator1.Name = "MenuSeparator1"
        Me.MenuSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_File_SaveTemplate
        '
        Me.Menu_File_SaveTemplate.Name = "Menu_File_SaveTemplate"
        Me.Menu_File_SaveTemplate.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveTemplate.Text = "SaveTemplate"
        '
        'MenuSeparator2
        '
        Me.MenuSeparator2.Name = "MenuSeparator2"
        Me.MenuSeparator2.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_File_Exit
        '
        Me.Menu_File_Exit.Name = "Menu_File_Exit"
        Me.Menu_File_Exit.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Exit.Text = "Exit"
        '
        'Menu_Panel_Calculate
        '
        Me.Menu_Panel_Calculate.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.Menu_Panel_Calculate.Name = "Menu_Panel_Calculate"
        Me.Menu_Panel_Calculate.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Panel_Calculate.Text = "Panel Calculate"
        '
        'ToolStripMenuItem53
        '
        Me.ToolStripMenuItem53.Name = "ToolStripMenuItem53"
        Me.ToolStripMenuItem53.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem57
        '
        Me.ToolStripMenuItem57.Name = "ToolStripMenuItem57"
        Me.ToolStripMenuItem57.Size = New System.Drawing.Size(177, 6)
        '
        'MainToolTip
        '
        '
        'Menu_Help_GuideMe
        '
        Me.Menu_Help_GuideMe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Help_GuideMe_Start, Me.Menu_Help_GuideMe_Forward, Me.Menu_Help_GuideMe_Backward})
        Me.Menu_Help_GuideMe.Name = "Menu_Help_GuideMe"
        Me.Menu_Help_GuideMe.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_GuideMe.Text = "GuideMe"
        '
        'Menu_Run_Abort
        '
        Me.Menu_Run_Abort.Visible = False
        Me.Menu_Run_Abort.Name = "Menu_Run_Abort"
        Me.Menu_Run_Abort.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Run_Abort.Text = "Run Abort"
        '
        'Menu_File_LoadExample
        '
        Me.Menu_File_LoadExample.Name = "Menu_File_LoadExample"
        Me.Menu_File_LoadExample.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_LoadExample.Text = "LoadExample"
        '
        'Menu_View_SidePanel
        '
        Me.Menu_View_SidePanel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Menu_View_SidePanel.Checked = True
        Me.Menu_View_SidePanel.Name = "Menu_View_SidePanel"
        Me.Menu_View_SidePanel.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_SidePanel.Text = "SidePanel"
        '
        'Menu_View_ProcInfo
        '
        Me.Menu_View_ProcInfo.Name = "Menu_View_ProcInfo"
        Me.Menu_View_ProcInfo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_ProcInfo.Text = "ProcInfo"
        '
        'Menu_Help_ThisProc
        '
        Me.Menu_Help_ThisProc.Name = "Menu_Help_ThisProc"
        Me.Menu_Help_ThisProc.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_ThisProc.Text = "ThisProc"
        '
        'Menu_Help_About
        '
        Me.Menu_Help_About.Name = "Menu_Help_About"
        Me.Menu_Help_About.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_About.Text = "About"
        '
        'Menu_Help_Support
        '
        Me.Menu_Help_Support.Name = "Menu_Help_Support"
        Me.Menu_Help_Support.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Support.Text = "Support"
        '
        'Menu_Help_LicenseKey
        '
        Me.Menu_Help_LicenseKey.Name = "Menu_Help_LicenseKey"
        Me.Menu_Help_LicenseKey.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_LicenseKey.Text = "LicenseKey"
        '
        'Menu_Help_GuideMe_Start
        '
        Me.Menu_Help_GuideMe_Start.Name = "Menu_Help_GuideMe_Start"
        Me.Menu_Help_GuideMe_Start.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_GuideMe_Start.Text = "Start"
        '
        'Menu_Help_GuideMe_Forward
        '
        Me.Menu_Help_GuideMe_Forward.Name = "Menu_Help_GuideMe_Forward"
        Me.Menu_Help_GuideMe_Forward.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_GuideMe_Forward.Text = "Forward"
        '
        'Menu_Help_GuideMe_Backward
        '
        Me.Menu_Help_GuideMe_Backward.Name = "Menu_Help_GuideMe_Backward"
        Me.Menu_Help_GuideMe_Backward.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_GuideMe_Backward.Text = "Backward"
        '
        'Menu_Help_LoadExample
        '
        Me.Menu_Help_LoadExample.Name = "Menu_Help_LoadExample"
        Me.Menu_Help_LoadExample.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_LoadExample.Text = "LoadExample"
        '
        'Menu_Help_MoreHelp
        '
        Me.Menu_Help_MoreHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Help_MoreHelp_QuickStart, Me.Menu_Help_MoreHelp_References, Me.ToolStripMenuItem3})
        Me.Menu_Help_MoreHelp.Name = "Menu_Help_MoreHelp"
        Me.Menu_Help_MoreHelp.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_MoreHelp.Text = "MoreHelp"
        '
        'Menu_Help_ProcWindow
        '
        Me.Menu_Help_ProcWindow.Name = "Menu_Help_ProcWindow"
        Me.Menu_Help_ProcWindow.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_ProcWindow.Text = "ProcWindow"
        '
        'Menu_Help_MoreHelp_QuickStart
        '
        Me.Menu_Help_MoreHelp_QuickStart.Name = "Menu_Help_MoreHelp_QuickStart"
        Me.Menu_Help_MoreHelp_QuickStart.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_MoreHelp_QuickStart.Text = "QuickStart"
        '
        'Menu_Help_MoreHelp_References
        '
        Me.Menu_Help_MoreHelp_References.Name = "Menu_Help_MoreHelp_References"
        Me.Menu_Help_MoreHelp_References.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_MoreHelp_References.Text = "References"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Help_Citation
        '
        Me.Menu_Help_Citation.Name = "Menu_Help_Citation"
        Me.Menu_Help_Citation.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Citation.Text = "Citation"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Help_Updates
        '
        Me.Menu_Help_Updates.Name = "Menu_Help_Updates"
        Me.Menu_Help_Updates.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Updates.Text = "Updates"
        '
        'Menu_Help_PurchaseInfo
        '
        Me.Menu_Help_PurchaseInfo.Name = "Menu_Help_PurchaseInfo"
        Me.Menu_Help_PurchaseInfo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_PurchaseInfo.Text = "PurchaseInfo"
        '
        'Menu_Window_PASSHome
        '
        Me.Menu_Window_PASSHome.Name = "Menu_Window_PASSHome"
        Me.Menu_Window_PASSHome.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_PASSHome.Text = "PASSHome"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Window_Output
        '
        Me.Menu_Window_Output.Name = "Menu_Window_Output"
        Me.Menu_Window_Output.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Output.Text = "Output"
        '
        'Menu_Window_OutputGallery
        '
        Me.Menu_Window_OutputGallery.Name = "Menu_Window_OutputGallery"
        Me.Menu_Window_OutputGallery.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputGallery.Text = "OutputGallery"
        '
        'Menu_Window_Spreadsheet
        '
        Me.Menu_Window_Spreadsheet.Name = "Menu_Window_Spreadsheet"
        Me.Menu_Window_Spreadsheet.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Spreadsheet.Text = "Spreadsheet"
        '
        'Menu_Window_Separator2
        '
        Me.Menu_Window_Separator2.Name = "Menu_Window_Separator2"
        Me.Menu_Window_Separator2.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Window_OutputSaved1
        '
        Me.Menu_Window_OutputSaved1.Name = "Menu_Window_OutputSaved1"
        Me.Menu_Window_OutputSaved1.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputSaved1.Text = "OutputSaved1"
        '
        'Menu_Window_OutputSaved2
        '
        Me.Menu_Window_OutputSaved2.Name = "Menu_Window_OutputSaved2"
        Me.Menu_Window_OutputSaved2.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputSaved2.Text = "OutputSaved2"
        '
        'Menu_Window_OutputSaved3
        '
        Me.Menu_Window_OutputSaved3.Name = "Menu_Window_OutputSaved3"
        Me.Menu_Window_OutputSaved3.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputSaved3.Text = "OutputSaved3"
        '
        'Menu_Window_OutputSaved4
        '
        Me.Menu_Window_OutputSaved4.Name = "Menu_Window_OutputSaved4"
        Me.Menu_Window_OutputSaved4.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputSaved4.Text = "OutputSaved4"
        '
        'Menu_Window_OutputSaved5
        '
        Me.Menu_Window_OutputSaved5.Name = "Menu_Window_OutputSaved5"
        Me.Menu_Window_OutputSaved5.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputSaved5.Text = "OutputSaved5"
        '
        'ToolStripSeparator54
        '
        Me.ToolStripSeparator54.Name = "ToolStripSeparator54"
        Me.ToolStripSeparator54.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Window_Favorites
        '
        Me.Menu_Window_Favorites.Name = "Menu_Window_Favorites"
        Me.Menu_Window_Favorites.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Favorites.Text = "Favorites"
        '
        'Menu_Window_Recent
        '
        Me.Menu_Window_Recent.Name = "Menu_Window_Recent"
        Me.Menu_Window_Recent.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Recent.Text = "Recent"
        '
        'Menu_Window_Separator
        '
        Me.Menu_Window_Separator.Name = "Menu_Window_Separator"
        Me.Menu_Window_Separator.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Window_Last1
        '
        Me.Menu_Window_Last1.Name = "Menu_Window_Last1"
        Me.Menu_Window_Last1.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Last1.Text = "Last1"
        '
        'Menu_Window_Last2
        '
        Me.Menu_Window_Last2.Name = "Menu_Window_Last2"
        Me.Menu_Window_Last2.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Last2.Text = "Last2"
        '
        'Menu_Window_Last3
        '
        Me.Menu_Window_Last3.Name = "Menu_Window_Last3"
        Me.Menu_Window_Last3.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Last3.Text = "Last3"
        '
        'Menu_Window_Last4
        '
        Me.Menu_Window_Last4.Name = "Menu_Window_Last4"
        Me.Menu_Window_Last4.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Last4.Text = "Last4"
        '
        'Menu_Window_Last5
        '
        Me.Menu_Window_Last5.Name = "Menu_Window_Last5"
        Me.Menu_Window_Last5.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Last5.Text = "Last5"
        '
        'Menu_Window_Last6
        '
        Me.Menu_Window_Last6.Name = "Menu_Window_Last6"
        Me.Menu_Window_Last6.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Last6.Text = "Last6"
        '
        'Menu_Help_ContactUs
        '
        Me.Menu_Help_ContactUs.Name = "Menu_Help_ContactUs"
        Me.Menu_Help_ContactUs.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_ContactUs.Text = "ContactUs"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_File_Options
        '
        Me.Menu_File_Options.Name = "Menu_File_Options"
        Me.Menu_File_Options.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Options.Text = "Options"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Tools_Calculators
        '
        Me.Menu_Tools_Calculators.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_072_ProbCalc, Me.ToolStripMenuItem71, Me.P_138_ChiSquareESCalc, Me.P_144_ORPropCalc, Me.P_137_SDCalc, Me.P_139_SurvParmConvTool_1})
        Me.Menu_Tools_Calculators.Name = "Menu_Tools_Calculators"
        Me.Menu_Tools_Calculators.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Tools_Calculators.Text = "Calculators"
        '
        'P_072_ProbCalc
        '
        Me.P_072_ProbCalc.Name = "P_072_ProbCalc"
        Me.P_072_ProbCalc.Size = New System.Drawing.Size(180, 22)
        Me.P_072_ProbCalc.Text = "ProbCalc"
        '
        'ToolStripMenuItem71
        '
        Me.ToolStripMenuItem71.Name = "ToolStripMenuItem71"
        Me.ToolStripMenuItem71.Size = New System.Drawing.Size(177, 6)
        '
        'P_138_ChiSquareESCalc
        '
        Me.P_138_ChiSquareESCalc.Name = "P_138_ChiSquareESCalc"
        Me.P_138_ChiSquareESCalc.Size = New System.Drawing.Size(180, 22)
        Me.P_138_ChiSquareESCalc.Text = "ChiSquareESCalc"
        '
        'P_144_ORPropCalc
        '
        Me.P_144_ORPropCalc.Name = "P_144_ORPropCalc"
        Me.P_144_ORPropCalc.Size = New System.Drawing.Size(180, 22)
        Me.P_144_ORPropCalc.Text = "ORPropCalc"
        '
        'P_137_SDCalc
        '
        Me.P_137_SDCalc.Name = "P_137_SDCalc"
        Me.P_137_SDCalc.Size = New System.Drawing.Size(180, 22)
        Me.P_137_SDCalc.Text = "SDCalc"
        '
        'P_139_SurvParmConvTool_1
        '
        Me.P_139_SurvParmConvTool_1.Name = "P_139_SurvParmConvTool_1"
        Me.P_139_SurvParmConvTool_1.Size = New System.Drawing.Size(180, 22)
        Me.P_139_SurvParmConvTool_1.Text = "SurvParmConvTool"
        '
        'Menu_Tools_Data
        '
        Me.Menu_Tools_Data.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_093_DataReport, Me.P_023_DataScreening, Me.ToolStripMenuItem72, Me.P_287_DataSim, Me.ToolStripMenuItem74, Me.P_260_DataMerge, Me.ToolStripMenuItem76, Me.P_299_DataMatchGreedy, Me.P_297_DataMatchOptimal, Me.P_298_PropensityStrat, Me.ToolStripMenuItem77, Me.P_184_TimeCalc_2})
        Me.Menu_Tools_Data.Name = "Menu_Tools_Data"
        Me.Menu_Tools_Data.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Tools_Data.Text = "Data"
        '
        'P_093_DataReport
        '
        Me.P_093_DataReport.Name = "P_093_DataReport"
        Me.P_093_DataReport.Size = New System.Drawing.Size(180, 22)
        Me.P_093_DataReport.Text = "DataReport"
        '
        'P_023_DataScreening
        '
        Me.P_023_DataScreening.Name = "P_023_DataScreening"
        Me.P_023_DataScreening.Size = New System.Drawing.Size(180, 22)
        Me.P_023_DataScreening.Text = "DataScreening"
        '
        'ToolStripMenuItem72
        '
        Me.ToolStripMenuItem72.Name = "ToolStripMenuItem72"
        Me.ToolStripMenuItem72.Size = New System.Drawing.Size(177, 6)
        '
        'P_287_DataSim
        '
        Me.P_287_DataSim.Name = "P_287_DataSim"
        Me.P_287_DataSim.Size = New System.Drawing.Size(180, 22)
        Me.P_287_DataSim.Text = "DataSim"
        '
        'ToolStripMenuItem74
        '
        Me.ToolStripMenuItem74.Name = "ToolStripMenuItem74"
        Me.ToolStripMenuItem74.Size = New System.Drawing.Size(177, 6)
        '
        'P_260_DataMerge
        '
        Me.P_260_DataMerge.Name = "P_260_DataMerge"
        Me.P_260_DataMerge.Size = New System.Drawing.Size(180, 22)
        Me.P_260_DataMerge.Text = "DataMerge"
        '
        'ToolStripMenuItem76
        '
        Me.ToolStripMenuItem76.Name = "ToolStripMenuItem76"
        Me.ToolStripMenuItem76.Size = New System.Drawing.Size(177, 6)
        '
        'P_299_DataMatchGreedy
        '
        Me.P_299_DataMatchGreedy.Name = "P_299_DataMatchGreedy"
        Me.P_299_DataMatchGreedy.Size = New System.Drawing.Size(180, 22)
        Me.P_299_DataMatchGreedy.Text = "DataMatchGreedy"
        '
        'P_297_DataMatchOptimal
        '
        Me.P_297_DataMatchOptimal.Name = "P_297_DataMatchOptimal"
        Me.P_297_DataMatchOptimal.Size = New System.Drawing.Size(180, 22)
        Me.P_297_DataMatchOptimal.Text = "DataMatchOptimal"
        '
        'P_298_PropensityStrat
        '
        Me.P_298_PropensityStrat.Name = "P_298_PropensityStrat"
        Me.P_298_PropensityStrat.Size = New System.Drawing.Size(180, 22)
        Me.P_298_PropensityStrat.Text = "PropensityStrat"
        '
        'ToolStripMenuItem77
        '
        Me.ToolStripMenuItem77.Name = "ToolStripMenuItem77"
        Me.ToolStripMenuItem77.Size = New System.Drawing.Size(177, 6)
        '
        'P_184_TimeCalc_2
        '
        Me.P_184_TimeCalc_2.Name = "P_184_TimeCalc_2"
        Me.P_184_TimeCalc_2.Size = New System.Drawing.Size(180, 22)
        Me.P_184_TimeCalc_2.Text = "TimeCalc"
        '
        'Menu_Tools_Macros
        '
        Me.Menu_Tools_Macros.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_200_MacroHome, Me.Menu_Tools_Macros_Play, Me.ToolStripSeparator16, Me.ToolStripMenuItem1})
        Me.Menu_Tools_Macros.Name = "Menu_Tools_Macros"
        Me.Menu_Tools_Macros.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Tools_Macros.Text = "Macros"
        '
        'P_200_MacroHome
        '
        Me.P_200_MacroHome.Name = "P_200_MacroHome"
        Me.P_200_MacroHome.Size = New System.Drawing.Size(180, 22)
        Me.P_200_MacroHome.Text = "MacroHome"
        '
        'Menu_Tools_Macros_Play
        '
        Me.Menu_Tools_Macros_Play.Name = "Menu_Tools_Macros_Play"
        Me.Menu_Tools_Macros_Play.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Tools_Macros_Play.Text = "Play"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem1.Text = "ToolStripMenuItem1"
        '
        'Menu_Help_Videos_ProcWindow
        '
        Me.Menu_Help_Videos_ProcWindow.Name = "Menu_Help_Videos_ProcWindow"
        Me.Menu_Help_Videos_ProcWindow.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_ProcWindow.Text = "Videos ProcWindow"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Help_Videos_GettingStarted
        '
        Me.Menu_Help_Videos_GettingStarted.Name = "Menu_Help_Videos_GettingStarted"
        Me.Menu_Help_Videos_GettingStarted.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_GettingStarted.Text = "Videos GettingStarted"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Help_Videos_AllVideos
        '
        Me.Menu_Help_Videos_AllVideos.Name = "Menu_Help_Videos_AllVideos"
        Me.Menu_Help_Videos_AllVideos.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_AllVideos.Text = "Videos AllVideos"
        '
        'Menu_Help_GettingStartedWindow
        '
        Me.Menu_Help_GettingStartedWindow.Name = "Menu_Help_GettingStartedWindow"
        Me.Menu_Help_GettingStartedWindow.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_GettingStartedWindow.Text = "GettingStartedWindow"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Help_HelpCenter
        '
        Me.Menu_Help_HelpCenter.Name = "Menu_Help_HelpCenter"
        Me.Menu_Help_HelpCenter.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_HelpCenter.Text = "HelpCenter"
        '
        'Menu_Help_Videos_GraphicsIntroduction
        '
        Me.Menu_Help_Videos_GraphicsIntroduction.Name = "Menu_Help_Videos_GraphicsIntroduction"
        Me.Menu_Help_Videos_GraphicsIntroduction.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_GraphicsIntroduction.Text = "Videos GraphicsIntroduction"
        '
        'Menu_Help_Videos_ThisProcVideo
        '
        Me.Menu_Help_Videos_ThisProcVideo.Name = "Menu_Help_Videos_ThisProcVideo"
        Me.Menu_Help_Videos_ThisProcVideo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_ThisProcVideo.Text = "Videos ThisProcVideo"
        '
        'Menu_Help_DemoVideo
        '
        Me.Menu_Help_DemoVideo.Name = "Menu_Help_DemoVideo"
        Me.Menu_Help_DemoVideo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_DemoVideo.Text = "DemoVideo"
        '
        'Menu_Help_FeaturesVideo
        '
        Me.Menu_Help_FeaturesVideo.Name = "Menu_Help_FeaturesVideo"
        Me.Menu_Help_FeaturesVideo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_FeaturesVideo.Text = "FeaturesVideo"
        '
        'Menu_Help_Videos_PlotFillsColorsGradients
        '
        Me.Menu_Help_Videos_PlotFillsColorsGradients.Name = "Menu_Help_Videos_PlotFillsColorsGradients"
        Me.Menu_Help_Videos_PlotFillsColorsGradients.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_PlotFillsColorsGradients.Text = "Videos PlotFillsColorsGradients"
        '
        'Menu_Help_Videos_PlotAxesGridLines
        '
        Me.Menu_Help_Videos_PlotAxesGridLines.Name = "Menu_Help_Videos_PlotAxesGridLines"
        Me.Menu_Help_Videos_PlotAxesGridLines.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_PlotAxesGridLines.Text = "Videos PlotAxesGridLines"
        '
        'Menu_Help_Videos_PlotGroupsSymbols
        '
        Me.Menu_Help_Videos_PlotGroupsSymbols.Name = "Menu_Help_Videos_PlotGroupsSymbols"
        Me.Menu_Help_Videos_PlotGroupsSymbols.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_PlotGroupsSymbols.Text = "Videos PlotGroupsSymbols"
        '
        'Menu_Help_Videos_PlotLegends
        '
        Me.Menu_Help_Videos_PlotLegends.Name = "Menu_Help_Videos_PlotLegends"
        Me.Menu_Help_Videos_PlotLegends.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_PlotLegends.Text = "Videos PlotLegends"
        '
        'Menu_Help_Videos_PlotTitlesLabels
        '
        Me.Menu_Help_Videos_PlotTitlesLabels.Name = "Menu_Help_Videos_PlotTitlesLabels"
        Me.Menu_Help_Videos_PlotTitlesLabels.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Videos_PlotTitlesLabels.Text = "Videos PlotTitlesLabels"
        '
        'Context_Edit_Spreadsheet
        '
        Me.Context_Edit_Spreadsheet.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuPanelUndo, Me.cMnuPanelRedo, Me.Spreadsheet_Menu_Separator1, Me.cMnuPanelCut, Me.cMnuPanelCopy, Me.cMnuPanelPaste, Me.cMnuSp2, Me.cMnuPanelAutoSum, Me.Spreadsheet_Menu_Delete, Me.cMnuPanelReset})
        Me.Context_Edit_Spreadsheet.Name = "Context_Edit_Spreadsheet"
        Me.Context_Edit_Spreadsheet.Size = New System.Drawing.Size(181, 186)
        '
        'cMnuPanelUndo
        '
        Me.cMnuPanelUndo.Name = "cMnuPanelUndo"
        Me.cMnuPanelUndo.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelUndo.Text = "cMnuPanelUndo"
        '
        'cMnuPanelRedo
        '
        Me.cMnuPanelRedo.Name = "cMnuPanelRedo"
        Me.cMnuPanelRedo.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelRedo.Text = "cMnuPanelRedo"
        '
        'Spreadsheet_Menu_Separator1
        '
        Me.Spreadsheet_Menu_Separator1.Name = "Spreadsheet_Menu_Separator1"
        Me.Spreadsheet_Menu_Separator1.Size = New System.Drawing.Size(177, 6)
        '
        'cMnuPanelCut
        '
        Me.cMnuPanelCut.Name = "cMnuPanelCut"
        Me.cMnuPanelCut.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelCut.Text = "cMnuPanelCut"
        '
        'cMnuPanelCopy
        '
        Me.cMnuPanelCopy.Name = "cMnuPanelCopy"
        Me.cMnuPanelCopy.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelCopy.Text = "cMnuPanelCopy"
        '
        'cMnuPanelPaste
        '
        Me.cMnuPanelPaste.Name = "cMnuPanelPaste"
        Me.cMnuPanelPaste.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelPaste.Text = "cMnuPanelPaste"
        '
        'cMnuSp2
        '
        Me.cMnuSp2.Name = "cMnuSp2"
        Me.cMnuSp2.Size = New System.Drawing.Size(177, 6)
        '
        'cMnuPanelAutoSum
        '
        Me.cMnuPanelAutoSum.Name = "cMnuPanelAutoSum"
        Me.cMnuPanelAutoSum.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelAutoSum.Text = "cMnuPanelAutoSum"
        '
        'Spreadsheet_Menu_Delete
        '
        Me.Spreadsheet_Menu_Delete.Name = "Spreadsheet_Menu_Delete"
        Me.Spreadsheet_Menu_Delete.Size = New System.Drawing.Size(180, 22)
        Me.Spreadsheet_Menu_Delete.Text = "Spreadsheet Menu Delete"
        '
        'cMnuPanelReset
        '
        Me.cMnuPanelReset.Name = "cMnuPanelReset"
        Me.cMnuPanelReset.Size = New System.Drawing.Size(180, 22)
        Me.cMnuPanelReset.Text = "cMnuPanelReset"
        '
        'Menu_Tools_BoxCoxTransformation
        '
        Me.Menu_Tools_BoxCoxTransformation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_300_BoxCoxSingle3, Me.P_301_BoxCoxMultiGroup3, Me.P_302_BoxCoxLinReg3, Me.ToolStripSeparator23})
        Me.Menu_Tools_BoxCoxTransformation.Name = "Menu_Tools_BoxCoxTransformation"
        Me.Menu_Tools_BoxCoxTransformation.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Tools_BoxCoxTransformation.Text = "BoxCoxTransformation"
        '
        'P_300_BoxCoxSingle3
        '
        Me.P_300_BoxCoxSingle3.Name = "P_300_BoxCoxSingle3"
        Me.P_300_BoxCoxSingle3.Size = New System.Drawing.Size(180, 22)
        Me.P_300_BoxCoxSingle3.Text = "BoxCoxSingle3"
        '
        'P_301_BoxCoxMultiGroup3
        '
        Me.P_301_BoxCoxMultiGroup3.Name = "P_301_BoxCoxMultiGroup3"
        Me.P_301_BoxCoxMultiGroup3.Size = New System.Drawing.Size(180, 22)
        Me.P_301_BoxCoxMultiGroup3.Text = "BoxCoxMultiGroup3"
        '
        'P_302_BoxCoxLinReg3
        '
        Me.P_302_BoxCoxLinReg3.Name = "P_302_BoxCoxLinReg3"
        Me.P_302_BoxCoxLinReg3.Size = New System.Drawing.Size(180, 22)
        Me.P_302_BoxCoxLinReg3.Text = "BoxCoxLinReg3"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_ANOVA
        '
        Me.Menu_Analysis_ANOVA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_005_ANOVA1W_1, Me.P_301_BoxCox1Way, Me.ToolStripMenuItem66, Me.P_001_ANOVA, Me.P_002_GLM, Me.P_108_RMANOVA, Me.ToolStripSeparator1, Me.P_004_MANOVA_2, Me.ToolStripSeparator2, Me.P_027_DOE2LD_1, Me.P_262_NonDetects_1, Me.ToolStripSeparator22, Me.P_106_AUC_1})
        Me.Menu_Analysis_ANOVA.Name = "Menu_Analysis_ANOVA"
        Me.Menu_Analysis_ANOVA.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_ANOVA.Text = "ANOVA"
        '
        'P_005_ANOVA1W_1
        '
        Me.P_005_ANOVA1W_1.Name = "P_005_ANOVA1W_1"
        Me.P_005_ANOVA1W_1.Size = New System.Drawing.Size(180, 22)
        Me.P_005_ANOVA1W_1.Text = "ANOVA1W"
        '
        'P_301_BoxCox1Way
        '
        Me.P_301_BoxCox1Way.Name = "P_301_BoxCox1Way"
        Me.P_301_BoxCox1Way.Size = New System.Drawing.Size(180, 22)
        Me.P_301_BoxCox1Way.Text = "BoxCox1Way"
        '
        'ToolStripMenuItem66
        '
        Me.ToolStripMenuItem66.Name = "ToolStripMenuItem66"
        Me.ToolStripMenuItem66.Size = New System.Drawing.Size(177, 6)
        '
        'P_001_ANOVA
        '
        Me.P_001_ANOVA.Name = "P_001_ANOVA"
        Me.P_001_ANOVA.Size = New System.Drawing.Size(180, 22)
        Me.P_001_ANOVA.Text = "ANOVA"
        '
        'P_002_GLM
        '
        Me.P_002_GLM.Name = "P_002_GLM"
        Me.P_002_GLM.Size = New System.Drawing.Size(180, 22)
        Me.P_002_GLM.Text = "GLM"
        '
        'P_108_RMANOVA
        '
        Me.P_108_RMANOVA.Name = "P_108_RMANOVA"
        Me.P_108_RMANOVA.Size = New System.Drawing.Size(180, 22)
        Me.P_108_RMANOVA.Text = "RMANOVA"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'P_004_MANOVA_2
        '
        Me.P_004_MANOVA_2.Name = "P_004_MANOVA_2"
        Me.P_004_MANOVA_2.Size = New System.Drawing.Size(180, 22)
        Me.P_004_MANOVA_2.Text = "MANOVA"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
        '
        'P_027_DOE2LD_1
        '
        Me.P_027_DOE2LD_1.Name = "P_027_DOE2LD_1"
        Me.P_027_DOE2LD_1.Size = New System.Drawing.Size(180, 22)
        Me.P_027_DOE2LD_1.Text = "DOE2LD"
        '
        'P_262_NonDetects_1
        '
        Me.P_262_NonDetects_1.Name = "P_262_NonDetects_1"
        Me.P_262_NonDetects_1.Size = New System.Drawing.Size(180, 22)
        Me.P_262_NonDetects_1.Text = "NonDetects"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(177, 6)
        '
        'P_106_AUC_1
        '
        Me.P_106_AUC_1.Name = "P_106_AUC_1"
        Me.P_106_AUC_1.Size = New System.Drawing.Size(180, 22)
        Me.P_106_AUC_1.Text = "AUC"
        '
        'Menu_Analysis_MASSAppraisal
        '
        Me.Menu_Analysis_MASSAppraisal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_370_AppRatios1a, Me.P_372_HybridMdl1b, Me.P_371_CompSales1b, Me.ToolStripMenuItem19, Me.P_024_DescStat_2, Me.P_393_DescTables_2, Me.P_397_DSSList, Me.ToolStripMenuItem64, Me.P_153_LinReg1b, Me.ToolStripSeparator100, Me.P_373_MultRegApp1d, Me.P_382_BasMultReg1d, Me.P_157_MultReg_2, Me.P_286_MultRegSC1d, Me.ToolStripSeparator94, Me.P_015_NonLinReg_3, Me.ToolStripSeparator97, Me.P_096_AppraisalRatio, Me.P_136_Comparables, Me.P_171_Hybrid_1, Me.ToolStripSeparator27})
        Me.Menu_Analysis_MASSAppraisal.Name = "Menu_Analysis_MASSAppraisal"
        Me.Menu_Analysis_MASSAppraisal.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_MASSAppraisal.Text = "MASSAppraisal"
        '
        'P_370_AppRatios1a
        '
        Me.P_370_AppRatios1a.Name = "P_370_AppRatios1a"
        Me.P_370_AppRatios1a.Size = New System.Drawing.Size(180, 22)
        Me.P_370_AppRatios1a.Text = "AppRatios1a"
        '
        'P_372_HybridMdl1b
        '
        Me.P_372_HybridMdl1b.Name = "P_372_HybridMdl1b"
        Me.P_372_HybridMdl1b.Size = New System.Drawing.Size(180, 22)
        Me.P_372_HybridMdl1b.Text = "HybridMdl1b"
        '
        'P_371_CompSales1b
        '
        Me.P_371_CompSales1b.Name = "P_371_CompSales1b"
        Me.P_371_CompSales1b.Size = New System.Drawing.Size(180, 22)
        Me.P_371_CompSales1b.Text = "CompSales1b"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(177, 6)
        '
        'P_024_DescStat_2
        '
        Me.P_024_DescStat_2.Name = "P_024_DescStat_2"
        Me.P_024_DescStat_2.Size = New System.Drawing.Size(180, 22)
        Me.P_024_DescStat_2.Text = "DescStat"
        '
        'P_393_DescTables_2
        '
        Me.P_393_DescTables_2.Name = "P_393_DescTables_2"
        Me.P_393_DescTables_2.Size = New System.Drawing.Size(180, 22)
        Me.P_393_DescTables_2.Text = "DescTables"
        '
        'P_397_DSSList
        '
        Me.P_397_DSSList.Name = "P_397_DSSList"
        Me.P_397_DSSList.Size = New System.Drawing.Size(180, 22)
        Me.P_397_DSSList.Text = "DSSList"
        '
        'ToolStripMenuItem64
        '
        Me.ToolStripMenuItem64.Name = "ToolStripMenuItem64"
        Me.ToolStripMenuItem64.Size = New System.Drawing.Size(177, 6)
        '
        'P_153_LinReg1b
        '
        Me.P_153_LinReg1b.Name = "P_153_LinReg1b"
        Me.P_153_LinReg1b.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg1b.Text = "LinReg1b"
        '
        'ToolStripSeparator100
        '
        Me.ToolStripSeparator100.Name = "ToolStripSeparator100"
        Me.ToolStripSeparator100.Size = New System.Drawing.Size(177, 6)
        '
        'P_373_MultRegApp1d
        '
        Me.P_373_MultRegApp1d.Name = "P_373_MultRegApp1d"
        Me.P_373_MultRegApp1d.Size = New System.Drawing.Size(180, 22)
        Me.P_373_MultRegApp1d.Text = "MultRegApp1d"
        '
        'P_382_BasMultReg1d
        '
        Me.P_382_BasMultReg1d.Name = "P_382_BasMultReg1d"
        Me.P_382_BasMultReg1d.Size = New System.Drawing.Size(180, 22)
        Me.P_382_BasMultReg1d.Text = "BasMultReg1d"
        '
        'P_157_MultReg_2
        '
        Me.P_157_MultReg_2.Name = "P_157_MultReg_2"
        Me.P_157_MultReg_2.Size = New System.Drawing.Size(180, 22)
        Me.P_157_MultReg_2.Text = "MultReg"
        '
        'P_286_MultRegSC1d
        '
        Me.P_286_MultRegSC1d.Name = "P_286_MultRegSC1d"
        Me.P_286_MultRegSC1d.Size = New System.Drawing.Size(180, 22)
        Me.P_286_MultRegSC1d.Text = "MultRegSC1d"
        '
        'ToolStripSeparator94
        '
        Me.ToolStripSeparator94.Name = "ToolStripSeparator94"
        Me.ToolStripSeparator94.Size = New System.Drawing.Size(177, 6)
        '
        'P_015_NonLinReg_3
        '
        Me.P_015_NonLinReg_3.Name = "P_015_NonLinReg_3"
        Me.P_015_NonLinReg_3.Size = New System.Drawing.Size(180, 22)
        Me.P_015_NonLinReg_3.Text = "NonLinReg"
        '
        'ToolStripSeparator97
        '
        Me.ToolStripSeparator97.Name = "ToolStripSeparator97"
        Me.ToolStripSeparator97.Size = New System.Drawing.Size(177, 6)
        '
        'P_096_AppraisalRatio
        '
        Me.P_096_AppraisalRatio.Name = "P_096_AppraisalRatio"
        Me.P_096_AppraisalRatio.Size = New System.Drawing.Size(180, 22)
        Me.P_096_AppraisalRatio.Text = "AppraisalRatio"
        '
        'P_136_Comparables
        '
        Me.P_136_Comparables.Name = "P_136_Comparables"
        Me.P_136_Comparables.Size = New System.Drawing.Size(180, 22)
        Me.P_136_Comparables.Text = "Comparables"
        '
        'P_171_Hybrid_1
        '
        Me.P_171_Hybrid_1.Name = "P_171_Hybrid_1"
        Me.P_171_Hybrid_1.Size = New System.Drawing.Size(180, 22)
        Me.P_171_Hybrid_1.Text = "Hybrid"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Clustering
        '
        Me.Menu_Analysis_Clustering.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_007_FCluster, Me.P_006_HCluster_1, Me.P_008_KCluster, Me.P_009_MCluster, Me.P_010_RCluster})
        Me.Menu_Analysis_Clustering.Name = "Menu_Analysis_Clustering"
        Me.Menu_Analysis_Clustering.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Clustering.Text = "Clustering"
        '
        'P_007_FCluster
        '
        Me.P_007_FCluster.Name = "P_007_FCluster"
        Me.P_007_FCluster.Size = New System.Drawing.Size(180, 22)
        Me.P_007_FCluster.Text = "FCluster"
        '
        'P_006_HCluster_1
        '
        Me.P_006_HCluster_1.Name = "P_006_HCluster_1"
        Me.P_006_HCluster_1.Size = New System.Drawing.Size(180, 22)
        Me.P_006_HCluster_1.Text = "HCluster"
        '
        'P_008_KCluster
        '
        Me.P_008_KCluster.Name = "P_008_KCluster"
        Me.P_008_KCluster.Size = New System.Drawing.Size(180, 22)
        Me.P_008_KCluster.Text = "KCluster"
        '
        'P_009_MCluster
        '
        Me.P_009_MCluster.Name = "P_009_MCluster"
        Me.P_009_MCluster.Size = New System.Drawing.Size(180, 22)
        Me.P_009_MCluster.Text = "MCluster"
        '
        'P_010_RCluster
        '
        Me.P_010_RCluster.Name = "P_010_RCluster"
        Me.P_010_RCluster.Size = New System.Drawing.Size(180, 22)
        Me.P_010_RCluster.Text = "RCluster"
        '
        'Menu_Analysis_Correlation
        '
        Me.Menu_Analysis_Correlation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_374_Corr1f, Me.P_153_LinReg_2, Me.P_056_CorrMat_1, Me.P_303_PtBiserialCorr9, Me.ToolStripSeparator109, Me.P_302_BoxCoxLinReg1, Me.ToolStripSeparator35, Me.P_044_CanCorr_2, Me.P_049_ItemAn1d, Me.ToolStripSeparator34, Me.P_307_BlandAltman81, Me.P_121_LinsCCC, Me.ToolStripSeparator103, Me.P_398_CircCorr1a})
        Me.Menu_Analysis_Correlation.Name = "Menu_Analysis_Correlation"
        Me.Menu_Analysis_Correlation.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Correlation.Text = "Correlation"
        '
        'P_374_Corr1f
        '
        Me.P_374_Corr1f.Name = "P_374_Corr1f"
        Me.P_374_Corr1f.Size = New System.Drawing.Size(180, 22)
        Me.P_374_Corr1f.Text = "Corr1f"
        '
        'P_153_LinReg_2
        '
        Me.P_153_LinReg_2.Name = "P_153_LinReg_2"
        Me.P_153_LinReg_2.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg_2.Text = "LinReg"
        '
        'P_056_CorrMat_1
        '
        Me.P_056_CorrMat_1.Name = "P_056_CorrMat_1"
        Me.P_056_CorrMat_1.Size = New System.Drawing.Size(180, 22)
        Me.P_056_CorrMat_1.Text = "CorrMat"
        '
        'P_303_PtBiserialCorr9
        '
        Me.P_303_PtBiserialCorr9.Name = "P_303_PtBiserialCorr9"
        Me.P_303_PtBiserialCorr9.Size = New System.Drawing.Size(180, 22)
        Me.P_303_PtBiserialCorr9.Text = "PtBiserialCorr9"
        '
        'ToolStripSeparator109
        '
        Me.ToolStripSeparator109.Name = "ToolStripSeparator109"
        Me.ToolStripSeparator109.Size = New System.Drawing.Size(177, 6)
        '
        'P_302_BoxCoxLinReg1
        '
        Me.P_302_BoxCoxLinReg1.Name = "P_302_BoxCoxLinReg1"
        Me.P_302_BoxCoxLinReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_302_BoxCoxLinReg1.Text = "BoxCoxLinReg1"
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(177, 6)
        '
        'P_044_CanCorr_2
        '
        Me.P_044_CanCorr_2.Name = "P_044_CanCorr_2"
        Me.P_044_CanCorr_2.Size = New System.Drawing.Size(180, 22)
        Me.P_044_CanCorr_2.Text = "CanCorr"
        '
        'P_049_ItemAn1d
        '
        Me.P_049_ItemAn1d.Name = "P_049_ItemAn1d"
        Me.P_049_ItemAn1d.Size = New System.Drawing.Size(180, 22)
        Me.P_049_ItemAn1d.Text = "ItemAn1d"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(177, 6)
        '
        'P_307_BlandAltman81
        '
        Me.P_307_BlandAltman81.Name = "P_307_BlandAltman81"
        Me.P_307_BlandAltman81.Size = New System.Drawing.Size(180, 22)
        Me.P_307_BlandAltman81.Text = "BlandAltman81"
        '
        'P_121_LinsCCC
        '
        Me.P_121_LinsCCC.Name = "P_121_LinsCCC"
        Me.P_121_LinsCCC.Size = New System.Drawing.Size(180, 22)
        Me.P_121_LinsCCC.Text = "LinsCCC"
        '
        'ToolStripSeparator103
        '
        Me.ToolStripSeparator103.Name = "ToolStripSeparator103"
        Me.ToolStripSeparator103.Size = New System.Drawing.Size(177, 6)
        '
        'P_398_CircCorr1a
        '
        Me.P_398_CircCorr1a.Name = "P_398_CircCorr1a"
        Me.P_398_CircCorr1a.Size = New System.Drawing.Size(180, 22)
        Me.P_398_CircCorr1a.Text = "CircCorr1a"
        '
        'Menu_Analysis_CurveFitting
        '
        Me.Menu_Analysis_CurveFitting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_177_CurveFitGen_1, Me.P_394_FracPolyReg, Me.P_306_MicMent1, Me.P_017_CurveFitRPF, Me.P_018_CurveFitRPS, Me.P_020_CurveFitSF, Me.ToolStripSeparator110, Me.P_356_RefInt, Me.ToolStripMenuItem7, Me.P_015_NonLinReg_1, Me.P_013_CurveFitRPFM, Me.P_014_CurveFitRPSM, Me.ToolStripSeparator3, Me.P_011_FunctionPlot_2, Me.P_019_ScatPlotMatCF_1, Me.Separator4})
        Me.Menu_Analysis_CurveFitting.Name = "Menu_Analysis_CurveFitting"
        Me.Menu_Analysis_CurveFitting.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_CurveFitting.Text = "CurveFitting"
        '
        'P_177_CurveFitGen_1
        '
        Me.P_177_CurveFitGen_1.Name = "P_177_CurveFitGen_1"
        Me.P_177_CurveFitGen_1.Size = New System.Drawing.Size(180, 22)
        Me.P_177_CurveFitGen_1.Text = "CurveFitGen"
        '
        'P_394_FracPolyReg
        '
        Me.P_394_FracPolyReg.Name = "P_394_FracPolyReg"
        Me.P_394_FracPolyReg.Size = New System.Drawing.Size(180, 22)
        Me.P_394_FracPolyReg.Text = "FracPolyReg"
        '
        'P_306_MicMent1
        '
        Me.P_306_MicMent1.Name = "P_306_MicMent1"
        Me.P_306_MicMent1.Size = New System.Drawing.Size(180, 22)
        Me.P_306_MicMent1.Text = "MicMent1"
        '
        'P_017_CurveFitRPF
        '
        Me.P_017_CurveFitRPF.Name = "P_017_CurveFitRPF"
        Me.P_017_CurveFitRPF.Size = New System.Drawing.Size(180, 22)
        Me.P_017_CurveFitRPF.Text = "CurveFitRPF"
        '
        'P_018_CurveFitRPS
        '
        Me.P_018_CurveFitRPS.Name = "P_018_CurveFitRPS"
        Me.P_018_CurveFitRPS.Size = New System.Drawing.Size(180, 22)
        Me.P_018_CurveFitRPS.Text = "CurveFitRPS"
        '
        'P_020_CurveFitSF
        '
        Me.P_020_CurveFitSF.Name = "P_020_CurveFitSF"
        Me.P_020_CurveFitSF.Size = New System.Drawing.Size(180, 22)
        Me.P_020_CurveFitSF.Text = "CurveFitSF"
        '
        'ToolStripSeparator110
        '
        Me.ToolStripSeparator110.Name = "ToolStripSeparator110"
        Me.ToolStripSeparator110.Size = New System.Drawing.Size(177, 6)
        '
        'P_356_RefInt
        '
        Me.P_356_RefInt.Name = "P_356_RefInt"
        Me.P_356_RefInt.Size = New System.Drawing.Size(180, 22)
        Me.P_356_RefInt.Text = "RefInt"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(177, 6)
        '
        'P_015_NonLinReg_1
        '
        Me.P_015_NonLinReg_1.Name = "P_015_NonLinReg_1"
        Me.P_015_NonLinReg_1.Size = New System.Drawing.Size(180, 22)
        Me.P_015_NonLinReg_1.Text = "NonLinReg"
        '
        'P_013_CurveFitRPFM
        '
        Me.P_013_CurveFitRPFM.Name = "P_013_CurveFitRPFM"
        Me.P_013_CurveFitRPFM.Size = New System.Drawing.Size(180, 22)
        Me.P_013_CurveFitRPFM.Text = "CurveFitRPFM"
        '
        'P_014_CurveFitRPSM
        '
        Me.P_014_CurveFitRPSM.Name = "P_014_CurveFitRPSM"
        Me.P_014_CurveFitRPSM.Size = New System.Drawing.Size(180, 22)
        Me.P_014_CurveFitRPSM.Text = "CurveFitRPSM"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(177, 6)
        '
        'P_011_FunctionPlot_2
        '
        Me.P_011_FunctionPlot_2.Name = "P_011_FunctionPlot_2"
        Me.P_011_FunctionPlot_2.Size = New System.Drawing.Size(180, 22)
        Me.P_011_FunctionPlot_2.Text = "FunctionPlot"
        '
        'P_019_ScatPlotMatCF_1
        '
        Me.P_019_ScatPlotMatCF_1.Name = "P_019_ScatPlotMatCF_1"
        Me.P_019_ScatPlotMatCF_1.Size = New System.Drawing.Size(180, 22)
        Me.P_019_ScatPlotMatCF_1.Text = "ScatPlotMatCF"
        '
        'Separator4
        '
        Me.Separator4.Name = "Separator4"
        Me.Separator4.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_DescriptiveStats
        '
        Me.Menu_Analysis_DescriptiveStats.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_024_DescStat_1, Me.P_393_DescTables_1, Me.P_397_DSSL2, Me.ToolStripMenuItem9, Me.P_164_CrossTab_1, Me.P_166_FreqTables_1, Me.ToolStripMenuItem68, Me.P_300_BoxCox_1, Me.P_023_DataScreening_1, Me.P_287_DataSim_2, Me.ToolStripMenuItem29, Me.P_311_OutlierTest, Me.P_331_NormalityTests, Me.ToolStripSeparator64, Me.P_106_AUC_2, Me.P_261_Circular_1, Me.P_186_TolInt_1, Me.ToolStripSeparator69, Me.P_165_DescTables_1})
        Me.Menu_Analysis_DescriptiveStats.Name = "Menu_Analysis_DescriptiveStats"
        Me.Menu_Analysis_DescriptiveStats.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_DescriptiveStats.Text = "DescriptiveStats"
        '
        'P_024_DescStat_1
        '
        Me.P_024_DescStat_1.Name = "P_024_DescStat_1"
        Me.P_024_DescStat_1.Size = New System.Drawing.Size(180, 22)
        Me.P_024_DescStat_1.Text = "DescStat"
        '
        'P_393_DescTables_1
        '
        Me.P_393_DescTables_1.Name = "P_393_DescTables_1"
        Me.P_393_DescTables_1.Size = New System.Drawing.Size(180, 22)
        Me.P_393_DescTables_1.Text = "DescTables"
        '
        'P_397_DSSL2
        '
        Me.P_397_DSSL2.Name = "P_397_DSSL2"
        Me.P_397_DSSL2.Size = New System.Drawing.Size(180, 22)
        Me.P_397_DSSL2.Text = "DSSL2"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(177, 6)
        '
        'P_164_CrossTab_1
        '
        Me.P_164_CrossTab_1.Name = "P_164_CrossTab_1"
        Me.P_164_CrossTab_1.Size = New System.Drawing.Size(180, 22)
        Me.P_164_CrossTab_1.Text = "CrossTab"
        '
        'P_166_FreqTables_1
        '
        Me.P_166_FreqTables_1.Name = "P_166_FreqTables_1"
        Me.P_166_FreqTables_1.Size = New System.Drawing.Size(180, 22)
        Me.P_166_FreqTables_1.Text = "FreqTables"
        '
        'ToolStripMenuItem68
        '
        Me.ToolStripMenuItem68.Name = "ToolStripMenuItem68"
        Me.ToolStripMenuItem68.Size = New System.Drawing.Size(177, 6)
        '
        'P_300_BoxCox_1
        '
        Me.P_300_BoxCox_1.Name = "P_300_BoxCox_1"
        Me.P_300_BoxCox_1.Size = New System.Drawing.Size(180, 22)
        Me.P_300_BoxCox_1.Text = "BoxCox"
        '
        'P_023_DataScreening_1
        '
        Me.P_023_DataScreening_1.Name = "P_023_DataScreening_1"
        Me.P_023_DataScreening_1.Size = New System.Drawing.Size(180, 22)
        Me.P_023_DataScreening_1.Text = "DataScreening"
        '
        'P_287_DataSim_2
        '
        Me.P_287_DataSim_2.Name = "P_287_DataSim_2"
        Me.P_287_DataSim_2.Size = New System.Drawing.Size(180, 22)
        Me.P_287_DataSim_2.Text = "DataSim"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(177, 6)
        '
        'P_311_OutlierTest
        '
        Me.P_311_OutlierTest.Name = "P_311_OutlierTest"
        Me.P_311_OutlierTest.Size = New System.Drawing.Size(180, 22)
        Me.P_311_OutlierTest.Text = "OutlierTest"
        '
        'P_331_NormalityTests
        '
        Me.P_331_NormalityTests.Name = "P_331_NormalityTests"
        Me.P_331_NormalityTests.Size = New System.Drawing.Size(180, 22)
        Me.P_331_NormalityTests.Text = "NormalityTests"
        '
        'ToolStripSeparator64
        '
        Me.ToolStripSeparator64.Name = "ToolStripSeparator64"
        Me.ToolStripSeparator64.Size = New System.Drawing.Size(177, 6)
        '
        'P_106_AUC_2
        '
        Me.P_106_AUC_2.Name = "P_106_AUC_2"
        Me.P_106_AUC_2.Size = New System.Drawing.Size(180, 22)
        Me.P_106_AUC_2.Text = "AUC"
        '
        'P_261_Circular_1
        '
        Me.P_261_Circular_1.Name = "P_261_Circular_1"
        Me.P_261_Circular_1.Size = New System.Drawing.Size(180, 22)
        Me.P_261_Circular_1.Text = "Circular"
        '
        'P_186_TolInt_1
        '
        Me.P_186_TolInt_1.Name = "P_186_TolInt_1"
        Me.P_186_TolInt_1.Size = New System.Drawing.Size(180, 22)
        Me.P_186_TolInt_1.Text = "TolInt"
        '
        'ToolStripSeparator69
        '
        Me.ToolStripSeparator69.Name = "ToolStripSeparator69"
        Me.ToolStripSeparator69.Size = New System.Drawing.Size(177, 6)
        '
        'P_165_DescTables_1
        '
        Me.P_165_DescTables_1.Name = "P_165_DescTables_1"
        Me.P_165_DescTables_1.Size = New System.Drawing.Size(180, 22)
        Me.P_165_DescTables_1.Text = "DescTables"
        '
        'Menu_Analysis_DOE
        '
        Me.Menu_Analysis_DOE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_304_RandLists, Me.ToolStripSeparator32, Me.P_104_DOEBIB, Me.P_029_DOEFF, Me.P_099_DOELS, Me.P_030_DOERS, Me.P_031_DOESD, Me.P_032_DOET, Me.P_033_DOE2L, Me.ToolStripMenuItem12, Me.P_086_DOEDG, Me.ToolStripMenuItem13, Me.P_105_DOEDO, Me.ToolStripMenuItem14, Me.P_027_DOE2LD_2, Me.P_028_RSReg_1})
        Me.Menu_Analysis_DOE.Name = "Menu_Analysis_DOE"
        Me.Menu_Analysis_DOE.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_DOE.Text = "DOE"
        '
        'P_304_RandLists
        '
        Me.P_304_RandLists.Name = "P_304_RandLists"
        Me.P_304_RandLists.Size = New System.Drawing.Size(180, 22)
        Me.P_304_RandLists.Text = "RandLists"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(177, 6)
        '
        'P_104_DOEBIB
        '
        Me.P_104_DOEBIB.Name = "P_104_DOEBIB"
        Me.P_104_DOEBIB.Size = New System.Drawing.Size(180, 22)
        Me.P_104_DOEBIB.Text = "DOEBIB"
        '
        'P_029_DOEFF
        '
        Me.P_029_DOEFF.Name = "P_029_DOEFF"
        Me.P_029_DOEFF.Size = New System.Drawing.Size(180, 22)
        Me.P_029_DOEFF.Text = "DOEFF"
        '
        'P_099_DOELS
        '
        Me.P_099_DOELS.Name = "P_099_DOELS"
        Me.P_099_DOELS.Size = New System.Drawing.Size(180, 22)
        Me.P_099_DOELS.Text = "DOELS"
        '
        'P_030_DOERS
        '
        Me.P_030_DOERS.Name = "P_030_DOERS"
        Me.P_030_DOERS.Size = New System.Drawing.Size(180, 22)
        Me.P_030_DOERS.Text = "DOERS"
        '
        'P_031_DOESD
        '
        Me.P_031_DOESD.Name = "P_031_DOESD"
        Me.P_031_DOESD.Size = New System.Drawing.Size(180, 22)
        Me.P_031_DOESD.Text = "DOESD"
        '
        'P_032_DOET
        '
        Me.P_032_DOET.Name = "P_032_DOET"
        Me.P_032_DOET.Size = New System.Drawing.Size(180, 22)
        Me.P_032_DOET.Text = "DOET"
        '
        'P_033_DOE2L
        '
        Me.P_033_DOE2L.Name = "P_033_DOE2L"
        Me.P_033_DOE2L.Size = New System.Drawing.Size(180, 22)
        Me.P_033_DOE2L.Text = "DOE2L"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(177, 6)
        '
        'P_086_DOEDG
        '
        Me.P_086_DOEDG.Name = "P_086_DOEDG"
        Me.P_086_DOEDG.Size = New System.Drawing.Size(180, 22)
        Me.P_086_DOEDG.Text = "DOEDG"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(177, 6)
        '
        'P_105_DOEDO
        '
        Me.P_105_DOEDO.Name = "P_105_DOEDO"
        Me.P_105_DOEDO.Size = New System.Drawing.Size(180, 22)
        Me.P_105_DOEDO.Text = "DOEDO"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(177, 6)
        '
        'P_027_DOE2LD_2
        '
        Me.P_027_DOE2LD_2.Name = "P_027_DOE2LD_2"
        Me.P_027_DOE2LD_2.Size = New System.Drawing.Size(180, 22)
        Me.P_027_DOE2LD_2.Text = "DOE2LD"
        '
        'P_028_RSReg_1
        '
        Me.P_028_RSReg_1.Name = "P_028_RSReg_1"
        Me.P_028_RSReg_1.Size = New System.Drawing.Size(180, 22)
        Me.P_028_RSReg_1.Text = "RSReg"
        '
        'Menu_Analysis_DiagnosticTests
        '
        Me.Menu_Analysis_DiagnosticTests.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_172_BinDiagSingle1a, Me.P_175_BinDiagClus1a, Me.P_173_BinDiag2Sam1a, Me.P_174_BinDiagPair1a, Me.ToolStripSeparator118, Me.P_377_ROC_One1b, Me.ToolStripSeparator113, Me.P_379_TwoROCpaired1b, Me.P_378_TwoROCIndGrp1b, Me.ToolStripSeparator114, Me.P_182_ROC1c})
        Me.Menu_Analysis_DiagnosticTests.Name = "Menu_Analysis_DiagnosticTests"
        Me.Menu_Analysis_DiagnosticTests.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_DiagnosticTests.Text = "DiagnosticTests"
        '
        'P_172_BinDiagSingle1a
        '
        Me.P_172_BinDiagSingle1a.Name = "P_172_BinDiagSingle1a"
        Me.P_172_BinDiagSingle1a.Size = New System.Drawing.Size(180, 22)
        Me.P_172_BinDiagSingle1a.Text = "BinDiagSingle1a"
        '
        'P_175_BinDiagClus1a
        '
        Me.P_175_BinDiagClus1a.Name = "P_175_BinDiagClus1a"
        Me.P_175_BinDiagClus1a.Size = New System.Drawing.Size(180, 22)
        Me.P_175_BinDiagClus1a.Text = "BinDiagClus1a"
        '
        'P_173_BinDiag2Sam1a
        '
        Me.P_173_BinDiag2Sam1a.Name = "P_173_BinDiag2Sam1a"
        Me.P_173_BinDiag2Sam1a.Size = New System.Drawing.Size(180, 22)
        Me.P_173_BinDiag2Sam1a.Text = "BinDiag2Sam1a"
        '
        'P_174_BinDiagPair1a
        '
        Me.P_174_BinDiagPair1a.Name = "P_174_BinDiagPair1a"
        Me.P_174_BinDiagPair1a.Size = New System.Drawing.Size(180, 22)
        Me.P_174_BinDiagPair1a.Text = "BinDiagPair1a"
        '
        'ToolStripSeparator118
        '
        Me.ToolStripSeparator118.Name = "ToolStripSeparator118"
        Me.ToolStripSeparator118.Size = New System.Drawing.Size(177, 6)
        '
        'P_377_ROC_One1b
        '
        Me.P_377_ROC_One1b.Name = "P_377_ROC_One1b"
        Me.P_377_ROC_One1b.Size = New System.Drawing.Size(180, 22)
        Me.P_377_ROC_One1b.Text = "ROC One1b"
        '
        'ToolStripSeparator113
        '
        Me.ToolStripSeparator113.Name = "ToolStripSeparator113"
        Me.ToolStripSeparator113.Size = New System.Drawing.Size(177, 6)
        '
        'P_379_TwoROCpaired1b
        '
        Me.P_379_TwoROCpaired1b.Name = "P_379_TwoROCpaired1b"
        Me.P_379_TwoROCpaired1b.Size = New System.Drawing.Size(180, 22)
        Me.P_379_TwoROCpaired1b.Text = "TwoROCpaired1b"
        '
        'P_378_TwoROCIndGrp1b
        '
        Me.P_378_TwoROCIndGrp1b.Name = "P_378_TwoROCIndGrp1b"
        Me.P_378_TwoROCIndGrp1b.Size = New System.Drawing.Size(180, 22)
        Me.P_378_TwoROCIndGrp1b.Text = "TwoROCIndGrp1b"
        '
        'ToolStripSeparator114
        '
        Me.ToolStripSeparator114.Name = "ToolStripSeparator114"
        Me.ToolStripSeparator114.Size = New System.Drawing.Size(177, 6)
        '
        'P_182_ROC1c
        '
        Me.P_182_ROC1c.Name = "P_182_ROC1c"
        Me.P_182_ROC1c.Size = New System.Drawing.Size(180, 22)
        Me.P_182_ROC1c.Text = "ROC1c"
        '
        'Menu_Analysis_DistFit
        '
        Me.Menu_Analysis_DistFit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_101_BetaFit1c, Me.P_102_DistFit1f, Me.P_100_GammaFit1d, Me.ToolStripSeparator101, Me.P_311_GrubbsTest1a, Me.P_331_NormTest, Me.ToolStripSeparator115, Me.ToolStripMenuItem92})
        Me.Menu_Analysis_DistFit.Name = "Menu_Analysis_DistFit"
        Me.Menu_Analysis_DistFit.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_DistFit.Text = "DistFit"
        '
        'P_101_BetaFit1c
        '
        Me.P_101_BetaFit1c.Name = "P_101_BetaFit1c"
        Me.P_101_BetaFit1c.Size = New System.Drawing.Size(180, 22)
        Me.P_101_BetaFit1c.Text = "BetaFit1c"
        '
        'P_102_DistFit1f
        '
        Me.P_102_DistFit1f.Name = "P_102_DistFit1f"
        Me.P_102_DistFit1f.Size = New System.Drawing.Size(180, 22)
        Me.P_102_DistFit1f.Text = "DistFit1f"
        '
        'P_100_GammaFit1d
        '
        Me.P_100_GammaFit1d.Name = "P_100_GammaFit1d"
        Me.P_100_GammaFit1d.Size = New System.Drawing.Size(180, 22)
        Me.P_100_GammaFit1d.Text = "GammaFit1d"
        '
        'ToolStripSeparator101
        '
        Me.ToolStripSeparator101.Name = "ToolStripSeparator101"
        Me.ToolStripSeparator101.Size = New System.Drawing.Size(177, 6)
        '
        'P_311_GrubbsTest1a
        '
        Me.P_311_GrubbsTest1a.Name = "P_311_GrubbsTest1a"
        Me.P_311_GrubbsTest1a.Size = New System.Drawing.Size(180, 22)
        Me.P_311_GrubbsTest1a.Text = "GrubbsTest1a"
        '
        'P_331_NormTest
        '
        Me.P_331_NormTest.Name = "P_331_NormTest"
        Me.P_331_NormTest.Size = New System.Drawing.Size(180, 22)
        Me.P_331_NormTest.Text = "NormTest"
        '
        'ToolStripSeparator115
        '
        Me.ToolStripSeparator115.Name = "ToolStripSeparator115"
        Me.ToolStripSeparator115.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem92
        '
        Me.ToolStripMenuItem92.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_340_PPNorm, Me.P_341_PPWei, Me.ToolStripSeparator46, Me.P_345_PPCS, Me.P_343_PPEx, Me.P_344_PPGam, Me.P_346_PPHalfNorm, Me.P_347_PPLN, Me.P_342_PPUni, Me.ToolStripSeparator116, Me.P_348_PPComp, Me.ToolStripSeparator92})
        Me.ToolStripMenuItem92.Name = "ToolStripMenuItem92"
        Me.ToolStripMenuItem92.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem92.Text = "ToolStripMenuItem92"
        '
        'P_340_PPNorm
        '
        Me.P_340_PPNorm.Name = "P_340_PPNorm"
        Me.P_340_PPNorm.Size = New System.Drawing.Size(180, 22)
        Me.P_340_PPNorm.Text = "PPNorm"
        '
        'P_341_PPWei
        '
        Me.P_341_PPWei.Name = "P_341_PPWei"
        Me.P_341_PPWei.Size = New System.Drawing.Size(180, 22)
        Me.P_341_PPWei.Text = "PPWei"
        '
        'ToolStripSeparator46
        '
        Me.ToolStripSeparator46.Name = "ToolStripSeparator46"
        Me.ToolStripSeparator46.Size = New System.Drawing.Size(177, 6)
        '
        'P_345_PPCS
        '
        Me.P_345_PPCS.Name = "P_345_PPCS"
        Me.P_345_PPCS.Size = New System.Drawing.Size(180, 22)
        Me.P_345_PPCS.Text = "PPCS"
        '
        'P_343_PPEx
        '
        Me.P_343_PPEx.Name = "P_343_PPEx"
        Me.P_343_PPEx.Size = New System.Drawing.Size(180, 22)
        Me.P_343_PPEx.Text = "PPEx"
        '
        'P_344_PPGam
        '
        Me.P_344_PPGam.Name = "P_344_PPGam"
        Me.P_344_PPGam.Size = New System.Drawing.Size(180, 22)
        Me.P_344_PPGam.Text = "PPGam"
        '
        'P_346_PPHalfNorm
        '
        Me.P_346_PPHalfNorm.Name = "P_346_PPHalfNorm"
        Me.P_346_PPHalfNorm.Size = New System.Drawing.Size(180, 22)
        Me.P_346_PPHalfNorm.Text = "PPHalfNorm"
        '
        'P_347_PPLN
        '
        Me.P_347_PPLN.Name = "P_347_PPLN"
        Me.P_347_PPLN.Size = New System.Drawing.Size(180, 22)
        Me.P_347_PPLN.Text = "PPLN"
        '
        'P_342_PPUni
        '
        Me.P_342_PPUni.Name = "P_342_PPUni"
        Me.P_342_PPUni.Size = New System.Drawing.Size(180, 22)
        Me.P_342_PPUni.Text = "PPUni"
        '
        'ToolStripSeparator116
        '
        Me.ToolStripSeparator116.Name = "ToolStripSeparator116"
        Me.ToolStripSeparator116.Size = New System.Drawing.Size(177, 6)
        '
        'P_348_PPComp
        '
        Me.P_348_PPComp.Name = "P_348_PPComp"
        Me.P_348_PPComp.Size = New System.Drawing.Size(180, 22)
        Me.P_348_PPComp.Text = "PPComp"
        '
        'ToolStripSeparator92
        '
        Me.ToolStripSeparator92.Name = "ToolStripSeparator92"
        Me.ToolStripSeparator92.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Forecasting
        '
        Me.Menu_Analysis_Forecasting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_034_ARIMA_1, Me.P_036_AutoARMA_1, Me.P_043_TSARMA_1, Me.ToolStripMenuItem17, Me.P_035_AutoCorr_1, Me.P_037_CrossCorr_1, Me.P_042_TSSA_1, Me.ToolStripMenuItem18, Me.P_038_TSDecomp_1, Me.P_039_TSESH_1, Me.P_040_TSEST_1, Me.P_041_TSESTS_1, Me.ToolStripSeparator45, Me.P_318_PReg, Me.ToolStripMenuItem65, Me.P_334_RunsAnalysis_1})
        Me.Menu_Analysis_Forecasting.Name = "Menu_Analysis_Forecasting"
        Me.Menu_Analysis_Forecasting.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Forecasting.Text = "Forecasting"
        '
        'P_034_ARIMA_1
        '
        Me.P_034_ARIMA_1.Name = "P_034_ARIMA_1"
        Me.P_034_ARIMA_1.Size = New System.Drawing.Size(180, 22)
        Me.P_034_ARIMA_1.Text = "ARIMA"
        '
        'P_036_AutoARMA_1
        '
        Me.P_036_AutoARMA_1.Name = "P_036_AutoARMA_1"
        Me.P_036_AutoARMA_1.Size = New System.Drawing.Size(180, 22)
        Me.P_036_AutoARMA_1.Text = "AutoARMA"
        '
        'P_043_TSARMA_1
        '
        Me.P_043_TSARMA_1.Name = "P_043_TSARMA_1"
        Me.P_043_TSARMA_1.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_1.Text = "TSARMA"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(177, 6)
        '
        'P_035_AutoCorr_1
        '
        Me.P_035_AutoCorr_1.Name = "P_035_AutoCorr_1"
        Me.P_035_AutoCorr_1.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_1.Text = "AutoCorr"
        '
        'P_037_CrossCorr_1
        '
        Me.P_037_CrossCorr_1.Name = "P_037_CrossCorr_1"
        Me.P_037_CrossCorr_1.Size = New System.Drawing.Size(180, 22)
        Me.P_037_CrossCorr_1.Text = "CrossCorr"
        '
        'P_042_TSSA_1
        '
        Me.P_042_TSSA_1.Name = "P_042_TSSA_1"
        Me.P_042_TSSA_1.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_1.Text = "TSSA"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(177, 6)
        '
        'P_038_TSDecomp_1
        '
        Me.P_038_TSDecomp_1.Name = "P_038_TSDecomp_1"
        Me.P_038_TSDecomp_1.Size = New System.Drawing.Size(180, 22)
        Me.P_038_TSDecomp_1.Text = "TSDecomp"
        '
        'P_039_TSESH_1
        '
        Me.P_039_TSESH_1.Name = "P_039_TSESH_1"
        Me.P_039_TSESH_1.Size = New System.Drawing.Size(180, 22)
        Me.P_039_TSESH_1.Text = "TSESH"
        '
        'P_040_TSEST_1
        '
        Me.P_040_TSEST_1.Name = "P_040_TSEST_1"
        Me.P_040_TSEST_1.Size = New System.Drawing.Size(180, 22)
        Me.P_040_TSEST_1.Text = "TSEST"
        '
        'P_041_TSESTS_1
        '
        Me.P_041_TSESTS_1.Name = "P_041_TSESTS_1"
        Me.P_041_TSESTS_1.Size = New System.Drawing.Size(180, 22)
        Me.P_041_TSESTS_1.Text = "TSESTS"
        '
        'ToolStripSeparator45
        '
        Me.ToolStripSeparator45.Name = "ToolStripSeparator45"
        Me.ToolStripSeparator45.Size = New System.Drawing.Size(177, 6)
        '
        'P_318_PReg
        '
        Me.P_318_PReg.Name = "P_318_PReg"
        Me.P_318_PReg.Size = New System.Drawing.Size(180, 22)
        Me.P_318_PReg.Text = "PReg"
        '
        'ToolStripMenuItem65
        '
        Me.ToolStripMenuItem65.Name = "ToolStripMenuItem65"
        Me.ToolStripMenuItem65.Size = New System.Drawing.Size(177, 6)
        '
        'P_334_RunsAnalysis_1
        '
        Me.P_334_RunsAnalysis_1.Name = "P_334_RunsAnalysis_1"
        Me.P_334_RunsAnalysis_1.Size = New System.Drawing.Size(180, 22)
        Me.P_334_RunsAnalysis_1.Text = "RunsAnalysis"
        '
        'Menu_Analysis_ItemAnalysis
        '
        Me.Menu_Analysis_ItemAnalysis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_049_ItemAn1b, Me.P_050_IRA1b, Me.ToolStripMenuItem16})
        Me.Menu_Analysis_ItemAnalysis.Name = "Menu_Analysis_ItemAnalysis"
        Me.Menu_Analysis_ItemAnalysis.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_ItemAnalysis.Text = "ItemAnalysis"
        '
        'P_049_ItemAn1b
        '
        Me.P_049_ItemAn1b.Name = "P_049_ItemAn1b"
        Me.P_049_ItemAn1b.Size = New System.Drawing.Size(180, 22)
        Me.P_049_ItemAn1b.Text = "ItemAn1b"
        '
        'P_050_IRA1b
        '
        Me.P_050_IRA1b.Name = "P_050_IRA1b"
        Me.P_050_IRA1b.Size = New System.Drawing.Size(180, 22)
        Me.P_050_IRA1b.Text = "IRA1b"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_MetaAnal
        '
        Me.Menu_Analysis_MetaAnal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_179_MetaCProp_1, Me.P_181_MetaHazRat_1, Me.P_180_MetaMeans_1, Me.P_178_MetaProp_1})
        Me.Menu_Analysis_MetaAnal.Name = "Menu_Analysis_MetaAnal"
        Me.Menu_Analysis_MetaAnal.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_MetaAnal.Text = "MetaAnal"
        '
        'P_179_MetaCProp_1
        '
        Me.P_179_MetaCProp_1.Name = "P_179_MetaCProp_1"
        Me.P_179_MetaCProp_1.Size = New System.Drawing.Size(180, 22)
        Me.P_179_MetaCProp_1.Text = "MetaCProp"
        '
        'P_181_MetaHazRat_1
        '
        Me.P_181_MetaHazRat_1.Name = "P_181_MetaHazRat_1"
        Me.P_181_MetaHazRat_1.Size = New System.Drawing.Size(180, 22)
        Me.P_181_MetaHazRat_1.Text = "MetaHazRat"
        '
        'P_180_MetaMeans_1
        '
        Me.P_180_MetaMeans_1.Name = "P_180_MetaMeans_1"
        Me.P_180_MetaMeans_1.Size = New System.Drawing.Size(180, 22)
        Me.P_180_MetaMeans_1.Text = "MetaMeans"
        '
        'P_178_MetaProp_1
        '
        Me.P_178_MetaProp_1.Name = "P_178_MetaProp_1"
        Me.P_178_MetaProp_1.Size = New System.Drawing.Size(180, 22)
        Me.P_178_MetaProp_1.Text = "MetaProp"
        '
        'Menu_Analysis_MethodComp
        '
        Me.Menu_Analysis_MethodComp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_307_BlandAlt1a, Me.ToolStripSeparator82, Me.P_308_DemReg1b, Me.P_395_PasBabReg1b, Me.ToolStripSeparator111, Me.P_121_LinsCCC1b, Me.ToolStripSeparator83, Me.P_311_Grubbs1b, Me.P_331_NormTest1b})
        Me.Menu_Analysis_MethodComp.Name = "Menu_Analysis_MethodComp"
        Me.Menu_Analysis_MethodComp.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_MethodComp.Text = "MethodComp"
        '
        'P_307_BlandAlt1a
        '
        Me.P_307_BlandAlt1a.Name = "P_307_BlandAlt1a"
        Me.P_307_BlandAlt1a.Size = New System.Drawing.Size(180, 22)
        Me.P_307_BlandAlt1a.Text = "BlandAlt1a"
        '
        'ToolStripSeparator82
        '
        Me.ToolStripSeparator82.Name = "ToolStripSeparator82"
        Me.ToolStripSeparator82.Size = New System.Drawing.Size(177, 6)
        '
        'P_308_DemReg1b
        '
        Me.P_308_DemReg1b.Name = "P_308_DemReg1b"
        Me.P_308_DemReg1b.Size = New System.Drawing.Size(180, 22)
        Me.P_308_DemReg1b.Text = "DemReg1b"
        '
        'P_395_PasBabReg1b
        '
        Me.P_395_PasBabReg1b.Name = "P_395_PasBabReg1b"
        Me.P_395_PasBabReg1b.Size = New System.Drawing.Size(180, 22)
        Me.P_395_PasBabReg1b.Text = "PasBabReg1b"
        '
        'ToolStripSeparator111
        '
        Me.ToolStripSeparator111.Name = "ToolStripSeparator111"
        Me.ToolStripSeparator111.Size = New System.Drawing.Size(177, 6)
        '
        'P_121_LinsCCC1b
        '
        Me.P_121_LinsCCC1b.Name = "P_121_LinsCCC1b"
        Me.P_121_LinsCCC1b.Size = New System.Drawing.Size(180, 22)
        Me.P_121_LinsCCC1b.Text = "LinsCCC1b"
        '
        'ToolStripSeparator83
        '
        Me.ToolStripSeparator83.Name = "ToolStripSeparator83"
        Me.ToolStripSeparator83.Size = New System.Drawing.Size(177, 6)
        '
        'P_311_Grubbs1b
        '
        Me.P_311_Grubbs1b.Name = "P_311_Grubbs1b"
        Me.P_311_Grubbs1b.Size = New System.Drawing.Size(180, 22)
        Me.P_311_Grubbs1b.Text = "Grubbs1b"
        '
        'P_331_NormTest1b
        '
        Me.P_331_NormTest1b.Name = "P_331_NormTest1b"
        Me.P_331_NormTest1b.Size = New System.Drawing.Size(180, 22)
        Me.P_331_NormTest1b.Text = "NormTest1b"
        '
        'Menu_Analysis_MixedModels
        '
        Me.Menu_Analysis_MixedModels.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_288_MixModGen, Me.P_201_MixModNoRM, Me.P_202_MixModRM, Me.P_203_MixModRC_1})
        Me.Menu_Analysis_MixedModels.Name = "Menu_Analysis_MixedModels"
        Me.Menu_Analysis_MixedModels.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_MixedModels.Text = "MixedModels"
        '
        'P_288_MixModGen
        '
        Me.P_288_MixModGen.Name = "P_288_MixModGen"
        Me.P_288_MixModGen.Size = New System.Drawing.Size(180, 22)
        Me.P_288_MixModGen.Text = "MixModGen"
        '
        'P_201_MixModNoRM
        '
        Me.P_201_MixModNoRM.Name = "P_201_MixModNoRM"
        Me.P_201_MixModNoRM.Size = New System.Drawing.Size(180, 22)
        Me.P_201_MixModNoRM.Text = "MixModNoRM"
        '
        'P_202_MixModRM
        '
        Me.P_202_MixModRM.Name = "P_202_MixModRM"
        Me.P_202_MixModRM.Size = New System.Drawing.Size(180, 22)
        Me.P_202_MixModRM.Text = "MixModRM"
        '
        'P_203_MixModRC_1
        '
        Me.P_203_MixModRC_1.Name = "P_203_MixModRC_1"
        Me.P_203_MixModRC_1.Size = New System.Drawing.Size(180, 22)
        Me.P_203_MixModRC_1.Text = "MixModRC"
        '
        'Menu_Analysis_Multivariate
        '
        Me.Menu_Analysis_Multivariate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_048_Factor, Me.P_053_PCA, Me.ToolStripSeparator112, Me.P_044_CanCorr_1, Me.P_047_ECov, Me.ToolStripMenuItem22, Me.P_046_Discrim_1, Me.P_155_Hotell1_1, Me.P_154_Hotell2_1, Me.P_004_MANOVA_1, Me.ToolStripMenuItem23, Me.P_045_CA, Me.P_003_LogLin1b, Me.P_052_MDS, Me.ToolStripMenuItem21})
        Me.Menu_Analysis_Multivariate.Name = "Menu_Analysis_Multivariate"
        Me.Menu_Analysis_Multivariate.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Multivariate.Text = "Multivariate"
        '
        'P_048_Factor
        '
        Me.P_048_Factor.Name = "P_048_Factor"
        Me.P_048_Factor.Size = New System.Drawing.Size(180, 22)
        Me.P_048_Factor.Text = "Factor"
        '
        'P_053_PCA
        '
        Me.P_053_PCA.Name = "P_053_PCA"
        Me.P_053_PCA.Size = New System.Drawing.Size(180, 22)
        Me.P_053_PCA.Text = "PCA"
        '
        'ToolStripSeparator112
        '
        Me.ToolStripSeparator112.Name = "ToolStripSeparator112"
        Me.ToolStripSeparator112.Size = New System.Drawing.Size(177, 6)
        '
        'P_044_CanCorr_1
        '
        Me.P_044_CanCorr_1.Name = "P_044_CanCorr_1"
        Me.P_044_CanCorr_1.Size = New System.Drawing.Size(180, 22)
        Me.P_044_CanCorr_1.Text = "CanCorr"
        '
        'P_047_ECov
        '
        Me.P_047_ECov.Name = "P_047_ECov"
        Me.P_047_ECov.Size = New System.Drawing.Size(180, 22)
        Me.P_047_ECov.Text = "ECov"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(177, 6)
        '
        'P_046_Discrim_1
        '
        Me.P_046_Discrim_1.Name = "P_046_Discrim_1"
        Me.P_046_Discrim_1.Size = New System.Drawing.Size(180, 22)
        Me.P_046_Discrim_1.Text = "Discrim"
        '
        'P_155_Hotell1_1
        '
        Me.P_155_Hotell1_1.Name = "P_155_Hotell1_1"
        Me.P_155_Hotell1_1.Size = New System.Drawing.Size(180, 22)
        Me.P_155_Hotell1_1.Text = "Hotell1"
        '
        'P_154_Hotell2_1
        '
        Me.P_154_Hotell2_1.Name = "P_154_Hotell2_1"
        Me.P_154_Hotell2_1.Size = New System.Drawing.Size(180, 22)
        Me.P_154_Hotell2_1.Text = "Hotell2"
        '
        'P_004_MANOVA_1
        '
        Me.P_004_MANOVA_1.Name = "P_004_MANOVA_1"
        Me.P_004_MANOVA_1.Size = New System.Drawing.Size(180, 22)
        Me.P_004_MANOVA_1.Text = "MANOVA"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(177, 6)
        '
        'P_045_CA
        '
        Me.P_045_CA.Name = "P_045_CA"
        Me.P_045_CA.Size = New System.Drawing.Size(180, 22)
        Me.P_045_CA.Text = "CA"
        '
        'P_003_LogLin1b
        '
        Me.P_003_LogLin1b.Name = "P_003_LogLin1b"
        Me.P_003_LogLin1b.Size = New System.Drawing.Size(180, 22)
        Me.P_003_LogLin1b.Text = "LogLin1b"
        '
        'P_052_MDS
        '
        Me.P_052_MDS.Name = "P_052_MDS"
        Me.P_052_MDS.Size = New System.Drawing.Size(180, 22)
        Me.P_052_MDS.Text = "MDS"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_NonDetects
        '
        Me.Menu_Analysis_NonDetects.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_262_NDAnova1e, Me.P_263_NDReg1b, Me.ToolStripSeparator105})
        Me.Menu_Analysis_NonDetects.Name = "Menu_Analysis_NonDetects"
        Me.Menu_Analysis_NonDetects.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_NonDetects.Text = "NonDetects"
        '
        'P_262_NDAnova1e
        '
        Me.P_262_NDAnova1e.Name = "P_262_NDAnova1e"
        Me.P_262_NDAnova1e.Size = New System.Drawing.Size(180, 22)
        Me.P_262_NDAnova1e.Text = "NDAnova1e"
        '
        'P_263_NDReg1b
        '
        Me.P_263_NDReg1b.Name = "P_263_NDReg1b"
        Me.P_263_NDReg1b.Size = New System.Drawing.Size(180, 22)
        Me.P_263_NDReg1b.Text = "NDReg1b"
        '
        'ToolStripSeparator105
        '
        Me.ToolStripSeparator105.Name = "ToolStripSeparator105"
        Me.ToolStripSeparator105.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_OperRes
        '
        Me.Menu_Analysis_OperRes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_361_LP, Me.P_084_LinProg, Me.P_362_MILP, Me.P_363_QP, Me.ToolStripSeparator66, Me.P_365_Assign, Me.P_368_MF, Me.P_369_MCCF, Me.P_366_MST, Me.P_367_SR, Me.P_364_Transport, Me.P_380_Transship})
        Me.Menu_Analysis_OperRes.Name = "Menu_Analysis_OperRes"
        Me.Menu_Analysis_OperRes.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_OperRes.Text = "OperRes"
        '
        'P_361_LP
        '
        Me.P_361_LP.Name = "P_361_LP"
        Me.P_361_LP.Size = New System.Drawing.Size(180, 22)
        Me.P_361_LP.Text = "LP"
        '
        'P_084_LinProg
        '
        Me.P_084_LinProg.Name = "P_084_LinProg"
        Me.P_084_LinProg.Size = New System.Drawing.Size(180, 22)
        Me.P_084_LinProg.Text = "LinProg"
        '
        'P_362_MILP
        '
        Me.P_362_MILP.Name = "P_362_MILP"
        Me.P_362_MILP.Size = New System.Drawing.Size(180, 22)
        Me.P_362_MILP.Text = "MILP"
        '
        'P_363_QP
        '
        Me.P_363_QP.Name = "P_363_QP"
        Me.P_363_QP.Size = New System.Drawing.Size(180, 22)
        Me.P_363_QP.Text = "QP"
        '
        'ToolStripSeparator66
        '
        Me.ToolStripSeparator66.Name = "ToolStripSeparator66"
        Me.ToolStripSeparator66.Size = New System.Drawing.Size(177, 6)
        '
        'P_365_Assign
        '
        Me.P_365_Assign.Name = "P_365_Assign"
        Me.P_365_Assign.Size = New System.Drawing.Size(180, 22)
        Me.P_365_Assign.Text = "Assign"
        '
        'P_368_MF
        '
        Me.P_368_MF.Name = "P_368_MF"
        Me.P_368_MF.Size = New System.Drawing.Size(180, 22)
        Me.P_368_MF.Text = "MF"
        '
        'P_369_MCCF
        '
        Me.P_369_MCCF.Name = "P_369_MCCF"
        Me.P_369_MCCF.Size = New System.Drawing.Size(180, 22)
        Me.P_369_MCCF.Text = "MCCF"
        '
        'P_366_MST
        '
        Me.P_366_MST.Name = "P_366_MST"
        Me.P_366_MST.Size = New System.Drawing.Size(180, 22)
        Me.P_366_MST.Text = "MST"
        '
        'P_367_SR
        '
        Me.P_367_SR.Name = "P_367_SR"
        Me.P_367_SR.Size = New System.Drawing.Size(180, 22)
        Me.P_367_SR.Text = "SR"
        '
        'P_364_Transport
        '
        Me.P_364_Transport.Name = "P_364_Transport"
        Me.P_364_Transport.Size = New System.Drawing.Size(180, 22)
        Me.P_364_Transport.Text = "Transport"
        '
        'P_380_Transship
        '
        Me.P_380_Transship.Name = "P_380_Transship"
        Me.P_380_Transship.Size = New System.Drawing.Size(180, 22)
        Me.P_380_Transship.Text = "Transship"
        '
        'Menu_Analysis_Proportions
        '
        Me.Menu_Analysis_Proportions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_057_Prop1, Me.ToolStripSeparator56, Me.P_332_Prop2, Me.P_335_Prop2NI, Me.P_336_Prop2Sup, Me.P_338_Prop2Eq, Me.P_337_Prop2TwoSided, Me.ToolStripSeparator55, Me.P_339_McNemar, Me.P_351_CPropNI, Me.P_349_CpropSup, Me.P_350_CPropEQ, Me.ToolStripMenuItem26, Me.P_164_CrossTab_2, Me.P_166_FreqTables_2, Me.P_305_CochransQ_1, Me.P_003_LogLin_2, Me.ToolStripSeparator24, Me.P_070_MHTest_1})
        Me.Menu_Analysis_Proportions.Name = "Menu_Analysis_Proportions"
        Me.Menu_Analysis_Proportions.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Proportions.Text = "Proportions"
        '
        'P_057_Prop1
        '
        Me.P_057_Prop1.Name = "P_057_Prop1"
        Me.P_057_Prop1.Size = New System.Drawing.Size(180, 22)
        Me.P_057_Prop1.Text = "Prop1"
        '
        'ToolStripSeparator56
        '
        Me.ToolStripSeparator56.Name = "ToolStripSeparator56"
        Me.ToolStripSeparator56.Size = New System.Drawing.Size(177, 6)
        '
        'P_332_Prop2
        '
        Me.P_332_Prop2.Name = "P_332_Prop2"
        Me.P_332_Prop2.Size = New System.Drawing.Size(180, 22)
        Me.P_332_Prop2.Text = "Prop2"
        '
        'P_335_Prop2NI
        '
        Me.P_335_Prop2NI.Name = "P_335_Prop2NI"
        Me.P_335_Prop2NI.Size = New System.Drawing.Size(180, 22)
        Me.P_335_Prop2NI.Text = "Prop2NI"
        '
        'P_336_Prop2Sup
        '
        Me.P_336_Prop2Sup.Name = "P_336_Prop2Sup"
        Me.P_336_Prop2Sup.Size = New System.Drawing.Size(180, 22)
        Me.P_336_Prop2Sup.Text = "Prop2Sup"
        '
        'P_338_Prop2Eq
        '
        Me.P_338_Prop2Eq.Name = "P_338_Prop2Eq"
        Me.P_338_Prop2Eq.Size = New System.Drawing.Size(180, 22)
        Me.P_338_Prop2Eq.Text = "Prop2Eq"
        '
        'P_337_Prop2TwoSided
        '
        Me.P_337_Prop2TwoSided.Name = "P_337_Prop2TwoSided"
        Me.P_337_Prop2TwoSided.Size = New System.Drawing.Size(180, 22)
        Me.P_337_Prop2TwoSided.Text = "Prop2TwoSided"
        '
        'ToolStripSeparator55
        '
        Me.ToolStripSeparator55.Name = "ToolStripSeparator55"
        Me.ToolStripSeparator55.Size = New System.Drawing.Size(177, 6)
        '
        'P_339_McNemar
        '
        Me.P_339_McNemar.Name = "P_339_McNemar"
        Me.P_339_McNemar.Size = New System.Drawing.Size(180, 22)
        Me.P_339_McNemar.Text = "McNemar"
        '
        'P_351_CPropNI
        '
        Me.P_351_CPropNI.Name = "P_351_CPropNI"
        Me.P_351_CPropNI.Size = New System.Drawing.Size(180, 22)
        Me.P_351_CPropNI.Text = "CPropNI"
        '
        'P_349_CpropSup
        '
        Me.P_349_CpropSup.Name = "P_349_CpropSup"
        Me.P_349_CpropSup.Size = New System.Drawing.Size(180, 22)
        Me.P_349_CpropSup.Text = "CpropSup"
        '
        'P_350_CPropEQ
        '
        Me.P_350_CPropEQ.Name = "P_350_CPropEQ"
        Me.P_350_CPropEQ.Size = New System.Drawing.Size(180, 22)
        Me.P_350_CPropEQ.Text = "CPropEQ"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(177, 6)
        '
        'P_164_CrossTab_2
        '
        Me.P_164_CrossTab_2.Name = "P_164_CrossTab_2"
        Me.P_164_CrossTab_2.Size = New System.Drawing.Size(180, 22)
        Me.P_164_CrossTab_2.Text = "CrossTab"
        '
        'P_166_FreqTables_2
        '
        Me.P_166_FreqTables_2.Name = "P_166_FreqTables_2"
        Me.P_166_FreqTables_2.Size = New System.Drawing.Size(180, 22)
        Me.P_166_FreqTables_2.Text = "FreqTables"
        '
        'P_305_CochransQ_1
        '
        Me.P_305_CochransQ_1.Name = "P_305_CochransQ_1"
        Me.P_305_CochransQ_1.Size = New System.Drawing.Size(180, 22)
        Me.P_305_CochransQ_1.Text = "CochransQ"
        '
        'P_003_LogLin_2
        '
        Me.P_003_LogLin_2.Name = "P_003_LogLin_2"
        Me.P_003_LogLin_2.Size = New System.Drawing.Size(180, 22)
        Me.P_003_LogLin_2.Text = "LogLin"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(177, 6)
        '
        'P_070_MHTest_1
        '
        Me.P_070_MHTest_1.Name = "P_070_MHTest_1"
        Me.P_070_MHTest_1.Size = New System.Drawing.Size(180, 22)
        Me.P_070_MHTest_1.Text = "MHTest"
        '
        'Menu_Analysis_QC
        '
        Me.Menu_Analysis_QC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_321_XbarRChart2, Me.P_322_XbarSChart2, Me.P_323_XbarChart2, Me.ToolStripSeparator58, Me.P_324_RChart2, Me.P_325_sChart2, Me.ToolStripSeparator59, Me.P_326_CUSUMChart2, Me.P_328_EWMAChart2, Me.P_327_MoveAveChart2, Me.ToolStripSeparator60, Me.P_329_IndMoveRangeChart2, Me.P_187_LevJenChart2, Me.ToolStripSeparator61, Me.P_352_PChart2, Me.P_353_NPChart2, Me.P_354_CChart2, Me.P_355_UChart2, Me.ToolStripSeparator62, Me.P_334_RunsAnalysis_2, Me.P_330_Capability2, Me.P_333_LagPlot_4, Me.P_063_ParetoCharts2, Me.P_085_RRStudy, Me.P_186_TolInt_2, Me.ToolStripSeparator98, Me.P_375_AccSamp1a, Me.P_376_AccptSamOCC1a, Me.ToolStripSeparator99})
        Me.Menu_Analysis_QC.Name = "Menu_Analysis_QC"
        Me.Menu_Analysis_QC.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_QC.Text = "QC"
        '
        'P_321_XbarRChart2
        '
        Me.P_321_XbarRChart2.Name = "P_321_XbarRChart2"
        Me.P_321_XbarRChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_321_XbarRChart2.Text = "XbarRChart2"
        '
        'P_322_XbarSChart2
        '
        Me.P_322_XbarSChart2.Name = "P_322_XbarSChart2"
        Me.P_322_XbarSChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_322_XbarSChart2.Text = "XbarSChart2"
        '
        'P_323_XbarChart2
        '
        Me.P_323_XbarChart2.Name = "P_323_XbarChart2"
        Me.P_323_XbarChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_323_XbarChart2.Text = "XbarChart2"
        '
        'ToolStripSeparator58
        '
        Me.ToolStripSeparator58.Name = "ToolStripSeparator58"
        Me.ToolStripSeparator58.Size = New System.Drawing.Size(177, 6)
        '
        'P_324_RChart2
        '
        Me.P_324_RChart2.Name = "P_324_RChart2"
        Me.P_324_RChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_324_RChart2.Text = "RChart2"
        '
        'P_325_sChart2
        '
        Me.P_325_sChart2.Name = "P_325_sChart2"
        Me.P_325_sChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_325_sChart2.Text = "sChart2"
        '
        'ToolStripSeparator59
        '
        Me.ToolStripSeparator59.Name = "ToolStripSeparator59"
        Me.ToolStripSeparator59.Size = New System.Drawing.Size(177, 6)
        '
        'P_326_CUSUMChart2
        '
        Me.P_326_CUSUMChart2.Name = "P_326_CUSUMChart2"
        Me.P_326_CUSUMChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_326_CUSUMChart2.Text = "CUSUMChart2"
        '
        'P_328_EWMAChart2
        '
        Me.P_328_EWMAChart2.Name = "P_328_EWMAChart2"
        Me.P_328_EWMAChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_328_EWMAChart2.Text = "EWMAChart2"
        '
        'P_327_MoveAveChart2
        '
        Me.P_327_MoveAveChart2.Name = "P_327_MoveAveChart2"
        Me.P_327_MoveAveChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_327_MoveAveChart2.Text = "MoveAveChart2"
        '
        'ToolStripSeparator60
        '
        Me.ToolStripSeparator60.Name = "ToolStripSeparator60"
        Me.ToolStripSeparator60.Size = New System.Drawing.Size(177, 6)
        '
        'P_329_IndMoveRangeChart2
        '
        Me.P_329_IndMoveRangeChart2.Name = "P_329_IndMoveRangeChart2"
        Me.P_329_IndMoveRangeChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_329_IndMoveRangeChart2.Text = "IndMoveRangeChart2"
        '
        'P_187_LevJenChart2
        '
        Me.P_187_LevJenChart2.Name = "P_187_LevJenChart2"
        Me.P_187_LevJenChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_187_LevJenChart2.Text = "LevJenChart2"
        '
        'ToolStripSeparator61
        '
        Me.ToolStripSeparator61.Name = "ToolStripSeparator61"
        Me.ToolStripSeparator61.Size = New System.Drawing.Size(177, 6)
        '
        'P_352_PChart2
        '
        Me.P_352_PChart2.Name = "P_352_PChart2"
        Me.P_352_PChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_352_PChart2.Text = "PChart2"
        '
        'P_353_NPChart2
        '
        Me.P_353_NPChart2.Name = "P_353_NPChart2"
        Me.P_353_NPChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_353_NPChart2.Text = "NPChart2"
        '
        'P_354_CChart2
        '
        Me.P_354_CChart2.Name = "P_354_CChart2"
        Me.P_354_CChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_354_CChart2.Text = "CChart2"
        '
        'P_355_UChart2
        '
        Me.P_355_UChart2.Name = "P_355_UChart2"
        Me.P_355_UChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_355_UChart2.Text = "UChart2"
        '
        'ToolStripSeparator62
        '
        Me.ToolStripSeparator62.Name = "ToolStripSeparator62"
        Me.ToolStripSeparator62.Size = New System.Drawing.Size(177, 6)
        '
        'P_334_RunsAnalysis_2
        '
        Me.P_334_RunsAnalysis_2.Name = "P_334_RunsAnalysis_2"
        Me.P_334_RunsAnalysis_2.Size = New System.Drawing.Size(180, 22)
        Me.P_334_RunsAnalysis_2.Text = "RunsAnalysis"
        '
        'P_330_Capability2
        '
        Me.P_330_Capability2.Name = "P_330_Capability2"
        Me.P_330_Capability2.Size = New System.Drawing.Size(180, 22)
        Me.P_330_Capability2.Text = "Capability2"
        '
        'P_333_LagPlot_4
        '
        Me.P_333_LagPlot_4.Name = "P_333_LagPlot_4"
        Me.P_333_LagPlot_4.Size = New System.Drawing.Size(180, 22)
        Me.P_333_LagPlot_4.Text = "LagPlot"
        '
        'P_063_ParetoCharts2
        '
        Me.P_063_ParetoCharts2.Name = "P_063_ParetoCharts2"
        Me.P_063_ParetoCharts2.Size = New System.Drawing.Size(180, 22)
        Me.P_063_ParetoCharts2.Text = "ParetoCharts2"
        '
        'P_085_RRStudy
        '
        Me.P_085_RRStudy.Name = "P_085_RRStudy"
        Me.P_085_RRStudy.Size = New System.Drawing.Size(180, 22)
        Me.P_085_RRStudy.Text = "RRStudy"
        '
        'P_186_TolInt_2
        '
        Me.P_186_TolInt_2.Name = "P_186_TolInt_2"
        Me.P_186_TolInt_2.Size = New System.Drawing.Size(180, 22)
        Me.P_186_TolInt_2.Text = "TolInt"
        '
        'ToolStripSeparator98
        '
        Me.ToolStripSeparator98.Name = "ToolStripSeparator98"
        Me.ToolStripSeparator98.Size = New System.Drawing.Size(177, 6)
        '
        'P_375_AccSamp1a
        '
        Me.P_375_AccSamp1a.Name = "P_375_AccSamp1a"
        Me.P_375_AccSamp1a.Size = New System.Drawing.Size(180, 22)
        Me.P_375_AccSamp1a.Text = "AccSamp1a"
        '
        'P_376_AccptSamOCC1a
        '
        Me.P_376_AccptSamOCC1a.Name = "P_376_AccptSamOCC1a"
        Me.P_376_AccptSamOCC1a.Size = New System.Drawing.Size(180, 22)
        Me.P_376_AccptSamOCC1a.Text = "AccptSamOCC1a"
        '
        'ToolStripSeparator99
        '
        Me.ToolStripSeparator99.Name = "ToolStripSeparator99"
        Me.ToolStripSeparator99.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_RefIntervals
        '
        Me.Menu_Analysis_RefIntervals.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_399_RefInt1a, Me.P_356_RefIntOneX1a, Me.ToolStripSeparator108, Me.P_396_PassBabMedReg, Me.ToolStripSeparator104, Me.P_186_TolInt1d})
        Me.Menu_Analysis_RefIntervals.Name = "Menu_Analysis_RefIntervals"
        Me.Menu_Analysis_RefIntervals.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_RefIntervals.Text = "RefIntervals"
        '
        'P_399_RefInt1a
        '
        Me.P_399_RefInt1a.Name = "P_399_RefInt1a"
        Me.P_399_RefInt1a.Size = New System.Drawing.Size(180, 22)
        Me.P_399_RefInt1a.Text = "RefInt1a"
        '
        'P_356_RefIntOneX1a
        '
        Me.P_356_RefIntOneX1a.Name = "P_356_RefIntOneX1a"
        Me.P_356_RefIntOneX1a.Size = New System.Drawing.Size(180, 22)
        Me.P_356_RefIntOneX1a.Text = "RefIntOneX1a"
        '
        'ToolStripSeparator108
        '
        Me.ToolStripSeparator108.Name = "ToolStripSeparator108"
        Me.ToolStripSeparator108.Size = New System.Drawing.Size(177, 6)
        '
        'P_396_PassBabMedReg
        '
        Me.P_396_PassBabMedReg.Name = "P_396_PassBabMedReg"
        Me.P_396_PassBabMedReg.Size = New System.Drawing.Size(180, 22)
        Me.P_396_PassBabMedReg.Text = "PassBabMedReg"
        '
        'ToolStripSeparator104
        '
        Me.ToolStripSeparator104.Name = "ToolStripSeparator104"
        Me.ToolStripSeparator104.Size = New System.Drawing.Size(177, 6)
        '
        'P_186_TolInt1d
        '
        Me.P_186_TolInt1d.Name = "P_186_TolInt1d"
        Me.P_186_TolInt1d.Size = New System.Drawing.Size(180, 22)
        Me.P_186_TolInt1d.Text = "TolInt1d"
        '
        'Menu_Analysis_Regression
        '
        Me.Menu_Analysis_Regression.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Analysis_Regression_Linear, Me.Menu_Analysis_Regression_Multiple, Me.Menu_Analysis_Regression_Logistic, Me.Menu_Analysis_Regression_Cox, Me.Menu_Analysis_Regression_Count, Me.Menu_Analysis_Regression_MethodComp, Me.Menu_Analysis_Regression_Nonlinear, Me.Menu_Analysis_Regression_Survival, Me.Menu_Analysis_Regression_Subset, Me.Menu_Analysis_Regression_TimeSeries})
        Me.Menu_Analysis_Regression.Name = "Menu_Analysis_Regression"
        Me.Menu_Analysis_Regression.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression.Text = "Regression"
        '
        'Menu_Analysis_Regression_Linear
        '
        Me.Menu_Analysis_Regression_Linear.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_153_LinReg1, Me.P_302_BoxCoxLReg1, Me.P_396_PasBabReg21})
        Me.Menu_Analysis_Regression_Linear.Name = "Menu_Analysis_Regression_Linear"
        Me.Menu_Analysis_Regression_Linear.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Linear.Text = "Linear"
        '
        'P_153_LinReg1
        '
        Me.P_153_LinReg1.Name = "P_153_LinReg1"
        Me.P_153_LinReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg1.Text = "LinReg1"
        '
        'P_302_BoxCoxLReg1
        '
        Me.P_302_BoxCoxLReg1.Name = "P_302_BoxCoxLReg1"
        Me.P_302_BoxCoxLReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_302_BoxCoxLReg1.Text = "BoxCoxLReg1"
        '
        'P_396_PasBabReg21
        '
        Me.P_396_PasBabReg21.Name = "P_396_PasBabReg21"
        Me.P_396_PasBabReg21.Size = New System.Drawing.Size(180, 22)
        Me.P_396_PasBabReg21.Text = "PasBabReg21"
        '
        'Menu_Analysis_Regression_Multiple
        '
        Me.Menu_Analysis_Regression_Multiple.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_157_MultReg1, Me.P_382_BasMultReg1, Me.ToolStripSeparator75, Me.P_098_PrinCompR1, Me.P_263_NonDetReg1, Me.P_028_RSReg1, Me.P_097_RidR1, Me.P_158_RobReg1, Me.ToolStripSeparator76, Me.P_373_MultRegApp1, Me.P_286_MultRegSC1c, Me.ToolStripSeparator71, Me.P_156_MR20131})
        Me.Menu_Analysis_Regression_Multiple.Name = "Menu_Analysis_Regression_Multiple"
        Me.Menu_Analysis_Regression_Multiple.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Multiple.Text = "Multiple"
        '
        'P_157_MultReg1
        '
        Me.P_157_MultReg1.Name = "P_157_MultReg1"
        Me.P_157_MultReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_157_MultReg1.Text = "MultReg1"
        '
        'P_382_BasMultReg1
        '
        Me.P_382_BasMultReg1.Name = "P_382_BasMultReg1"
        Me.P_382_BasMultReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_382_BasMultReg1.Text = "BasMultReg1"
        '
        'ToolStripSeparator75
        '
        Me.ToolStripSeparator75.Name = "ToolStripSeparator75"
        Me.ToolStripSeparator75.Size = New System.Drawing.Size(177, 6)
        '
        'P_098_PrinCompR1
        '
        Me.P_098_PrinCompR1.Name = "P_098_PrinCompR1"
        Me.P_098_PrinCompR1.Size = New System.Drawing.Size(180, 22)
        Me.P_098_PrinCompR1.Text = "PrinCompR1"
        '
        'P_263_NonDetReg1
        '
        Me.P_263_NonDetReg1.Name = "P_263_NonDetReg1"
        Me.P_263_NonDetReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_263_NonDetReg1.Text = "NonDetReg1"
        '
        'P_028_RSReg1
        '
        Me.P_028_RSReg1.Name = "P_028_RSReg1"
        Me.P_028_RSReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_028_RSReg1.Text = "RSReg1"
        '
        'P_097_RidR1
        '
        Me.P_097_RidR1.Name = "P_097_RidR1"
        Me.P_097_RidR1.Size = New System.Drawing.Size(180, 22)
        Me.P_097_RidR1.Text = "RidR1"
        '
        'P_158_RobReg1
        '
        Me.P_158_RobReg1.Name = "P_158_RobReg1"
        Me.P_158_RobReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_158_RobReg1.Text = "RobReg1"
        '
        'ToolStripSeparator76
        '
        Me.ToolStripSeparator76.Name = "ToolStripSeparator76"
        Me.ToolStripSeparator76.Size = New System.Drawing.Size(177, 6)
        '
        'P_373_MultRegApp1
        '
        Me.P_373_MultRegApp1.Name = "P_373_MultRegApp1"
        Me.P_373_MultRegApp1.Size = New System.Drawing.Size(180, 22)
        Me.P_373_MultRegApp1.Text = "MultRegApp1"
        '
        'P_286_MultRegSC1c
        '
        Me.P_286_MultRegSC1c.Name = "P_286_MultRegSC1c"
        Me.P_286_MultRegSC1c.Size = New System.Drawing.Size(180, 22)
        Me.P_286_MultRegSC1c.Text = "MultRegSC1c"
        '
        'ToolStripSeparator71
        '
        Me.ToolStripSeparator71.Name = "ToolStripSeparator71"
        Me.ToolStripSeparator71.Size = New System.Drawing.Size(177, 6)
        '
        'P_156_MR20131
        '
        Me.P_156_MR20131.Name = "P_156_MR20131"
        Me.P_156_MR20131.Size = New System.Drawing.Size(180, 22)
        Me.P_156_MR20131.Text = "MR20131"
        '
        'Menu_Analysis_Regression_Logistic
        '
        Me.Menu_Analysis_Regression_Logistic.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_390_LogReg1, Me.P_381_ConLogReg1, Me.ToolStripSeparator74, Me.P_046_Discrim1, Me.P_083_Probit1a, Me.ToolStripSeparator70, Me.P_161_LogReg20091})
        Me.Menu_Analysis_Regression_Logistic.Name = "Menu_Analysis_Regression_Logistic"
        Me.Menu_Analysis_Regression_Logistic.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Logistic.Text = "Logistic"
        '
        'P_390_LogReg1
        '
        Me.P_390_LogReg1.Name = "P_390_LogReg1"
        Me.P_390_LogReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_390_LogReg1.Text = "LogReg1"
        '
        'P_381_ConLogReg1
        '
        Me.P_381_ConLogReg1.Name = "P_381_ConLogReg1"
        Me.P_381_ConLogReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_381_ConLogReg1.Text = "ConLogReg1"
        '
        'ToolStripSeparator74
        '
        Me.ToolStripSeparator74.Name = "ToolStripSeparator74"
        Me.ToolStripSeparator74.Size = New System.Drawing.Size(177, 6)
        '
        'P_046_Discrim1
        '
        Me.P_046_Discrim1.Name = "P_046_Discrim1"
        Me.P_046_Discrim1.Size = New System.Drawing.Size(180, 22)
        Me.P_046_Discrim1.Text = "Discrim1"
        '
        'P_083_Probit1a
        '
        Me.P_083_Probit1a.Name = "P_083_Probit1a"
        Me.P_083_Probit1a.Size = New System.Drawing.Size(180, 22)
        Me.P_083_Probit1a.Text = "Probit1a"
        '
        'ToolStripSeparator70
        '
        Me.ToolStripSeparator70.Name = "ToolStripSeparator70"
        Me.ToolStripSeparator70.Size = New System.Drawing.Size(177, 6)
        '
        'P_161_LogReg20091
        '
        Me.P_161_LogReg20091.Name = "P_161_LogReg20091"
        Me.P_161_LogReg20091.Size = New System.Drawing.Size(180, 22)
        Me.P_161_LogReg20091.Text = "LogReg20091"
        '
        'Menu_Analysis_Regression_Cox
        '
        Me.Menu_Analysis_Regression_Cox.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_162_CoxReg1a, Me.P_103_WeiReg1a, Me.ToolStripSeparator79, Me.P_083_Probit1b, Me.ToolStripSeparator72})
        Me.Menu_Analysis_Regression_Cox.Name = "Menu_Analysis_Regression_Cox"
        Me.Menu_Analysis_Regression_Cox.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Cox.Text = "Cox"
        '
        'P_162_CoxReg1a
        '
        Me.P_162_CoxReg1a.Name = "P_162_CoxReg1a"
        Me.P_162_CoxReg1a.Size = New System.Drawing.Size(180, 22)
        Me.P_162_CoxReg1a.Text = "CoxReg1a"
        '
        'P_103_WeiReg1a
        '
        Me.P_103_WeiReg1a.Name = "P_103_WeiReg1a"
        Me.P_103_WeiReg1a.Size = New System.Drawing.Size(180, 22)
        Me.P_103_WeiReg1a.Text = "WeiReg1a"
        '
        'ToolStripSeparator79
        '
        Me.ToolStripSeparator79.Name = "ToolStripSeparator79"
        Me.ToolStripSeparator79.Size = New System.Drawing.Size(177, 6)
        '
        'P_083_Probit1b
        '
        Me.P_083_Probit1b.Name = "P_083_Probit1b"
        Me.P_083_Probit1b.Size = New System.Drawing.Size(180, 22)
        Me.P_083_Probit1b.Text = "Probit1b"
        '
        'ToolStripSeparator72
        '
        Me.ToolStripSeparator72.Name = "ToolStripSeparator72"
        Me.ToolStripSeparator72.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Regression_Count
        '
        Me.Menu_Analysis_Regression_Count.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_160_PoiReg1, Me.P_389_ZIPoiReg1, Me.ToolStripSeparator107, Me.P_383_NegBinReg1, Me.P_386_ZINBReg1, Me.ToolStripSeparator77, Me.P_384_GeoReg1})
        Me.Menu_Analysis_Regression_Count.Name = "Menu_Analysis_Regression_Count"
        Me.Menu_Analysis_Regression_Count.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Count.Text = "Count"
        '
        'P_160_PoiReg1
        '
        Me.P_160_PoiReg1.Name = "P_160_PoiReg1"
        Me.P_160_PoiReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_160_PoiReg1.Text = "PoiReg1"
        '
        'P_389_ZIPoiReg1
        '
        Me.P_389_ZIPoiReg1.Name = "P_389_ZIPoiReg1"
        Me.P_389_ZIPoiReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_389_ZIPoiReg1.Text = "ZIPoiReg1"
        '
        'ToolStripSeparator107
        '
        Me.ToolStripSeparator107.Name = "ToolStripSeparator107"
        Me.ToolStripSeparator107.Size = New System.Drawing.Size(177, 6)
        '
        'P_383_NegBinReg1
        '
        Me.P_383_NegBinReg1.Name = "P_383_NegBinReg1"
        Me.P_383_NegBinReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_383_NegBinReg1.Text = "NegBinReg1"
        '
        'P_386_ZINBReg1
        '
        Me.P_386_ZINBReg1.Name = "P_386_ZINBReg1"
        Me.P_386_ZINBReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_386_ZINBReg1.Text = "ZINBReg1"
        '
        'ToolStripSeparator77
        '
        Me.ToolStripSeparator77.Name = "ToolStripSeparator77"
        Me.ToolStripSeparator77.Size = New System.Drawing.Size(177, 6)
        '
        'P_384_GeoReg1
        '
        Me.P_384_GeoReg1.Name = "P_384_GeoReg1"
        Me.P_384_GeoReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_384_GeoReg1.Text = "GeoReg1"
        '
        'Menu_Analysis_Regression_MethodComp
        '
        Me.Menu_Analysis_Regression_MethodComp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_308_DemReg1, Me.P_395_PasBabReg11, Me.P_263_NDReg1c})
        Me.Menu_Analysis_Regression_MethodComp.Name = "Menu_Analysis_Regression_MethodComp"
        Me.Menu_Analysis_Regression_MethodComp.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_MethodComp.Text = "MethodComp"
        '
        'P_308_DemReg1
        '
        Me.P_308_DemReg1.Name = "P_308_DemReg1"
        Me.P_308_DemReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_308_DemReg1.Text = "DemReg1"
        '
        'P_395_PasBabReg11
        '
        Me.P_395_PasBabReg11.Name = "P_395_PasBabReg11"
        Me.P_395_PasBabReg11.Size = New System.Drawing.Size(180, 22)
        Me.P_395_PasBabReg11.Text = "PasBabReg11"
        '
        'P_263_NDReg1c
        '
        Me.P_263_NDReg1c.Name = "P_263_NDReg1c"
        Me.P_263_NDReg1c.Size = New System.Drawing.Size(180, 22)
        Me.P_263_NDReg1c.Text = "NDReg1c"
        '
        'Menu_Analysis_Regression_Nonlinear
        '
        Me.Menu_Analysis_Regression_Nonlinear.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_015_NonLinReg1, Me.ToolStripSeparator80, Me.P_177_CurveFitGen1b, Me.P_306_MicMent1b, Me.P_020_CurveFitSumFunc1b, Me.ToolStripSeparator73, Me.P_394_FracPoly1b, Me.P_017_CurveFitRPF1b, Me.P_018_CurveFitRPS1b, Me.P_318_HarmReg1b, Me.ToolStripSeparator81, Me.P_013_RatioPolyFitM1b, Me.P_014_RatioPolySearchM1b})
        Me.Menu_Analysis_Regression_Nonlinear.Name = "Menu_Analysis_Regression_Nonlinear"
        Me.Menu_Analysis_Regression_Nonlinear.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Nonlinear.Text = "Nonlinear"
        '
        'P_015_NonLinReg1
        '
        Me.P_015_NonLinReg1.Name = "P_015_NonLinReg1"
        Me.P_015_NonLinReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_015_NonLinReg1.Text = "NonLinReg1"
        '
        'ToolStripSeparator80
        '
        Me.ToolStripSeparator80.Name = "ToolStripSeparator80"
        Me.ToolStripSeparator80.Size = New System.Drawing.Size(177, 6)
        '
        'P_177_CurveFitGen1b
        '
        Me.P_177_CurveFitGen1b.Name = "P_177_CurveFitGen1b"
        Me.P_177_CurveFitGen1b.Size = New System.Drawing.Size(180, 22)
        Me.P_177_CurveFitGen1b.Text = "CurveFitGen1b"
        '
        'P_306_MicMent1b
        '
        Me.P_306_MicMent1b.Name = "P_306_MicMent1b"
        Me.P_306_MicMent1b.Size = New System.Drawing.Size(180, 22)
        Me.P_306_MicMent1b.Text = "MicMent1b"
        '
        'P_020_CurveFitSumFunc1b
        '
        Me.P_020_CurveFitSumFunc1b.Name = "P_020_CurveFitSumFunc1b"
        Me.P_020_CurveFitSumFunc1b.Size = New System.Drawing.Size(180, 22)
        Me.P_020_CurveFitSumFunc1b.Text = "CurveFitSumFunc1b"
        '
        'ToolStripSeparator73
        '
        Me.ToolStripSeparator73.Name = "ToolStripSeparator73"
        Me.ToolStripSeparator73.Size = New System.Drawing.Size(177, 6)
        '
        'P_394_FracPoly1b
        '
        Me.P_394_FracPoly1b.Name = "P_394_FracPoly1b"
        Me.P_394_FracPoly1b.Size = New System.Drawing.Size(180, 22)
        Me.P_394_FracPoly1b.Text = "FracPoly1b"
        '
        'P_017_CurveFitRPF1b
        '
        Me.P_017_CurveFitRPF1b.Name = "P_017_CurveFitRPF1b"
        Me.P_017_CurveFitRPF1b.Size = New System.Drawing.Size(180, 22)
        Me.P_017_CurveFitRPF1b.Text = "CurveFitRPF1b"
        '
        'P_018_CurveFitRPS1b
        '
        Me.P_018_CurveFitRPS1b.Name = "P_018_CurveFitRPS1b"
        Me.P_018_CurveFitRPS1b.Size = New System.Drawing.Size(180, 22)
        Me.P_018_CurveFitRPS1b.Text = "CurveFitRPS1b"
        '
        'P_318_HarmReg1b
        '
        Me.P_318_HarmReg1b.Name = "P_318_HarmReg1b"
        Me.P_318_HarmReg1b.Size = New System.Drawing.Size(180, 22)
        Me.P_318_HarmReg1b.Text = "HarmReg1b"
        '
        'ToolStripSeparator81
        '
        Me.ToolStripSeparator81.Name = "ToolStripSeparator81"
        Me.ToolStripSeparator81.Size = New System.Drawing.Size(177, 6)
        '
        'P_013_RatioPolyFitM1b
        '
        Me.P_013_RatioPolyFitM1b.Name = "P_013_RatioPolyFitM1b"
        Me.P_013_RatioPolyFitM1b.Size = New System.Drawing.Size(180, 22)
        Me.P_013_RatioPolyFitM1b.Text = "RatioPolyFitM1b"
        '
        'P_014_RatioPolySearchM1b
        '
        Me.P_014_RatioPolySearchM1b.Name = "P_014_RatioPolySearchM1b"
        Me.P_014_RatioPolySearchM1b.Size = New System.Drawing.Size(180, 22)
        Me.P_014_RatioPolySearchM1b.Text = "RatioPolySearchM1b"
        '
        'Menu_Analysis_Regression_Survival
        '
        Me.Menu_Analysis_Regression_Survival.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_162_CoxReg1, Me.P_103_WeiReg1, Me.ToolStripSeparator78, Me.P_083_Probit1c})
        Me.Menu_Analysis_Regression_Survival.Name = "Menu_Analysis_Regression_Survival"
        Me.Menu_Analysis_Regression_Survival.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Survival.Text = "Survival"
        '
        'P_162_CoxReg1
        '
        Me.P_162_CoxReg1.Name = "P_162_CoxReg1"
        Me.P_162_CoxReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_162_CoxReg1.Text = "CoxReg1"
        '
        'P_103_WeiReg1
        '
        Me.P_103_WeiReg1.Name = "P_103_WeiReg1"
        Me.P_103_WeiReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_103_WeiReg1.Text = "WeiReg1"
        '
        'ToolStripSeparator78
        '
        Me.ToolStripSeparator78.Name = "ToolStripSeparator78"
        Me.ToolStripSeparator78.Size = New System.Drawing.Size(177, 6)
        '
        'P_083_Probit1c
        '
        Me.P_083_Probit1c.Name = "P_083_Probit1c"
        Me.P_083_Probit1c.Size = New System.Drawing.Size(180, 22)
        Me.P_083_Probit1c.Text = "Probit1c"
        '
        'Menu_Analysis_Regression_Subset
        '
        Me.Menu_Analysis_Regression_Subset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_054_APReg, Me.P_061_SWReg, Me.P_159_SubSel, Me.P_058_VarSel, Me.ToolStripMenuItem32, Me.P_381_CLR0, Me.P_162_CoxReg_3, Me.P_046_Discrim_3, Me.P_384_GeoReg0, Me.P_390_LogReg_2, Me.P_383_NegBinReg0, Me.P_160_PoiReg_2})
        Me.Menu_Analysis_Regression_Subset.Name = "Menu_Analysis_Regression_Subset"
        Me.Menu_Analysis_Regression_Subset.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_Subset.Text = "Subset"
        '
        'P_054_APReg
        '
        Me.P_054_APReg.Name = "P_054_APReg"
        Me.P_054_APReg.Size = New System.Drawing.Size(180, 22)
        Me.P_054_APReg.Text = "APReg"
        '
        'P_061_SWReg
        '
        Me.P_061_SWReg.Name = "P_061_SWReg"
        Me.P_061_SWReg.Size = New System.Drawing.Size(180, 22)
        Me.P_061_SWReg.Text = "SWReg"
        '
        'P_159_SubSel
        '
        Me.P_159_SubSel.Name = "P_159_SubSel"
        Me.P_159_SubSel.Size = New System.Drawing.Size(180, 22)
        Me.P_159_SubSel.Text = "SubSel"
        '
        'P_058_VarSel
        '
        Me.P_058_VarSel.Name = "P_058_VarSel"
        Me.P_058_VarSel.Size = New System.Drawing.Size(180, 22)
        Me.P_058_VarSel.Text = "VarSel"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(177, 6)
        '
        'P_381_CLR0
        '
        Me.P_381_CLR0.Name = "P_381_CLR0"
        Me.P_381_CLR0.Size = New System.Drawing.Size(180, 22)
        Me.P_381_CLR0.Text = "CLR0"
        '
        'P_162_CoxReg_3
        '
        Me.P_162_CoxReg_3.Name = "P_162_CoxReg_3"
        Me.P_162_CoxReg_3.Size = New System.Drawing.Size(180, 22)
        Me.P_162_CoxReg_3.Text = "CoxReg"
        '
        'P_046_Discrim_3
        '
        Me.P_046_Discrim_3.Name = "P_046_Discrim_3"
        Me.P_046_Discrim_3.Size = New System.Drawing.Size(180, 22)
        Me.P_046_Discrim_3.Text = "Discrim"
        '
        'P_384_GeoReg0
        '
        Me.P_384_GeoReg0.Name = "P_384_GeoReg0"
        Me.P_384_GeoReg0.Size = New System.Drawing.Size(180, 22)
        Me.P_384_GeoReg0.Text = "GeoReg0"
        '
        'P_390_LogReg_2
        '
        Me.P_390_LogReg_2.Name = "P_390_LogReg_2"
        Me.P_390_LogReg_2.Size = New System.Drawing.Size(180, 22)
        Me.P_390_LogReg_2.Text = "LogReg"
        '
        'P_383_NegBinReg0
        '
        Me.P_383_NegBinReg0.Name = "P_383_NegBinReg0"
        Me.P_383_NegBinReg0.Size = New System.Drawing.Size(180, 22)
        Me.P_383_NegBinReg0.Text = "NegBinReg0"
        '
        'P_160_PoiReg_2
        '
        Me.P_160_PoiReg_2.Name = "P_160_PoiReg_2"
        Me.P_160_PoiReg_2.Size = New System.Drawing.Size(180, 22)
        Me.P_160_PoiReg_2.Text = "PoiReg"
        '
        'Menu_Analysis_Regression_TimeSeries
        '
        Me.Menu_Analysis_Regression_TimeSeries.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_286_MultRegSC1, Me.P_318_HarmReg1, Me.ToolStripSeparator96, Me.P_385_TSLS1b})
        Me.Menu_Analysis_Regression_TimeSeries.Name = "Menu_Analysis_Regression_TimeSeries"
        Me.Menu_Analysis_Regression_TimeSeries.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Regression_TimeSeries.Text = "TimeSeries"
        '
        'P_286_MultRegSC1
        '
        Me.P_286_MultRegSC1.Name = "P_286_MultRegSC1"
        Me.P_286_MultRegSC1.Size = New System.Drawing.Size(180, 22)
        Me.P_286_MultRegSC1.Text = "MultRegSC1"
        '
        'P_318_HarmReg1
        '
        Me.P_318_HarmReg1.Name = "P_318_HarmReg1"
        Me.P_318_HarmReg1.Size = New System.Drawing.Size(180, 22)
        Me.P_318_HarmReg1.Text = "HarmReg1"
        '
        'ToolStripSeparator96
        '
        Me.ToolStripSeparator96.Name = "ToolStripSeparator96"
        Me.ToolStripSeparator96.Size = New System.Drawing.Size(177, 6)
        '
        'P_385_TSLS1b
        '
        Me.P_385_TSLS1b.Name = "P_385_TSLS1b"
        Me.P_385_TSLS1b.Size = New System.Drawing.Size(180, 22)
        Me.P_385_TSLS1b.Text = "TSLS1b"
        '
        'Menu_Analysis_Reliability
        '
        Me.Menu_Analysis_Reliability.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_147_CumInc1b, Me.P_150_KapMeier1b, Me.P_151_LifeTable1b, Me.ToolStripSeparator88, Me.P_162_CoxReg1d, Me.P_103_WeibullReg1d, Me.ToolStripSeparator89, Me.P_101_BetaFit1b, Me.P_102_WeibullFit1b, Me.P_100_GammaFit1b, Me.ToolStripSeparator90, Me.P_070_MHTest1b, Me.P_083_Probit1e, Me.ToolStripSeparator91, Me.P_186_TolInt1b, Me.ToolStripSeparator128, Me.P_139_SurvParmConvTool1d, Me.P_184_TimeCalc1b})
        Me.Menu_Analysis_Reliability.Name = "Menu_Analysis_Reliability"
        Me.Menu_Analysis_Reliability.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Reliability.Text = "Reliability"
        '
        'P_147_CumInc1b
        '
        Me.P_147_CumInc1b.Name = "P_147_CumInc1b"
        Me.P_147_CumInc1b.Size = New System.Drawing.Size(180, 22)
        Me.P_147_CumInc1b.Text = "CumInc1b"
        '
        'P_150_KapMeier1b
        '
        Me.P_150_KapMeier1b.Name = "P_150_KapMeier1b"
        Me.P_150_KapMeier1b.Size = New System.Drawing.Size(180, 22)
        Me.P_150_KapMeier1b.Text = "KapMeier1b"
        '
        'P_151_LifeTable1b
        '
        Me.P_151_LifeTable1b.Name = "P_151_LifeTable1b"
        Me.P_151_LifeTable1b.Size = New System.Drawing.Size(180, 22)
        Me.P_151_LifeTable1b.Text = "LifeTable1b"
        '
        'ToolStripSeparator88
        '
        Me.ToolStripSeparator88.Name = "ToolStripSeparator88"
        Me.ToolStripSeparator88.Size = New System.Drawing.Size(177, 6)
        '
        'P_162_CoxReg1d
        '
        Me.P_162_CoxReg1d.Name = "P_162_CoxReg1d"
        Me.P_162_CoxReg1d.Size = New System.Drawing.Size(180, 22)
        Me.P_162_CoxReg1d.Text = "CoxReg1d"
        '
        'P_103_WeibullReg1d
        '
        Me.P_103_WeibullReg1d.Name = "P_103_WeibullReg1d"
        Me.P_103_WeibullReg1d.Size = New System.Drawing.Size(180, 22)
        Me.P_103_WeibullReg1d.Text = "WeibullReg1d"
        '
        'ToolStripSeparator89
        '
        Me.ToolStripSeparator89.Name = "ToolStripSeparator89"
        Me.ToolStripSeparator89.Size = New System.Drawing.Size(177, 6)
        '
        'P_101_BetaFit1b
        '
        Me.P_101_BetaFit1b.Name = "P_101_BetaFit1b"
        Me.P_101_BetaFit1b.Size = New System.Drawing.Size(180, 22)
        Me.P_101_BetaFit1b.Text = "BetaFit1b"
        '
        'P_102_WeibullFit1b
        '
        Me.P_102_WeibullFit1b.Name = "P_102_WeibullFit1b"
        Me.P_102_WeibullFit1b.Size = New System.Drawing.Size(180, 22)
        Me.P_102_WeibullFit1b.Text = "WeibullFit1b"
        '
        'P_100_GammaFit1b
        '
        Me.P_100_GammaFit1b.Name = "P_100_GammaFit1b"
        Me.P_100_GammaFit1b.Size = New System.Drawing.Size(180, 22)
        Me.P_100_GammaFit1b.Text = "GammaFit1b"
        '
        'ToolStripSeparator90
        '
        Me.ToolStripSeparator90.Name = "ToolStripSeparator90"
        Me.ToolStripSeparator90.Size = New System.Drawing.Size(177, 6)
        '
        'P_070_MHTest1b
        '
        Me.P_070_MHTest1b.Name = "P_070_MHTest1b"
        Me.P_070_MHTest1b.Size = New System.Drawing.Size(180, 22)
        Me.P_070_MHTest1b.Text = "MHTest1b"
        '
        'P_083_Probit1e
        '
        Me.P_083_Probit1e.Name = "P_083_Probit1e"
        Me.P_083_Probit1e.Size = New System.Drawing.Size(180, 22)
        Me.P_083_Probit1e.Text = "Probit1e"
        '
        'ToolStripSeparator91
        '
        Me.ToolStripSeparator91.Name = "ToolStripSeparator91"
        Me.ToolStripSeparator91.Size = New System.Drawing.Size(177, 6)
        '
        'P_186_TolInt1b
        '
        Me.P_186_TolInt1b.Name = "P_186_TolInt1b"
        Me.P_186_TolInt1b.Size = New System.Drawing.Size(180, 22)
        Me.P_186_TolInt1b.Text = "TolInt1b"
        '
        'ToolStripSeparator128
        '
        Me.ToolStripSeparator128.Name = "ToolStripSeparator128"
        Me.ToolStripSeparator128.Size = New System.Drawing.Size(177, 6)
        '
        'P_139_SurvParmConvTool1d
        '
        Me.P_139_SurvParmConvTool1d.Name = "P_139_SurvParmConvTool1d"
        Me.P_139_SurvParmConvTool1d.Size = New System.Drawing.Size(180, 22)
        Me.P_139_SurvParmConvTool1d.Text = "SurvParmConvTool1d"
        '
        'P_184_TimeCalc1b
        '
        Me.P_184_TimeCalc1b.Name = "P_184_TimeCalc1b"
        Me.P_184_TimeCalc1b.Size = New System.Drawing.Size(180, 22)
        Me.P_184_TimeCalc1b.Text = "TimeCalc1b"
        '
        'Menu_Analysis_ROC
        '
        Me.Menu_Analysis_ROC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_377_ROC_One1a, Me.ToolStripSeparator106, Me.P_379_TwoROCpaired, Me.P_378_TwoROCIndGrp, Me.ToolStripSeparator95, Me.P_182_ROC1b, Me.ToolStripMenuItem30})
        Me.Menu_Analysis_ROC.Name = "Menu_Analysis_ROC"
        Me.Menu_Analysis_ROC.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_ROC.Text = "ROC"
        '
        'P_377_ROC_One1a
        '
        Me.P_377_ROC_One1a.Name = "P_377_ROC_One1a"
        Me.P_377_ROC_One1a.Size = New System.Drawing.Size(180, 22)
        Me.P_377_ROC_One1a.Text = "ROC One1a"
        '
        'ToolStripSeparator106
        '
        Me.ToolStripSeparator106.Name = "ToolStripSeparator106"
        Me.ToolStripSeparator106.Size = New System.Drawing.Size(177, 6)
        '
        'P_379_TwoROCpaired
        '
        Me.P_379_TwoROCpaired.Name = "P_379_TwoROCpaired"
        Me.P_379_TwoROCpaired.Size = New System.Drawing.Size(180, 22)
        Me.P_379_TwoROCpaired.Text = "TwoROCpaired"
        '
        'P_378_TwoROCIndGrp
        '
        Me.P_378_TwoROCIndGrp.Name = "P_378_TwoROCIndGrp"
        Me.P_378_TwoROCIndGrp.Size = New System.Drawing.Size(180, 22)
        Me.P_378_TwoROCIndGrp.Text = "TwoROCIndGrp"
        '
        'ToolStripSeparator95
        '
        Me.ToolStripSeparator95.Name = "ToolStripSeparator95"
        Me.ToolStripSeparator95.Size = New System.Drawing.Size(177, 6)
        '
        'P_182_ROC1b
        '
        Me.P_182_ROC1b.Name = "P_182_ROC1b"
        Me.P_182_ROC1b.Size = New System.Drawing.Size(180, 22)
        Me.P_182_ROC1b.Text = "ROC1b"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Survey
        '
        Me.Menu_Analysis_Survey.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_164_ConTables1a, Me.P_166_FreqTables1g, Me.P_305_CochransQ1g, Me.ToolStripSeparator119, Me.P_393_SummaryTables1f, Me.P_397_SumLists123, Me.ToolStripSeparator120, Me.P_003_LogLin1f, Me.ToolStripSeparator121, Me.P_049_ItemAnal1f, Me.ToolStripSeparator102, Me.P_023_Screen1b, Me.ToolStripSeparator122, Me.P_165_DescTablesRetired})
        Me.Menu_Analysis_Survey.Name = "Menu_Analysis_Survey"
        Me.Menu_Analysis_Survey.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Survey.Text = "Survey"
        '
        'P_164_ConTables1a
        '
        Me.P_164_ConTables1a.Name = "P_164_ConTables1a"
        Me.P_164_ConTables1a.Size = New System.Drawing.Size(180, 22)
        Me.P_164_ConTables1a.Text = "ConTables1a"
        '
        'P_166_FreqTables1g
        '
        Me.P_166_FreqTables1g.Name = "P_166_FreqTables1g"
        Me.P_166_FreqTables1g.Size = New System.Drawing.Size(180, 22)
        Me.P_166_FreqTables1g.Text = "FreqTables1g"
        '
        'P_305_CochransQ1g
        '
        Me.P_305_CochransQ1g.Name = "P_305_CochransQ1g"
        Me.P_305_CochransQ1g.Size = New System.Drawing.Size(180, 22)
        Me.P_305_CochransQ1g.Text = "CochransQ1g"
        '
        'ToolStripSeparator119
        '
        Me.ToolStripSeparator119.Name = "ToolStripSeparator119"
        Me.ToolStripSeparator119.Size = New System.Drawing.Size(177, 6)
        '
        'P_393_SummaryTables1f
        '
        Me.P_393_SummaryTables1f.Name = "P_393_SummaryTables1f"
        Me.P_393_SummaryTables1f.Size = New System.Drawing.Size(180, 22)
        Me.P_393_SummaryTables1f.Text = "SummaryTables1f"
        '
        'P_397_SumLists123
        '
        Me.P_397_SumLists123.Name = "P_397_SumLists123"
        Me.P_397_SumLists123.Size = New System.Drawing.Size(180, 22)
        Me.P_397_SumLists123.Text = "SumLists123"
        '
        'ToolStripSeparator120
        '
        Me.ToolStripSeparator120.Name = "ToolStripSeparator120"
        Me.ToolStripSeparator120.Size = New System.Drawing.Size(177, 6)
        '
        'P_003_LogLin1f
        '
        Me.P_003_LogLin1f.Name = "P_003_LogLin1f"
        Me.P_003_LogLin1f.Size = New System.Drawing.Size(180, 22)
        Me.P_003_LogLin1f.Text = "LogLin1f"
        '
        'ToolStripSeparator121
        '
        Me.ToolStripSeparator121.Name = "ToolStripSeparator121"
        Me.ToolStripSeparator121.Size = New System.Drawing.Size(177, 6)
        '
        'P_049_ItemAnal1f
        '
        Me.P_049_ItemAnal1f.Name = "P_049_ItemAnal1f"
        Me.P_049_ItemAnal1f.Size = New System.Drawing.Size(180, 22)
        Me.P_049_ItemAnal1f.Text = "ItemAnal1f"
        '
        'ToolStripSeparator102
        '
        Me.ToolStripSeparator102.Name = "ToolStripSeparator102"
        Me.ToolStripSeparator102.Size = New System.Drawing.Size(177, 6)
        '
        'P_023_Screen1b
        '
        Me.P_023_Screen1b.Name = "P_023_Screen1b"
        Me.P_023_Screen1b.Size = New System.Drawing.Size(180, 22)
        Me.P_023_Screen1b.Text = "Screen1b"
        '
        'ToolStripSeparator122
        '
        Me.ToolStripSeparator122.Name = "ToolStripSeparator122"
        Me.ToolStripSeparator122.Size = New System.Drawing.Size(177, 6)
        '
        'P_165_DescTablesRetired
        '
        Me.P_165_DescTablesRetired.Name = "P_165_DescTablesRetired"
        Me.P_165_DescTablesRetired.Size = New System.Drawing.Size(180, 22)
        Me.P_165_DescTablesRetired.Text = "DescTablesRetired"
        '
        'Menu_Analysis_Survival
        '
        Me.Menu_Analysis_Survival.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_147_CumInc, Me.P_150_KapMeier_1, Me.P_151_LifeTable, Me.ToolStripMenuItem35, Me.P_162_CoxReg_2, Me.P_103_WeibullReg_2, Me.ToolStripMenuItem36, Me.P_101_BetaFit, Me.P_102_WeibullFit, Me.P_100_GammaFit, Me.ToolStripMenuItem37, Me.P_070_MHTest_2, Me.P_083_Probit_1, Me.P_186_TolInt_3, Me.ToolStripSeparator129, Me.P_139_SurvParmConvTool_2, Me.P_184_TimeCalc_1, Me.ToolStripMenuItem25})
        Me.Menu_Analysis_Survival.Name = "Menu_Analysis_Survival"
        Me.Menu_Analysis_Survival.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Survival.Text = "Survival"
        '
        'P_147_CumInc
        '
        Me.P_147_CumInc.Name = "P_147_CumInc"
        Me.P_147_CumInc.Size = New System.Drawing.Size(180, 22)
        Me.P_147_CumInc.Text = "CumInc"
        '
        'P_150_KapMeier_1
        '
        Me.P_150_KapMeier_1.Name = "P_150_KapMeier_1"
        Me.P_150_KapMeier_1.Size = New System.Drawing.Size(180, 22)
        Me.P_150_KapMeier_1.Text = "KapMeier"
        '
        'P_151_LifeTable
        '
        Me.P_151_LifeTable.Name = "P_151_LifeTable"
        Me.P_151_LifeTable.Size = New System.Drawing.Size(180, 22)
        Me.P_151_LifeTable.Text = "LifeTable"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(177, 6)
        '
        'P_162_CoxReg_2
        '
        Me.P_162_CoxReg_2.Name = "P_162_CoxReg_2"
        Me.P_162_CoxReg_2.Size = New System.Drawing.Size(180, 22)
        Me.P_162_CoxReg_2.Text = "CoxReg"
        '
        'P_103_WeibullReg_2
        '
        Me.P_103_WeibullReg_2.Name = "P_103_WeibullReg_2"
        Me.P_103_WeibullReg_2.Size = New System.Drawing.Size(180, 22)
        Me.P_103_WeibullReg_2.Text = "WeibullReg"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(177, 6)
        '
        'P_101_BetaFit
        '
        Me.P_101_BetaFit.Name = "P_101_BetaFit"
        Me.P_101_BetaFit.Size = New System.Drawing.Size(180, 22)
        Me.P_101_BetaFit.Text = "BetaFit"
        '
        'P_102_WeibullFit
        '
        Me.P_102_WeibullFit.Name = "P_102_WeibullFit"
        Me.P_102_WeibullFit.Size = New System.Drawing.Size(180, 22)
        Me.P_102_WeibullFit.Text = "WeibullFit"
        '
        'P_100_GammaFit
        '
        Me.P_100_GammaFit.Name = "P_100_GammaFit"
        Me.P_100_GammaFit.Size = New System.Drawing.Size(180, 22)
        Me.P_100_GammaFit.Text = "GammaFit"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(177, 6)
        '
        'P_070_MHTest_2
        '
        Me.P_070_MHTest_2.Name = "P_070_MHTest_2"
        Me.P_070_MHTest_2.Size = New System.Drawing.Size(180, 22)
        Me.P_070_MHTest_2.Text = "MHTest"
        '
        'P_083_Probit_1
        '
        Me.P_083_Probit_1.Name = "P_083_Probit_1"
        Me.P_083_Probit_1.Size = New System.Drawing.Size(180, 22)
        Me.P_083_Probit_1.Text = "Probit"
        '
        'MenuSpacer
        '
        Me.MenuSpacer.Name = "MenuSpacer"
        Me.MenuSpacer.Size = New System.Drawing.Size(177, 6)
        '
        'P_186_TolInt_3
        '
        Me.P_186_TolInt_3.Name = "P_186_TolInt_3"
        Me.P_186_TolInt_3.Size = New System.Drawing.Size(180, 22)
        Me.P_186_TolInt_3.Text = "TolInt"
        '
        'ToolStripSeparator129
        '
        Me.ToolStripSeparator129.Name = "ToolStripSeparator129"
        Me.ToolStripSeparator129.Size = New System.Drawing.Size(177, 6)
        '
        'P_139_SurvParmConvTool_2
        '
        Me.P_139_SurvParmConvTool_2.Name = "P_139_SurvParmConvTool_2"
        Me.P_139_SurvParmConvTool_2.Size = New System.Drawing.Size(180, 22)
        Me.P_139_SurvParmConvTool_2.Text = "SurvParmConvTool"
        '
        'P_184_TimeCalc_1
        '
        Me.P_184_TimeCalc_1.Name = "P_184_TimeCalc_1"
        Me.P_184_TimeCalc_1.Size = New System.Drawing.Size(180, 22)
        Me.P_184_TimeCalc_1.Text = "TimeCalc"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_TimeSeries
        '
        Me.Menu_Analysis_TimeSeries.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_034_AIRMA1b, Me.P_036_AutoARMA1b, Me.P_043_TheoARMA1b, Me.ToolStripSeparator84, Me.P_035_AutoCorr1b, Me.P_037_CrossCorr1b, Me.P_042_SpecAnalysis1b, Me.ToolStripSeparator85, Me.P_038_Decomp1b, Me.P_039_ExpSmth1b, Me.P_040_ExpSmthTrnd1b, Me.P_041_ExpSmthTrndSeas1b, Me.ToolStripSeparator86, Me.P_318_HarmReg1d, Me.ToolStripSeparator87, Me.P_334_Runs1c})
        Me.Menu_Analysis_TimeSeries.Name = "Menu_Analysis_TimeSeries"
        Me.Menu_Analysis_TimeSeries.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_TimeSeries.Text = "TimeSeries"
        '
        'P_034_AIRMA1b
        '
        Me.P_034_AIRMA1b.Name = "P_034_AIRMA1b"
        Me.P_034_AIRMA1b.Size = New System.Drawing.Size(180, 22)
        Me.P_034_AIRMA1b.Text = "AIRMA1b"
        '
        'P_036_AutoARMA1b
        '
        Me.P_036_AutoARMA1b.Name = "P_036_AutoARMA1b"
        Me.P_036_AutoARMA1b.Size = New System.Drawing.Size(180, 22)
        Me.P_036_AutoARMA1b.Text = "AutoARMA1b"
        '
        'P_043_TheoARMA1b
        '
        Me.P_043_TheoARMA1b.Name = "P_043_TheoARMA1b"
        Me.P_043_TheoARMA1b.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TheoARMA1b.Text = "TheoARMA1b"
        '
        'ToolStripSeparator84
        '
        Me.ToolStripSeparator84.Name = "ToolStripSeparator84"
        Me.ToolStripSeparator84.Size = New System.Drawing.Size(177, 6)
        '
        'P_035_AutoCorr1b
        '
        Me.P_035_AutoCorr1b.Name = "P_035_AutoCorr1b"
        Me.P_035_AutoCorr1b.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr1b.Text = "AutoCorr1b"
        '
        'P_037_CrossCorr1b
        '
        Me.P_037_CrossCorr1b.Name = "P_037_CrossCorr1b"
        Me.P_037_CrossCorr1b.Size = New System.Drawing.Size(180, 22)
        Me.P_037_CrossCorr1b.Text = "CrossCorr1b"
        '
        'P_042_SpecAnalysis1b
        '
        Me.P_042_SpecAnalysis1b.Name = "P_042_SpecAnalysis1b"
        Me.P_042_SpecAnalysis1b.Size = New System.Drawing.Size(180, 22)
        Me.P_042_SpecAnalysis1b.Text = "SpecAnalysis1b"
        '
        'ToolStripSeparator85
        '
        Me.ToolStripSeparator85.Name = "ToolStripSeparator85"
        Me.ToolStripSeparator85.Size = New System.Drawing.Size(177, 6)
        '
        'P_038_Decomp1b
        '
        Me.P_038_Decomp1b.Name = "P_038_Decomp1b"
        Me.P_038_Decomp1b.Size = New System.Drawing.Size(180, 22)
        Me.P_038_Decomp1b.Text = "Decomp1b"
        '
        'P_039_ExpSmth1b
        '
        Me.P_039_ExpSmth1b.Name = "P_039_ExpSmth1b"
        Me.P_039_ExpSmth1b.Size = New System.Drawing.Size(180, 22)
        Me.P_039_ExpSmth1b.Text = "ExpSmth1b"
        '
        'P_040_ExpSmthTrnd1b
        '
        Me.P_040_ExpSmthTrnd1b.Name = "P_040_ExpSmthTrnd1b"
        Me.P_040_ExpSmthTrnd1b.Size = New System.Drawing.Size(180, 22)
        Me.P_040_ExpSmthTrnd1b.Text = "ExpSmthTrnd1b"
        '
        'P_041_ExpSmthTrndSeas1b
        '
        Me.P_041_ExpSmthTrndSeas1b.Name = "P_041_ExpSmthTrndSeas1b"
        Me.P_041_ExpSmthTrndSeas1b.Size = New System.Drawing.Size(180, 22)
        Me.P_041_ExpSmthTrndSeas1b.Text = "ExpSmthTrndSeas1b"
        '
        'ToolStripSeparator86
        '
        Me.ToolStripSeparator86.Name = "ToolStripSeparator86"
        Me.ToolStripSeparator86.Size = New System.Drawing.Size(177, 6)
        '
        'P_318_HarmReg1d
        '
        Me.P_318_HarmReg1d.Name = "P_318_HarmReg1d"
        Me.P_318_HarmReg1d.Size = New System.Drawing.Size(180, 22)
        Me.P_318_HarmReg1d.Text = "HarmReg1d"
        '
        'ToolStripSeparator87
        '
        Me.ToolStripSeparator87.Name = "ToolStripSeparator87"
        Me.ToolStripSeparator87.Size = New System.Drawing.Size(177, 6)
        '
        'P_334_Runs1c
        '
        Me.P_334_Runs1c.Name = "P_334_Runs1c"
        Me.P_334_Runs1c.Size = New System.Drawing.Size(180, 22)
        Me.P_334_Runs1c.Text = "Runs1c"
        '
        'Menu_Analysis_TTest
        '
        Me.Menu_Analysis_TTest.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_051_TTest1_1, Me.ToolStripSeparator39, Me.P_021_TTestPaired_1, Me.P_313_PairedTNI, Me.P_312_PairedTEq, Me.ToolStripSeparator40, Me.P_012_TTest2_1, Me.P_016_TTest2MSD, Me.P_316_TTest2NI, Me.P_317_TTestEQ, Me.P_301_BoxCox1Way_2, Me.ToolStripSeparator36, Me.P_307_BlandAltman82, Me.ToolStripMenuItem20, Me.P_155_Hotell1_2, Me.P_154_Hotell2_2, Me.ToolStripMenuItem34, Me.P_027_DOE2LD_3, Me.P_145_CrossOver})
        Me.Menu_Analysis_TTest.Name = "Menu_Analysis_TTest"
        Me.Menu_Analysis_TTest.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_TTest.Text = "TTest"
        '
        'P_051_TTest1_1
        '
        Me.P_051_TTest1_1.Name = "P_051_TTest1_1"
        Me.P_051_TTest1_1.Size = New System.Drawing.Size(180, 22)
        Me.P_051_TTest1_1.Text = "TTest1"
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(177, 6)
        '
        'P_021_TTestPaired_1
        '
        Me.P_021_TTestPaired_1.Name = "P_021_TTestPaired_1"
        Me.P_021_TTestPaired_1.Size = New System.Drawing.Size(180, 22)
        Me.P_021_TTestPaired_1.Text = "TTestPaired"
        '
        'P_313_PairedTNI
        '
        Me.P_313_PairedTNI.Name = "P_313_PairedTNI"
        Me.P_313_PairedTNI.Size = New System.Drawing.Size(180, 22)
        Me.P_313_PairedTNI.Text = "PairedTNI"
        '
        'P_312_PairedTEq
        '
        Me.P_312_PairedTEq.Name = "P_312_PairedTEq"
        Me.P_312_PairedTEq.Size = New System.Drawing.Size(180, 22)
        Me.P_312_PairedTEq.Text = "PairedTEq"
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(177, 6)
        '
        'P_012_TTest2_1
        '
        Me.P_012_TTest2_1.Name = "P_012_TTest2_1"
        Me.P_012_TTest2_1.Size = New System.Drawing.Size(180, 22)
        Me.P_012_TTest2_1.Text = "TTest2"
        '
        'P_016_TTest2MSD
        '
        Me.P_016_TTest2MSD.Name = "P_016_TTest2MSD"
        Me.P_016_TTest2MSD.Size = New System.Drawing.Size(180, 22)
        Me.P_016_TTest2MSD.Text = "TTest2MSD"
        '
        'P_316_TTest2NI
        '
        Me.P_316_TTest2NI.Name = "P_316_TTest2NI"
        Me.P_316_TTest2NI.Size = New System.Drawing.Size(180, 22)
        Me.P_316_TTest2NI.Text = "TTest2NI"
        '
        'P_317_TTestEQ
        '
        Me.P_317_TTestEQ.Name = "P_317_TTestEQ"
        Me.P_317_TTestEQ.Size = New System.Drawing.Size(180, 22)
        Me.P_317_TTestEQ.Text = "TTestEQ"
        '
        'P_301_BoxCox1Way_2
        '
        Me.P_301_BoxCox1Way_2.Name = "P_301_BoxCox1Way_2"
        Me.P_301_BoxCox1Way_2.Size = New System.Drawing.Size(180, 22)
        Me.P_301_BoxCox1Way_2.Text = "BoxCox1Way"
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(177, 6)
        '
        'P_307_BlandAltman82
        '
        Me.P_307_BlandAltman82.Name = "P_307_BlandAltman82"
        Me.P_307_BlandAltman82.Size = New System.Drawing.Size(180, 22)
        Me.P_307_BlandAltman82.Text = "BlandAltman82"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(177, 6)
        '
        'P_155_Hotell1_2
        '
        Me.P_155_Hotell1_2.Name = "P_155_Hotell1_2"
        Me.P_155_Hotell1_2.Size = New System.Drawing.Size(180, 22)
        Me.P_155_Hotell1_2.Text = "Hotell1"
        '
        'P_154_Hotell2_2
        '
        Me.P_154_Hotell2_2.Name = "P_154_Hotell2_2"
        Me.P_154_Hotell2_2.Size = New System.Drawing.Size(180, 22)
        Me.P_154_Hotell2_2.Text = "Hotell2"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(177, 6)
        '
        'P_027_DOE2LD_3
        '
        Me.P_027_DOE2LD_3.Name = "P_027_DOE2LD_3"
        Me.P_027_DOE2LD_3.Size = New System.Drawing.Size(180, 22)
        Me.P_027_DOE2LD_3.Text = "DOE2LD"
        '
        'P_145_CrossOver
        '
        Me.P_145_CrossOver.Name = "P_145_CrossOver"
        Me.P_145_CrossOver.Size = New System.Drawing.Size(180, 22)
        Me.P_145_CrossOver.Text = "CrossOver"
        '
        'Menu_Analysis_TwoWayTables
        '
        Me.Menu_Analysis_TwoWayTables.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_164_CrossTabs1b, Me.P_166_FreqTables_3, Me.ToolStripSeparator93, Me.P_305_CochQ1d, Me.P_003_LogLin1e, Me.P_070_ManHan1b, Me.ToolStripMenuItem79})
        Me.Menu_Analysis_TwoWayTables.Name = "Menu_Analysis_TwoWayTables"
        Me.Menu_Analysis_TwoWayTables.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_TwoWayTables.Text = "TwoWayTables"
        '
        'P_164_CrossTabs1b
        '
        Me.P_164_CrossTabs1b.Name = "P_164_CrossTabs1b"
        Me.P_164_CrossTabs1b.Size = New System.Drawing.Size(180, 22)
        Me.P_164_CrossTabs1b.Text = "CrossTabs1b"
        '
        'P_166_FreqTables_3
        '
        Me.P_166_FreqTables_3.Name = "P_166_FreqTables_3"
        Me.P_166_FreqTables_3.Size = New System.Drawing.Size(180, 22)
        Me.P_166_FreqTables_3.Text = "FreqTables"
        '
        'ToolStripSeparator93
        '
        Me.ToolStripSeparator93.Name = "ToolStripSeparator93"
        Me.ToolStripSeparator93.Size = New System.Drawing.Size(177, 6)
        '
        'P_305_CochQ1d
        '
        Me.P_305_CochQ1d.Name = "P_305_CochQ1d"
        Me.P_305_CochQ1d.Size = New System.Drawing.Size(180, 22)
        Me.P_305_CochQ1d.Text = "CochQ1d"
        '
        'P_003_LogLin1e
        '
        Me.P_003_LogLin1e.Name = "P_003_LogLin1e"
        Me.P_003_LogLin1e.Size = New System.Drawing.Size(180, 22)
        Me.P_003_LogLin1e.Text = "LogLin1e"
        '
        'P_070_ManHan1b
        '
        Me.P_070_ManHan1b.Name = "P_070_ManHan1b"
        Me.P_070_ManHan1b.Size = New System.Drawing.Size(180, 22)
        Me.P_070_ManHan1b.Text = "ManHan1b"
        '
        'ToolStripMenuItem79
        '
        Me.ToolStripMenuItem79.Name = "ToolStripMenuItem79"
        Me.ToolStripMenuItem79.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_FindProc
        '
        Me.Menu_Analysis_FindProc.Name = "Menu_Analysis_FindProc"
        Me.Menu_Analysis_FindProc.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_FindProc.Text = "FindProc"
        '
        'Menu_Graphics_BarCharts
        '
        Me.Menu_Graphics_BarCharts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_087_BarChart, Me.P_109_BarChart2, Me.ToolStripMenuItem33, Me.P_309_3DBarChart, Me.P_310_3DBarChart2, Me.ToolStripSeparator38, Me.P_063_ParetoCharts_3, Me.P_307_BlandAltman7})
        Me.Menu_Graphics_BarCharts.Name = "Menu_Graphics_BarCharts"
        Me.Menu_Graphics_BarCharts.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_BarCharts.Text = "BarCharts"
        '
        'P_087_BarChart
        '
        Me.P_087_BarChart.Name = "P_087_BarChart"
        Me.P_087_BarChart.Size = New System.Drawing.Size(180, 22)
        Me.P_087_BarChart.Text = "BarChart"
        '
        'P_109_BarChart2
        '
        Me.P_109_BarChart2.Name = "P_109_BarChart2"
        Me.P_109_BarChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_109_BarChart2.Text = "BarChart2"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(177, 6)
        '
        'P_309_3DBarChart
        '
        Me.P_309_3DBarChart.Name = "P_309_3DBarChart"
        Me.P_309_3DBarChart.Size = New System.Drawing.Size(180, 22)
        Me.P_309_3DBarChart.Text = "3DBarChart"
        '
        'P_310_3DBarChart2
        '
        Me.P_310_3DBarChart2.Name = "P_310_3DBarChart2"
        Me.P_310_3DBarChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_310_3DBarChart2.Text = "3DBarChart2"
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(177, 6)
        '
        'P_063_ParetoCharts_3
        '
        Me.P_063_ParetoCharts_3.Name = "P_063_ParetoCharts_3"
        Me.P_063_ParetoCharts_3.Size = New System.Drawing.Size(180, 22)
        Me.P_063_ParetoCharts_3.Text = "ParetoCharts"
        '
        'P_307_BlandAltman7
        '
        Me.P_307_BlandAltman7.Name = "P_307_BlandAltman7"
        Me.P_307_BlandAltman7.Size = New System.Drawing.Size(180, 22)
        Me.P_307_BlandAltman7.Text = "BlandAltman7"
        '
        'Menu_Graphics_BoxPlots
        '
        Me.Menu_Graphics_BoxPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_074_BoxPlot, Me.P_110_BoxPlot2, Me.ToolStripMenuItem38, Me.P_116_CombPlot_1, Me.P_117_CombPlot2_1, Me.ToolStripMenuItem40})
        Me.Menu_Graphics_BoxPlots.Name = "Menu_Graphics_BoxPlots"
        Me.Menu_Graphics_BoxPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_BoxPlots.Text = "BoxPlots"
        '
        'P_074_BoxPlot
        '
        Me.P_074_BoxPlot.Name = "P_074_BoxPlot"
        Me.P_074_BoxPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_074_BoxPlot.Text = "BoxPlot"
        '
        'P_110_BoxPlot2
        '
        Me.P_110_BoxPlot2.Name = "P_110_BoxPlot2"
        Me.P_110_BoxPlot2.Size = New System.Drawing.Size(180, 22)
        Me.P_110_BoxPlot2.Text = "BoxPlot2"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(177, 6)
        '
        'P_116_CombPlot_1
        '
        Me.P_116_CombPlot_1.Name = "P_116_CombPlot_1"
        Me.P_116_CombPlot_1.Size = New System.Drawing.Size(180, 22)
        Me.P_116_CombPlot_1.Text = "CombPlot"
        '
        'P_117_CombPlot2_1
        '
        Me.P_117_CombPlot2_1.Name = "P_117_CombPlot2_1"
        Me.P_117_CombPlot2_1.Size = New System.Drawing.Size(180, 22)
        Me.P_117_CombPlot2_1.Text = "CombPlot2"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_Circular
        '
        Me.Menu_Graphics_Circular.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_261_Circular_2, Me.P_261_Circular_3, Me.ToolStripMenuItem69, Me.P_089_PieChart_2})
        Me.Menu_Graphics_Circular.Name = "Menu_Graphics_Circular"
        Me.Menu_Graphics_Circular.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Circular.Text = "Circular"
        '
        'P_261_Circular_2
        '
        Me.P_261_Circular_2.Name = "P_261_Circular_2"
        Me.P_261_Circular_2.Size = New System.Drawing.Size(180, 22)
        Me.P_261_Circular_2.Text = "Circular"
        '
        'P_261_Circular_3
        '
        Me.P_261_Circular_3.Name = "P_261_Circular_3"
        Me.P_261_Circular_3.Size = New System.Drawing.Size(180, 22)
        Me.P_261_Circular_3.Text = "Circular"
        '
        'ToolStripMenuItem69
        '
        Me.ToolStripMenuItem69.Name = "ToolStripMenuItem69"
        Me.ToolStripMenuItem69.Size = New System.Drawing.Size(177, 6)
        '
        'P_089_PieChart_2
        '
        Me.P_089_PieChart_2.Name = "P_089_PieChart_2"
        Me.P_089_PieChart_2.Size = New System.Drawing.Size(180, 22)
        Me.P_089_PieChart_2.Text = "PieChart"
        '
        'Menu_Graphics_Contour
        '
        Me.Menu_Graphics_Contour.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_075_ContourPlot, Me.ToolStripMenuItem24, Me.P_092_3DSurfacePlot_1b, Me.P_028_RSReg1b})
        Me.Menu_Graphics_Contour.Name = "Menu_Graphics_Contour"
        Me.Menu_Graphics_Contour.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Contour.Text = "Contour"
        '
        'P_075_ContourPlot
        '
        Me.P_075_ContourPlot.Name = "P_075_ContourPlot"
        Me.P_075_ContourPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_075_ContourPlot.Text = "ContourPlot"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(177, 6)
        '
        'P_092_3DSurfacePlot_1b
        '
        Me.P_092_3DSurfacePlot_1b.Name = "P_092_3DSurfacePlot_1b"
        Me.P_092_3DSurfacePlot_1b.Size = New System.Drawing.Size(180, 22)
        Me.P_092_3DSurfacePlot_1b.Text = "3DSurfacePlot"
        '
        'P_028_RSReg1b
        '
        Me.P_028_RSReg1b.Name = "P_028_RSReg1b"
        Me.P_028_RSReg1b.Size = New System.Drawing.Size(180, 22)
        Me.P_028_RSReg1b.Text = "RSReg1b"
        '
        'Menu_Graphics_CurveFitting
        '
        Me.Menu_Graphics_CurveFitting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_177_CurveFitGen_2, Me.P_306_MicMent2, Me.ToolStripSeparator30, Me.P_019_ScatPlotMatCF_2, Me.ToolStripMenuItem27, Me.P_011_FunctionPlot_1, Me.ToolStripMenuItem42, Me.P_006_HCluster_2})
        Me.Menu_Graphics_CurveFitting.Name = "Menu_Graphics_CurveFitting"
        Me.Menu_Graphics_CurveFitting.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_CurveFitting.Text = "CurveFitting"
        '
        'P_177_CurveFitGen_2
        '
        Me.P_177_CurveFitGen_2.Name = "P_177_CurveFitGen_2"
        Me.P_177_CurveFitGen_2.Size = New System.Drawing.Size(180, 22)
        Me.P_177_CurveFitGen_2.Text = "CurveFitGen"
        '
        'P_306_MicMent2
        '
        Me.P_306_MicMent2.Name = "P_306_MicMent2"
        Me.P_306_MicMent2.Size = New System.Drawing.Size(180, 22)
        Me.P_306_MicMent2.Text = "MicMent2"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(177, 6)
        '
        'P_019_ScatPlotMatCF_2
        '
        Me.P_019_ScatPlotMatCF_2.Name = "P_019_ScatPlotMatCF_2"
        Me.P_019_ScatPlotMatCF_2.Size = New System.Drawing.Size(180, 22)
        Me.P_019_ScatPlotMatCF_2.Text = "ScatPlotMatCF"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(177, 6)
        '
        'P_011_FunctionPlot_1
        '
        Me.P_011_FunctionPlot_1.Name = "P_011_FunctionPlot_1"
        Me.P_011_FunctionPlot_1.Size = New System.Drawing.Size(180, 22)
        Me.P_011_FunctionPlot_1.Text = "FunctionPlot"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(177, 6)
        '
        'P_006_HCluster_2
        '
        Me.P_006_HCluster_2.Name = "P_006_HCluster_2"
        Me.P_006_HCluster_2.Size = New System.Drawing.Size(180, 22)
        Me.P_006_HCluster_2.Text = "HCluster"
        '
        'Menu_Graphics_DensityPlots
        '
        Me.Menu_Graphics_DensityPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_082_DensityPlot, Me.P_114_DensityPlot2, Me.ToolStripMenuItem41, Me.P_116_CombPlot_2, Me.P_117_CombPlot2_2})
        Me.Menu_Graphics_DensityPlots.Name = "Menu_Graphics_DensityPlots"
        Me.Menu_Graphics_DensityPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_DensityPlots.Text = "DensityPlots"
        '
        'P_082_DensityPlot
        '
        Me.P_082_DensityPlot.Name = "P_082_DensityPlot"
        Me.P_082_DensityPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_082_DensityPlot.Text = "DensityPlot"
        '
        'P_114_DensityPlot2
        '
        Me.P_114_DensityPlot2.Name = "P_114_DensityPlot2"
        Me.P_114_DensityPlot2.Size = New System.Drawing.Size(180, 22)
        Me.P_114_DensityPlot2.Text = "DensityPlot2"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(177, 6)
        '
        'P_116_CombPlot_2
        '
        Me.P_116_CombPlot_2.Name = "P_116_CombPlot_2"
        Me.P_116_CombPlot_2.Size = New System.Drawing.Size(180, 22)
        Me.P_116_CombPlot_2.Text = "CombPlot"
        '
        'P_117_CombPlot2_2
        '
        Me.P_117_CombPlot2_2.Name = "P_117_CombPlot2_2"
        Me.P_117_CombPlot2_2.Size = New System.Drawing.Size(180, 22)
        Me.P_117_CombPlot2_2.Text = "CombPlot2"
        '
        'Menu_Graphics_DotPlots
        '
        Me.Menu_Graphics_DotPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_076_DotPlot, Me.P_112_DotPlot2, Me.ToolStripSeparator5, Me.P_116_CombPlot_3, Me.P_117_CombPlot2_3, Me.ToolStripSeparator29})
        Me.Menu_Graphics_DotPlots.Name = "Menu_Graphics_DotPlots"
        Me.Menu_Graphics_DotPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_DotPlots.Text = "DotPlots"
        '
        'P_076_DotPlot
        '
        Me.P_076_DotPlot.Name = "P_076_DotPlot"
        Me.P_076_DotPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_076_DotPlot.Text = "DotPlot"
        '
        'P_112_DotPlot2
        '
        Me.P_112_DotPlot2.Name = "P_112_DotPlot2"
        Me.P_112_DotPlot2.Size = New System.Drawing.Size(180, 22)
        Me.P_112_DotPlot2.Text = "DotPlot2"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(177, 6)
        '
        'P_116_CombPlot_3
        '
        Me.P_116_CombPlot_3.Name = "P_116_CombPlot_3"
        Me.P_116_CombPlot_3.Size = New System.Drawing.Size(180, 22)
        Me.P_116_CombPlot_3.Text = "CombPlot"
        '
        'P_117_CombPlot2_3
        '
        Me.P_117_CombPlot2_3.Name = "P_117_CombPlot2_3"
        Me.P_117_CombPlot2_3.Size = New System.Drawing.Size(180, 22)
        Me.P_117_CombPlot2_3.Text = "CombPlot2"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_ErrorBarCharts
        '
        Me.Menu_Graphics_ErrorBarCharts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_088_ErrorBarCharts, Me.P_111_ErrorBarCharts2, Me.ToolStripSeparator28, Me.P_391_ErrorBarChartsSum, Me.P_392_ErrorBarCharts2Sum, Me.ToolStripSeparator47, Me.P_387_ScatPlotError_2, Me.P_388_ScatPlotErrorSummary_2, Me.ToolStripSeparator68, Me.P_116_CombPlot_4, Me.P_117_CombPlot2_4, Me.ToolStripSeparator21})
        Me.Menu_Graphics_ErrorBarCharts.Name = "Menu_Graphics_ErrorBarCharts"
        Me.Menu_Graphics_ErrorBarCharts.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_ErrorBarCharts.Text = "ErrorBarCharts"
        '
        'P_088_ErrorBarCharts
        '
        Me.P_088_ErrorBarCharts.Name = "P_088_ErrorBarCharts"
        Me.P_088_ErrorBarCharts.Size = New System.Drawing.Size(180, 22)
        Me.P_088_ErrorBarCharts.Text = "ErrorBarCharts"
        '
        'P_111_ErrorBarCharts2
        '
        Me.P_111_ErrorBarCharts2.Name = "P_111_ErrorBarCharts2"
        Me.P_111_ErrorBarCharts2.Size = New System.Drawing.Size(180, 22)
        Me.P_111_ErrorBarCharts2.Text = "ErrorBarCharts2"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(177, 6)
        '
        'P_391_ErrorBarChartsSum
        '
        Me.P_391_ErrorBarChartsSum.Name = "P_391_ErrorBarChartsSum"
        Me.P_391_ErrorBarChartsSum.Size = New System.Drawing.Size(180, 22)
        Me.P_391_ErrorBarChartsSum.Text = "ErrorBarChartsSum"
        '
        'P_392_ErrorBarCharts2Sum
        '
        Me.P_392_ErrorBarCharts2Sum.Name = "P_392_ErrorBarCharts2Sum"
        Me.P_392_ErrorBarCharts2Sum.Size = New System.Drawing.Size(180, 22)
        Me.P_392_ErrorBarCharts2Sum.Text = "ErrorBarCharts2Sum"
        '
        'ToolStripSeparator47
        '
        Me.ToolStripSeparator47.Name = "ToolStripSeparator47"
        Me.ToolStripSeparator47.Size = New System.Drawing.Size(177, 6)
        '
        'P_387_ScatPlotError_2
        '
        Me.P_387_ScatPlotError_2.Name = "P_387_ScatPlotError_2"
        Me.P_387_ScatPlotError_2.Size = New System.Drawing.Size(180, 22)
        Me.P_387_ScatPlotError_2.Text = "ScatPlotError"
        '
        'P_388_ScatPlotErrorSummary_2
        '
        Me.P_388_ScatPlotErrorSummary_2.Name = "P_388_ScatPlotErrorSummary_2"
        Me.P_388_ScatPlotErrorSummary_2.Size = New System.Drawing.Size(180, 22)
        Me.P_388_ScatPlotErrorSummary_2.Text = "ScatPlotErrorSummary"
        '
        'ToolStripSeparator68
        '
        Me.ToolStripSeparator68.Name = "ToolStripSeparator68"
        Me.ToolStripSeparator68.Size = New System.Drawing.Size(177, 6)
        '
        'P_116_CombPlot_4
        '
        Me.P_116_CombPlot_4.Name = "P_116_CombPlot_4"
        Me.P_116_CombPlot_4.Size = New System.Drawing.Size(180, 22)
        Me.P_116_CombPlot_4.Text = "CombPlot"
        '
        'P_117_CombPlot2_4
        '
        Me.P_117_CombPlot2_4.Name = "P_117_CombPlot2_4"
        Me.P_117_CombPlot2_4.Size = New System.Drawing.Size(180, 22)
        Me.P_117_CombPlot2_4.Text = "CombPlot2"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_Forecasting
        '
        Me.Menu_Graphics_Forecasting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Graphics_Forecasting_Autocorr, Me.Menu_Graphics_Forecasting_Crosscorr, Me.Menu_Graphics_Forecasting_Data, Me.Menu_Graphics_Forecasting_Decomp, Me.Menu_Graphics_Forecasting_Forecast, Me.Menu_Graphics_Forecasting_PartialAutocorr, Me.Menu_Graphics_Forecasting_Periodograms, Me.Menu_Graphics_Forecasting_Runs, Me.Menu_Graphics_Forecasting_SerialCorrelation, Me.Menu_Graphics_Forecasting_Spectrum})
        Me.Menu_Graphics_Forecasting.Name = "Menu_Graphics_Forecasting"
        Me.Menu_Graphics_Forecasting.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting.Text = "Forecasting"
        '
        'Menu_Graphics_Forecasting_Autocorr
        '
        Me.Menu_Graphics_Forecasting_Autocorr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_035_AutoCorr_2, Me.ToolStripMenuItem10, Me.P_034_ARIMA_2, Me.P_036_AutoARMA_2, Me.P_043_TSARMA_2})
        Me.Menu_Graphics_Forecasting_Autocorr.Name = "Menu_Graphics_Forecasting_Autocorr"
        Me.Menu_Graphics_Forecasting_Autocorr.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Autocorr.Text = "Autocorr"
        '
        'P_035_AutoCorr_2
        '
        Me.P_035_AutoCorr_2.Name = "P_035_AutoCorr_2"
        Me.P_035_AutoCorr_2.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_2.Text = "AutoCorr"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(177, 6)
        '
        'P_034_ARIMA_2
        '
        Me.P_034_ARIMA_2.Name = "P_034_ARIMA_2"
        Me.P_034_ARIMA_2.Size = New System.Drawing.Size(180, 22)
        Me.P_034_ARIMA_2.Text = "ARIMA"
        '
        'P_036_AutoARMA_2
        '
        Me.P_036_AutoARMA_2.Name = "P_036_AutoARMA_2"
        Me.P_036_AutoARMA_2.Size = New System.Drawing.Size(180, 22)
        Me.P_036_AutoARMA_2.Text = "AutoARMA"
        '
        'P_043_TSARMA_2
        '
        Me.P_043_TSARMA_2.Name = "P_043_TSARMA_2"
        Me.P_043_TSARMA_2.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_2.Text = "TSARMA"
        '
        'Menu_Graphics_Forecasting_Crosscorr
        '
        Me.Menu_Graphics_Forecasting_Crosscorr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_037_CrossCorr_2})
        Me.Menu_Graphics_Forecasting_Crosscorr.Name = "Menu_Graphics_Forecasting_Crosscorr"
        Me.Menu_Graphics_Forecasting_Crosscorr.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Crosscorr.Text = "Crosscorr"
        '
        'P_037_CrossCorr_2
        '
        Me.P_037_CrossCorr_2.Name = "P_037_CrossCorr_2"
        Me.P_037_CrossCorr_2.Size = New System.Drawing.Size(180, 22)
        Me.P_037_CrossCorr_2.Text = "CrossCorr"
        '
        'Menu_Graphics_Forecasting_Data
        '
        Me.Menu_Graphics_Forecasting_Data.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_035_AutoCorr_4, Me.P_037_CrossCorr_3, Me.P_042_TSSA_3, Me.P_043_TSARMA_3})
        Me.Menu_Graphics_Forecasting_Data.Name = "Menu_Graphics_Forecasting_Data"
        Me.Menu_Graphics_Forecasting_Data.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Data.Text = "Data"
        '
        'P_035_AutoCorr_4
        '
        Me.P_035_AutoCorr_4.Name = "P_035_AutoCorr_4"
        Me.P_035_AutoCorr_4.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_4.Text = "AutoCorr"
        '
        'P_037_CrossCorr_3
        '
        Me.P_037_CrossCorr_3.Name = "P_037_CrossCorr_3"
        Me.P_037_CrossCorr_3.Size = New System.Drawing.Size(180, 22)
        Me.P_037_CrossCorr_3.Text = "CrossCorr"
        '
        'P_042_TSSA_3
        '
        Me.P_042_TSSA_3.Name = "P_042_TSSA_3"
        Me.P_042_TSSA_3.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_3.Text = "TSSA"
        '
        'P_043_TSARMA_3
        '
        Me.P_043_TSARMA_3.Name = "P_043_TSARMA_3"
        Me.P_043_TSARMA_3.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_3.Text = "TSARMA"
        '
        'Menu_Graphics_Forecasting_Decomp
        '
        Me.Menu_Graphics_Forecasting_Decomp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_038_TSDecomp_3})
        Me.Menu_Graphics_Forecasting_Decomp.Name = "Menu_Graphics_Forecasting_Decomp"
        Me.Menu_Graphics_Forecasting_Decomp.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Decomp.Text = "Decomp"
        '
        'P_038_TSDecomp_3
        '
        Me.P_038_TSDecomp_3.Name = "P_038_TSDecomp_3"
        Me.P_038_TSDecomp_3.Size = New System.Drawing.Size(180, 22)
        Me.P_038_TSDecomp_3.Text = "TSDecomp"
        '
        'Menu_Graphics_Forecasting_Forecast
        '
        Me.Menu_Graphics_Forecasting_Forecast.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_034_ARIMA_3, Me.P_036_AutoARMA_3, Me.P_038_TSDecomp_2, Me.P_039_TSESH_2, Me.P_040_TSEST_2, Me.P_041_TSESTS_2, Me.P_333_LagPlot_2})
        Me.Menu_Graphics_Forecasting_Forecast.Name = "Menu_Graphics_Forecasting_Forecast"
        Me.Menu_Graphics_Forecasting_Forecast.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Forecast.Text = "Forecast"
        '
        'P_034_ARIMA_3
        '
        Me.P_034_ARIMA_3.Name = "P_034_ARIMA_3"
        Me.P_034_ARIMA_3.Size = New System.Drawing.Size(180, 22)
        Me.P_034_ARIMA_3.Text = "ARIMA"
        '
        'P_036_AutoARMA_3
        '
        Me.P_036_AutoARMA_3.Name = "P_036_AutoARMA_3"
        Me.P_036_AutoARMA_3.Size = New System.Drawing.Size(180, 22)
        Me.P_036_AutoARMA_3.Text = "AutoARMA"
        '
        'P_038_TSDecomp_2
        '
        Me.P_038_TSDecomp_2.Name = "P_038_TSDecomp_2"
        Me.P_038_TSDecomp_2.Size = New System.Drawing.Size(180, 22)
        Me.P_038_TSDecomp_2.Text = "TSDecomp"
        '
        'P_039_TSESH_2
        '
        Me.P_039_TSESH_2.Name = "P_039_TSESH_2"
        Me.P_039_TSESH_2.Size = New System.Drawing.Size(180, 22)
        Me.P_039_TSESH_2.Text = "TSESH"
        '
        'P_040_TSEST_2
        '
        Me.P_040_TSEST_2.Name = "P_040_TSEST_2"
        Me.P_040_TSEST_2.Size = New System.Drawing.Size(180, 22)
        Me.P_040_TSEST_2.Text = "TSEST"
        '
        'P_041_TSESTS_2
        '
        Me.P_041_TSESTS_2.Name = "P_041_TSESTS_2"
        Me.P_041_TSESTS_2.Size = New System.Drawing.Size(180, 22)
        Me.P_041_TSESTS_2.Text = "TSESTS"
        '
        'P_333_LagPlot_2
        '
        Me.P_333_LagPlot_2.Name = "P_333_LagPlot_2"
        Me.P_333_LagPlot_2.Size = New System.Drawing.Size(180, 22)
        Me.P_333_LagPlot_2.Text = "LagPlot"
        '
        'Menu_Graphics_Forecasting_PartialAutocorr
        '
        Me.Menu_Graphics_Forecasting_PartialAutocorr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_035_AutoCorr_3})
        Me.Menu_Graphics_Forecasting_PartialAutocorr.Name = "Menu_Graphics_Forecasting_PartialAutocorr"
        Me.Menu_Graphics_Forecasting_PartialAutocorr.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_PartialAutocorr.Text = "PartialAutocorr"
        '
        'P_035_AutoCorr_3
        '
        Me.P_035_AutoCorr_3.Name = "P_035_AutoCorr_3"
        Me.P_035_AutoCorr_3.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_3.Text = "AutoCorr"
        '
        'Menu_Graphics_Forecasting_Periodograms
        '
        Me.Menu_Graphics_Forecasting_Periodograms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_042_TSSA_4})
        Me.Menu_Graphics_Forecasting_Periodograms.Name = "Menu_Graphics_Forecasting_Periodograms"
        Me.Menu_Graphics_Forecasting_Periodograms.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Periodograms.Text = "Periodograms"
        '
        'P_042_TSSA_4
        '
        Me.P_042_TSSA_4.Name = "P_042_TSSA_4"
        Me.P_042_TSSA_4.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_4.Text = "TSSA"
        '
        'Menu_Graphics_Forecasting_Runs
        '
        Me.Menu_Graphics_Forecasting_Runs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_334_RunsAnalysis_3})
        Me.Menu_Graphics_Forecasting_Runs.Name = "Menu_Graphics_Forecasting_Runs"
        Me.Menu_Graphics_Forecasting_Runs.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Runs.Text = "Runs"
        '
        'P_334_RunsAnalysis_3
        '
        Me.P_334_RunsAnalysis_3.Name = "P_334_RunsAnalysis_3"
        Me.P_334_RunsAnalysis_3.Size = New System.Drawing.Size(180, 22)
        Me.P_334_RunsAnalysis_3.Text = "RunsAnalysis"
        '
        'Menu_Graphics_Forecasting_SerialCorrelation
        '
        Me.Menu_Graphics_Forecasting_SerialCorrelation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_153_LinReg1c, Me.ToolStripMenuItem86, Me.P_157_MultReg1c, Me.P_382_BasMultReg1e, Me.P_286_MultRegSC1e, Me.P_158_RobReg1c, Me.P_159_SubSel2})
        Me.Menu_Graphics_Forecasting_SerialCorrelation.Name = "Menu_Graphics_Forecasting_SerialCorrelation"
        Me.Menu_Graphics_Forecasting_SerialCorrelation.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_SerialCorrelation.Text = "SerialCorrelation"
        '
        'P_153_LinReg1c
        '
        Me.P_153_LinReg1c.Name = "P_153_LinReg1c"
        Me.P_153_LinReg1c.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg1c.Text = "LinReg1c"
        '
        'ToolStripMenuItem86
        '
        Me.ToolStripMenuItem86.Name = "ToolStripMenuItem86"
        Me.ToolStripMenuItem86.Size = New System.Drawing.Size(177, 6)
        '
        'P_157_MultReg1c
        '
        Me.P_157_MultReg1c.Name = "P_157_MultReg1c"
        Me.P_157_MultReg1c.Size = New System.Drawing.Size(180, 22)
        Me.P_157_MultReg1c.Text = "MultReg1c"
        '
        'P_382_BasMultReg1e
        '
        Me.P_382_BasMultReg1e.Name = "P_382_BasMultReg1e"
        Me.P_382_BasMultReg1e.Size = New System.Drawing.Size(180, 22)
        Me.P_382_BasMultReg1e.Text = "BasMultReg1e"
        '
        'P_286_MultRegSC1e
        '
        Me.P_286_MultRegSC1e.Name = "P_286_MultRegSC1e"
        Me.P_286_MultRegSC1e.Size = New System.Drawing.Size(180, 22)
        Me.P_286_MultRegSC1e.Text = "MultRegSC1e"
        '
        'P_158_RobReg1c
        '
        Me.P_158_RobReg1c.Name = "P_158_RobReg1c"
        Me.P_158_RobReg1c.Size = New System.Drawing.Size(180, 22)
        Me.P_158_RobReg1c.Text = "RobReg1c"
        '
        'P_159_SubSel2
        '
        Me.P_159_SubSel2.Name = "P_159_SubSel2"
        Me.P_159_SubSel2.Size = New System.Drawing.Size(180, 22)
        Me.P_159_SubSel2.Text = "SubSel2"
        '
        'Menu_Graphics_Forecasting_Spectrum
        '
        Me.Menu_Graphics_Forecasting_Spectrum.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_042_TSSA_2, Me.P_043_TSARMA_4})
        Me.Menu_Graphics_Forecasting_Spectrum.Name = "Menu_Graphics_Forecasting_Spectrum"
        Me.Menu_Graphics_Forecasting_Spectrum.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Forecasting_Spectrum.Text = "Spectrum"
        '
        'P_042_TSSA_2
        '
        Me.P_042_TSSA_2.Name = "P_042_TSSA_2"
        Me.P_042_TSSA_2.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_2.Text = "TSSA"
        '
        'P_043_TSARMA_4
        '
        Me.P_043_TSARMA_4.Name = "P_043_TSARMA_4"
        Me.P_043_TSARMA_4.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_4.Text = "TSARMA"
        '
        'Menu_Graphics_ForestPlots
        '
        Me.Menu_Graphics_ForestPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_179_MetaCProp_2, Me.P_181_MetaHazRat_2, Me.P_180_MetaMeans_2, Me.P_178_MetaProp_2, Me.P_011_FunctionPlot_3, Me.ToolStripMenuItem39})
        Me.Menu_Graphics_ForestPlots.Name = "Menu_Graphics_ForestPlots"
        Me.Menu_Graphics_ForestPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_ForestPlots.Text = "ForestPlots"
        '
        'P_179_MetaCProp_2
        '
        Me.P_179_MetaCProp_2.Name = "P_179_MetaCProp_2"
        Me.P_179_MetaCProp_2.Size = New System.Drawing.Size(180, 22)
        Me.P_179_MetaCProp_2.Text = "MetaCProp"
        '
        'P_181_MetaHazRat_2
        '
        Me.P_181_MetaHazRat_2.Name = "P_181_MetaHazRat_2"
        Me.P_181_MetaHazRat_2.Size = New System.Drawing.Size(180, 22)
        Me.P_181_MetaHazRat_2.Text = "MetaHazRat"
        '
        'P_180_MetaMeans_2
        '
        Me.P_180_MetaMeans_2.Name = "P_180_MetaMeans_2"
        Me.P_180_MetaMeans_2.Size = New System.Drawing.Size(180, 22)
        Me.P_180_MetaMeans_2.Text = "MetaMeans"
        '
        'P_178_MetaProp_2
        '
        Me.P_178_MetaProp_2.Name = "P_178_MetaProp_2"
        Me.P_178_MetaProp_2.Size = New System.Drawing.Size(180, 22)
        Me.P_178_MetaProp_2.Text = "MetaProp"
        '
        'P_011_FunctionPlot_3
        '
        Me.P_011_FunctionPlot_3.Name = "P_011_FunctionPlot_3"
        Me.P_011_FunctionPlot_3.Size = New System.Drawing.Size(180, 22)
        Me.P_011_FunctionPlot_3.Text = "FunctionPlot"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_Histograms
        '
        Me.Menu_Graphics_Histograms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_078_Histogram, Me.P_176_HistogramComp, Me.P_115_HistogramComp2, Me.ToolStripMenuItem70, Me.P_116_CombPlot_5, Me.P_117_CombPlot2_5, Me.ToolStripMenuItem73, Me.P_261_Circular_4, Me.P_330_Capability3, Me.P_150_KapMeier_2})
        Me.Menu_Graphics_Histograms.Name = "Menu_Graphics_Histograms"
        Me.Menu_Graphics_Histograms.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_Histograms.Text = "Histograms"
        '
        'P_078_Histogram
        '
        Me.P_078_Histogram.Name = "P_078_Histogram"
        Me.P_078_Histogram.Size = New System.Drawing.Size(180, 22)
        Me.P_078_Histogram.Text = "Histogram"
        '
        'P_176_HistogramComp
        '
        Me.P_176_HistogramComp.Name = "P_176_HistogramComp"
        Me.P_176_HistogramComp.Size = New System.Drawing.Size(180, 22)
        Me.P_176_HistogramComp.Text = "HistogramComp"
        '
        'P_115_HistogramComp2
        '
        Me.P_115_HistogramComp2.Name = "P_115_HistogramComp2"
        Me.P_115_HistogramComp2.Size = New System.Drawing.Size(180, 22)
        Me.P_115_HistogramComp2.Text = "HistogramComp2"
        '
        'ToolStripMenuItem70
        '
        Me.ToolStripMenuItem70.Name = "ToolStripMenuItem70"
        Me.ToolStripMenuItem70.Size = New System.Drawing.Size(177, 6)
        '
        'P_116_CombPlot_5
        '
        Me.P_116_CombPlot_5.Name = "P_116_CombPlot_5"
        Me.P_116_CombPlot_5.Size = New System.Drawing.Size(180, 22)
        Me.P_116_CombPlot_5.Text = "CombPlot"
        '
        'P_117_CombPlot2_5
        '
        Me.P_117_CombPlot2_5.Name = "P_117_CombPlot2_5"
        Me.P_117_CombPlot2_5.Size = New System.Drawing.Size(180, 22)
        Me.P_117_CombPlot2_5.Text = "CombPlot2"
        '
        'ToolStripMenuItem73
        '
        Me.ToolStripMenuItem73.Name = "ToolStripMenuItem73"
        Me.ToolStripMenuItem73.Size = New System.Drawing.Size(177, 6)
        '
        'P_261_Circular_4
        '
        Me.P_261_Circular_4.Name = "P_261_Circular_4"
        Me.P_261_Circular_4.Size = New System.Drawing.Size(180, 22)
        Me.P_261_Circular_4.Text = "Circular"
        '
        'P_330_Capability3
        '
        Me.P_330_Capability3.Name = "P_330_Capability3"
        Me.P_330_Capability3.Size = New System.Drawing.Size(180, 22)
        Me.P_330_Capability3.Text = "Capability3"
        '
        'P_150_KapMeier_2
        '
        Me.P_150_KapMeier_2.Name = "P_150_KapMeier_2"
        Me.P_150_KapMeier_2.Size = New System.Drawing.Size(180, 22)
        Me.P_150_KapMeier_2.Text = "KapMeier"
        '
        'Menu_Graphics_LinePlots
        '
        Me.Menu_Graphics_LinePlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_118_LinePlot, Me.P_119_LinePlot2, Me.ToolStripSeparator41, Me.P_314_3DLineChart, Me.P_315_3DLineChart2, Me.ToolStripSeparator9, Me.P_120_MosaicPlots})
        Me.Menu_Graphics_LinePlots.Name = "Menu_Graphics_LinePlots"
        Me.Menu_Graphics_LinePlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_LinePlots.Text = "LinePlots"
        '
        'P_118_LinePlot
        '
        Me.P_118_LinePlot.Name = "P_118_LinePlot"
        Me.P_118_LinePlot.Size = New System.Drawing.Size(180, 22)
        Me.P_118_LinePlot.Text = "LinePlot"
        '
        'P_119_LinePlot2
        '
        Me.P_119_LinePlot2.Name = "P_119_LinePlot2"
        Me.P_119_LinePlot2.Size = New System.Drawing.Size(180, 22)
        Me.P_119_LinePlot2.Text = "LinePlot2"
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        Me.ToolStripSeparator41.Size = New System.Drawing.Size(177, 6)
        '
        'P_314_3DLineChart
        '
        Me.P_314_3DLineChart.Name = "P_314_3DLineChart"
        Me.P_314_3DLineChart.Size = New System.Drawing.Size(180, 22)
        Me.P_314_3DLineChart.Text = "3DLineChart"
        '
        'P_315_3DLineChart2
        '
        Me.P_315_3DLineChart2.Name = "P_315_3DLineChart2"
        Me.P_315_3DLineChart2.Size = New System.Drawing.Size(180, 22)
        Me.P_315_3DLineChart2.Text = "3DLineChart2"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(177, 6)
        '
        'P_120_MosaicPlots
        '
        Me.P_120_MosaicPlots.Name = "P_120_MosaicPlots"
        Me.P_120_MosaicPlots.Size = New System.Drawing.Size(180, 22)
        Me.P_120_MosaicPlots.Text = "MosaicPlots"
        '
        'Menu_Graphics_PercentilePlots
        '
        Me.Menu_Graphics_PercentilePlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_079_PctPlot, Me.P_113_PctPlot2, Me.ToolStripSeparator31, Me.P_116_CombPlot_6, Me.P_117_CombPlot2_6, Me.P_089_PieChart_1, Me.ToolStripMenuItem63})
        Me.Menu_Graphics_PercentilePlots.Name = "Menu_Graphics_PercentilePlots"
        Me.Menu_Graphics_PercentilePlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_PercentilePlots.Text = "PercentilePlots"
        '
        'P_079_PctPlot
        '
        Me.P_079_PctPlot.Name = "P_079_PctPlot"
        Me.P_079_PctPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_079_PctPlot.Text = "PctPlot"
        '
        'P_113_PctPlot2
        '
        Me.P_113_PctPlot2.Name = "P_113_PctPlot2"
        Me.P_113_PctPlot2.Size = New System.Drawing.Size(180, 22)
        Me.P_113_PctPlot2.Text = "PctPlot2"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(177, 6)
        '
        'P_116_CombPlot_6
        '
        Me.P_116_CombPlot_6.Name = "P_116_CombPlot_6"
        Me.P_116_CombPlot_6.Size = New System.Drawing.Size(180, 22)
        Me.P_116_CombPlot_6.Text = "CombPlot"
        '
        'P_117_CombPlot2_6
        '
        Me.P_117_CombPlot2_6.Name = "P_117_CombPlot2_6"
        Me.P_117_CombPlot2_6.Size = New System.Drawing.Size(180, 22)
        Me.P_117_CombPlot2_6.Text = "CombPlot2"
        '
        'P_089_PieChart_1
        '
        Me.P_089_PieChart_1.Name = "P_089_PieChart_1"
        Me.P_089_PieChart_1.Size = New System.Drawing.Size(180, 22)
        Me.P_089_PieChart_1.Text = "PieChart"
        '
        'ToolStripMenuItem63
        '
        Me.ToolStripMenuItem63.Name = "ToolStripMenuItem63"
        Me.ToolStripMenuItem63.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_ProbabilityPlots
        '
        Me.Menu_Graphics_ProbabilityPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_340_NormProbPlot, Me.P_341_WeibullProbPlot, Me.ToolStripSeparator26, Me.P_345_ChiSquareProbPlot, Me.P_343_ExponentialProbPlot, Me.P_344_GammaProbPlot, Me.P_346_HalfNormalProbPlot, Me.P_347_LognormalProbPlot, Me.P_342_UniformProbPlot, Me.ToolStripMenuItem80, Me.P_348_ProbPlotCompare})
        Me.Menu_Graphics_ProbabilityPlots.Name = "Menu_Graphics_ProbabilityPlots"
        Me.Menu_Graphics_ProbabilityPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_ProbabilityPlots.Text = "ProbabilityPlots"
        '
        'P_340_NormProbPlot
        '
        Me.P_340_NormProbPlot.Name = "P_340_NormProbPlot"
        Me.P_340_NormProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_340_NormProbPlot.Text = "NormProbPlot"
        '
        'P_341_WeibullProbPlot
        '
        Me.P_341_WeibullProbPlot.Name = "P_341_WeibullProbPlot"
        Me.P_341_WeibullProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_341_WeibullProbPlot.Text = "WeibullProbPlot"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(177, 6)
        '
        'P_345_ChiSquareProbPlot
        '
        Me.P_345_ChiSquareProbPlot.Name = "P_345_ChiSquareProbPlot"
        Me.P_345_ChiSquareProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_345_ChiSquareProbPlot.Text = "ChiSquareProbPlot"
        '
        'P_343_ExponentialProbPlot
        '
        Me.P_343_ExponentialProbPlot.Name = "P_343_ExponentialProbPlot"
        Me.P_343_ExponentialProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_343_ExponentialProbPlot.Text = "ExponentialProbPlot"
        '
        'P_344_GammaProbPlot
        '
        Me.P_344_GammaProbPlot.Name = "P_344_GammaProbPlot"
        Me.P_344_GammaProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_344_GammaProbPlot.Text = "GammaProbPlot"
        '
        'P_346_HalfNormalProbPlot
        '
        Me.P_346_HalfNormalProbPlot.Name = "P_346_HalfNormalProbPlot"
        Me.P_346_HalfNormalProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_346_HalfNormalProbPlot.Text = "HalfNormalProbPlot"
        '
        'P_347_LognormalProbPlot
        '
        Me.P_347_LognormalProbPlot.Name = "P_347_LognormalProbPlot"
        Me.P_347_LognormalProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_347_LognormalProbPlot.Text = "LognormalProbPlot"
        '
        'P_342_UniformProbPlot
        '
        Me.P_342_UniformProbPlot.Name = "P_342_UniformProbPlot"
        Me.P_342_UniformProbPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_342_UniformProbPlot.Text = "UniformProbPlot"
        '
        'ToolStripMenuItem80
        '
        Me.ToolStripMenuItem80.Name = "ToolStripMenuItem80"
        Me.ToolStripMenuItem80.Size = New System.Drawing.Size(177, 6)
        '
        'P_348_ProbPlotCompare
        '
        Me.P_348_ProbPlotCompare.Name = "P_348_ProbPlotCompare"
        Me.P_348_ProbPlotCompare.Size = New System.Drawing.Size(180, 22)
        Me.P_348_ProbPlotCompare.Text = "ProbPlotCompare"
        '
        'Menu_Graphics_QCCharts
        '
        Me.Menu_Graphics_QCCharts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_321_XbarRChart1, Me.P_322_XbarSChart1, Me.P_323_XbarChart1, Me.ToolStripMenuItem43, Me.P_324_RChart1, Me.P_325_sChart1, Me.ToolStripMenuItem81, Me.P_326_CUSUMChart1, Me.P_327_MoveAveChart1, Me.P_328_EWMAChart1, Me.ToolStripMenuItem82, Me.P_329_IndMoveRangeChart1, Me.P_187_LevJenChart_2, Me.ToolStripMenuItem83, Me.P_352_PChart1, Me.P_353_NPChart1, Me.P_354_CChart1, Me.P_355_UChart1, Me.ToolStripMenuItem84, Me.P_330_Capability1, Me.P_333_LagPlot_3, Me.P_063_ParetoCharts_2, Me.P_334_RunsAnalysis_4})
        Me.Menu_Graphics_QCCharts.Name = "Menu_Graphics_QCCharts"
        Me.Menu_Graphics_QCCharts.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_QCCharts.Text = "QCCharts"
        '
        'P_321_XbarRChart1
        '
        Me.P_321_XbarRChart1.Name = "P_321_XbarRChart1"
        Me.P_321_XbarRChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_321_XbarRChart1.Text = "XbarRChart1"
        '
        'P_322_XbarSChart1
        '
        Me.P_322_XbarSChart1.Name = "P_322_XbarSChart1"
        Me.P_322_XbarSChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_322_XbarSChart1.Text = "XbarSChart1"
        '
        'P_323_XbarChart1
        '
        Me.P_323_XbarChart1.Name = "P_323_XbarChart1"
        Me.P_323_XbarChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_323_XbarChart1.Text = "XbarChart1"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Size = New System.Drawing.Size(177, 6)
        '
        'P_324_RChart1
        '
        Me.P_324_RChart1.Name = "P_324_RChart1"
        Me.P_324_RChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_324_RChart1.Text = "RChart1"
        '
        'P_325_sChart1
        '
        Me.P_325_sChart1.Name = "P_325_sChart1"
        Me.P_325_sChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_325_sChart1.Text = "sChart1"
        '
        'ToolStripMenuItem81
        '
        Me.ToolStripMenuItem81.Name = "ToolStripMenuItem81"
        Me.ToolStripMenuItem81.Size = New System.Drawing.Size(177, 6)
        '
        'P_326_CUSUMChart1
        '
        Me.P_326_CUSUMChart1.Name = "P_326_CUSUMChart1"
        Me.P_326_CUSUMChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_326_CUSUMChart1.Text = "CUSUMChart1"
        '
        'P_327_MoveAveChart1
        '
        Me.P_327_MoveAveChart1.Name = "P_327_MoveAveChart1"
        Me.P_327_MoveAveChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_327_MoveAveChart1.Text = "MoveAveChart1"
        '
        'P_328_EWMAChart1
        '
        Me.P_328_EWMAChart1.Name = "P_328_EWMAChart1"
        Me.P_328_EWMAChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_328_EWMAChart1.Text = "EWMAChart1"
        '
        'ToolStripMenuItem82
        '
        Me.ToolStripMenuItem82.Name = "ToolStripMenuItem82"
        Me.ToolStripMenuItem82.Size = New System.Drawing.Size(177, 6)
        '
        'P_329_IndMoveRangeChart1
        '
        Me.P_329_IndMoveRangeChart1.Name = "P_329_IndMoveRangeChart1"
        Me.P_329_IndMoveRangeChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_329_IndMoveRangeChart1.Text = "IndMoveRangeChart1"
        '
        'P_187_LevJenChart_2
        '
        Me.P_187_LevJenChart_2.Name = "P_187_LevJenChart_2"
        Me.P_187_LevJenChart_2.Size = New System.Drawing.Size(180, 22)
        Me.P_187_LevJenChart_2.Text = "LevJenChart"
        '
        'ToolStripMenuItem83
        '
        Me.ToolStripMenuItem83.Name = "ToolStripMenuItem83"
        Me.ToolStripMenuItem83.Size = New System.Drawing.Size(177, 6)
        '
        'P_352_PChart1
        '
        Me.P_352_PChart1.Name = "P_352_PChart1"
        Me.P_352_PChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_352_PChart1.Text = "PChart1"
        '
        'P_353_NPChart1
        '
        Me.P_353_NPChart1.Name = "P_353_NPChart1"
        Me.P_353_NPChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_353_NPChart1.Text = "NPChart1"
        '
        'P_354_CChart1
        '
        Me.P_354_CChart1.Name = "P_354_CChart1"
        Me.P_354_CChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_354_CChart1.Text = "CChart1"
        '
        'P_355_UChart1
        '
        Me.P_355_UChart1.Name = "P_355_UChart1"
        Me.P_355_UChart1.Size = New System.Drawing.Size(180, 22)
        Me.P_355_UChart1.Text = "UChart1"
        '
        'ToolStripMenuItem84
        '
        Me.ToolStripMenuItem84.Name = "ToolStripMenuItem84"
        Me.ToolStripMenuItem84.Size = New System.Drawing.Size(177, 6)
        '
        'P_330_Capability1
        '
        Me.P_330_Capability1.Name = "P_330_Capability1"
        Me.P_330_Capability1.Size = New System.Drawing.Size(180, 22)
        Me.P_330_Capability1.Text = "Capability1"
        '
        'P_333_LagPlot_3
        '
        Me.P_333_LagPlot_3.Name = "P_333_LagPlot_3"
        Me.P_333_LagPlot_3.Size = New System.Drawing.Size(180, 22)
        Me.P_333_LagPlot_3.Text = "LagPlot"
        '
        'P_063_ParetoCharts_2
        '
        Me.P_063_ParetoCharts_2.Name = "P_063_ParetoCharts_2"
        Me.P_063_ParetoCharts_2.Size = New System.Drawing.Size(180, 22)
        Me.P_063_ParetoCharts_2.Text = "ParetoCharts"
        '
        'P_334_RunsAnalysis_4
        '
        Me.P_334_RunsAnalysis_4.Name = "P_334_RunsAnalysis_4"
        Me.P_334_RunsAnalysis_4.Size = New System.Drawing.Size(180, 22)
        Me.P_334_RunsAnalysis_4.Text = "RunsAnalysis"
        '
        'Menu_Graphics_ROC
        '
        Me.Menu_Graphics_ROC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_377_ROC_One1c, Me.ToolStripSeparator25, Me.P_379_TwoROCpaired2, Me.P_378_TwoROCIndGrp2, Me.ToolStripSeparator130, Me.P_182_ROCCurve_2, Me.ToolStripMenuItem48})
        Me.Menu_Graphics_ROC.Name = "Menu_Graphics_ROC"
        Me.Menu_Graphics_ROC.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_ROC.Text = "ROC"
        '
        'P_377_ROC_One1c
        '
        Me.P_377_ROC_One1c.Name = "P_377_ROC_One1c"
        Me.P_377_ROC_One1c.Size = New System.Drawing.Size(180, 22)
        Me.P_377_ROC_One1c.Text = "ROC One1c"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(177, 6)
        '
        'P_379_TwoROCpaired2
        '
        Me.P_379_TwoROCpaired2.Name = "P_379_TwoROCpaired2"
        Me.P_379_TwoROCpaired2.Size = New System.Drawing.Size(180, 22)
        Me.P_379_TwoROCpaired2.Text = "TwoROCpaired2"
        '
        'P_378_TwoROCIndGrp2
        '
        Me.P_378_TwoROCIndGrp2.Name = "P_378_TwoROCIndGrp2"
        Me.P_378_TwoROCIndGrp2.Size = New System.Drawing.Size(180, 22)
        Me.P_378_TwoROCIndGrp2.Text = "TwoROCIndGrp2"
        '
        'ToolStripSeparator130
        '
        Me.ToolStripSeparator130.Name = "ToolStripSeparator130"
        Me.ToolStripSeparator130.Size = New System.Drawing.Size(177, 6)
        '
        'P_182_ROCCurve_2
        '
        Me.P_182_ROCCurve_2.Name = "P_182_ROCCurve_2"
        Me.P_182_ROCCurve_2.Size = New System.Drawing.Size(180, 22)
        Me.P_182_ROCCurve_2.Text = "ROCCurve"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_ScatterPlots
        '
        Me.Menu_Graphics_ScatterPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_081_ScatPlot, Me.P_091_3DScatPlot_1, Me.ToolStripMenuItem54, Me.P_387_ScatPlotError_1, Me.P_388_ScatPlotErrorSummary_1, Me.ToolStripMenuItem44, Me.P_107_ScatPlotMat, Me.P_019_ScatPlotMatCF_3, Me.ToolStripSeparator67, Me.P_333_LagPlot_1})
        Me.Menu_Graphics_ScatterPlots.Name = "Menu_Graphics_ScatterPlots"
        Me.Menu_Graphics_ScatterPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_ScatterPlots.Text = "ScatterPlots"
        '
        'P_081_ScatPlot
        '
        Me.P_081_ScatPlot.Name = "P_081_ScatPlot"
        Me.P_081_ScatPlot.Size = New System.Drawing.Size(180, 22)
        Me.P_081_ScatPlot.Text = "ScatPlot"
        '
        'P_091_3DScatPlot_1
        '
        Me.P_091_3DScatPlot_1.Name = "P_091_3DScatPlot_1"
        Me.P_091_3DScatPlot_1.Size = New System.Drawing.Size(180, 22)
        Me.P_091_3DScatPlot_1.Text = "3DScatPlot"
        '
        'ToolStripMenuItem54
        '
        Me.ToolStripMenuItem54.Name = "ToolStripMenuItem54"
        Me.ToolStripMenuItem54.Size = New System.Drawing.Size(177, 6)
        '
        'P_387_ScatPlotError_1
        '
        Me.P_387_ScatPlotError_1.Name = "P_387_ScatPlotError_1"
        Me.P_387_ScatPlotError_1.Size = New System.Drawing.Size(180, 22)
        Me.P_387_ScatPlotError_1.Text = "ScatPlotError"
        '
        'P_388_ScatPlotErrorSummary_1
        '
        Me.P_388_ScatPlotErrorSummary_1.Name = "P_388_ScatPlotErrorSummary_1"
        Me.P_388_ScatPlotErrorSummary_1.Size = New System.Drawing.Size(180, 22)
        Me.P_388_ScatPlotErrorSummary_1.Text = "ScatPlotErrorSummary"
        '
        'ToolStripMenuItem44
        '
        Me.ToolStripMenuItem44.Name = "ToolStripMenuItem44"
        Me.ToolStripMenuItem44.Size = New System.Drawing.Size(177, 6)
        '
        'P_107_ScatPlotMat
        '
        Me.P_107_ScatPlotMat.Name = "P_107_ScatPlotMat"
        Me.P_107_ScatPlotMat.Size = New System.Drawing.Size(180, 22)
        Me.P_107_ScatPlotMat.Text = "ScatPlotMat"
        '
        'P_019_ScatPlotMatCF_3
        '
        Me.P_019_ScatPlotMatCF_3.Name = "P_019_ScatPlotMatCF_3"
        Me.P_019_ScatPlotMatCF_3.Size = New System.Drawing.Size(180, 22)
        Me.P_019_ScatPlotMatCF_3.Text = "ScatPlotMatCF"
        '
        'ToolStripSeparator67
        '
        Me.ToolStripSeparator67.Name = "ToolStripSeparator67"
        Me.ToolStripSeparator67.Size = New System.Drawing.Size(177, 6)
        '
        'P_333_LagPlot_1
        '
        Me.P_333_LagPlot_1.Name = "P_333_LagPlot_1"
        Me.P_333_LagPlot_1.Size = New System.Drawing.Size(180, 22)
        Me.P_333_LagPlot_1.Text = "LagPlot"
        '
        'Menu_Graphics_StemLeaf
        '
        Me.Menu_Graphics_StemLeaf.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_319_StemLeaf0, Me.P_320_StemLeafBB3})
        Me.Menu_Graphics_StemLeaf.Name = "Menu_Graphics_StemLeaf"
        Me.Menu_Graphics_StemLeaf.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_StemLeaf.Text = "StemLeaf"
        '
        'P_319_StemLeaf0
        '
        Me.P_319_StemLeaf0.Name = "P_319_StemLeaf0"
        Me.P_319_StemLeaf0.Size = New System.Drawing.Size(180, 22)
        Me.P_319_StemLeaf0.Text = "StemLeaf0"
        '
        'P_320_StemLeafBB3
        '
        Me.P_320_StemLeafBB3.Name = "P_320_StemLeafBB3"
        Me.P_320_StemLeafBB3.Size = New System.Drawing.Size(180, 22)
        Me.P_320_StemLeafBB3.Text = "StemLeafBB3"
        '
        'Menu_Graphics_SurfacePlots
        '
        Me.Menu_Graphics_SurfacePlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_092_3DSurfacePlot_2, Me.ToolStripMenuItem15, Me.P_075_ContourPlot2, Me.P_028_RSReg1c, Me.ToolStripSeparator49})
        Me.Menu_Graphics_SurfacePlots.Name = "Menu_Graphics_SurfacePlots"
        Me.Menu_Graphics_SurfacePlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_SurfacePlots.Text = "SurfacePlots"
        '
        'P_092_3DSurfacePlot_2
        '
        Me.P_092_3DSurfacePlot_2.Name = "P_092_3DSurfacePlot_2"
        Me.P_092_3DSurfacePlot_2.Size = New System.Drawing.Size(180, 22)
        Me.P_092_3DSurfacePlot_2.Text = "3DSurfacePlot"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(177, 6)
        '
        'P_075_ContourPlot2
        '
        Me.P_075_ContourPlot2.Name = "P_075_ContourPlot2"
        Me.P_075_ContourPlot2.Size = New System.Drawing.Size(180, 22)
        Me.P_075_ContourPlot2.Text = "ContourPlot2"
        '
        'P_028_RSReg1c
        '
        Me.P_028_RSReg1c.Name = "P_028_RSReg1c"
        Me.P_028_RSReg1c.Size = New System.Drawing.Size(180, 22)
        Me.P_028_RSReg1c.Text = "RSReg1c"
        '
        'ToolStripSeparator49
        '
        Me.ToolStripSeparator49.Name = "ToolStripSeparator49"
        Me.ToolStripSeparator49.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_TimeSeries
        '
        Me.Menu_Graphics_TimeSeries.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Graphics_TimeSeries_Autocorr, Me.Menu_Graphics_TimeSeries_Crosscorr2, Me.Menu_Graphics_TimeSeries_Data, Me.Menu_Graphics_TimeSeries_Decomp, Me.Menu_Graphics_TimeSeries_Forecast, Me.Menu_Graphics_TimeSeries_PartialAutocorr, Me.Menu_Graphics_TimeSeries_Periodograms, Me.Menu_Graphics_TimeSeries_Runs, Me.Menu_Graphics_TimeSeries_SerialCorrelation, Me.Menu_Graphics_TimeSeries_Spectrum})
        Me.Menu_Graphics_TimeSeries.Name = "Menu_Graphics_TimeSeries"
        Me.Menu_Graphics_TimeSeries.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries.Text = "TimeSeries"
        '
        'Menu_Graphics_TimeSeries_Autocorr
        '
        Me.Menu_Graphics_TimeSeries_Autocorr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_035_AutoCorr_2b, Me.ToolStripSeparator48, Me.P_034_ARIMA_2b, Me.P_036_AutoARMA_2b, Me.P_043_TSARMA_2b})
        Me.Menu_Graphics_TimeSeries_Autocorr.Name = "Menu_Graphics_TimeSeries_Autocorr"
        Me.Menu_Graphics_TimeSeries_Autocorr.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Autocorr.Text = "Autocorr"
        '
        'P_035_AutoCorr_2b
        '
        Me.P_035_AutoCorr_2b.Name = "P_035_AutoCorr_2b"
        Me.P_035_AutoCorr_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_2b.Text = "AutoCorr"
        '
        'ToolStripSeparator48
        '
        Me.ToolStripSeparator48.Name = "ToolStripSeparator48"
        Me.ToolStripSeparator48.Size = New System.Drawing.Size(177, 6)
        '
        'P_034_ARIMA_2b
        '
        Me.P_034_ARIMA_2b.Name = "P_034_ARIMA_2b"
        Me.P_034_ARIMA_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_034_ARIMA_2b.Text = "ARIMA"
        '
        'P_036_AutoARMA_2b
        '
        Me.P_036_AutoARMA_2b.Name = "P_036_AutoARMA_2b"
        Me.P_036_AutoARMA_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_036_AutoARMA_2b.Text = "AutoARMA"
        '
        'P_043_TSARMA_2b
        '
        Me.P_043_TSARMA_2b.Name = "P_043_TSARMA_2b"
        Me.P_043_TSARMA_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_2b.Text = "TSARMA"
        '
        'Menu_Graphics_TimeSeries_Crosscorr2
        '
        Me.Menu_Graphics_TimeSeries_Crosscorr2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_037_CrossCorr_2b})
        Me.Menu_Graphics_TimeSeries_Crosscorr2.Name = "Menu_Graphics_TimeSeries_Crosscorr2"
        Me.Menu_Graphics_TimeSeries_Crosscorr2.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Crosscorr2.Text = "Crosscorr2"
        '
        'P_037_CrossCorr_2b
        '
        Me.P_037_CrossCorr_2b.Name = "P_037_CrossCorr_2b"
        Me.P_037_CrossCorr_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_037_CrossCorr_2b.Text = "CrossCorr"
        '
        'Menu_Graphics_TimeSeries_Data
        '
        Me.Menu_Graphics_TimeSeries_Data.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_035_AutoCorr_4b, Me.P_037_CrossCorr_3b, Me.P_042_TSSA_3b, Me.P_043_TSARMA_3b})
        Me.Menu_Graphics_TimeSeries_Data.Name = "Menu_Graphics_TimeSeries_Data"
        Me.Menu_Graphics_TimeSeries_Data.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Data.Text = "Data"
        '
        'P_035_AutoCorr_4b
        '
        Me.P_035_AutoCorr_4b.Name = "P_035_AutoCorr_4b"
        Me.P_035_AutoCorr_4b.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_4b.Text = "AutoCorr"
        '
        'P_037_CrossCorr_3b
        '
        Me.P_037_CrossCorr_3b.Name = "P_037_CrossCorr_3b"
        Me.P_037_CrossCorr_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_037_CrossCorr_3b.Text = "CrossCorr"
        '
        'P_042_TSSA_3b
        '
        Me.P_042_TSSA_3b.Name = "P_042_TSSA_3b"
        Me.P_042_TSSA_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_3b.Text = "TSSA"
        '
        'P_043_TSARMA_3b
        '
        Me.P_043_TSARMA_3b.Name = "P_043_TSARMA_3b"
        Me.P_043_TSARMA_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_3b.Text = "TSARMA"
        '
        'Menu_Graphics_TimeSeries_Decomp
        '
        Me.Menu_Graphics_TimeSeries_Decomp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_038_TSDecomp_3b})
        Me.Menu_Graphics_TimeSeries_Decomp.Name = "Menu_Graphics_TimeSeries_Decomp"
        Me.Menu_Graphics_TimeSeries_Decomp.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Decomp.Text = "Decomp"
        '
        'P_038_TSDecomp_3b
        '
        Me.P_038_TSDecomp_3b.Name = "P_038_TSDecomp_3b"
        Me.P_038_TSDecomp_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_038_TSDecomp_3b.Text = "TSDecomp"
        '
        'Menu_Graphics_TimeSeries_Forecast
        '
        Me.Menu_Graphics_TimeSeries_Forecast.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_034_ARIMA_3b, Me.P_036_AutoARMA_3b, Me.P_038_TSDecomp_2b, Me.P_039_TSESH_2b, Me.P_040_TSEST_2b, Me.P_041_TSESTS_2b, Me.P_333_LagPlot_2b})
        Me.Menu_Graphics_TimeSeries_Forecast.Name = "Menu_Graphics_TimeSeries_Forecast"
        Me.Menu_Graphics_TimeSeries_Forecast.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Forecast.Text = "Forecast"
        '
        'P_034_ARIMA_3b
        '
        Me.P_034_ARIMA_3b.Name = "P_034_ARIMA_3b"
        Me.P_034_ARIMA_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_034_ARIMA_3b.Text = "ARIMA"
        '
        'P_036_AutoARMA_3b
        '
        Me.P_036_AutoARMA_3b.Name = "P_036_AutoARMA_3b"
        Me.P_036_AutoARMA_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_036_AutoARMA_3b.Text = "AutoARMA"
        '
        'P_038_TSDecomp_2b
        '
        Me.P_038_TSDecomp_2b.Name = "P_038_TSDecomp_2b"
        Me.P_038_TSDecomp_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_038_TSDecomp_2b.Text = "TSDecomp"
        '
        'P_039_TSESH_2b
        '
        Me.P_039_TSESH_2b.Name = "P_039_TSESH_2b"
        Me.P_039_TSESH_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_039_TSESH_2b.Text = "TSESH"
        '
        'P_040_TSEST_2b
        '
        Me.P_040_TSEST_2b.Name = "P_040_TSEST_2b"
        Me.P_040_TSEST_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_040_TSEST_2b.Text = "TSEST"
        '
        'P_041_TSESTS_2b
        '
        Me.P_041_TSESTS_2b.Name = "P_041_TSESTS_2b"
        Me.P_041_TSESTS_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_041_TSESTS_2b.Text = "TSESTS"
        '
        'P_333_LagPlot_2b
        '
        Me.P_333_LagPlot_2b.Name = "P_333_LagPlot_2b"
        Me.P_333_LagPlot_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_333_LagPlot_2b.Text = "LagPlot"
        '
        'Menu_Graphics_TimeSeries_PartialAutocorr
        '
        Me.Menu_Graphics_TimeSeries_PartialAutocorr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_035_AutoCorr_3b})
        Me.Menu_Graphics_TimeSeries_PartialAutocorr.Name = "Menu_Graphics_TimeSeries_PartialAutocorr"
        Me.Menu_Graphics_TimeSeries_PartialAutocorr.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_PartialAutocorr.Text = "PartialAutocorr"
        '
        'P_035_AutoCorr_3b
        '
        Me.P_035_AutoCorr_3b.Name = "P_035_AutoCorr_3b"
        Me.P_035_AutoCorr_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_035_AutoCorr_3b.Text = "AutoCorr"
        '
        'Menu_Graphics_TimeSeries_Periodograms
        '
        Me.Menu_Graphics_TimeSeries_Periodograms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_042_TSSA_4b})
        Me.Menu_Graphics_TimeSeries_Periodograms.Name = "Menu_Graphics_TimeSeries_Periodograms"
        Me.Menu_Graphics_TimeSeries_Periodograms.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Periodograms.Text = "Periodograms"
        '
        'P_042_TSSA_4b
        '
        Me.P_042_TSSA_4b.Name = "P_042_TSSA_4b"
        Me.P_042_TSSA_4b.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_4b.Text = "TSSA"
        '
        'Menu_Graphics_TimeSeries_Runs
        '
        Me.Menu_Graphics_TimeSeries_Runs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_334_RunsAnalysis_3b})
        Me.Menu_Graphics_TimeSeries_Runs.Name = "Menu_Graphics_TimeSeries_Runs"
        Me.Menu_Graphics_TimeSeries_Runs.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Runs.Text = "Runs"
        '
        'P_334_RunsAnalysis_3b
        '
        Me.P_334_RunsAnalysis_3b.Name = "P_334_RunsAnalysis_3b"
        Me.P_334_RunsAnalysis_3b.Size = New System.Drawing.Size(180, 22)
        Me.P_334_RunsAnalysis_3b.Text = "RunsAnalysis"
        '
        'Menu_Graphics_TimeSeries_SerialCorrelation
        '
        Me.Menu_Graphics_TimeSeries_SerialCorrelation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_153_LinReg1c2, Me.ToolStripSeparator131, Me.P_157_MultReg1c2, Me.P_382_BasMultReg1e2, Me.P_286_MultRegSC1e2, Me.P_158_RobReg1c2, Me.P_159_SubSel2b})
        Me.Menu_Graphics_TimeSeries_SerialCorrelation.Name = "Menu_Graphics_TimeSeries_SerialCorrelation"
        Me.Menu_Graphics_TimeSeries_SerialCorrelation.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_SerialCorrelation.Text = "SerialCorrelation"
        '
        'P_153_LinReg1c2
        '
        Me.P_153_LinReg1c2.Name = "P_153_LinReg1c2"
        Me.P_153_LinReg1c2.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg1c2.Text = "LinReg1c2"
        '
        'ToolStripSeparator131
        '
        Me.ToolStripSeparator131.Name = "ToolStripSeparator131"
        Me.ToolStripSeparator131.Size = New System.Drawing.Size(177, 6)
        '
        'P_157_MultReg1c2
        '
        Me.P_157_MultReg1c2.Name = "P_157_MultReg1c2"
        Me.P_157_MultReg1c2.Size = New System.Drawing.Size(180, 22)
        Me.P_157_MultReg1c2.Text = "MultReg1c2"
        '
        'P_382_BasMultReg1e2
        '
        Me.P_382_BasMultReg1e2.Name = "P_382_BasMultReg1e2"
        Me.P_382_BasMultReg1e2.Size = New System.Drawing.Size(180, 22)
        Me.P_382_BasMultReg1e2.Text = "BasMultReg1e2"
        '
        'P_286_MultRegSC1e2
        '
        Me.P_286_MultRegSC1e2.Name = "P_286_MultRegSC1e2"
        Me.P_286_MultRegSC1e2.Size = New System.Drawing.Size(180, 22)
        Me.P_286_MultRegSC1e2.Text = "MultRegSC1e2"
        '
        'P_158_RobReg1c2
        '
        Me.P_158_RobReg1c2.Name = "P_158_RobReg1c2"
        Me.P_158_RobReg1c2.Size = New System.Drawing.Size(180, 22)
        Me.P_158_RobReg1c2.Text = "RobReg1c2"
        '
        'P_159_SubSel2b
        '
        Me.P_159_SubSel2b.Name = "P_159_SubSel2b"
        Me.P_159_SubSel2b.Size = New System.Drawing.Size(180, 22)
        Me.P_159_SubSel2b.Text = "SubSel2b"
        '
        'Menu_Graphics_TimeSeries_Spectrum
        '
        Me.Menu_Graphics_TimeSeries_Spectrum.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_042_TSSA_2b, Me.P_043_TSARMA_4b, Me.ToolStripSeparator63})
        Me.Menu_Graphics_TimeSeries_Spectrum.Name = "Menu_Graphics_TimeSeries_Spectrum"
        Me.Menu_Graphics_TimeSeries_Spectrum.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_TimeSeries_Spectrum.Text = "Spectrum"
        '
        'P_042_TSSA_2b
        '
        Me.P_042_TSSA_2b.Name = "P_042_TSSA_2b"
        Me.P_042_TSSA_2b.Size = New System.Drawing.Size(180, 22)
        Me.P_042_TSSA_2b.Text = "TSSA"
        '
        'P_043_TSARMA_4b
        '
        Me.P_043_TSARMA_4b.Name = "P_043_TSARMA_4b"
        Me.P_043_TSARMA_4b.Size = New System.Drawing.Size(180, 22)
        Me.P_043_TSARMA_4b.Text = "TSARMA"
        '
        'ToolStripSeparator63
        '
        Me.ToolStripSeparator63.Name = "ToolStripSeparator63"
        Me.ToolStripSeparator63.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_3DPlots
        '
        Me.Menu_Graphics_3DPlots.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_091_3DScatPlot_2, Me.P_092_3DSurfacePlot_1, Me.ToolStripSeparator43, Me.P_309_3DBarChart_2, Me.P_310_3DBarChart2_2, Me.ToolStripSeparator42, Me.P_314_3DLineChart_2, Me.P_315_3DLineChart2_2, Me.ToolStripSeparator57})
        Me.Menu_Graphics_3DPlots.Name = "Menu_Graphics_3DPlots"
        Me.Menu_Graphics_3DPlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_3DPlots.Text = "3DPlots"
        '
        'P_091_3DScatPlot_2
        '
        Me.P_091_3DScatPlot_2.Name = "P_091_3DScatPlot_2"
        Me.P_091_3DScatPlot_2.Size = New System.Drawing.Size(180, 22)
        Me.P_091_3DScatPlot_2.Text = "3DScatPlot"
        '
        'P_092_3DSurfacePlot_1
        '
        Me.P_092_3DSurfacePlot_1.Name = "P_092_3DSurfacePlot_1"
        Me.P_092_3DSurfacePlot_1.Size = New System.Drawing.Size(180, 22)
        Me.P_092_3DSurfacePlot_1.Text = "3DSurfacePlot"
        '
        'ToolStripSeparator43
        '
        Me.ToolStripSeparator43.Name = "ToolStripSeparator43"
        Me.ToolStripSeparator43.Size = New System.Drawing.Size(177, 6)
        '
        'P_309_3DBarChart_2
        '
        Me.P_309_3DBarChart_2.Name = "P_309_3DBarChart_2"
        Me.P_309_3DBarChart_2.Size = New System.Drawing.Size(180, 22)
        Me.P_309_3DBarChart_2.Text = "3DBarChart"
        '
        'P_310_3DBarChart2_2
        '
        Me.P_310_3DBarChart2_2.Name = "P_310_3DBarChart2_2"
        Me.P_310_3DBarChart2_2.Size = New System.Drawing.Size(180, 22)
        Me.P_310_3DBarChart2_2.Text = "3DBarChart2"
        '
        'ToolStripSeparator42
        '
        Me.ToolStripSeparator42.Name = "ToolStripSeparator42"
        Me.ToolStripSeparator42.Size = New System.Drawing.Size(177, 6)
        '
        'P_314_3DLineChart_2
        '
        Me.P_314_3DLineChart_2.Name = "P_314_3DLineChart_2"
        Me.P_314_3DLineChart_2.Size = New System.Drawing.Size(180, 22)
        Me.P_314_3DLineChart_2.Text = "3DLineChart"
        '
        'P_315_3DLineChart2_2
        '
        Me.P_315_3DLineChart2_2.Name = "P_315_3DLineChart2_2"
        Me.P_315_3DLineChart2_2.Size = New System.Drawing.Size(180, 22)
        Me.P_315_3DLineChart2_2.Text = "3DLineChart2"
        '
        'ToolStripSeparator57
        '
        Me.ToolStripSeparator57.Name = "ToolStripSeparator57"
        Me.ToolStripSeparator57.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Graphics_FindProc
        '
        Me.Menu_Graphics_FindProc.Name = "Menu_Graphics_FindProc"
        Me.Menu_Graphics_FindProc.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Graphics_FindProc.Text = "FindProc"
        '
        'Menu_Analysis_Nonparametrics
        '
        Me.Menu_Analysis_Nonparametrics.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_305_CochransQ_2, Me.P_005_OneWay23, Me.P_147_CumInc_2, Me.ToolStripSeparator132, Me.P_005_OneWay2, Me.P_005_OneWay4, Me.ToolStripSeparator133, Me.P_001_ANOVA2, Me.ToolStripSeparator44, Me.P_150_KapMeier_5, Me.Menu_Analysis_Nonparametrics_KTau, Me.Menu_Analysis_Nonparametrics_KS, Me.Menu_Analysis_Nonparametrics_MWU, Me.Menu_Analysis_Nonparametrics_McNemar, Me.Menu_Analysis_Nonparametrics_Rand, Me.Menu_Analysis_Nonparametrics_ROC, Me.Menu_Analysis_Nonparametrics_Sign, Me.Menu_Analysis_Nonparametrics_Spearman, Me.Menu_Analysis_Nonparametrics_Wilcoxon})
        Me.Menu_Analysis_Nonparametrics.Name = "Menu_Analysis_Nonparametrics"
        Me.Menu_Analysis_Nonparametrics.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics.Text = "Nonparametrics"
        '
        'P_305_CochransQ_2
        '
        Me.P_305_CochransQ_2.Name = "P_305_CochransQ_2"
        Me.P_305_CochransQ_2.Size = New System.Drawing.Size(180, 22)
        Me.P_305_CochransQ_2.Text = "CochransQ"
        '
        'P_005_OneWay23
        '
        Me.P_005_OneWay23.Name = "P_005_OneWay23"
        Me.P_005_OneWay23.Size = New System.Drawing.Size(180, 22)
        Me.P_005_OneWay23.Text = "OneWay23"
        '
        'P_147_CumInc_2
        '
        Me.P_147_CumInc_2.Name = "P_147_CumInc_2"
        Me.P_147_CumInc_2.Size = New System.Drawing.Size(180, 22)
        Me.P_147_CumInc_2.Text = "CumInc"
        '
        'ToolStripSeparator132
        '
        Me.ToolStripSeparator132.Name = "ToolStripSeparator132"
        Me.ToolStripSeparator132.Size = New System.Drawing.Size(177, 6)
        '
        'P_005_OneWay2
        '
        Me.P_005_OneWay2.Name = "P_005_OneWay2"
        Me.P_005_OneWay2.Size = New System.Drawing.Size(180, 22)
        Me.P_005_OneWay2.Text = "OneWay2"
        '
        'P_005_OneWay4
        '
        Me.P_005_OneWay4.Name = "P_005_OneWay4"
        Me.P_005_OneWay4.Size = New System.Drawing.Size(180, 22)
        Me.P_005_OneWay4.Text = "OneWay4"
        '
        'ToolStripSeparator133
        '
        Me.ToolStripSeparator133.Name = "ToolStripSeparator133"
        Me.ToolStripSeparator133.Size = New System.Drawing.Size(177, 6)
        '
        'P_001_ANOVA2
        '
        Me.P_001_ANOVA2.Name = "P_001_ANOVA2"
        Me.P_001_ANOVA2.Size = New System.Drawing.Size(180, 22)
        Me.P_001_ANOVA2.Text = "ANOVA2"
        '
        'ToolStripSeparator44
        '
        Me.ToolStripSeparator44.Name = "ToolStripSeparator44"
        Me.ToolStripSeparator44.Size = New System.Drawing.Size(177, 6)
        '
        'P_150_KapMeier_5
        '
        Me.P_150_KapMeier_5.Name = "P_150_KapMeier_5"
        Me.P_150_KapMeier_5.Size = New System.Drawing.Size(180, 22)
        Me.P_150_KapMeier_5.Text = "KapMeier"
        '
        'Menu_Analysis_Nonparametrics_KTau
        '
        Me.Menu_Analysis_Nonparametrics_KTau.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_374_Corr1h, Me.P_164_CrossTabs1c})
        Me.Menu_Analysis_Nonparametrics_KTau.Name = "Menu_Analysis_Nonparametrics_KTau"
        Me.Menu_Analysis_Nonparametrics_KTau.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_KTau.Text = "KTau"
        '
        'P_374_Corr1h
        '
        Me.P_374_Corr1h.Name = "P_374_Corr1h"
        Me.P_374_Corr1h.Size = New System.Drawing.Size(180, 22)
        Me.P_374_Corr1h.Text = "Corr1h"
        '
        'P_164_CrossTabs1c
        '
        Me.P_164_CrossTabs1c.Name = "P_164_CrossTabs1c"
        Me.P_164_CrossTabs1c.Size = New System.Drawing.Size(180, 22)
        Me.P_164_CrossTabs1c.Text = "CrossTabs1c"
        '
        'Menu_Analysis_Nonparametrics_KS
        '
        Me.Menu_Analysis_Nonparametrics_KS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_012_TTest2_3, Me.ToolStripMenuItem85, Me.P_024_DescStat_1b, Me.P_331_NormalityTests_2, Me.P_186_TolInt_1b, Me.P_005_ANOVA1W_2, Me.ToolStripSeparator117, Me.P_150_KapMeier_5b, Me.ToolStripMenuItem75})
        Me.Menu_Analysis_Nonparametrics_KS.Name = "Menu_Analysis_Nonparametrics_KS"
        Me.Menu_Analysis_Nonparametrics_KS.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_KS.Text = "KS"
        '
        'P_012_TTest2_3
        '
        Me.P_012_TTest2_3.Name = "P_012_TTest2_3"
        Me.P_012_TTest2_3.Size = New System.Drawing.Size(180, 22)
        Me.P_012_TTest2_3.Text = "TTest2"
        '
        'ToolStripMenuItem85
        '
        Me.ToolStripMenuItem85.Name = "ToolStripMenuItem85"
        Me.ToolStripMenuItem85.Size = New System.Drawing.Size(177, 6)
        '
        'P_024_DescStat_1b
        '
        Me.P_024_DescStat_1b.Name = "P_024_DescStat_1b"
        Me.P_024_DescStat_1b.Size = New System.Drawing.Size(180, 22)
        Me.P_024_DescStat_1b.Text = "DescStat"
        '
        'P_331_NormalityTests_2
        '
        Me.P_331_NormalityTests_2.Name = "P_331_NormalityTests_2"
        Me.P_331_NormalityTests_2.Size = New System.Drawing.Size(180, 22)
        Me.P_331_NormalityTests_2.Text = "NormalityTests"
        '
        'P_186_TolInt_1b
        '
        Me.P_186_TolInt_1b.Name = "P_186_TolInt_1b"
        Me.P_186_TolInt_1b.Size = New System.Drawing.Size(180, 22)
        Me.P_186_TolInt_1b.Text = "TolInt"
        '
        'P_005_ANOVA1W_2
        '
        Me.P_005_ANOVA1W_2.Name = "P_005_ANOVA1W_2"
        Me.P_005_ANOVA1W_2.Size = New System.Drawing.Size(180, 22)
        Me.P_005_ANOVA1W_2.Text = "ANOVA1W"
        '
        'ToolStripSeparator117
        '
        Me.ToolStripSeparator117.Name = "ToolStripSeparator117"
        Me.ToolStripSeparator117.Size = New System.Drawing.Size(177, 6)
        '
        'P_150_KapMeier_5b
        '
        Me.P_150_KapMeier_5b.Name = "P_150_KapMeier_5b"
        Me.P_150_KapMeier_5b.Size = New System.Drawing.Size(180, 22)
        Me.P_150_KapMeier_5b.Text = "KapMeier"
        '
        'ToolStripMenuItem75
        '
        Me.ToolStripMenuItem75.Name = "ToolStripMenuItem75"
        Me.ToolStripMenuItem75.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Nonparametrics_MWU
        '
        Me.Menu_Analysis_Nonparametrics_MWU.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_012_TTest2_2, Me.P_316_TTest2NI2, Me.P_317_TTestEQ2})
        Me.Menu_Analysis_Nonparametrics_MWU.Name = "Menu_Analysis_Nonparametrics_MWU"
        Me.Menu_Analysis_Nonparametrics_MWU.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_MWU.Text = "MWU"
        '
        'P_012_TTest2_2
        '
        Me.P_012_TTest2_2.Name = "P_012_TTest2_2"
        Me.P_012_TTest2_2.Size = New System.Drawing.Size(180, 22)
        Me.P_012_TTest2_2.Text = "TTest2"
        '
        'P_316_TTest2NI2
        '
        Me.P_316_TTest2NI2.Name = "P_316_TTest2NI2"
        Me.P_316_TTest2NI2.Size = New System.Drawing.Size(180, 22)
        Me.P_316_TTest2NI2.Text = "TTest2NI2"
        '
        'P_317_TTestEQ2
        '
        Me.P_317_TTestEQ2.Name = "P_317_TTestEQ2"
        Me.P_317_TTestEQ2.Size = New System.Drawing.Size(180, 22)
        Me.P_317_TTestEQ2.Text = "TTestEQ2"
        '
        'Menu_Analysis_Nonparametrics_McNemar
        '
        Me.Menu_Analysis_Nonparametrics_McNemar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_339_McNemar_2, Me.P_350_CPropEQ_2, Me.P_164_CrossTabs1d, Me.P_305_CochransQ_3, Me.ToolStripSeparator37, Me.P_262_NonDetects_2, Me.ToolStripMenuItem11})
        Me.Menu_Analysis_Nonparametrics_McNemar.Name = "Menu_Analysis_Nonparametrics_McNemar"
        Me.Menu_Analysis_Nonparametrics_McNemar.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_McNemar.Text = "McNemar"
        '
        'P_339_McNemar_2
        '
        Me.P_339_McNemar_2.Name = "P_339_McNemar_2"
        Me.P_339_McNemar_2.Size = New System.Drawing.Size(180, 22)
        Me.P_339_McNemar_2.Text = "McNemar"
        '
        'P_350_CPropEQ_2
        '
        Me.P_350_CPropEQ_2.Name = "P_350_CPropEQ_2"
        Me.P_350_CPropEQ_2.Size = New System.Drawing.Size(180, 22)
        Me.P_350_CPropEQ_2.Text = "CPropEQ"
        '
        'P_164_CrossTabs1d
        '
        Me.P_164_CrossTabs1d.Name = "P_164_CrossTabs1d"
        Me.P_164_CrossTabs1d.Size = New System.Drawing.Size(180, 22)
        Me.P_164_CrossTabs1d.Text = "CrossTabs1d"
        '
        'P_305_CochransQ_3
        '
        Me.P_305_CochransQ_3.Name = "P_305_CochransQ_3"
        Me.P_305_CochransQ_3.Size = New System.Drawing.Size(180, 22)
        Me.P_305_CochransQ_3.Text = "CochransQ"
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        Me.ToolStripSeparator37.Size = New System.Drawing.Size(177, 6)
        '
        'P_262_NonDetects_2
        '
        Me.P_262_NonDetects_2.Name = "P_262_NonDetects_2"
        Me.P_262_NonDetects_2.Size = New System.Drawing.Size(180, 22)
        Me.P_262_NonDetects_2.Text = "NonDetects"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Nonparametrics_Rand
        '
        Me.Menu_Analysis_Nonparametrics_Rand.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_051_1STTest123, Me.P_021_PrdTTest123, Me.P_012_2STtest123, Me.ToolStripSeparator126, Me.P_153_LinReg123, Me.ToolStripSeparator123, Me.P_177_CFGen12, Me.P_306_MicMen122, Me.ToolStripSeparator124, Me.P_155_Hotel1s123, Me.P_154_Hotel2123, Me.ToolStripSeparator125, Me.P_150_KapMir123})
        Me.Menu_Analysis_Nonparametrics_Rand.Name = "Menu_Analysis_Nonparametrics_Rand"
        Me.Menu_Analysis_Nonparametrics_Rand.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_Rand.Text = "Rand"
        '
        'P_051_1STTest123
        '
        Me.P_051_1STTest123.Name = "P_051_1STTest123"
        Me.P_051_1STTest123.Size = New System.Drawing.Size(180, 22)
        Me.P_051_1STTest123.Text = "1STTest123"
        '
        'P_021_PrdTTest123
        '
        Me.P_021_PrdTTest123.Name = "P_021_PrdTTest123"
        Me.P_021_PrdTTest123.Size = New System.Drawing.Size(180, 22)
        Me.P_021_PrdTTest123.Text = "PrdTTest123"
        '
        'P_012_2STtest123
        '
        Me.P_012_2STtest123.Name = "P_012_2STtest123"
        Me.P_012_2STtest123.Size = New System.Drawing.Size(180, 22)
        Me.P_012_2STtest123.Text = "2STtest123"
        '
        'ToolStripSeparator126
        '
        Me.ToolStripSeparator126.Name = "ToolStripSeparator126"
        Me.ToolStripSeparator126.Size = New System.Drawing.Size(177, 6)
        '
        'P_153_LinReg123
        '
        Me.P_153_LinReg123.Name = "P_153_LinReg123"
        Me.P_153_LinReg123.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg123.Text = "LinReg123"
        '
        'ToolStripSeparator123
        '
        Me.ToolStripSeparator123.Name = "ToolStripSeparator123"
        Me.ToolStripSeparator123.Size = New System.Drawing.Size(177, 6)
        '
        'P_177_CFGen12
        '
        Me.P_177_CFGen12.Name = "P_177_CFGen12"
        Me.P_177_CFGen12.Size = New System.Drawing.Size(180, 22)
        Me.P_177_CFGen12.Text = "CFGen12"
        '
        'P_306_MicMen122
        '
        Me.P_306_MicMen122.Name = "P_306_MicMen122"
        Me.P_306_MicMen122.Size = New System.Drawing.Size(180, 22)
        Me.P_306_MicMen122.Text = "MicMen122"
        '
        'ToolStripSeparator124
        '
        Me.ToolStripSeparator124.Name = "ToolStripSeparator124"
        Me.ToolStripSeparator124.Size = New System.Drawing.Size(177, 6)
        '
        'P_155_Hotel1s123
        '
        Me.P_155_Hotel1s123.Name = "P_155_Hotel1s123"
        Me.P_155_Hotel1s123.Size = New System.Drawing.Size(180, 22)
        Me.P_155_Hotel1s123.Text = "Hotel1s123"
        '
        'P_154_Hotel2123
        '
        Me.P_154_Hotel2123.Name = "P_154_Hotel2123"
        Me.P_154_Hotel2123.Size = New System.Drawing.Size(180, 22)
        Me.P_154_Hotel2123.Text = "Hotel2123"
        '
        'ToolStripSeparator125
        '
        Me.ToolStripSeparator125.Name = "ToolStripSeparator125"
        Me.ToolStripSeparator125.Size = New System.Drawing.Size(177, 6)
        '
        'P_150_KapMir123
        '
        Me.P_150_KapMir123.Name = "P_150_KapMir123"
        Me.P_150_KapMir123.Size = New System.Drawing.Size(180, 22)
        Me.P_150_KapMir123.Text = "KapMir123"
        '
        'Menu_Analysis_Nonparametrics_ROC
        '
        Me.Menu_Analysis_Nonparametrics_ROC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_377_ROC_One1d, Me.P_379_TwoROCpaired_2, Me.P_378_TwoROCIndGrp_2, Me.P_334_RunsAnalysis_5, Me.ToolStripMenuItem78})
        Me.Menu_Analysis_Nonparametrics_ROC.Name = "Menu_Analysis_Nonparametrics_ROC"
        Me.Menu_Analysis_Nonparametrics_ROC.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_ROC.Text = "ROC"
        '
        'P_377_ROC_One1d
        '
        Me.P_377_ROC_One1d.Name = "P_377_ROC_One1d"
        Me.P_377_ROC_One1d.Size = New System.Drawing.Size(180, 22)
        Me.P_377_ROC_One1d.Text = "ROC One1d"
        '
        'P_379_TwoROCpaired_2
        '
        Me.P_379_TwoROCpaired_2.Name = "P_379_TwoROCpaired_2"
        Me.P_379_TwoROCpaired_2.Size = New System.Drawing.Size(180, 22)
        Me.P_379_TwoROCpaired_2.Text = "TwoROCpaired"
        '
        'P_378_TwoROCIndGrp_2
        '
        Me.P_378_TwoROCIndGrp_2.Name = "P_378_TwoROCIndGrp_2"
        Me.P_378_TwoROCIndGrp_2.Size = New System.Drawing.Size(180, 22)
        Me.P_378_TwoROCIndGrp_2.Text = "TwoROCIndGrp"
        '
        'P_334_RunsAnalysis_5
        '
        Me.P_334_RunsAnalysis_5.Name = "P_334_RunsAnalysis_5"
        Me.P_334_RunsAnalysis_5.Size = New System.Drawing.Size(180, 22)
        Me.P_334_RunsAnalysis_5.Text = "RunsAnalysis"
        '
        'ToolStripMenuItem78
        '
        Me.ToolStripMenuItem78.Name = "ToolStripMenuItem78"
        Me.ToolStripMenuItem78.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Nonparametrics_Sign
        '
        Me.Menu_Analysis_Nonparametrics_Sign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_051_TTest23, Me.P_021_PairTest23})
        Me.Menu_Analysis_Nonparametrics_Sign.Name = "Menu_Analysis_Nonparametrics_Sign"
        Me.Menu_Analysis_Nonparametrics_Sign.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_Sign.Text = "Sign"
        '
        'P_051_TTest23
        '
        Me.P_051_TTest23.Name = "P_051_TTest23"
        Me.P_051_TTest23.Size = New System.Drawing.Size(180, 22)
        Me.P_051_TTest23.Text = "TTest23"
        '
        'P_021_PairTest23
        '
        Me.P_021_PairTest23.Name = "P_021_PairTest23"
        Me.P_021_PairTest23.Size = New System.Drawing.Size(180, 22)
        Me.P_021_PairTest23.Text = "PairTest23"
        '
        'Menu_Analysis_Nonparametrics_Spearman
        '
        Me.Menu_Analysis_Nonparametrics_Spearman.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_374_Corr1g, Me.P_056_CorrMat_2, Me.P_153_LinReg_3, Me.ToolStripSeparator127})
        Me.Menu_Analysis_Nonparametrics_Spearman.Name = "Menu_Analysis_Nonparametrics_Spearman"
        Me.Menu_Analysis_Nonparametrics_Spearman.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_Spearman.Text = "Spearman"
        '
        'P_374_Corr1g
        '
        Me.P_374_Corr1g.Name = "P_374_Corr1g"
        Me.P_374_Corr1g.Size = New System.Drawing.Size(180, 22)
        Me.P_374_Corr1g.Text = "Corr1g"
        '
        'P_056_CorrMat_2
        '
        Me.P_056_CorrMat_2.Name = "P_056_CorrMat_2"
        Me.P_056_CorrMat_2.Size = New System.Drawing.Size(180, 22)
        Me.P_056_CorrMat_2.Text = "CorrMat"
        '
        'P_153_LinReg_3
        '
        Me.P_153_LinReg_3.Name = "P_153_LinReg_3"
        Me.P_153_LinReg_3.Size = New System.Drawing.Size(180, 22)
        Me.P_153_LinReg_3.Text = "LinReg"
        '
        'ToolStripSeparator127
        '
        Me.ToolStripSeparator127.Name = "ToolStripSeparator127"
        Me.ToolStripSeparator127.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_Analysis_Nonparametrics_Wilcoxon
        '
        Me.Menu_Analysis_Nonparametrics_Wilcoxon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P_051_TTest1_2, Me.P_021_TTestPaired_2})
        Me.Menu_Analysis_Nonparametrics_Wilcoxon.Name = "Menu_Analysis_Nonparametrics_Wilcoxon"
        Me.Menu_Analysis_Nonparametrics_Wilcoxon.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Analysis_Nonparametrics_Wilcoxon.Text = "Wilcoxon"
        '
        'P_051_TTest1_2
        '
        Me.P_051_TTest1_2.Name = "P_051_TTest1_2"
        Me.P_051_TTest1_2.Size = New System.Drawing.Size(180, 22)
        Me.P_051_TTest1_2.Text = "TTest1"
        '
        'P_021_TTestPaired_2
        '
        Me.P_021_TTestPaired_2.Name = "P_021_TTestPaired_2"
        Me.P_021_TTestPaired_2.Size = New System.Drawing.Size(180, 22)
        Me.P_021_TTestPaired_2.Text = "TTestPaired"
        '
        'RecentList
        '
        Me.RecentList.Name = "RecentList"
        Me.RecentList.Size = New System.Drawing.Size(181, 186)
        '
        'FavoritesList
        '
        Me.FavoritesList.Name = "FavoritesList"
        Me.FavoritesList.Size = New System.Drawing.Size(181, 186)
        '
        'CurrentsList
        '
        Me.CurrentsList.Name = "CurrentsList"
        Me.CurrentsList.Size = New System.Drawing.Size(181, 186)
        '
        'MnuEditProjAddOns_ComputationDemo
        '
        Me.MnuEditProjAddOns_ComputationDemo.Name = "MnuEditProjAddOns_ComputationDemo"
        Me.MnuEditProjAddOns_ComputationDemo.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditProjAddOns_ComputationDemo.Text = "MnuEditProjAddOns ComputationDemo"
        '
        'Menu_File_InputData
        '
        Me.Menu_File_InputData.Name = "Menu_File_InputData"
        Me.Menu_File_InputData.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_InputData.Text = "InputData"
        '
        'Menu_File_ExportData
        '
        Me.Menu_File_ExportData.Name = "Menu_File_ExportData"
        Me.Menu_File_ExportData.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_ExportData.Text = "ExportData"
        '
        'Menu_File_CopyToClipboard
        '
        Me.Menu_File_CopyToClipboard.Name = "Menu_File_CopyToClipboard"
        Me.Menu_File_CopyToClipboard.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_CopyToClipboard.Text = "CopyToClipboard"
        '
        'MnuCalculateTextOut
        '
        Me.MnuCalculateTextOut.Visible = False
        Me.MnuCalculateTextOut.Name = "MnuCalculateTextOut"
        Me.MnuCalculateTextOut.Size = New System.Drawing.Size(180, 22)
        Me.MnuCalculateTextOut.Text = "MnuCalculateTextOut"
        '
        'Menu_Help_Manual
        '
        Me.Menu_Help_Manual.Name = "Menu_Help_Manual"
        Me.Menu_Help_Manual.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Manual.Text = "Manual"
        '
        'Menu_Help_Index
        '
        Me.Menu_Help_Index.Name = "Menu_Help_Index"
        Me.Menu_Help_Index.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Index.Text = "Index"
        '
        'Menu_Help_Search
        '
        Me.Menu_Help_Search.Name = "Menu_Help_Search"
        Me.Menu_Help_Search.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Search.Text = "Search"
        '
        'Menu_Window_SpreadsheetTools
        '
        Me.Menu_Window_SpreadsheetTools.Name = "Menu_Window_SpreadsheetTools"
        Me.Menu_Window_SpreadsheetTools.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_SpreadsheetTools.Text = "SpreadsheetTools"
        '
        'MnuWindow17
        '
        Me.MnuWindow17.Name = "MnuWindow17"
        Me.MnuWindow17.Size = New System.Drawing.Size(180, 22)
        Me.MnuWindow17.Text = "MnuWindow17"
        '
        'SplitContainerTabs
        '
        Me.SplitContainerTabs.Panel1.Controls.Add(Me.SplitContainerNC1)
        Me.SplitContainerTabs.Panel2.Controls.Add(Me.PanelCurved_HelpCenter)
        Me.SplitContainerTabs.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerTabs.Size = New System.Drawing.Size(1130, 780)
        Me.SplitContainerTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTabs.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.SplitContainerTabs.SplitterDistance = 654
        Me.SplitContainerTabs.Name = "SplitContainerTabs"
        Me.SplitContainerTabs.TabIndex = 3
        '
        'SidePanel
        '
        Me.SidePanel.Controls.Add(Me.Panel_Help)
        Me.SidePanel.Controls.Add(Me.SidePanelPinButton)
        Me.SidePanel.Controls.Add(Me.HelpCenterButton)
        Me.SidePanel.Controls.Add(Me.UtilitiesButton)
        Me.SidePanel.Controls.Add(Me.OutputGalleryButton)
        Me.SidePanel.Controls.Add(Me.OutputButton)
        Me.SidePanel.Controls.Add(Me.WindowButton)
        Me.SidePanel.Controls.Add(Me.SpreadsheetButton)
        Me.SidePanel.Controls.Add(Me.TracingButton)
        Me.SidePanel.Controls.Add(Me.ViewButton)
        Me.SidePanel.Controls.Add(Me.EditButton)
        Me.SidePanel.Controls.Add(Me.RegisterProcButton)
        Me.SidePanel.Controls.Add(Me.CurrentButton)
        Me.SidePanel.Controls.Add(Me.FavoritesButton)
        Me.SidePanel.Controls.Add(Me.RecentButton)
        Me.SidePanel.Controls.Add(Me.Btn_SaveTemplate)
        Me.SidePanel.Controls.Add(Me.Btn_OpenTemplate)
        Me.SidePanel.Controls.Add(Me.Btn_NewTemplate)
        Me.SidePanel.Controls.Add(Me.FileButton)
        Me.SidePanel.Controls.Add(Me.SpacerTop)
        Me.SidePanel.Controls.Add(Me.PanelMenuStrip)
        Me.SidePanel.Controls.Add(Me.Panel_SeparatorTop)
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SidePanel.Location = New System.Drawing.Point(0, 0)
        Me.SidePanel.Name = "SidePanel"
        Me.SidePanel.Size = New System.Drawing.Size(200, 40)
        Me.SidePanel.TabIndex = 0
        '
        'MenuBar
        '
        Me.MenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File, Me.Menu_Edit, Me.Menu_View, Me.MenuPanel, Me.Menu_Analysis, Me.Menu_Graphics, Me.Menu_Tools, Me.Menu_Tracing, Me.Menu_Window, Me.Menu_Help, Me.Menu_UpdateNotes})
        Me.MenuBar.Location = New System.Drawing.Point(0, 0)
        Me.MenuBar.Name = "MenuBar"
        Me.MenuBar.Size = New System.Drawing.Size(1130, 24)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 864)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1130, 22)
        '
        'SplitContainerNC1
        '
        Me.SplitContainerNC1.Panel1.Controls.Add(Me.CategoryTab)
        Me.SplitContainerNC1.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SplitContainerNC1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerNC1.Size = New System.Drawing.Size(654, 780)
        Me.SplitContainerNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerNC1.SplitterDistance = 304
        Me.SplitContainerNC1.Name = "SplitContainerNC1"
        Me.SplitContainerNC1.TabIndex = 0
        '
        'PanelCurved_HelpCenter
        '
        Me.PanelCurved_HelpCenter.Controls.Add(Me.HelpPanel)
        Me.PanelCurved_HelpCenter.Controls.Add(Me.Panel_NotesBack)
        Me.PanelCurved_HelpCenter.Controls.Add(Me.Panel_HelpCenterBack)
        Me.PanelCurved_HelpCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCurved_HelpCenter.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurved_HelpCenter.Name = "PanelCurved_HelpCenter"
        Me.PanelCurved_HelpCenter.Size = New System.Drawing.Size(200, 100)
        Me.PanelCurved_HelpCenter.TabIndex = 0
        '
        'CategoryTab
        '
        Me.CategoryTab.Panel1.Controls.Add(Me.TabButtonBackPanel)
        Me.CategoryTab.Panel1.Controls.Add(Me.Panel_TabControlBack)
        Me.CategoryTab.Panel2.Controls.Add(Me.CategoryTitlePanel)
        Me.CategoryTab.Location = New System.Drawing.Point(0, 0)
        Me.CategoryTab.Size = New System.Drawing.Size(304, 780)
        Me.CategoryTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CategoryTab.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.CategoryTab.Name = "CategoryTab"
        Me.CategoryTab.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LayoutHostPanel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel_ButtonList_Layout)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel32)
        Me.SplitContainer1.Panel2.Controls.Add(Me.spread)
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox_TextOutput)
        Me.SplitContainer1.Panel2.Controls.Add(Me.wholeoutput)
        Me.SplitContainer1.Panel2.Controls.Add(Me.layout)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chart)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ThreeDChart)
        Me.SplitContainer1.Panel2.Controls.Add(Me.c1ExcelBook1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.C1TabControl)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_RunButton)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Size = New System.Drawing.Size(346, 780)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        ' The fields pane (Panel1) takes most of the height; the grid and the run buttons are below.
        Me.SplitContainer1.SplitterDistance = 560
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.TabIndex = 0
        '
        'TabButtonBackPanel
        '
        Me.TabButtonBackPanel.Controls.Add(Me.TabButtonHostPanel)
        Me.TabButtonBackPanel.Controls.Add(Me.HeadingPanelTitle)
        Me.TabButtonBackPanel.Controls.Add(Me.TabTopSpacer)
        Me.TabButtonBackPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabButtonBackPanel.Location = New System.Drawing.Point(0, 0)
        Me.TabButtonBackPanel.Name = "TabButtonBackPanel"
        Me.TabButtonBackPanel.Size = New System.Drawing.Size(200, 100)
        Me.TabButtonBackPanel.TabIndex = 1
        '
        'Panel_TabControlBack
        '
        Me.Panel_TabControlBack.Controls.Add(Me.Panel_TabSectionBack)
        Me.Panel_TabControlBack.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_TabControlBack.Location = New System.Drawing.Point(0, 0)
        Me.Panel_TabControlBack.Name = "Panel_TabControlBack"
        Me.Panel_TabControlBack.Size = New System.Drawing.Size(200, 40)
        Me.Panel_TabControlBack.TabIndex = 0
        '
        'CategoryTitlePanel
        '
        Me.CategoryTitlePanel.Controls.Add(Me.Panel_ProcInfo)
        Me.CategoryTitlePanel.Controls.Add(Me.PanelTopLabel1)
        Me.CategoryTitlePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CategoryTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.CategoryTitlePanel.Name = "CategoryTitlePanel"
        Me.CategoryTitlePanel.Size = New System.Drawing.Size(200, 100)
        Me.CategoryTitlePanel.TabIndex = 0
        '
        'TabButtonHostPanel
        '
        Me.TabButtonHostPanel.Controls.Add(Me.TabSpacerSilverInside)
        Me.TabButtonHostPanel.Controls.Add(Me.TopTabButtonPanel1)
        Me.TabButtonHostPanel.Controls.Add(Me.Panel_ProcTabs)
        Me.TabButtonHostPanel.Controls.Add(Me.PanelCurved_TabsLightGrayBack)
        Me.TabButtonHostPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabButtonHostPanel.Location = New System.Drawing.Point(0, 0)
        Me.TabButtonHostPanel.Name = "TabButtonHostPanel"
        Me.TabButtonHostPanel.Size = New System.Drawing.Size(200, 100)
        Me.TabButtonHostPanel.TabIndex = 0
        '
        'HeadingPanelTitle
        '
        Me.HeadingPanelTitle.AutoSize = False
        Me.HeadingPanelTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingPanelTitle.Location = New System.Drawing.Point(0, 0)
        Me.HeadingPanelTitle.Name = "HeadingPanelTitle"
        Me.HeadingPanelTitle.Size = New System.Drawing.Size(200, 32)
        Me.HeadingPanelTitle.TabIndex = 2
        Me.HeadingPanelTitle.Text = "HeadingPanelTitle"
        '
        'TabTopSpacer
        '
        Me.TabTopSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabTopSpacer.Location = New System.Drawing.Point(0, 0)
        Me.TabTopSpacer.Name = "TabTopSpacer"
        Me.TabTopSpacer.Size = New System.Drawing.Size(200, 32)
        Me.TabTopSpacer.TabIndex = 1
        '
        'TabSpacerSilverInside
        '
        Me.TabSpacerSilverInside.Dock = System.Windows.Forms.DockStyle.Right
        Me.TabSpacerSilverInside.Location = New System.Drawing.Point(0, 0)
        Me.TabSpacerSilverInside.Name = "TabSpacerSilverInside"
        Me.TabSpacerSilverInside.Size = New System.Drawing.Size(75, 32)
        Me.TabSpacerSilverInside.TabIndex = 3
        '
        'TopTabButtonPanel1
        '
        Me.TopTabButtonPanel1.Controls.Add(Me.TopTabButton1)
        Me.TopTabButtonPanel1.Visible = False
        Me.TopTabButtonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TopTabButtonPanel1.Name = "TopTabButtonPanel1"
        Me.TopTabButtonPanel1.Size = New System.Drawing.Size(100, 23)
        Me.TopTabButtonPanel1.TabIndex = 1
        '
        'Panel_ProcTabs
        '
        Me.Panel_ProcTabs.Visible = False
        Me.Panel_ProcTabs.Location = New System.Drawing.Point(0, 0)
        Me.Panel_ProcTabs.Name = "Panel_ProcTabs"
        Me.Panel_ProcTabs.Size = New System.Drawing.Size(100, 23)
        Me.Panel_ProcTabs.TabIndex = 0
        '
        'PanelCurved_TabsLightGrayBack
        '
        Me.PanelCurved_TabsLightGrayBack.Visible = False
        Me.PanelCurved_TabsLightGrayBack.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurved_TabsLightGrayBack.Name = "PanelCurved_TabsLightGrayBack"
        Me.PanelCurved_TabsLightGrayBack.Size = New System.Drawing.Size(100, 23)
        Me.PanelCurved_TabsLightGrayBack.TabIndex = 2
        '
        'TopTabButton1
        '
        Me.TopTabButton1.UseVisualStyleBackColor = True
        Me.TopTabButton1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopTabButton1.Location = New System.Drawing.Point(0, 0)
        Me.TopTabButton1.Name = "TopTabButton1"
        Me.TopTabButton1.Size = New System.Drawing.Size(75, 32)
        Me.TopTabButton1.TabIndex = 0
        Me.TopTabButton1.Text = "TopTab1"
        '
        'Panel_TabSectionBack
        '
        Me.Panel_TabSectionBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_TabSectionBack.Location = New System.Drawing.Point(0, 0)
        Me.Panel_TabSectionBack.Name = "Panel_TabSectionBack"
        Me.Panel_TabSectionBack.Size = New System.Drawing.Size(200, 100)
        Me.Panel_TabSectionBack.TabIndex = 0
        '
        'Panel_ProcInfo
        '
        Me.Panel_ProcInfo.Controls.Add(Me.PanelCurved45)
        Me.Panel_ProcInfo.Controls.Add(Me.Panel_LeftBottom)
        Me.Panel_ProcInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_ProcInfo.Location = New System.Drawing.Point(0, 0)
        Me.Panel_ProcInfo.Name = "Panel_ProcInfo"
        Me.Panel_ProcInfo.Size = New System.Drawing.Size(200, 100)
        Me.Panel_ProcInfo.TabIndex = 1
        '
        'PanelTopLabel1
        '
        Me.PanelTopLabel1.AutoSize = False
        Me.PanelTopLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopLabel1.Location = New System.Drawing.Point(0, 0)
        Me.PanelTopLabel1.Name = "PanelTopLabel1"
        Me.PanelTopLabel1.Size = New System.Drawing.Size(200, 32)
        Me.PanelTopLabel1.TabIndex = 0
        Me.PanelTopLabel1.Text = "PanelTopLabel1"
        '
        'PanelCurved45
        '
        Me.PanelCurved45.Controls.Add(Me.Label_ProcName)
        Me.PanelCurved45.Controls.Add(Me.Label_ProcNum)
        Me.PanelCurved45.Controls.Add(Me.Label_OptNum)
        Me.PanelCurved45.Controls.Add(Me.Panel_Analysis_NumBox)
        Me.PanelCurved45.Controls.Add(Me.PanelNC3)
        Me.PanelCurved45.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCurved45.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurved45.Name = "PanelCurved45"
        Me.PanelCurved45.Size = New System.Drawing.Size(200, 100)
        Me.PanelCurved45.TabIndex = 1
        '
        'Panel_LeftBottom
        '
        Me.Panel_LeftBottom.Controls.Add(Me.PanelNC14)
        Me.Panel_LeftBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_LeftBottom.Location = New System.Drawing.Point(0, 0)
        Me.Panel_LeftBottom.Name = "Panel_LeftBottom"
        Me.Panel_LeftBottom.Size = New System.Drawing.Size(200, 40)
        Me.Panel_LeftBottom.TabIndex = 0
        '
        'Label_ProcName
        '
        Me.Label_ProcName.AutoSize = False
        Me.Label_ProcName.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_ProcName.Location = New System.Drawing.Point(0, 0)
        Me.Label_ProcName.Name = "Label_ProcName"
        Me.Label_ProcName.Size = New System.Drawing.Size(200, 32)
        Me.Label_ProcName.TabIndex = 3
        Me.Label_ProcName.Text = "ProcName"
        '
        'Label_ProcNum
        '
        Me.Label_ProcNum.AutoSize = False
        Me.Label_ProcNum.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_ProcNum.Location = New System.Drawing.Point(0, 0)
        Me.Label_ProcNum.Name = "Label_ProcNum"
        Me.Label_ProcNum.Size = New System.Drawing.Size(200, 32)
        Me.Label_ProcNum.TabIndex = 1
        Me.Label_ProcNum.Text = "ProcNum"
        '
        'Label_OptNum
        '
        Me.Label_OptNum.AutoSize = False
        Me.Label_OptNum.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_OptNum.Location = New System.Drawing.Point(0, 0)
        Me.Label_OptNum.Name = "Label_OptNum"
        Me.Label_OptNum.Size = New System.Drawing.Size(200, 32)
        Me.Label_OptNum.TabIndex = 0
        Me.Label_OptNum.Text = "OptNum"
        '
        'Panel_Analysis_NumBox
        '
        Me.Panel_Analysis_NumBox.AutoSize = False
        Me.Panel_Analysis_NumBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Analysis_NumBox.Visible = False
        Me.Panel_Analysis_NumBox.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Analysis_NumBox.Name = "Panel_Analysis_NumBox"
        Me.Panel_Analysis_NumBox.Size = New System.Drawing.Size(200, 32)
        Me.Panel_Analysis_NumBox.TabIndex = 4
        Me.Panel_Analysis_NumBox.Text = "Panel Analysis NumBox"
        '
        'PanelNC3
        '
        Me.PanelNC3.Controls.Add(Me.HelpBox)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC3.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC3.Name = "PanelNC3"
        Me.PanelNC3.Size = New System.Drawing.Size(200, 100)
        Me.PanelNC3.TabIndex = 2
        '
        'HelpBox
        '
        Me.HelpBox.Controls.Add(Me.HelpPopup_Textbox1)
        Me.HelpBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpBox.Visible = False
        Me.HelpBox.Location = New System.Drawing.Point(0, 0)
        Me.HelpBox.Name = "HelpBox"
        Me.HelpBox.Size = New System.Drawing.Size(200, 100)
        Me.HelpBox.TabIndex = 0
        '
        'HelpPopup_Textbox1
        '
        Me.HelpPopup_Textbox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpPopup_Textbox1.Location = New System.Drawing.Point(0, 0)
        Me.HelpPopup_Textbox1.Name = "HelpPopup_Textbox1"
        Me.HelpPopup_Textbox1.Size = New System.Drawing.Size(200, 100)
        Me.HelpPopup_Textbox1.TabIndex = 0
        '
        'PanelNC14
        '
        Me.PanelNC14.Controls.Add(Me.PanelCurvedNC5)
        Me.PanelNC14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC14.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC14.Name = "PanelNC14"
        Me.PanelNC14.Size = New System.Drawing.Size(200, 100)
        Me.PanelNC14.TabIndex = 0
        '
        'PanelCurvedNC5
        '
        Me.PanelCurvedNC5.Controls.Add(Me.Panel_WingLineCover)
        Me.PanelCurvedNC5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCurvedNC5.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurvedNC5.Name = "PanelCurvedNC5"
        Me.PanelCurvedNC5.Size = New System.Drawing.Size(200, 100)
        Me.PanelCurvedNC5.TabIndex = 0
        '
        'Panel_WingLineCover
        '
        Me.Panel_WingLineCover.Controls.Add(Me.PanelCurvedNC7)
        Me.Panel_WingLineCover.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_WingLineCover.Location = New System.Drawing.Point(0, 0)
        Me.Panel_WingLineCover.Name = "Panel_WingLineCover"
        Me.Panel_WingLineCover.Size = New System.Drawing.Size(200, 100)
        Me.Panel_WingLineCover.TabIndex = 0
        '
        'PanelCurvedNC7
        '
        Me.PanelCurvedNC7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCurvedNC7.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurvedNC7.Name = "PanelCurvedNC7"
        Me.PanelCurvedNC7.Size = New System.Drawing.Size(200, 100)
        Me.PanelCurvedNC7.TabIndex = 0
        '
        'LayoutHostPanel
        '
        Me.LayoutHostPanel.Controls.Add(Me.PanelGrayBack)
        Me.LayoutHostPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutHostPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutHostPanel.Name = "LayoutHostPanel"
        Me.LayoutHostPanel.Size = New System.Drawing.Size(200, 100)
        Me.LayoutHostPanel.TabIndex = 0
        '
        'Panel_ButtonList_Layout
        '
        Me.Panel_ButtonList_Layout.Controls.Add(Me.TabButton_Tab)
        Me.Panel_ButtonList_Layout.Controls.Add(Me.TabButton_Help)
        Me.Panel_ButtonList_Layout.Controls.Add(Me.ButtonBar)
        Me.Panel_ButtonList_Layout.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_ButtonList_Layout.Location = New System.Drawing.Point(0, 0)
        Me.Panel_ButtonList_Layout.Name = "Panel_ButtonList_Layout"
        Me.Panel_ButtonList_Layout.Size = New System.Drawing.Size(200, 32)
        Me.Panel_ButtonList_Layout.TabIndex = 1
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.Panel37)
        Me.Panel32.Controls.Add(Me.PanelPin)
        Me.Panel32.Controls.Add(Me.PanelOptionsPinButton)
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel32.Location = New System.Drawing.Point(0, 0)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(200, 32)
        Me.Panel32.TabIndex = 2
        '
        'Panel37
        '
        Me.Panel37.Controls.Add(Me.PanelCurvedNC1)
        Me.Panel37.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel37.Location = New System.Drawing.Point(0, 0)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(200, 100)
        Me.Panel37.TabIndex = 0
        '
        'PanelPin
        '
        Me.PanelPin.UseVisualStyleBackColor = True
        Me.PanelPin.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelPin.Location = New System.Drawing.Point(0, 0)
        Me.PanelPin.Name = "PanelPin"
        Me.PanelPin.Size = New System.Drawing.Size(75, 32)
        Me.PanelPin.TabIndex = 1
        Me.PanelPin.Text = "PanelPin"
        '
        'PanelOptionsPinButton
        '
        Me.PanelOptionsPinButton.UseVisualStyleBackColor = True
        Me.PanelOptionsPinButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelOptionsPinButton.Location = New System.Drawing.Point(0, 0)
        Me.PanelOptionsPinButton.Name = "PanelOptionsPinButton"
        Me.PanelOptionsPinButton.Size = New System.Drawing.Size(75, 32)
        Me.PanelOptionsPinButton.TabIndex = 2
        Me.PanelOptionsPinButton.Text = "PanelOptionsPin"
        '
        'PanelCurvedNC1
        '
        Me.PanelCurvedNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCurvedNC1.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurvedNC1.Name = "PanelCurvedNC1"
        Me.PanelCurvedNC1.Size = New System.Drawing.Size(200, 100)
        Me.PanelCurvedNC1.TabIndex = 0
        '
        'TabButton_Tab
        '
        Me.TabButton_Tab.UseVisualStyleBackColor = True
        Me.TabButton_Tab.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabButton_Tab.Location = New System.Drawing.Point(0, 0)
        Me.TabButton_Tab.Name = "TabButton_Tab"
        Me.TabButton_Tab.Size = New System.Drawing.Size(75, 32)
        Me.TabButton_Tab.TabIndex = 1
        Me.TabButton_Tab.Text = "Tab Tab"
        '
        'TabButton_Help
        '
        Me.TabButton_Help.UseVisualStyleBackColor = True
        Me.TabButton_Help.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabButton_Help.Location = New System.Drawing.Point(0, 0)
        Me.TabButton_Help.Name = "TabButton_Help"
        Me.TabButton_Help.Size = New System.Drawing.Size(75, 32)
        Me.TabButton_Help.TabIndex = 0
        Me.TabButton_Help.Text = "Tab Help"
        '
        'ButtonBar
        '
        Me.ButtonBar.Controls.Add(Me.btnOutput)
        Me.ButtonBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonBar.Location = New System.Drawing.Point(0, 0)
        Me.ButtonBar.Name = "ButtonBar"
        Me.ButtonBar.Size = New System.Drawing.Size(200, 100)
        Me.ButtonBar.TabIndex = 2
        '
        'btnOutput
        '
        Me.btnOutput.UseVisualStyleBackColor = True
        Me.btnOutput.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOutput.Location = New System.Drawing.Point(0, 0)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(75, 32)
        Me.btnOutput.TabIndex = 0
        Me.btnOutput.Text = "btnOutput"
        '
        'PanelGrayBack
        '
        Me.PanelGrayBack.Controls.Add(Me.Label_Initialize)
        Me.PanelGrayBack.Controls.Add(Me.LabelBase)
        Me.PanelGrayBack.Controls.Add(Me.TextBoxBase)
        Me.PanelGrayBack.Controls.Add(Me.ComboBoxBase)
        Me.PanelGrayBack.Controls.Add(Me.ButtonBase)
        Me.PanelGrayBack.Controls.Add(Me.ListBoxBase)
        Me.PanelGrayBack.Controls.Add(Me.CheckBoxBase)
        Me.PanelGrayBack.Controls.Add(Me.CheckedListBoxBase)
        Me.PanelGrayBack.Controls.Add(Me.PictureBoxBase)
        Me.PanelGrayBack.Controls.Add(Me.RadioButtonBase)
        Me.PanelGrayBack.Controls.Add(Me.Panel_SolveForBase)
        Me.PanelGrayBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelGrayBack.Visible = False
        Me.PanelGrayBack.Location = New System.Drawing.Point(0, 0)
        Me.PanelGrayBack.Name = "PanelGrayBack"
        Me.PanelGrayBack.Size = New System.Drawing.Size(200, 100)
        Me.PanelGrayBack.TabIndex = 0
        '
        'Label_Initialize
        '
        Me.Label_Initialize.AutoSize = False
        Me.Label_Initialize.Location = New System.Drawing.Point(0, 0)
        Me.Label_Initialize.Name = "Label_Initialize"
        Me.Label_Initialize.Size = New System.Drawing.Size(100, 23)
        Me.Label_Initialize.TabIndex = 10
        Me.Label_Initialize.Text = "Initialize"
        '
        'LabelBase
        '
        Me.LabelBase.AutoSize = False
        Me.LabelBase.Location = New System.Drawing.Point(0, 0)
        Me.LabelBase.Name = "LabelBase"
        Me.LabelBase.Size = New System.Drawing.Size(100, 23)
        Me.LabelBase.TabIndex = 0
        Me.LabelBase.Text = "LabelBase"
        '
        'TextBoxBase
        '
        Me.TextBoxBase.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxBase.Name = "TextBoxBase"
        Me.TextBoxBase.Size = New System.Drawing.Size(100, 23)
        Me.TextBoxBase.TabIndex = 1
        '
        'ComboBoxBase
        '
        Me.ComboBoxBase.Location = New System.Drawing.Point(0, 0)
        Me.ComboBoxBase.Name = "ComboBoxBase"
        Me.ComboBoxBase.Size = New System.Drawing.Size(100, 23)
        Me.ComboBoxBase.TabIndex = 2
        '
        'ButtonBase
        '
        Me.ButtonBase.UseVisualStyleBackColor = True
        Me.ButtonBase.Location = New System.Drawing.Point(0, 0)
        Me.ButtonBase.Name = "ButtonBase"
        Me.ButtonBase.Size = New System.Drawing.Size(75, 32)
        Me.ButtonBase.TabIndex = 3
        Me.ButtonBase.Text = "Base"
        '
        'ListBoxBase
        '
        Me.ListBoxBase.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxBase.Name = "ListBoxBase"
        Me.ListBoxBase.Size = New System.Drawing.Size(100, 23)
        Me.ListBoxBase.TabIndex = 4
        '
        'CheckBoxBase
        '
        Me.CheckBoxBase.UseVisualStyleBackColor = True
        Me.CheckBoxBase.Location = New System.Drawing.Point(0, 0)
        Me.CheckBoxBase.Name = "CheckBoxBase"
        Me.CheckBoxBase.Size = New System.Drawing.Size(100, 23)
        Me.CheckBoxBase.TabIndex = 5
        Me.CheckBoxBase.Text = "CheckBoxBase"
        '
        'CheckedListBoxBase
        '
        Me.CheckedListBoxBase.Location = New System.Drawing.Point(0, 0)
        Me.CheckedListBoxBase.Name = "CheckedListBoxBase"
        Me.CheckedListBoxBase.Size = New System.Drawing.Size(100, 23)
        Me.CheckedListBoxBase.TabIndex = 9
        '
        'PictureBoxBase
        '
        Me.PictureBoxBase.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxBase.Name = "PictureBoxBase"
        Me.PictureBoxBase.Size = New System.Drawing.Size(100, 23)
        Me.PictureBoxBase.TabIndex = 6
        '
        'RadioButtonBase
        '
        Me.RadioButtonBase.UseVisualStyleBackColor = True
        Me.RadioButtonBase.Location = New System.Drawing.Point(0, 0)
        Me.RadioButtonBase.Name = "RadioButtonBase"
        Me.RadioButtonBase.Size = New System.Drawing.Size(100, 23)
        Me.RadioButtonBase.TabIndex = 8
        Me.RadioButtonBase.Text = "RadioBase"
        '
        'Panel_SolveForBase
        '
        Me.Panel_SolveForBase.Location = New System.Drawing.Point(0, 0)
        Me.Panel_SolveForBase.Name = "Panel_SolveForBase"
        Me.Panel_SolveForBase.Size = New System.Drawing.Size(100, 23)
        Me.Panel_SolveForBase.TabIndex = 7
        '
        'spread
        '
        Me.spread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spread.Location = New System.Drawing.Point(0, 0)
        Me.spread.Name = "spread"
        Me.spread.Size = New System.Drawing.Size(200, 100)
        Me.spread.TabIndex = 1
        '
        'RichTextBox_TextOutput
        '
        Me.RichTextBox_TextOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_TextOutput.Visible = False
        Me.RichTextBox_TextOutput.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_TextOutput.Name = "RichTextBox_TextOutput"
        Me.RichTextBox_TextOutput.Size = New System.Drawing.Size(200, 100)
        Me.RichTextBox_TextOutput.TabIndex = 2
        Me.RichTextBox_TextOutput.Text = ""
        '
        'wholeoutput
        '
        Me.wholeoutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wholeoutput.Visible = False
        Me.wholeoutput.Location = New System.Drawing.Point(0, 0)
        Me.wholeoutput.Name = "wholeoutput"
        Me.wholeoutput.Size = New System.Drawing.Size(200, 100)
        Me.wholeoutput.TabIndex = 6
        Me.wholeoutput.Text = ""
        '
        'layout
        '
        Me.layout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layout.Visible = False
        Me.layout.Location = New System.Drawing.Point(0, 0)
        Me.layout.Name = "layout"
        Me.layout.Size = New System.Drawing.Size(200, 100)
        Me.layout.TabIndex = 7
        '
        'chart
        '
        Me.chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chart.Visible = False
        Me.chart.Location = New System.Drawing.Point(0, 0)
        Me.chart.Name = "chart"
        Me.chart.Size = New System.Drawing.Size(200, 100)
        Me.chart.TabIndex = 4
        '
        'ThreeDChart
        '
        Me.ThreeDChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ThreeDChart.Visible = False
        Me.ThreeDChart.Location = New System.Drawing.Point(0, 0)
        Me.ThreeDChart.Name = "ThreeDChart"
        Me.ThreeDChart.Size = New System.Drawing.Size(200, 100)
        Me.ThreeDChart.TabIndex = 5
        '
        'c1ExcelBook1
        '
        Me.c1ExcelBook1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1ExcelBook1.Visible = False
        Me.c1ExcelBook1.Location = New System.Drawing.Point(0, 0)
        Me.c1ExcelBook1.Name = "c1ExcelBook1"
        Me.c1ExcelBook1.Size = New System.Drawing.Size(200, 100)
        Me.c1ExcelBook1.TabIndex = 8
        '
        'C1TabControl
        '
        Me.C1TabControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1TabControl.Visible = False
        Me.C1TabControl.Location = New System.Drawing.Point(0, 0)
        Me.C1TabControl.Name = "C1TabControl"
        Me.C1TabControl.Size = New System.Drawing.Size(200, 32)
        Me.C1TabControl.TabIndex = 3
        '
        'Panel_RunButton
        '
        Me.Panel_RunButton.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel_RunButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_RunButton.Location = New System.Drawing.Point(0, 0)
        Me.Panel_RunButton.Name = "Panel_RunButton"
        Me.Panel_RunButton.Size = New System.Drawing.Size(200, 40)
        Me.Panel_RunButton.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Controls.Add(Me.Button_RunNow)
        Me.TableLayoutPanel1.Controls.Add(Me.Button_StopNow)
        Me.TableLayoutPanel1.Controls.Add(Me.Button_Help)
        Me.TableLayoutPanel1.Controls.Add(Me.Label_Status)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button_RunNow
        '
        Me.Button_RunNow.UseVisualStyleBackColor = True
        Me.Button_RunNow.Location = New System.Drawing.Point(0, 0)
        Me.Button_RunNow.Name = "Button_RunNow"
        Me.Button_RunNow.Size = New System.Drawing.Size(75, 32)
        Me.Button_RunNow.TabIndex = 0
        Me.Button_RunNow.Text = "RunNow"
        '
        'Button_StopNow
        '
        Me.Button_StopNow.UseVisualStyleBackColor = True
        Me.Button_StopNow.Location = New System.Drawing.Point(0, 0)
        Me.Button_StopNow.Name = "Button_StopNow"
        Me.Button_StopNow.Size = New System.Drawing.Size(75, 32)
        Me.Button_StopNow.TabIndex = 1
        Me.Button_StopNow.Text = "StopNow"
        '
        'Button_Help
        '
        Me.Button_Help.UseVisualStyleBackColor = True
        Me.Button_Help.Location = New System.Drawing.Point(0, 0)
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.Size = New System.Drawing.Size(75, 32)
        Me.Button_Help.TabIndex = 3
        Me.Button_Help.Text = "Help"
        '
        'Label_Status
        '
        Me.Label_Status.AutoSize = False
        Me.Label_Status.Location = New System.Drawing.Point(0, 0)
        Me.Label_Status.Name = "Label_Status"
        Me.Label_Status.Size = New System.Drawing.Size(100, 23)
        Me.Label_Status.TabIndex = 2
        Me.Label_Status.Text = "Status"
        '
        'HelpPanel
        '
        Me.HelpPanel.Controls.Add(Me.PanelNC2)
        Me.HelpPanel.Controls.Add(Me.PanelNC4)
        Me.HelpPanel.Controls.Add(Me.PanelNC1)
        Me.HelpPanel.Controls.Add(Me.Panel_GuideMe_Controller)
        Me.HelpPanel.Controls.Add(Me.Panel_GuideMe_Start)
        Me.HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpPanel.Location = New System.Drawing.Point(0, 0)
        Me.HelpPanel.Name = "HelpPanel"
        Me.HelpPanel.Size = New System.Drawing.Size(200, 100)
        Me.HelpPanel.TabIndex = 1
        '
        'Panel_NotesBack
        '
        Me.Panel_NotesBack.Controls.Add(Me.RichTextBox_Notes)
        Me.Panel_NotesBack.Controls.Add(Me.PanelNC6)
        Me.Panel_NotesBack.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_NotesBack.Location = New System.Drawing.Point(0, 0)
        Me.Panel_NotesBack.Name = "Panel_NotesBack"
        Me.Panel_NotesBack.Size = New System.Drawing.Size(200, 40)
        Me.Panel_NotesBack.TabIndex = 2
        '
        'Panel_HelpCenterBack
        '
        Me.Panel_HelpCenterBack.Controls.Add(Me.PanelNC5)
        Me.Panel_HelpCenterBack.Controls.Add(Me.PanelCurved_Info)
        Me.Panel_HelpCenterBack.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_HelpCenterBack.Location = New System.Drawing.Point(0, 0)
        Me.Panel_HelpCenterBack.Name = "Panel_HelpCenterBack"
        Me.Panel_HelpCenterBack.Size = New System.Drawing.Size(200, 32)
        Me.Panel_HelpCenterBack.TabIndex = 0
        '
        'PanelNC5
        '
        Me.PanelNC5.Controls.Add(Me.LabelNC6)
        Me.PanelNC5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC5.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC5.Name = "PanelNC5"
        Me.PanelNC5.Size = New System.Drawing.Size(200, 100)
        Me.PanelNC5.TabIndex = 0
        '
        'PanelCurved_Info
        '
        Me.PanelCurved_Info.Controls.Add(Me.LabelNC4)
        Me.PanelCurved_Info.Controls.Add(Me.PanelNC108)
        Me.PanelCurved_Info.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCurved_Info.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurved_Info.Name = "PanelCurved_Info"
        Me.PanelCurved_Info.Size = New System.Drawing.Size(200, 32)
        Me.PanelCurved_Info.TabIndex = 1
        '
        'LabelNC4
        '
        Me.LabelNC4.AutoSize = False
        Me.LabelNC4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelNC4.Location = New System.Drawing.Point(0, 0)
        Me.LabelNC4.Name = "LabelNC4"
        Me.LabelNC4.Size = New System.Drawing.Size(200, 100)
        Me.LabelNC4.TabIndex = 0
        Me.LabelNC4.Text = "LabelNC4"
        '
        'PanelNC108
        '
        Me.PanelNC108.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC108.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC108.Name = "PanelNC108"
        Me.PanelNC108.Size = New System.Drawing.Size(200, 40)
        Me.PanelNC108.TabIndex = 1
        '
        'LabelNC6
        '
        Me.LabelNC6.AutoSize = False
        Me.LabelNC6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelNC6.Location = New System.Drawing.Point(0, 0)
        Me.LabelNC6.Name = "LabelNC6"
        Me.LabelNC6.Size = New System.Drawing.Size(200, 100)
        Me.LabelNC6.TabIndex = 0
        Me.LabelNC6.Text = "LabelNC6"
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.DocumentButton)
        Me.PanelNC2.Controls.Add(Me.Btn_HelpCenter_Examples)
        Me.PanelNC2.Controls.Add(Me.Btn_HelpCenter_Validation)
        Me.PanelNC2.Controls.Add(Me.ChapterButton)
        Me.PanelNC2.Controls.Add(Me.HelpThisProcButton)
        Me.PanelNC2.Controls.Add(Me.LabelNC1)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC2.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC2.Name = "PanelNC2"
        Me.PanelNC2.Size = New System.Drawing.Size(200, 32)
        Me.PanelNC2.TabIndex = 3
        '
        'PanelNC4
        '
        Me.PanelNC4.Controls.Add(Me.OpenExampleButton)
        Me.PanelNC4.Controls.Add(Me.LoadExampleButton)
        Me.PanelNC4.Controls.Add(Me.QuickStartButton)
        Me.PanelNC4.Controls.Add(Me.ManualButton)
        Me.PanelNC4.Controls.Add(Me.IndexButton)
        Me.PanelNC4.Controls.Add(Me.SearchButton)
        Me.PanelNC4.Controls.Add(Me.LabelNC2)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC4.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC4.Name = "PanelNC4"
        Me.PanelNC4.Size = New System.Drawing.Size(200, 32)
        Me.PanelNC4.TabIndex = 2
        '
        'PanelNC1
        '
        Me.PanelNC1.Controls.Add(Me.VideoButton)
        Me.PanelNC1.Controls.Add(Me.Btn_HelpCenter_Videos_GraphicsIntroduction)
        Me.PanelNC1.Controls.Add(Me.Btn_HelpCenter_Videos_GettingStarted)
        Me.PanelNC1.Controls.Add(Me.Btn_HelpCenter_Videos_All)
        Me.PanelNC1.Controls.Add(Me.LabelNC3)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC1.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Size = New System.Drawing.Size(200, 32)
        Me.PanelNC1.TabIndex = 1
        '
        'Panel_GuideMe_Controller
        '
        Me.Panel_GuideMe_Controller.Controls.Add(Me.GuideMeBackButton)
        Me.Panel_GuideMe_Controller.Controls.Add(Me.GuideMeForwardButton)
        Me.Panel_GuideMe_Controller.Controls.Add(Me.GuideMeStartButton)
        Me.Panel_GuideMe_Controller.Controls.Add(Me.GuideMeButton)
        Me.Panel_GuideMe_Controller.Controls.Add(Me.RadioBtn_GuideMe_Backward)
        Me.Panel_GuideMe_Controller.Controls.Add(Me.RadioBtn_GuideMe_Forward)
        Me.Panel_GuideMe_Controller.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_GuideMe_Controller.Visible = False
        Me.Panel_GuideMe_Controller.Location = New System.Drawing.Point(0, 0)
        Me.Panel_GuideMe_Controller.Name = "Panel_GuideMe_Controller"
        Me.Panel_GuideMe_Controller.Size = New System.Drawing.Size(200, 32)
        Me.Panel_GuideMe_Controller.TabIndex = 0
        '
        'Panel_GuideMe_Start
        '
        Me.Panel_GuideMe_Start.Controls.Add(Me.Button_GuideMe_start)
        Me.Panel_GuideMe_Start.Controls.Add(Me.PanelHeaderD)
        Me.Panel_GuideMe_Start.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_GuideMe_Start.Location = New System.Drawing.Point(0, 0)
        Me.Panel_GuideMe_Start.Name = "Panel_GuideMe_Start"
        Me.Panel_GuideMe_Start.Size = New System.Drawing.Size(200, 32)
        Me.Panel_GuideMe_Start.TabIndex = 4
        '
        'DocumentButton
        '
        Me.DocumentButton.UseVisualStyleBackColor = True
        Me.DocumentButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.DocumentButton.Location = New System.Drawing.Point(0, 0)
        Me.DocumentButton.Name = "DocumentButton"
        Me.DocumentButton.Size = New System.Drawing.Size(200, 26)
        Me.DocumentButton.TabIndex = 2
        Me.DocumentButton.Text = "Document"
        '
        'Btn_HelpCenter_Examples
        '
        Me.Btn_HelpCenter_Examples.UseVisualStyleBackColor = True
        Me.Btn_HelpCenter_Examples.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_HelpCenter_Examples.Location = New System.Drawing.Point(0, 0)
        Me.Btn_HelpCenter_Examples.Name = "Btn_HelpCenter_Examples"
        Me.Btn_HelpCenter_Examples.Size = New System.Drawing.Size(200, 26)
        Me.Btn_HelpCenter_Examples.TabIndex = 1
        Me.Btn_HelpCenter_Examples.Text = "HelpCenter Examples"
        '
        'Btn_HelpCenter_Validation
        '
        Me.Btn_HelpCenter_Validation.UseVisualStyleBackColor = True
        Me.Btn_HelpCenter_Validation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_HelpCenter_Validation.Location = New System.Drawing.Point(0, 0)
        Me.Btn_HelpCenter_Validation.Name = "Btn_HelpCenter_Validation"
        Me.Btn_HelpCenter_Validation.Size = New System.Drawing.Size(200, 26)
        Me.Btn_HelpCenter_Validation.TabIndex = 0
        Me.Btn_HelpCenter_Validation.Text = "HelpCenter Validation"
        '
        'ChapterButton
        '
        Me.ChapterButton.UseVisualStyleBackColor = True
        Me.ChapterButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChapterButton.Location = New System.Drawing.Point(0, 0)
        Me.ChapterButton.Name = "ChapterButton"
        Me.ChapterButton.Size = New System.Drawing.Size(200, 26)
        Me.ChapterButton.TabIndex = 4
        Me.ChapterButton.Text = "Chapter"
        '
        'HelpThisProcButton
        '
        Me.HelpThisProcButton.UseVisualStyleBackColor = True
        Me.HelpThisProcButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpThisProcButton.Location = New System.Drawing.Point(0, 0)
        Me.HelpThisProcButton.Name = "HelpThisProcButton"
        Me.HelpThisProcButton.Size = New System.Drawing.Size(200, 26)
        Me.HelpThisProcButton.TabIndex = 5
        Me.HelpThisProcButton.Text = "HelpThisProc"
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = False
        Me.LabelNC1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelNC1.Location = New System.Drawing.Point(0, 0)
        Me.LabelNC1.Name = "LabelNC1"
        Me.LabelNC1.Size = New System.Drawing.Size(200, 32)
        Me.LabelNC1.TabIndex = 3
        Me.LabelNC1.Text = "LabelNC1"
        '
        'OpenExampleButton
        '
        Me.OpenExampleButton.UseVisualStyleBackColor = True
        Me.OpenExampleButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.OpenExampleButton.Location = New System.Drawing.Point(0, 0)
        Me.OpenExampleButton.Name = "OpenExampleButton"
        Me.OpenExampleButton.Size = New System.Drawing.Size(200, 26)
        Me.OpenExampleButton.TabIndex = 3
        Me.OpenExampleButton.Text = "OpenExample"
        '
        'LoadExampleButton
        '
        Me.LoadExampleButton.UseVisualStyleBackColor = True
        Me.LoadExampleButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.LoadExampleButton.Location = New System.Drawing.Point(0, 0)
        Me.LoadExampleButton.Name = "LoadExampleButton"
        Me.LoadExampleButton.Size = New System.Drawing.Size(200, 26)
        Me.LoadExampleButton.TabIndex = 2
        Me.LoadExampleButton.Text = "LoadExample"
        '
        'QuickStartButton
        '
        Me.QuickStartButton.UseVisualStyleBackColor = True
        Me.QuickStartButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.QuickStartButton.Location = New System.Drawing.Point(0, 0)
        Me.QuickStartButton.Name = "QuickStartButton"
        Me.QuickStartButton.Size = New System.Drawing.Size(200, 26)
        Me.QuickStartButton.TabIndex = 0
        Me.QuickStartButton.Text = "QuickStart"
        '
        'ManualButton
        '
        Me.ManualButton.UseVisualStyleBackColor = True
        Me.ManualButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.ManualButton.Location = New System.Drawing.Point(0, 0)
        Me.ManualButton.Name = "ManualButton"
        Me.ManualButton.Size = New System.Drawing.Size(200, 26)
        Me.ManualButton.TabIndex = 4
        Me.ManualButton.Text = "Manual"
        '
        'IndexButton
        '
        Me.IndexButton.UseVisualStyleBackColor = True
        Me.IndexButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.IndexButton.Location = New System.Drawing.Point(0, 0)
        Me.IndexButton.Name = "IndexButton"
        Me.IndexButton.Size = New System.Drawing.Size(200, 26)
        Me.IndexButton.TabIndex = 5
        Me.IndexButton.Text = "Index"
        '
        'SearchButton
        '
        Me.SearchButton.UseVisualStyleBackColor = True
        Me.SearchButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.SearchButton.Location = New System.Drawing.Point(0, 0)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(200, 26)
        Me.SearchButton.TabIndex = 6
        Me.SearchButton.Text = "Search"
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = False
        Me.LabelNC2.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelNC2.Location = New System.Drawing.Point(0, 0)
        Me.LabelNC2.Name = "LabelNC2"
        Me.LabelNC2.Size = New System.Drawing.Size(200, 32)
        Me.LabelNC2.TabIndex = 1
        Me.LabelNC2.Text = "LabelNC2"
        '
        'VideoButton
        '
        Me.VideoButton.UseVisualStyleBackColor = True
        Me.VideoButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.VideoButton.Location = New System.Drawing.Point(0, 0)
        Me.VideoButton.Name = "VideoButton"
        Me.VideoButton.Size = New System.Drawing.Size(200, 26)
        Me.VideoButton.TabIndex = 3
        Me.VideoButton.Text = "Video"
        '
        'Btn_HelpCenter_Videos_GraphicsIntroduction
        '
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.UseVisualStyleBackColor = True
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.Location = New System.Drawing.Point(0, 0)
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.Name = "Btn_HelpCenter_Videos_GraphicsIntroduction"
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.Size = New System.Drawing.Size(200, 26)
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.TabIndex = 4
        Me.Btn_HelpCenter_Videos_GraphicsIntroduction.Text = "HelpCenter Videos GraphicsIntroduction"
        '
        'Btn_HelpCenter_Videos_GettingStarted
        '
        Me.Btn_HelpCenter_Videos_GettingStarted.UseVisualStyleBackColor = True
        Me.Btn_HelpCenter_Videos_GettingStarted.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_HelpCenter_Videos_GettingStarted.Location = New System.Drawing.Point(0, 0)
        Me.Btn_HelpCenter_Videos_GettingStarted.Name = "Btn_HelpCenter_Videos_GettingStarted"
        Me.Btn_HelpCenter_Videos_GettingStarted.Size = New System.Drawing.Size(200, 26)
        Me.Btn_HelpCenter_Videos_GettingStarted.TabIndex = 2
        Me.Btn_HelpCenter_Videos_GettingStarted.Text = "HelpCenter Videos GettingStarted"
        '
        'Btn_HelpCenter_Videos_All
        '
        Me.Btn_HelpCenter_Videos_All.UseVisualStyleBackColor = True
        Me.Btn_HelpCenter_Videos_All.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_HelpCenter_Videos_All.Location = New System.Drawing.Point(0, 0)
        Me.Btn_HelpCenter_Videos_All.Name = "Btn_HelpCenter_Videos_All"
        Me.Btn_HelpCenter_Videos_All.Size = New System.Drawing.Size(200, 26)
        Me.Btn_HelpCenter_Videos_All.TabIndex = 1
        Me.Btn_HelpCenter_Videos_All.Text = "HelpCenter Videos All"
        '
        'LabelNC3
        '
        Me.LabelNC3.AutoSize = False
        Me.LabelNC3.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelNC3.Location = New System.Drawing.Point(0, 0)
        Me.LabelNC3.Name = "LabelNC3"
        Me.LabelNC3.Size = New System.Drawing.Size(200, 32)
        Me.LabelNC3.TabIndex = 0
        Me.LabelNC3.Text = "LabelNC3"
        '
        'GuideMeBackButton
        '
        Me.GuideMeBackButton.UseVisualStyleBackColor = True
        Me.GuideMeBackButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.GuideMeBackButton.Location = New System.Drawing.Point(0, 0)
        Me.GuideMeBackButton.Name = "GuideMeBackButton"
        Me.GuideMeBackButton.Size = New System.Drawing.Size(75, 32)
        Me.GuideMeBackButton.TabIndex = 2
        Me.GuideMeBackButton.Text = "GuideMeBack"
        '
        'GuideMeForwardButton
        '
        Me.GuideMeForwardButton.UseVisualStyleBackColor = True
        Me.GuideMeForwardButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.GuideMeForwardButton.Location = New System.Drawing.Point(0, 0)
        Me.GuideMeForwardButton.Name = "GuideMeForwardButton"
        Me.GuideMeForwardButton.Size = New System.Drawing.Size(75, 32)
        Me.GuideMeForwardButton.TabIndex = 1
        Me.GuideMeForwardButton.Text = "GuideMeForward"
        '
        'GuideMeStartButton
        '
        Me.GuideMeStartButton.UseVisualStyleBackColor = True
        Me.GuideMeStartButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.GuideMeStartButton.Location = New System.Drawing.Point(0, 0)
        Me.GuideMeStartButton.Name = "GuideMeStartButton"
        Me.GuideMeStartButton.Size = New System.Drawing.Size(75, 32)
        Me.GuideMeStartButton.TabIndex = 0
        Me.GuideMeStartButton.Text = "GuideMeStart"
        '
        'GuideMeButton
        '
        Me.GuideMeButton.UseVisualStyleBackColor = True
        Me.GuideMeButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.GuideMeButton.Location = New System.Drawing.Point(0, 0)
        Me.GuideMeButton.Name = "GuideMeButton"
        Me.GuideMeButton.Size = New System.Drawing.Size(75, 32)
        Me.GuideMeButton.TabIndex = 3
        Me.GuideMeButton.Text = "GuideMe"
        '
        'RadioBtn_GuideMe_Backward
        '
        Me.RadioBtn_GuideMe_Backward.UseVisualStyleBackColor = True
        Me.RadioBtn_GuideMe_Backward.Dock = System.Windows.Forms.DockStyle.Left
        Me.RadioBtn_GuideMe_Backward.Location = New System.Drawing.Point(0, 0)
        Me.RadioBtn_GuideMe_Backward.Name = "RadioBtn_GuideMe_Backward"
        Me.RadioBtn_GuideMe_Backward.Size = New System.Drawing.Size(75, 32)
        Me.RadioBtn_GuideMe_Backward.TabIndex = 5
        Me.RadioBtn_GuideMe_Backward.Text = "GuideMe Backward"
        '
        'RadioBtn_GuideMe_Forward
        '
        Me.RadioBtn_GuideMe_Forward.UseVisualStyleBackColor = True
        Me.RadioBtn_GuideMe_Forward.Dock = System.Windows.Forms.DockStyle.Left
        Me.RadioBtn_GuideMe_Forward.Location = New System.Drawing.Point(0, 0)
        Me.RadioBtn_GuideMe_Forward.Name = "RadioBtn_GuideMe_Forward"
        Me.RadioBtn_GuideMe_Forward.Size = New System.Drawing.Size(75, 32)
        Me.RadioBtn_GuideMe_Forward.TabIndex = 4
        Me.RadioBtn_GuideMe_Forward.Text = "GuideMe Forward"
        '
        'Button_GuideMe_start
        '
        Me.Button_GuideMe_start.UseVisualStyleBackColor = True
        Me.Button_GuideMe_start.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button_GuideMe_start.Location = New System.Drawing.Point(0, 0)
        Me.Button_GuideMe_start.Name = "Button_GuideMe_start"
        Me.Button_GuideMe_start.Size = New System.Drawing.Size(75, 32)
        Me.Button_GuideMe_start.TabIndex = 0
        Me.Button_GuideMe_start.Text = "GuideMe start"
        '
        'PanelHeaderD
        '
        Me.PanelHeaderD.Controls.Add(Me.Label_GuideMe)
        Me.PanelHeaderD.Controls.Add(Me.ControlBox_left)
        Me.PanelHeaderD.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHeaderD.Location = New System.Drawing.Point(0, 0)
        Me.PanelHeaderD.Name = "PanelHeaderD"
        Me.PanelHeaderD.Size = New System.Drawing.Size(200, 32)
        Me.PanelHeaderD.TabIndex = 1
        '
        'Label_GuideMe
        '
        Me.Label_GuideMe.AutoSize = False
        Me.Label_GuideMe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_GuideMe.Location = New System.Drawing.Point(0, 0)
        Me.Label_GuideMe.Name = "Label_GuideMe"
        Me.Label_GuideMe.Size = New System.Drawing.Size(200, 100)
        Me.Label_GuideMe.TabIndex = 0
        Me.Label_GuideMe.Text = "GuideMe"
        '
        'ControlBox_left
        '
        Me.ControlBox_left.Dock = System.Windows.Forms.DockStyle.Left
        Me.ControlBox_left.Location = New System.Drawing.Point(0, 0)
        Me.ControlBox_left.Name = "ControlBox_left"
        Me.ControlBox_left.Size = New System.Drawing.Size(75, 32)
        Me.ControlBox_left.TabIndex = 1
        '
        'RichTextBox_Notes
        '
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_Notes.Name = "RichTextBox_Notes"
        Me.RichTextBox_Notes.Size = New System.Drawing.Size(200, 100)
        Me.RichTextBox_Notes.TabIndex = 1
        Me.RichTextBox_Notes.Text = ""
        '
        'PanelNC6
        '
        Me.PanelNC6.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC6.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC6.Name = "PanelNC6"
        Me.PanelNC6.Size = New System.Drawing.Size(200, 32)
        Me.PanelNC6.TabIndex = 0
        '
        'Panel_Help
        '
        Me.Panel_Help.Controls.Add(Me.ProcHelpButton)
        Me.Panel_Help.Controls.Add(Me.Btn_HelpVideos)
        Me.Panel_Help.Controls.Add(Me.PurchaseButton)
        Me.Panel_Help.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_Help.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Help.Name = "Panel_Help"
        Me.Panel_Help.Size = New System.Drawing.Size(75, 32)
        Me.Panel_Help.TabIndex = 15
        '
        'SidePanelPinButton
        '
        Me.SidePanelPinButton.UseVisualStyleBackColor = True
        Me.SidePanelPinButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.SidePanelPinButton.Location = New System.Drawing.Point(0, 0)
        Me.SidePanelPinButton.Name = "SidePanelPinButton"
        Me.SidePanelPinButton.Size = New System.Drawing.Size(75, 32)
        Me.SidePanelPinButton.TabIndex = 16
        Me.SidePanelPinButton.Text = "SidePanelPin"
        '
        'HelpCenterButton
        '
        Me.HelpCenterButton.UseVisualStyleBackColor = True
        Me.HelpCenterButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.HelpCenterButton.Location = New System.Drawing.Point(0, 0)
        Me.HelpCenterButton.Name = "HelpCenterButton"
        Me.HelpCenterButton.Size = New System.Drawing.Size(75, 32)
        Me.HelpCenterButton.TabIndex = 14
        Me.HelpCenterButton.Text = "HelpCenter"
        '
        'UtilitiesButton
        '
        Me.UtilitiesButton.UseVisualStyleBackColor = True
        Me.UtilitiesButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.UtilitiesButton.Location = New System.Drawing.Point(0, 0)
        Me.UtilitiesButton.Name = "UtilitiesButton"
        Me.UtilitiesButton.Size = New System.Drawing.Size(75, 32)
        Me.UtilitiesButton.TabIndex = 21
        Me.UtilitiesButton.Text = "Utilities"
        '
        'OutputGalleryButton
        '
        Me.OutputGalleryButton.UseVisualStyleBackColor = True
        Me.OutputGalleryButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.OutputGalleryButton.Location = New System.Drawing.Point(0, 0)
        Me.OutputGalleryButton.Name = "OutputGalleryButton"
        Me.OutputGalleryButton.Size = New System.Drawing.Size(75, 32)
        Me.OutputGalleryButton.TabIndex = 8
        Me.OutputGalleryButton.Text = "OutputGallery"
        '
        'OutputButton
        '
        Me.OutputButton.UseVisualStyleBackColor = True
        Me.OutputButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.OutputButton.Location = New System.Drawing.Point(0, 0)
        Me.OutputButton.Name = "OutputButton"
        Me.OutputButton.Size = New System.Drawing.Size(75, 32)
        Me.OutputButton.TabIndex = 5
        Me.OutputButton.Text = "Output"
        '
        'WindowButton
        '
        Me.WindowButton.UseVisualStyleBackColor = True
        Me.WindowButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.WindowButton.Location = New System.Drawing.Point(0, 0)
        Me.WindowButton.Name = "WindowButton"
        Me.WindowButton.Size = New System.Drawing.Size(75, 32)
        Me.WindowButton.TabIndex = 4
        Me.WindowButton.Text = "Window"
        '
        'SpreadsheetButton
        '
        Me.SpreadsheetButton.UseVisualStyleBackColor = True
        Me.SpreadsheetButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SpreadsheetButton.Location = New System.Drawing.Point(0, 0)
        Me.SpreadsheetButton.Name = "SpreadsheetButton"
        Me.SpreadsheetButton.Size = New System.Drawing.Size(75, 32)
        Me.SpreadsheetButton.TabIndex = 3
        Me.SpreadsheetButton.Text = "Spreadsheet"
        '
        'TracingButton
        '
        Me.TracingButton.UseVisualStyleBackColor = True
        Me.TracingButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.TracingButton.Location = New System.Drawing.Point(0, 0)
        Me.TracingButton.Name = "TracingButton"
        Me.TracingButton.Size = New System.Drawing.Size(75, 32)
        Me.TracingButton.TabIndex = 20
        Me.TracingButton.Text = "Tracing"
        '
        'ViewButton
        '
        Me.ViewButton.UseVisualStyleBackColor = True
        Me.ViewButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ViewButton.Location = New System.Drawing.Point(0, 0)
        Me.ViewButton.Name = "ViewButton"
        Me.ViewButton.Size = New System.Drawing.Size(75, 32)
        Me.ViewButton.TabIndex = 19
        Me.ViewButton.Text = "View"
        '
        'EditButton
        '
        Me.EditButton.UseVisualStyleBackColor = True
        Me.EditButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.EditButton.Location = New System.Drawing.Point(0, 0)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(75, 32)
        Me.EditButton.TabIndex = 17
        Me.EditButton.Text = "Edit"
        '
        'RegisterProcButton
        '
        Me.RegisterProcButton.UseVisualStyleBackColor = True
        Me.RegisterProcButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.RegisterProcButton.Location = New System.Drawing.Point(0, 0)
        Me.RegisterProcButton.Name = "RegisterProcButton"
        Me.RegisterProcButton.Size = New System.Drawing.Size(75, 32)
        Me.RegisterProcButton.TabIndex = 12
        Me.RegisterProcButton.Text = "RegisterProc"
        '
        'CurrentButton
        '
        Me.CurrentButton.UseVisualStyleBackColor = True
        Me.CurrentButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CurrentButton.Location = New System.Drawing.Point(0, 0)
        Me.CurrentButton.Name = "CurrentButton"
        Me.CurrentButton.Size = New System.Drawing.Size(75, 32)
        Me.CurrentButton.TabIndex = 13
        Me.CurrentButton.Text = "Current"
        '
        'FavoritesButton
        '
        Me.FavoritesButton.UseVisualStyleBackColor = True
        Me.FavoritesButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.FavoritesButton.Location = New System.Drawing.Point(0, 0)
        Me.FavoritesButton.Name = "FavoritesButton"
        Me.FavoritesButton.Size = New System.Drawing.Size(75, 32)
        Me.FavoritesButton.TabIndex = 7
        Me.FavoritesButton.Text = "Favorites"
        '
        'RecentButton
        '
        Me.RecentButton.UseVisualStyleBackColor = True
        Me.RecentButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.RecentButton.Location = New System.Drawing.Point(0, 0)
        Me.RecentButton.Name = "RecentButton"
        Me.RecentButton.Size = New System.Drawing.Size(75, 32)
        Me.RecentButton.TabIndex = 6
        Me.RecentButton.Text = "Recent"
        '
        'Btn_SaveTemplate
        '
        Me.Btn_SaveTemplate.UseVisualStyleBackColor = True
        Me.Btn_SaveTemplate.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_SaveTemplate.Location = New System.Drawing.Point(0, 0)
        Me.Btn_SaveTemplate.Name = "Btn_SaveTemplate"
        Me.Btn_SaveTemplate.Size = New System.Drawing.Size(75, 32)
        Me.Btn_SaveTemplate.TabIndex = 1
        Me.Btn_SaveTemplate.Text = "SaveTemplate"
        '
        'Btn_OpenTemplate
        '
        Me.Btn_OpenTemplate.UseVisualStyleBackColor = True
        Me.Btn_OpenTemplate.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_OpenTemplate.Location = New System.Drawing.Point(0, 0)
        Me.Btn_OpenTemplate.Name = "Btn_OpenTemplate"
        Me.Btn_OpenTemplate.Size = New System.Drawing.Size(75, 32)
        Me.Btn_OpenTemplate.TabIndex = 11
        Me.Btn_OpenTemplate.Text = "OpenTemplate"
        '
        'Btn_NewTemplate
        '
        Me.Btn_NewTemplate.UseVisualStyleBackColor = True
        Me.Btn_NewTemplate.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_NewTemplate.Location = New System.Drawing.Point(0, 0)
        Me.Btn_NewTemplate.Name = "Btn_NewTemplate"
        Me.Btn_NewTemplate.Size = New System.Drawing.Size(75, 32)
        Me.Btn_NewTemplate.TabIndex = 2
        Me.Btn_NewTemplate.Text = "NewTemplate"
        '
        'FileButton
        '
        Me.FileButton.UseVisualStyleBackColor = True
        Me.FileButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.FileButton.Location = New System.Drawing.Point(0, 0)
        Me.FileButton.Name = "FileButton"
        Me.FileButton.Size = New System.Drawing.Size(75, 32)
        Me.FileButton.TabIndex = 18
        Me.FileButton.Text = "File"
        '
        'SpacerTop
        '
        Me.SpacerTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.SpacerTop.Location = New System.Drawing.Point(0, 0)
        Me.SpacerTop.Name = "SpacerTop"
        Me.SpacerTop.Size = New System.Drawing.Size(200, 32)
        Me.SpacerTop.TabIndex = 0
        '
        'PanelMenuStrip
        '
        Me.PanelMenuStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.PanelMenuStrip.Name = "PanelMenuStrip"
        Me.PanelMenuStrip.Size = New System.Drawing.Size(200, 32)
        Me.PanelMenuStrip.TabIndex = 9
        '
        'Panel_SeparatorTop
        '
        Me.Panel_SeparatorTop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_SeparatorTop.Location = New System.Drawing.Point(0, 0)
        Me.Panel_SeparatorTop.Name = "Panel_SeparatorTop"
        Me.Panel_SeparatorTop.Size = New System.Drawing.Size(200, 40)
        Me.Panel_SeparatorTop.TabIndex = 10
        '
        'ProcHelpButton
        '
        Me.ProcHelpButton.UseVisualStyleBackColor = True
        Me.ProcHelpButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ProcHelpButton.Location = New System.Drawing.Point(0, 0)
        Me.ProcHelpButton.Name = "ProcHelpButton"
        Me.ProcHelpButton.Size = New System.Drawing.Size(75, 32)
        Me.ProcHelpButton.TabIndex = 2
        Me.ProcHelpButton.Text = "ProcHelp"
        '
        'Btn_HelpVideos
        '
        Me.Btn_HelpVideos.UseVisualStyleBackColor = True
        Me.Btn_HelpVideos.Dock = System.Windows.Forms.DockStyle.Left
        Me.Btn_HelpVideos.Location = New System.Drawing.Point(0, 0)
        Me.Btn_HelpVideos.Name = "Btn_HelpVideos"
        Me.Btn_HelpVideos.Size = New System.Drawing.Size(75, 32)
        Me.Btn_HelpVideos.TabIndex = 1
        Me.Btn_HelpVideos.Text = "HelpVideos"
        '
        'PurchaseButton
        '
        Me.PurchaseButton.UseVisualStyleBackColor = True
        Me.PurchaseButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.PurchaseButton.Location = New System.Drawing.Point(0, 0)
        Me.PurchaseButton.Name = "PurchaseButton"
        Me.PurchaseButton.Size = New System.Drawing.Size(75, 32)
        Me.PurchaseButton.TabIndex = 0
        Me.PurchaseButton.Text = "Purchase"
        '
        'PanelFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1130, 886)
        Me.MainMenuStrip = Me.MenuBar
        Me.Controls.Add(Me.SplitContainerTabs)
        Me.Controls.Add(Me.SidePanel)
        Me.Controls.Add(Me.MenuBar)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "PanelFrm"
        Me.Panel_Help.ResumeLayout(False)
        Me.PanelHeaderD.ResumeLayout(False)
        Me.Panel_GuideMe_Start.ResumeLayout(False)
        Me.Panel_GuideMe_Controller.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC4.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.PanelCurved_Info.ResumeLayout(False)
        Me.PanelNC5.ResumeLayout(False)
        Me.Panel_HelpCenterBack.ResumeLayout(False)
        Me.Panel_NotesBack.ResumeLayout(False)
        Me.HelpPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel_RunButton.ResumeLayout(False)
        Me.PanelGrayBack.ResumeLayout(False)
        Me.ButtonBar.ResumeLayout(False)
        Me.Panel37.ResumeLayout(False)
        Me.Panel32.ResumeLayout(False)
        Me.Panel_ButtonList_Layout.ResumeLayout(False)
        Me.LayoutHostPanel.ResumeLayout(False)
        Me.Panel_WingLineCover.ResumeLayout(False)
        Me.PanelCurvedNC5.ResumeLayout(False)
        Me.PanelNC14.ResumeLayout(False)
        Me.HelpBox.ResumeLayout(False)
        Me.PanelNC3.ResumeLayout(False)
        Me.Panel_LeftBottom.ResumeLayout(False)
        Me.PanelCurved45.ResumeLayout(False)
        Me.Panel_ProcInfo.ResumeLayout(False)
        Me.TopTabButtonPanel1.ResumeLayout(False)
        Me.TabButtonHostPanel.ResumeLayout(False)
        Me.CategoryTitlePanel.ResumeLayout(False)
        Me.Panel_TabControlBack.ResumeLayout(False)
        Me.TabButtonBackPanel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.CategoryTab.Panel1.ResumeLayout(False)
        Me.CategoryTab.Panel2.ResumeLayout(False)
        Me.CategoryTab.ResumeLayout(False)
        Me.PanelCurved_HelpCenter.ResumeLayout(False)
        Me.SplitContainerNC1.Panel1.ResumeLayout(False)
        Me.SplitContainerNC1.Panel2.ResumeLayout(False)
        Me.SplitContainerNC1.ResumeLayout(False)
        Me.MenuBar.ResumeLayout(False)
        Me.MenuBar.PerformLayout()
        Me.SidePanel.ResumeLayout(False)
        Me.SplitContainerTabs.Panel1.ResumeLayout(False)
        Me.SplitContainerTabs.Panel2.ResumeLayout(False)
        Me.SplitContainerTabs.ResumeLayout(False)
        Me.Context_Edit_Spreadsheet.ResumeLayout(False)
        Me.Context_Edit_Spreadsheet.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SidePanel As RENLEVO1.PanelNC
    Friend WithEvents Menu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Close As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_File_SaveTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_File_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Panel_Calculate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpacerTop As RENLEVO1.PanelNC
    Friend WithEvents ToolStripMenuItem53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem57 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Btn_SaveTemplate As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_NewTemplate As RENLEVO1.ButtonOrange
    Friend WithEvents SpreadsheetButton As RENLEVO1.ButtonOrange
    Friend WithEvents WindowButton As RENLEVO1.ButtonOrange
    Friend WithEvents OutputButton As RENLEVO1.ButtonOrange
    Friend WithEvents MainToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MenuBar As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_Help_GuideMe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentButton As RENLEVO1.DropDownButtonOrange
    Friend WithEvents FavoritesButton As RENLEVO1.DropDownButtonOrange
    Friend WithEvents OutputGalleryButton As RENLEVO1.ButtonOrange
    Friend WithEvents PanelMenuStrip As RENLEVO1.PanelNC
    Friend WithEvents Panel_SeparatorTop As RENLEVO1.PanelNC
    Friend WithEvents PanelGrayBack As RENLEVO1.PanelNC
    Friend WithEvents Btn_OpenTemplate As RENLEVO1.ButtonOrange
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents LabelBase As RENLEVO1.LabelNC
    Friend WithEvents TextBoxBase As RENLEVO1.TextBoxNC
    Friend WithEvents ComboBoxBase As RENLEVO1.ComboBoxNC
    Friend WithEvents ButtonBase As RENLEVO1.ButtonNC
    Friend WithEvents ListBoxBase As RENLEVO1.ListBoxNC
    Friend WithEvents CheckBoxBase As RENLEVO1.CheckBoxNC
    Friend WithEvents PanelCurvedNC1 As RENLEVO1.PanelCurvedNC
    Friend WithEvents PanelTopLabel1 As RENLEVO1.LabelNC
    Friend WithEvents RegisterProcButton As RENLEVO1.ButtonOrange
    Friend WithEvents Panel_ProcTabs As RENLEVO1.PanelNC
    Friend WithEvents TopTabButtonPanel1 As RENLEVO1.PanelCurvedNC
    Friend WithEvents TopTabButton1 As RENLEVO1.ButtonNC
    Friend WithEvents Panel_TabControlBack As RENLEVO1.PanelNC
    Friend WithEvents Panel_TabSectionBack As RENLEVO1.PanelNC
    Friend WithEvents PanelCurved_TabsLightGrayBack As RENLEVO1.PanelCurvedNC
    Friend WithEvents Panel_LeftBottom As RENLEVO1.PanelNC
    Friend WithEvents PanelNC14 As RENLEVO1.PanelNC
    Friend WithEvents PanelCurvedNC5 As RENLEVO1.PanelCurvedNC
    Friend WithEvents Panel_WingLineCover As RENLEVO1.PanelNC
    Friend WithEvents PanelCurvedNC7 As RENLEVO1.PanelCurvedNC
    Friend WithEvents LayoutHostPanel As RENLEVO1.PanelNC
    Friend WithEvents PictureBoxBase As RENLEVO1.PictureBoxNC
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel_RunButton As RENLEVO1.PanelNC
    Friend WithEvents Button_RunNow As RENLEVO1.ButtonGreen
    Friend WithEvents Button_StopNow As RENLEVO1.ButtonRed
    Friend WithEvents Menu_Run_Abort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_LoadExample As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurrentButton As RENLEVO1.DropDownButtonOrange
    Friend WithEvents LabelNC6 As RENLEVO1.LabelNC
    Friend WithEvents Panel_ProcInfo As RENLEVO1.PanelNC
    Friend WithEvents PanelCurved45 As RENLEVO1.PanelCurvedNC
    Friend WithEvents Label_OptNum As RENLEVO1.LabelNC
    Friend WithEvents Label_ProcNum As RENLEVO1.LabelNC
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
    Friend WithEvents Label_ProcName As RENLEVO1.LabelNC
    Friend WithEvents Menu_View As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_SidePanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_ProcInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_ThisProc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Support As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_LicenseKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_GuideMe_Start As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_GuideMe_Forward As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_GuideMe_Backward As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_LoadExample As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_MoreHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_ProcWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_MoreHelp_QuickStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_MoreHelp_References As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Help_Citation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Help_Updates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_PurchaseInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_PASSHome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Window_Output As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_OutputGallery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Spreadsheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Separator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Window_OutputSaved1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_OutputSaved2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_OutputSaved3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_OutputSaved4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_OutputSaved5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator54 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Window_Favorites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Recent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Window_Last1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Last2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Last3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Last4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Last5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Last6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_ContactUs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_File_Options As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_UpdateNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tools_Calculators As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_072_ProbCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem71 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_138_ChiSquareESCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_144_ORPropCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_137_SDCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_139_SurvParmConvTool_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tools_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_093_DataReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_023_DataScreening As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem72 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_287_DataSim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem74 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_260_DataMerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem76 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_299_DataMatchGreedy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_297_DataMatchOptimal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_298_PropensityStrat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem77 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_184_TimeCalc_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tools_Macros As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_200_MacroHome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tools_Macros_Play As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel_SolveForBase As RENLEVO1.PanelNC
    Friend WithEvents RadioButtonBase As RENLEVO1.RadioButtonNC
    Friend WithEvents SplitContainerNC1 As RENLEVO1.SplitContainerNC
    Friend WithEvents Panel_HelpCenterBack As RENLEVO1.PanelCurvedNC
    Friend WithEvents PanelNC5 As RENLEVO1.PanelNC
    Friend WithEvents HelpPanel As RENLEVO1.PanelNC
    Friend WithEvents Panel_GuideMe_Controller As RENLEVO1.PanelNC
    Friend WithEvents GuideMeStartButton As RENLEVO1.ButtonOrange
    Friend WithEvents GuideMeForwardButton As RENLEVO1.ButtonOrange
    Friend WithEvents GuideMeBackButton As RENLEVO1.ButtonOrange
    Friend WithEvents GuideMeButton As RENLEVO1.ButtonOrange
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents LabelNC3 As RENLEVO1.LabelNC
    Friend WithEvents QuickStartButton As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_HelpCenter_Videos_All As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_HelpCenter_Videos_GettingStarted As RENLEVO1.ButtonOrange
    Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
    Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
    Friend WithEvents LoadExampleButton As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_HelpCenter_Validation As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_HelpCenter_Examples As RENLEVO1.ButtonOrange
    Friend WithEvents DocumentButton As RENLEVO1.ButtonOrange
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents Panel_NotesBack As RENLEVO1.PanelCurvedNC
    Friend WithEvents PanelNC6 As RENLEVO1.PanelNC
    Public WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelCurved_Info As RENLEVO1.PanelCurvedNC
    Friend WithEvents LabelNC4 As RENLEVO1.LabelNC
    Friend WithEvents PanelNC108 As RENLEVO1.PanelNC
    Friend WithEvents PanelCurved_HelpCenter As RENLEVO1.PanelCurvedNC
    Friend WithEvents HelpCenterButton As RENLEVO1.ButtonNC
    Friend WithEvents Panel_Help As RENLEVO1.PanelNC
    Friend WithEvents PurchaseButton As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_HelpVideos As RENLEVO1.ButtonOrange
    Friend WithEvents ProcHelpButton As RENLEVO1.ButtonOrange
    Friend WithEvents SidePanelPinButton As RENLEVO1.ButtonOrange
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_ProcWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Help_Videos_GettingStarted As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Help_Videos_AllVideos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_GettingStartedWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Help_HelpCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_GraphicsIntroduction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VideoButton As RENLEVO1.ButtonOrange
    Friend WithEvents Menu_Help_Videos_ThisProcVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_DemoVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_FeaturesVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_PlotFillsColorsGradients As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_PlotAxesGridLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_PlotGroupsSymbols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_PlotLegends As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Videos_PlotTitlesLabels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Btn_HelpCenter_Videos_GraphicsIntroduction As RENLEVO1.ButtonOrange
    Friend WithEvents OpenExampleButton As RENLEVO1.ButtonOrange
    Friend WithEvents Context_Edit_Spreadsheet As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuPanelUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuPanelRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Spreadsheet_Menu_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cMnuPanelCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuPanelCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuPanelPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuSp2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Spreadsheet_Menu_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuPanelReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tools_BoxCoxTransformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_300_BoxCoxSingle3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_301_BoxCoxMultiGroup3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_302_BoxCoxLinReg3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CheckedListBoxBase As System.Windows.Forms.CheckedListBox
    Friend WithEvents Menu_Analysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_ANOVA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_005_ANOVA1W_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_301_BoxCox1Way As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem66 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_001_ANOVA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_002_GLM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_108_RMANOVA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_004_MANOVA_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_027_DOE2LD_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_262_NonDetects_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_106_AUC_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_MASSAppraisal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_370_AppRatios1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_372_HybridMdl1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_371_CompSales1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_024_DescStat_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_393_DescTables_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_397_DSSList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem64 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_153_LinReg1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator100 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_373_MultRegApp1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_382_BasMultReg1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_157_MultReg_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_286_MultRegSC1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator94 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_015_NonLinReg_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator97 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_096_AppraisalRatio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_136_Comparables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_171_Hybrid_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Clustering As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_007_FCluster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_006_HCluster_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_008_KCluster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_009_MCluster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_010_RCluster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Correlation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_374_Corr1f As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_153_LinReg_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_056_CorrMat_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_303_PtBiserialCorr9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator109 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_302_BoxCoxLinReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_044_CanCorr_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_049_ItemAn1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_307_BlandAltman81 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_121_LinsCCC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator103 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_398_CircCorr1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_CurveFitting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_177_CurveFitGen_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_394_FracPolyReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_306_MicMent1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_017_CurveFitRPF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_018_CurveFitRPS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_020_CurveFitSF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator110 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_356_RefInt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_015_NonLinReg_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_013_CurveFitRPFM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_014_CurveFitRPSM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_011_FunctionPlot_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_019_ScatPlotMatCF_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_DescriptiveStats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_024_DescStat_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_393_DescTables_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_397_DSSL2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_164_CrossTab_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_166_FreqTables_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem68 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_300_BoxCox_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_023_DataScreening_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_287_DataSim_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_311_OutlierTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_331_NormalityTests As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator64 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_106_AUC_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_261_Circular_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_186_TolInt_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator69 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_165_DescTables_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_DOE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_304_RandLists As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_104_DOEBIB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_029_DOEFF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_099_DOELS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_030_DOERS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_031_DOESD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_032_DOET As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_033_DOE2L As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_086_DOEDG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_105_DOEDO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_027_DOE2LD_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_028_RSReg_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_DiagnosticTests As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_172_BinDiagSingle1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_175_BinDiagClus1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_173_BinDiag2Sam1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_174_BinDiagPair1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator118 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_377_ROC_One1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator113 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_379_TwoROCpaired1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_378_TwoROCIndGrp1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator114 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_182_ROC1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_DistFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_101_BetaFit1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_102_DistFit1f As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_100_GammaFit1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator101 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_311_GrubbsTest1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_331_NormTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator115 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem92 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_340_PPNorm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_341_PPWei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator46 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_345_PPCS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_343_PPEx As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_344_PPGam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_346_PPHalfNorm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_347_PPLN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_342_PPUni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator116 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_348_PPComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator92 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Forecasting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_034_ARIMA_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_036_AutoARMA_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_035_AutoCorr_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_037_CrossCorr_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_038_TSDecomp_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_039_TSESH_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_040_TSEST_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_041_TSESTS_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator45 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_318_PReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem65 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_334_RunsAnalysis_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_ItemAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_049_ItemAn1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_050_IRA1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_MetaAnal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_179_MetaCProp_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_181_MetaHazRat_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_180_MetaMeans_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_178_MetaProp_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_MethodComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_307_BlandAlt1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator82 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_308_DemReg1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_395_PasBabReg1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator111 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_121_LinsCCC1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator83 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_311_Grubbs1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_331_NormTest1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_MixedModels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_288_MixModGen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_201_MixModNoRM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_202_MixModRM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_203_MixModRC_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Multivariate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_048_Factor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_053_PCA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator112 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_044_CanCorr_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_047_ECov As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_046_Discrim_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_155_Hotell1_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_154_Hotell2_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_004_MANOVA_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_045_CA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_003_LogLin1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_052_MDS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_NonDetects As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_262_NDAnova1e As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_263_NDReg1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator105 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_OperRes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_361_LP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_084_LinProg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_362_MILP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_363_QP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator66 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_365_Assign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_368_MF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_369_MCCF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_366_MST As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_367_SR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_364_Transport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_380_Transship As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Proportions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_057_Prop1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator56 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_332_Prop2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_335_Prop2NI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_336_Prop2Sup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_338_Prop2Eq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_337_Prop2TwoSided As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator55 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_339_McNemar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_351_CPropNI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_349_CpropSup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_350_CPropEQ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_164_CrossTab_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_166_FreqTables_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_305_CochransQ_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_003_LogLin_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_070_MHTest_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_QC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_321_XbarRChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_322_XbarSChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_323_XbarChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator58 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_324_RChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_325_sChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator59 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_326_CUSUMChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_328_EWMAChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_327_MoveAveChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator60 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_329_IndMoveRangeChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_187_LevJenChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator61 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_352_PChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_353_NPChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_354_CChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_355_UChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator62 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_334_RunsAnalysis_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_330_Capability2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_333_LagPlot_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_063_ParetoCharts2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_085_RRStudy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_186_TolInt_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator98 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_375_AccSamp1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_376_AccptSamOCC1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator99 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_RefIntervals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_399_RefInt1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_356_RefIntOneX1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator108 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_396_PassBabMedReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator104 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_186_TolInt1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Linear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_153_LinReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_302_BoxCoxLReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_396_PasBabReg21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Multiple As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_157_MultReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_382_BasMultReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator75 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_098_PrinCompR1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_263_NonDetReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_028_RSReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_097_RidR1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_158_RobReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator76 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_373_MultRegApp1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_286_MultRegSC1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator71 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_156_MR20131 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Logistic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_390_LogReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_381_ConLogReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator74 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_046_Discrim1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_083_Probit1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator70 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_161_LogReg20091 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Cox As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_162_CoxReg1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_103_WeiReg1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator79 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_083_Probit1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator72 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Regression_Count As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_160_PoiReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_389_ZIPoiReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator107 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_383_NegBinReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_386_ZINBReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator77 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_384_GeoReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_MethodComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_308_DemReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_395_PasBabReg11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_263_NDReg1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Nonlinear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_015_NonLinReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator80 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_177_CurveFitGen1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_306_MicMent1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_020_CurveFitSumFunc1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator73 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_394_FracPoly1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_017_CurveFitRPF1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_018_CurveFitRPS1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_318_HarmReg1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator81 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_013_RatioPolyFitM1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_014_RatioPolySearchM1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Survival As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_162_CoxReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_103_WeiReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator78 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_083_Probit1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_Subset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_054_APReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_061_SWReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_159_SubSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_058_VarSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_381_CLR0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_162_CoxReg_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_046_Discrim_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_384_GeoReg0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_390_LogReg_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_383_NegBinReg0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_160_PoiReg_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Regression_TimeSeries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_286_MultRegSC1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_318_HarmReg1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator96 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_385_TSLS1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Reliability As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_147_CumInc1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_150_KapMeier1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_151_LifeTable1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator88 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_162_CoxReg1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_103_WeibullReg1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator89 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_101_BetaFit1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_102_WeibullFit1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_100_GammaFit1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator90 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_070_MHTest1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_083_Probit1e As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator91 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_186_TolInt1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator128 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_139_SurvParmConvTool1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_184_TimeCalc1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_ROC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_377_ROC_One1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator106 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_379_TwoROCpaired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_378_TwoROCIndGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator95 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_182_ROC1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Survey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_164_ConTables1a As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_166_FreqTables1g As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_305_CochransQ1g As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator119 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_393_SummaryTables1f As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_397_SumLists123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator120 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_003_LogLin1f As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator121 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_049_ItemAnal1f As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator102 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_023_Screen1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator122 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_165_DescTablesRetired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Survival As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_147_CumInc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_150_KapMeier_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_151_LifeTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_162_CoxReg_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_103_WeibullReg_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_101_BetaFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_102_WeibullFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_100_GammaFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_070_MHTest_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_083_Probit_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSpacer As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_186_TolInt_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator129 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_139_SurvParmConvTool_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_184_TimeCalc_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_TimeSeries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_034_AIRMA1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_036_AutoARMA1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TheoARMA1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator84 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_035_AutoCorr1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_037_CrossCorr1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_SpecAnalysis1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator85 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_038_Decomp1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_039_ExpSmth1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_040_ExpSmthTrnd1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_041_ExpSmthTrndSeas1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator86 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_318_HarmReg1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator87 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_334_Runs1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_TTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_051_TTest1_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_021_TTestPaired_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_313_PairedTNI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_312_PairedTEq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_012_TTest2_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_016_TTest2MSD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_316_TTest2NI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_317_TTestEQ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_301_BoxCox1Way_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_307_BlandAltman82 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_155_Hotell1_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_154_Hotell2_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_027_DOE2LD_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_145_CrossOver As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_TwoWayTables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_164_CrossTabs1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_166_FreqTables_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator93 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_305_CochQ1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_003_LogLin1e As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_070_ManHan1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem79 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_FindProc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_BarCharts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_087_BarChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_109_BarChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_309_3DBarChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_310_3DBarChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_063_ParetoCharts_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_307_BlandAltman7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_BoxPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_074_BoxPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_110_BoxPlot2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_116_CombPlot_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_117_CombPlot2_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_Circular As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_261_Circular_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_261_Circular_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem69 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_089_PieChart_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Contour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_075_ContourPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_092_3DSurfacePlot_1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_028_RSReg1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_CurveFitting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_177_CurveFitGen_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_306_MicMent2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_019_ScatPlotMatCF_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_011_FunctionPlot_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_006_HCluster_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_DensityPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_082_DensityPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_114_DensityPlot2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem41 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_116_CombPlot_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_117_CombPlot2_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_DotPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_076_DotPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_112_DotPlot2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_116_CombPlot_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_117_CombPlot2_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_ErrorBarCharts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_088_ErrorBarCharts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_111_ErrorBarCharts2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_391_ErrorBarChartsSum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_392_ErrorBarCharts2Sum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator47 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_387_ScatPlotError_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_388_ScatPlotErrorSummary_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator68 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_116_CombPlot_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_117_CombPlot2_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_Forecasting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Autocorr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_035_AutoCorr_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_034_ARIMA_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_036_AutoARMA_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Crosscorr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_037_CrossCorr_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_035_AutoCorr_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_037_CrossCorr_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Decomp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_038_TSDecomp_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Forecast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_034_ARIMA_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_036_AutoARMA_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_038_TSDecomp_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_039_TSESH_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_040_TSEST_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_041_TSESTS_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_333_LagPlot_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_PartialAutocorr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_035_AutoCorr_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Periodograms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Runs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_334_RunsAnalysis_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_SerialCorrelation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_153_LinReg1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem86 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_157_MultReg1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_382_BasMultReg1e As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_286_MultRegSC1e As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_158_RobReg1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_159_SubSel2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_Forecasting_Spectrum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_ForestPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_179_MetaCProp_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_181_MetaHazRat_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_180_MetaMeans_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_178_MetaProp_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_011_FunctionPlot_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_Histograms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_078_Histogram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_176_HistogramComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_115_HistogramComp2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem70 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_116_CombPlot_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_117_CombPlot2_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem73 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_261_Circular_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_330_Capability3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_150_KapMeier_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_LinePlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_118_LinePlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_119_LinePlot2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator41 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_314_3DLineChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_315_3DLineChart2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_120_MosaicPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_PercentilePlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_079_PctPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_113_PctPlot2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_116_CombPlot_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_117_CombPlot2_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_089_PieChart_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem63 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_ProbabilityPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_340_NormProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_341_WeibullProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_345_ChiSquareProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_343_ExponentialProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_344_GammaProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_346_HalfNormalProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_347_LognormalProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_342_UniformProbPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem80 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_348_ProbPlotCompare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_QCCharts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_321_XbarRChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_322_XbarSChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_323_XbarChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_324_RChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_325_sChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem81 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_326_CUSUMChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_327_MoveAveChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_328_EWMAChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem82 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_329_IndMoveRangeChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_187_LevJenChart_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem83 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_352_PChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_353_NPChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_354_CChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_355_UChart1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem84 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_330_Capability1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_333_LagPlot_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_063_ParetoCharts_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_334_RunsAnalysis_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_ROC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_377_ROC_One1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_379_TwoROCpaired2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_378_TwoROCIndGrp2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator130 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_182_ROCCurve_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_ScatterPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_081_ScatPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_091_3DScatPlot_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem54 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_387_ScatPlotError_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_388_ScatPlotErrorSummary_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem44 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_107_ScatPlotMat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_019_ScatPlotMatCF_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator67 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_333_LagPlot_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_StemLeaf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_319_StemLeaf0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_320_StemLeafBB3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_SurfacePlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_092_3DSurfacePlot_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_075_ContourPlot2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_028_RSReg1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator49 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_TimeSeries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Autocorr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_035_AutoCorr_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_034_ARIMA_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_036_AutoARMA_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Crosscorr2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_037_CrossCorr_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_035_AutoCorr_4b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_037_CrossCorr_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Decomp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_038_TSDecomp_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Forecast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_034_ARIMA_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_036_AutoARMA_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_038_TSDecomp_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_039_TSESH_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_040_TSEST_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_041_TSESTS_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_333_LagPlot_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_PartialAutocorr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_035_AutoCorr_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Periodograms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_4b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Runs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_334_RunsAnalysis_3b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_SerialCorrelation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_153_LinReg1c2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator131 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_157_MultReg1c2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_382_BasMultReg1e2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_286_MultRegSC1e2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_158_RobReg1c2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_159_SubSel2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Graphics_TimeSeries_Spectrum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_042_TSSA_2b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_043_TSARMA_4b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator63 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_3DPlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_091_3DScatPlot_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_092_3DSurfacePlot_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator43 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_309_3DBarChart_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_310_3DBarChart2_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator42 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_314_3DLineChart_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_315_3DLineChart2_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator57 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Graphics_FindProc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Nonparametrics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_305_CochransQ_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_005_OneWay23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_147_CumInc_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator132 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_005_OneWay2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_005_OneWay4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator133 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_001_ANOVA2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator44 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_150_KapMeier_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Nonparametrics_KTau As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_374_Corr1h As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_164_CrossTabs1c As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Nonparametrics_KS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_012_TTest2_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem85 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_024_DescStat_1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_331_NormalityTests_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_186_TolInt_1b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_005_ANOVA1W_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator117 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_150_KapMeier_5b As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem75 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Nonparametrics_MWU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_012_TTest2_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_316_TTest2NI2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_317_TTestEQ2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Nonparametrics_McNemar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_339_McNemar_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_350_CPropEQ_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_164_CrossTabs1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_305_CochransQ_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_262_NonDetects_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Nonparametrics_Rand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_051_1STTest123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_021_PrdTTest123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_012_2STtest123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator126 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_153_LinReg123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator123 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_177_CFGen12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_306_MicMen122 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator124 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_155_Hotel1s123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_154_Hotel2123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator125 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_150_KapMir123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Nonparametrics_ROC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_377_ROC_One1d As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_379_TwoROCpaired_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_378_TwoROCIndGrp_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_334_RunsAnalysis_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem78 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Nonparametrics_Sign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_051_TTest23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_021_PairTest23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Analysis_Nonparametrics_Spearman As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_374_Corr1g As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_056_CorrMat_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_153_LinReg_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator127 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Analysis_Nonparametrics_Wilcoxon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_051_TTest1_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents P_021_TTestPaired_2 As System.Windows.Forms.ToolStripMenuItem

    Private ProcNames As String()
    Private FirstIndex As Integer
    Private SecondIndex As Integer
    Private ThirdIndex As Integer
    Friend Records As Charting.PlotData.VariableInfo()
    Private FourthIndex As Integer
    Private FifthIndex As Integer
    Private SixthIndex As Integer
    Public ProcIdNum As Integer
    Public NumFields As Integer
    Private SeventhIndex As Integer
    Private EighthIndex As Integer
    Private TimestampTicks As Long
    Public PrevTab As Integer
    Public CurrentTab As Integer
    Private StateHolder As Charting.PlotData.GuideState
    Public ITabCaption As String
    Public Checkbox1 As RENLEVO1.CheckBoxNC()
    Public RadioButton1 As RENLEVO1.RadioButtonNC()
    Public PanelBlue1 As RENLEVO1.PanelNC()
    Public Combobox1 As RENLEVO1.ComboBoxNC()
    Public Label1 As RENLEVO1.LabelNC()
    Public Listbox1 As RENLEVO1.ListBoxNC()
    Public CheckedListbox1 As System.Windows.Forms.CheckedListBox()
    Public Picturebox1 As RENLEVO1.PictureBoxNC()
    Public TabPage1 As System.Windows.Forms.TabPage()
    Public Textbox1 As RENLEVO1.TextBoxNC()
    Public Spreadsheet As FarPoint.Win.Spread.FpSpread()
    Public SpreadsheetPanel As RENLEVO1.PanelBlueBorder()
    Public DateTime1 As System.Windows.Forms.DateTimePicker()
    Public Button1 As RENLEVO1.ButtonNC()
    Public Button2 As RENLEVO1.ButtonNC()
    Public Button3 As RENLEVO1.ButtonNC()
    Public Button4 As RENLEVO1.ButtonNC()
    Public TabButtonPanel1 As RENLEVO1.PanelCurvedNC()
    Public TabButton1 As RENLEVO1.ButtonNC()
    Public TabSpacerSilver1 As RENLEVO1.PanelNC()
    Public TabSpacerSilverInside1 As RENLEVO1.PanelNC()
    Public TabSpacerWhite1 As RENLEVO1.PanelNC()
    Private LayoutFlag As Boolean
    Public LayoutPanel1 As RENLEVO1.PanelNC()
    Public LayoutPanel2 As RENLEVO1.PanelNC()
    Public HeadingPanel1 As RENLEVO1.HeadingUnderline()
    Public HeadingPanel2 As RENLEVO1.HeadingLine()
    Friend WithEvents RecentList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FavoritesList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CurrentsList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SplitContainerTabs As RENLEVO1.SplitContainerNC
    Friend WithEvents CategoryTab As RENLEVO1.SplitContainerNC
    Friend WithEvents CategoryTitlePanel As RENLEVO1.PanelNC
    Friend WithEvents TabButtonBackPanel As RENLEVO1.PanelNC
    Friend WithEvents TabButtonHostPanel As RENLEVO1.PanelNC
    Friend WithEvents TabTopSpacer As RENLEVO1.PanelNC
    Friend WithEvents TabSpacerSilverInside As RENLEVO1.PanelNC
    Friend WithEvents HeadingPanelTitle As RENLEVO1.HeadingUnderline
    Friend WithEvents Panel_ButtonList_Layout As RENLEVO1.PanelNC
    Friend WithEvents TabButton_Help As RENLEVO1.ButtonNC
    Friend WithEvents TabButton_Tab As RENLEVO1.ButtonNC
    Friend WithEvents Label_Status As RENLEVO1.LabelNC
    Friend WithEvents Label_Initialize As RENLEVO1.LabelNC
    Friend WithEvents Button_Help As RENLEVO1.ButtonNC
    Friend WithEvents Panel_GuideMe_Start As RENLEVO1.PanelNC
    Friend WithEvents Button_GuideMe_start As RENLEVO1.ButtonNC
    Friend WithEvents RadioBtn_GuideMe_Forward As RENLEVO1.RadioButtonNC
    Friend WithEvents RadioBtn_GuideMe_Backward As RENLEVO1.RadioButtonNC
    Friend WithEvents Label_GuideMe As RENLEVO1.LabelNC
    Friend WithEvents PanelHeaderD As RENLEVO1.PanelNC
    Friend WithEvents ControlBox_left As RENLEVO1.PanelNC
    Friend WithEvents Panel32 As RENLEVO1.PanelCurvedNC
    Friend WithEvents Panel37 As RENLEVO1.PanelNC
    Friend WithEvents PanelPin As RENLEVO1.ButtonNC
    Friend WithEvents PanelOptionsPinButton As RENLEVO1.CheckBoxNC
    Friend WithEvents HelpBox As RENLEVO1.PanelNC
    Friend WithEvents HelpPopup_Textbox1 As RENLEVO1.TextBoxNC
    Friend WithEvents Panel_Analysis_NumBox As RENLEVO1.LabelNC
    Friend WithEvents EditButton As RENLEVO1.ButtonOrange
    Friend WithEvents FileButton As RENLEVO1.ButtonOrange
    Friend WithEvents ViewButton As RENLEVO1.ButtonOrange
    Friend WithEvents TracingButton As RENLEVO1.ButtonOrange
    Friend WithEvents UtilitiesButton As RENLEVO1.ButtonOrange
    Friend WithEvents ChapterButton As RENLEVO1.ButtonOrange
    Friend WithEvents HelpThisProcButton As RENLEVO1.ButtonOrange
    Friend WithEvents ManualButton As RENLEVO1.ButtonOrange
    Friend WithEvents IndexButton As RENLEVO1.ButtonOrange
    Friend WithEvents SearchButton As RENLEVO1.ButtonOrange
    Friend WithEvents spread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents RichTextBox_TextOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents C1TabControl As RENLEVO1.TabControlNC
    Friend WithEvents chart As Nevron.Chart.WinForm.NChartControl
    Friend WithEvents ThreeDChart As Nevron.Chart.WinForm.NChartControl
    Friend WithEvents wholeoutput As System.Windows.Forms.RichTextBox
    Friend WithEvents layout As RENLEVO1.PanelNC
    Friend WithEvents btnOutput As RENLEVO1.ButtonNC
    Friend WithEvents ButtonBar As RENLEVO1.PanelNC
    Friend WithEvents c1ExcelBook1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Menu_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditProjAddOns_ComputationDemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Tracing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_InputData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_ExportData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_CopyToClipboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCalculateTextOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Manual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Index As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Search As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_SpreadsheetTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuWindow17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuPanelAutoSum As System.Windows.Forms.ToolStripMenuItem
    Public NumTabs As Integer
    Public ActiveTabIndex As Integer
    Public tfilename As String
    Public tdesc As String
    Public TempID As String
    Public MnuWindow As System.Windows.Forms.ToolStripMenuItem()
    Public StopFlag As Boolean
    Friend EventsEnabled As Boolean
    Friend IsDirtyFlag As Boolean
    Friend IsInitialized As Boolean
    Private ModeFlagA As Boolean
    Private ModeCountA As Integer
    Private ModeCountB As Integer
    Private ModeFlagB As Boolean
    Private ModeFlagC As Boolean
    Private ModeFlagD As Boolean
    Private Const MaxTabCount As Integer = 304
    Friend Shadows WindowState As System.Windows.Forms.FormWindowState
    Private LayoutInProgress As Boolean
    Friend ProcessState As Charting.ButtonFactory.LayoutState
    Private _sheetIndex As Integer
    Private HeightBase As Integer
    Friend ResizeFlag As Boolean
    Friend Grid As Charting.ButtonFactory.ClearedValue
End Class
End Namespace
