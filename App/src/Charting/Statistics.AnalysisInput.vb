Namespace Charting
Partial Module Statistics

    ''' <summary>
    ''' The settings and results of one proportion or table procedure: the panel fills it, the computations read and write it and the report writers print from it.
    ''' </summary>
    Partial Public Structure AnalysisInput
        Public A1 As Double
        Public A2 As Double
        Public Alpha As Double
        Public Alpha_one_sided As Double
        Public AlphaText As String
        Public AlphaValue As Double
        Public AlternativeType As Double
        Public AnovaFlag As Integer
        Public ApplyEditFormats As Integer
        Public ArCL As Double
        Public B1 As Double
        Public B2 As Double
        Public Bargraph_Plot As Integer
        Public BayesianFlag As Integer
        Public BorderThicknessDesignTable As Integer
        Public CaFlag As Integer
        Public Calc1Phat As Integer
        Public Calc1Val As Double
        Public Calc2Phat As Integer
        Public CalcTest1 As Integer
        Public CalcTest2 As Integer
        Public CalcTest3 As Integer
        Public Calculated As Double
        Public Caption As String
        Public CauseFlag As Integer
        Public CauseName As String
        Public CauseTitle As String
        Public cb_P1 As StatTypes.P2ScoreType
        Public cb_P1_p2aSt As StatTypes.P2ScoreType
        Public cb_P2 As StatTypes.P2ScoreType
        Public cb_P2Pooled As StatTypes.P2ScoreType
        Public cb_ReDo As StatTypes.P2ScoreType
        Public ce_diffUCL_p2a_tot As Double
        Public ce_LLpValue As Double
        Public ce_LUpValue As Double
        Public ce_N_Beta_mdes As Double
        Public ce_negtzvalueObs As Double
        Public ce_zValueForDiffLCL_p2a_tot As Double
        Public Cell11 As Double
        Public Cell12 As Double
        Public Cell21 As Double
        Public Cell22 As Double
        Public CFmt As String
        Public ChangeBFactor As Integer
        Public ChangeCV As Integer
        Public ChangeHeaderRow As Integer
        Public ChangeLabelMin As Integer
        Public ChangeMaximum As Integer
        Public ChangeMinimum As Integer
        Public ChannelName As String
        Public ChartFlag As Integer
        Public ChkCI As Integer
        Public ChkDiffTest As Integer
        Public ChkFPC As Integer
        Public ChkNTwo As Integer
        Public ChkNTwoProp As Integer
        Public ChkOddsScript As Integer
        Public ChkPower As Integer
        Public ChkPowerDetail As Integer
        Public ChkQuatScript As Integer
        Public ChkSE1 As Integer
        Public ChkSE2 As Integer
        Public ChkSecAltScript As Integer
        Public ChkSecScript As Integer
        Public ChkShowAll As Integer
        Public ChkTertScript As Integer
        Public ChkTTestCreateR As Integer
        Public ChkTTestPowerPooledSD As Integer
        Public ChkTwoSampleEffect As Integer
        Public ChkTwoSamplePowerTable As Integer
        Public ChkVarMulti As Integer
        Public ChkVarPooled1 As Integer
        Public ChkVarPooled2 As Integer
        Public ChkVarPooledS As Integer
        Public ChkVarPooledT As Integer
        Public ChkWtdOddsScript As Integer
        Public ChkZTest As Integer
        Public CI_Assumptions As Integer
        Public CI_Instructions As Integer
        Public CI_Method As Integer
        Public CI_Results As Integer
        Public CIDisplay As Integer
        Public CmbAdjustmentList As Integer
        Public CmbAdjustmentList3 As Integer
        Public CmbCompList As Integer
        Public CmbComputeList As Integer
        Public CmbSampleList As Integer
        Public Col1Proportion As Double
        Public Col1Total As Double
        Public Col2Total As Double
        Public ColHead1 As String
        Public ColHead2 As String
        Public ColumnFlag As Integer
        Public ColumnHeading As String
        Public ColumnIndex As Integer
        Public ColumnLabel1 As String
        Public ColumnLabel2 As String
        Public ColumnVariable As String
        Public ConCI As EquivalenceTests.ConLimType
        Public Condition1 As Integer
        Public Condition10 As Integer
        Public Condition11 As Integer
        Public Condition115 As Integer
        Public Condition116 As Integer
        Public Condition117 As Integer
        Public Condition118 As Integer
        Public Condition119 As Integer
        Public Condition12 As Integer
        Public Condition120 As Integer
        Public Condition13 As Integer
        Public Condition131 As Integer
        Public Condition132 As Integer
        Public Condition133 As Integer
        Public Condition134 As Integer
        Public Condition135 As Integer
        Public Condition136 As Integer
        Public Condition14 As Integer
        Public Condition147 As Integer
        Public Condition148 As Integer
        Public Condition149 As Integer
        Public Condition15 As Integer
        Public Condition150 As Integer
        Public Condition151 As Integer
        Public Condition152 As Integer
        Public Condition16 As Integer
        Public Condition163 As Integer
        Public Condition164 As Integer
        Public Condition165 As Integer
        Public Condition166 As Integer
        Public Condition167 As Integer
        Public Condition168 As Integer
        Public Condition17 As Integer
        Public Condition18 As Integer
        Public Condition19 As Integer
        Public Condition2 As Integer
        Public Condition20 As Integer
        Public Condition21 As Integer
        Public Condition22 As Integer
        Public Condition23 As Integer
        Public Condition24 As Integer
        Public Condition25 As Integer
        Public Condition26 As Integer
        Public Condition27 As Integer
        Public Condition28 As Integer
        Public Condition29 As Integer
        Public Condition3 As Integer
        Public Condition30 As Integer
        Public Condition31 As Integer
        Public Condition32 As Integer
        Public Condition33 As Integer
        Public Condition34 As Integer
        Public Condition35 As Integer
        Public Condition36 As Integer
        Public Condition37 As Integer
        Public Condition38 As Integer
        Public Condition39 As Integer
        Public Condition4 As Integer
        Public Condition40 As Integer
        Public Condition41 As Integer
        Public Condition42 As Integer
        Public Condition5 As Integer
        Public Condition55 As Integer
        Public Condition56 As Integer
        Public Condition57 As Integer
        Public Condition58 As Integer
        Public Condition59 As Integer
        Public Condition6 As Integer
        Public Condition60 As Integer
        Public Condition7 As Integer
        Public Condition8 As Integer
        Public Condition9 As Integer
        Public ConditionsTitle As Integer
        Public ConfidenceOption As Double
        Public ConfidenceTitle As String
        Public ConfLevelList As Integer
        Public ConLim0 As EquivalenceTests.ConLimType
        Public ConLim1 As EquivalenceTests.ConLimType
        Public ConLim103 As EquivalenceTests.ConLimType
        Public ConLim119 As EquivalenceTests.ConLimType
        Public ConLim120 As EquivalenceTests.ConLimType
        Public ConLim19 As EquivalenceTests.ConLimType
        Public ConLim2 As EquivalenceTests.ConLimType
        Public ConLim20 As EquivalenceTests.ConLimType
        Public ConLim203 As EquivalenceTests.ConLimType
        Public ConLim219 As EquivalenceTests.ConLimType
        Public ConLim3 As EquivalenceTests.ConLimType
        Public ConLim5 As EquivalenceTests.ConLimType
        Public ConLim6 As EquivalenceTests.ConLimType
        Public ConLim9 As EquivalenceTests.ConLimType
        Public ConstantFormat As String
        Public CornerLabel As String
        Public CorrectionAdjust As Double
        Public CorrectionType As Double
        Public Count1 As Integer
        Public Count2 As Integer
        Public CountFormat As String
        Public Counts As CountsType
        Public CovarianceFormat As String
        Public CreateOutput As Integer
        Public CurrentLine As Integer
        Public CurrentRowError As Integer
        Public cw_Active_P1 As Double
        Public cw_Active_P1n As Double
        Public cw_AlphaLabel As String
        Public cw_Bootstrap As Double
        Public cw_DF As Double
        Public cw_Diff_N_P1_P2 As Double
        Public cw_Dropped_P1 As Double
        Public cw_Dropped_P1n As Double
        Public cw_Dropped_p2a As Double
        Public cw_Endogenous_1_NonmissingN As Double
        Public cw_Endogenous_1_Var_label As String
        Public cw_Endogenous_1_Vars As Double
        Public cw_Endogenous_1_Vrs_Active As Double
        Public cw_Endogenous_2_NonmissingN As Double
        Public cw_Endogenous_2_Vars As Double
        Public cw_Endogenous_2_Vrs_Active As Double
        Public cw_HA_alt As String
        Public cw_Independent_1_Var_label As String
        Public cw_MI_N_diffp As Double
        Public cw_MI_N_diffp_p2a As Double
        Public cw_MI_N_ZPooled As Double
        Public cw_MI_p2a_P1 As Double
        Public cw_Model_p1 As Integer
        Public cw_N_diffLCL As Double
        Public cw_N_diffP As Double
        Public cw_N_diffseP As Double
        Public cw_N_diffUCL As Double
        Public cw_N_Endogenous_2_Vars As Double
        Public cw_N_P1successes As Double
        Public cw_N_P2successes As Double
        Public cw_N_power As Double
        Public cw_N_zdifflist As Double
        Public cw_N_Zexact As Double
        Public cw_P2Label As String
        Public cw_Power2 As Double
        Public cw_Sample1Label As String
        Public cw_Sample2Label As String
        Public cw_T As Double
        Public DecimalPointDec As Integer
        Public DesignRuler As PlotData.RulerType
        Public DeviationFormat As String
        Public df As Double
        Public DfCorrected As Double
        Public DfError As Double
        Public DifferenceInprops_Plot As Integer
        Public DiffFormat As String
        Public DiffInterval1 As StatTypes.P2ScoreType
        Public DiffInterval2 As StatTypes.P2ScoreType
        Public DiffLimits1 As EquivalenceTests.ConLimType
        Public DiffLimits2 As EquivalenceTests.ConLimType
        Public DiffLimits3 As EquivalenceTests.ConLimType
        Public DiffLimits4 As EquivalenceTests.ConLimType
        Public DiffLimits5 As EquivalenceTests.ConLimType
        Public DiffLimits6 As EquivalenceTests.ConLimType
        Public DiffLimits7 As EquivalenceTests.ConLimType
        Public DiffMargin As Double
        Public DiffMarginLower As Double
        Public DiffMarginUpper As Double
        Public DiffNCPV_Plot As Integer
        Public DiffStat1 As Double
        Public DiffStat2 As Double
        Public DiffStat3 As Double
        Public DiffTestFlag1 As Double
        Public DiffTestFlag2 As Double
        Public DiffTestFlag3 As Double
        Public DoEquality As Double
        Public dpi1 As Double
        Public dpi2 As Double
        Public EffectFlag As Integer
        Public EffectName As String
        Public EffectTitle As String
        Public EFlag As Integer
        Public EntireCorrelations As Double
        Public EpiOption As Double
        Public ES As Double
        Public ESFmt As String
        Public EstdifferenceNCPV_Plot As Integer
        Public Estimate As EstimateType
        Public EstStdErrNCPV_Plot As Integer
        Public ExactDiffMethod0 As Double
        Public ExactDiffMethod1 As Double
        Public ExactDiffMethod2 As Double
        Public ExactOddsMethod0 As Double
        Public ExactOddsMethod1 As Double
        Public ExactRatioMethod0 As Double
        Public ExactRatioMethod1 As Double
        Public ExactRatioMethod2 As Double
        Public ExactTest As ExactTestType
        Public f1 As Double
        Public f2 As Double
        Public FactorFlag As Integer
        Public FactorLabel As String
        Public Failures1 As Double
        Public Failures2 As Double
        Public figureSwitch As Double
        Public FirstFooter As Integer
        Public FractionWith1 As Double
        Public FractionWith2 As Double
        Public FrequencyInterval As StatTypes.P2ScoreType
        Public GeneralFlag As Integer
        Public GlcFlag As Integer
        Public GrandTotal As Double
        Public Group0Format As String
        Public Group1 As Double
        Public Group10 As Double
        Public Group11 As Double
        Public Group12 As Double
        Public Group13 As Double
        Public Group14 As Double
        Public Group15 As Double
        Public Group16 As Double
        Public Group17 As Double
        Public Group18 As Double
        Public Group19 As Double
        Public Group1Format As String
        Public Group1Label As String
        Public Group1Mean As Double
        Public Group1Stat1 As Double
        Public Group1Stat2 As Double
        Public Group1Stat3 As Double
        Public Group2 As Double
        Public Group20 As Double
        Public Group21 As Double
        Public Group22 As Double
        Public Group23 As Double
        Public Group2Label As String
        Public Group2Mean As Double
        Public Group2Stat1 As Double
        Public Group2Stat2 As Double
        Public Group2Stat3 As Double
        Public Group3 As Double
        Public Group4 As Double
        Public Group5 As Double
        Public Group6 As Double
        Public Group7 As Double
        Public Group8 As Double
        Public Group9 As Double
        Public GroupFlag As Integer
        Public GroupLabel As String
        Public GroupOneFirstOther1 As Integer
        Public GroupOneFirstOther2 As Integer
        Public GroupOneFirstOther3 As Integer
        Public GroupOneFirstOther4 As Integer
        Public GroupOneFirstOther5 As Integer
        Public GroupOneFirstOther6 As Integer
        Public GroupOneFirstZero1 As Integer
        Public GroupOneFirstZero2 As Integer
        Public GroupOneFirstZero3 As Integer
        Public GroupOneFirstZero4 As Integer
        Public GroupOneFirstZero5 As Integer
        Public GroupOneFirstZero6 As Integer
        Public GroupOneSecondOther1 As Integer
        Public GroupOneSecondOther2 As Integer
        Public GroupOneSecondOther3 As Integer
        Public GroupOneSecondOther4 As Integer
        Public GroupOneSecondOther5 As Integer
        Public GroupOneSecondOther6 As Integer
        Public GroupOneSecondZero1 As Integer
        Public GroupOneSecondZero2 As Integer
        Public GroupOneSecondZero3 As Integer
        Public GroupOneSecondZero4 As Integer
        Public GroupOneSecondZero5 As Integer
        Public GroupOneSecondZero6 As Integer
        Public GroupOneThirdOther1 As Integer
        Public GroupOneThirdOther2 As Integer
        Public GroupOneThirdOther3 As Integer
        Public GroupOneThirdOther4 As Integer
        Public GroupOneThirdZero1 As Integer
        Public GroupOneThirdZero2 As Integer
        Public GroupOneThirdZero3 As Integer
        Public GroupOneThirdZero4 As Integer
        Public GroupTwoFirstOther1 As Integer
        Public GroupTwoFirstOther2 As Integer
        Public GroupTwoFirstOther3 As Integer
        Public GroupTwoFirstOther4 As Integer
        Public GroupTwoFirstOther5 As Integer
        Public GroupTwoFirstOther6 As Integer
        Public GroupTwoFirstZero1 As Integer
        Public GroupTwoFirstZero2 As Integer
        Public GroupTwoFirstZero3 As Integer
        Public GroupTwoFirstZero4 As Integer
        Public GroupTwoFirstZero5 As Integer
        Public GroupTwoFirstZero6 As Integer
        Public GroupTwoSecondOther1 As Integer
        Public GroupTwoSecondOther2 As Integer
        Public GroupTwoSecondOther3 As Integer
        Public GroupTwoSecondOther4 As Integer
        Public GroupTwoSecondOther5 As Integer
        Public GroupTwoSecondOther6 As Integer
        Public GroupTwoSecondZero1 As Integer
        Public GroupTwoSecondZero2 As Integer
        Public GroupTwoSecondZero3 As Integer
        Public GroupTwoSecondZero4 As Integer
        Public GroupTwoSecondZero5 As Integer
        Public GroupTwoSecondZero6 As Integer
        Public GroupTwoThirdOther1 As Integer
        Public GroupTwoThirdOther2 As Integer
        Public GroupTwoThirdOther3 As Integer
        Public GroupTwoThirdOther4 As Integer
        Public GroupTwoThirdZero1 As Integer
        Public GroupTwoThirdZero2 As Integer
        Public GroupTwoThirdZero3 As Integer
        Public GroupTwoThirdZero4 As Integer
        Public H0P As Double
        Public H0PText As String
        Public HeaderShown0 As Double
        Public HeaderShown1 As Double
        Public HeaderShown2 As Double
        Public HeaderSuffix As String
        Public HeartDiffmean As StatTypes.P2ScoreType
        Public HeartLogDifMeanO As StatTypes.P2ScoreType
        Public HeartLogMeanO As StatTypes.P2ScoreType
        Public HeartLogSlabDifOCI As EquivalenceTests.ConLimType
        Public HeartMean As StatTypes.P2ScoreType
        Public HeartMeanConv As EquivalenceTests.ConLimType
        Public HeartMeanHR As EquivalenceTests.ConLimType
        Public HeartMeanMSD As EquivalenceTests.ConLimType
        Public HeartMeanMSDBoot As Double
        Public HeartMeanMSDBootExact As String
        Public HeartMeanMSDExact As Double
        Public HeartMeanO As EquivalenceTests.ConLimType
        Public HeartMeanSigma As EquivalenceTests.ConLimType
        Public HeartMeanSlab As EquivalenceTests.ConLimType
        Public HeartMeanW2 As EquivalenceTests.ConLimType
        Public HeartPValue As String
        Public HeartSlabDifCI As EquivalenceTests.ConLimType
        Public HeartSlabDifO As EquivalenceTests.ConLimType
        Public HeartSlabDifSlab As EquivalenceTests.ConLimType
        Public HeartSlabDifW2 As EquivalenceTests.ConLimType
        Public HeartSlabSlopeO As EquivalenceTests.ConLimType
        Public HeartSlabSlopeW2 As EquivalenceTests.ConLimType
        Public HeartStats As HeartStatsType
        Public HeartStdDev As HeartStdDevType
        Public HieAbsd As Double
        Public HypothesisCount As Integer
        Public HypothesizedValue As Double
        Public HypSign As Integer
        Public HypTestOption As Double
        Public IndividualProps_Plot As Integer
        Public InputCorrelations As Double
        Public InputType As Double
        Public InputValues As InputValuesType
        Public LabelFormat As String
        Public Labels As Integer
        Public Labels_Subtitle_Grp As Integer
        Public Labels_Tab As Integer
        Public Labels_Var1_Title_Grp As Integer
        Public Labels_Var2_Title_Grp As Integer
        Public LblBFactor As Integer
        Public LblNTwoCaption As Integer
        Public LblTwoSampleMin As Integer
        Public LevelFlag As Integer
        Public Limits As StatTypes.P2ScoreType
        Public Line30 As String
        Public Line31 As String
        Public Line41b As String
        Public Line41c As String
        Public LogLH As Double
        Public m_Chi_Sq As TestResultTypes.Hypo2Type
        Public m_Hypo2 As TestResultTypes.Hypo2Type
        Public m_SOF As Double
        Public MaFlag As Integer
        Public ManualSolve As Integer
        Public MarginCorrectionTableCell As String
        Public MaxDiffNCPV_Plot As Integer
        Public MaxDiffprops_Plot As Integer
        Public MaxNFlag As Integer
        Public MeanFormat As String
        Public Measure02 As Double
        Public Measure03 As Double
        Public Measure04 As Double
        Public Measure05 As Double
        Public Measure06 As Double
        Public Measure07 As Double
        Public Measure08 As Double
        Public Measure09 As Double
        Public Measure10 As Double
        Public MH4ResRow As Integer
        Public MH5ResRow As Integer
        Public MHCIRow As Integer
        Public MixedFlag As Integer
        Public MrHdrRowBS1_2 As Integer
        Public N As Double
        Public N1 As Integer
        Public N2 As Integer
        Public NonParametricCI As Double
        Public NonParametricLine As Integer
        Public NTwoSampleResInterval As Integer
        Public NullHypDiff As Double
        Public NumberFormat As String
        Public NumberOfGroups As Integer
        Public NumberOfSI As Integer
        Public NumFormats As Integer
        Public NumSamples As Integer
        Public NumTrials As Integer
        Public nvars As Double
        Public OddsBFactor As Integer
        Public OddsCV As Integer
        Public OddsHeaderRow As Integer
        Public OddsIntervalLimits1 As EquivalenceTests.ConLimType
        Public OddsIntervalLimits2 As EquivalenceTests.ConLimType
        Public OddsLabelMin As Integer
        Public OddsMargin As Double
        Public OddsMaximum As Integer
        Public OddsMinimum As Integer
        Public OddsTestFlag1 As Double
        Public OddsTestFlag2 As Double
        Public Opt1 As Integer
        Public Opt10 As Integer
        Public Opt100 As Integer
        Public Opt101 As Integer
        Public Opt102 As Integer
        Public Opt103 As Integer
        Public Opt104 As Integer
        Public Opt105 As Integer
        Public Opt106 As Integer
        Public Opt107 As Integer
        Public Opt108 As Integer
        Public Opt109 As Integer
        Public Opt11 As Integer
        Public Opt110 As Integer
        Public Opt111 As Integer
        Public Opt112 As Integer
        Public Opt113 As Integer
        Public Opt114 As Integer
        Public Opt115 As Integer
        Public Opt116 As Integer
        Public Opt117 As Integer
        Public Opt118 As Integer
        Public Opt119 As Integer
        Public Opt12 As Integer
        Public Opt120 As Integer
        Public Opt121 As Integer
        Public Opt122 As Integer
        Public Opt123 As Integer
        Public Opt124 As Integer
        Public Opt125 As Integer
        Public Opt126 As Integer
        Public Opt127 As Integer
        Public Opt128 As Integer
        Public Opt129 As Integer
        Public Opt13 As Integer
        Public Opt130 As Integer
        Public Opt131 As Integer
        Public Opt132 As Integer
        Public Opt133 As Integer
        Public Opt134 As Integer
        Public Opt135 As Integer
        Public Opt136 As Integer
        Public Opt137 As Integer
        Public Opt138 As Integer
        Public Opt139 As Integer
        Public Opt14 As Integer
        Public Opt140 As Integer
        Public Opt141 As Integer
        Public Opt142 As Integer
        Public Opt143 As Integer
        Public Opt144 As Integer
        Public Opt145 As Integer
        Public Opt146 As Integer
        Public Opt147 As Integer
        Public Opt148 As Integer
        Public Opt149 As Integer
        Public Opt15 As Integer
        Public Opt150 As Integer
        Public Opt151 As Integer
        Public Opt152 As Integer
        Public Opt153 As Integer
        Public Opt154 As Integer
        Public Opt155 As Integer
        Public Opt156 As Integer
        Public Opt157 As Integer
        Public Opt158 As Integer
        Public Opt159 As Integer
        Public Opt16 As Integer
        Public Opt160 As Integer
        Public Opt161 As Integer
        Public Opt162 As Integer
        Public Opt163 As Integer
        Public Opt164 As Integer
        Public Opt165 As Integer
        Public Opt166 As Integer
        Public Opt17 As Integer
        Public Opt18 As Integer
        Public Opt19 As Integer
        Public Opt2 As Integer
        Public Opt20 As Integer
        Public Opt21 As Integer
        Public Opt22 As Integer
        Public Opt23 As Integer
        Public Opt24 As Integer
        Public Opt25 As Integer
        Public Opt26 As Integer
        Public Opt27 As Integer
        Public Opt28 As Integer
        Public Opt29 As Integer
        Public Opt3 As Integer
        Public Opt30 As Integer
        Public Opt31 As Integer
        Public Opt32 As Integer
        Public Opt33 As Integer
        Public Opt34 As Integer
        Public Opt35 As Integer
        Public Opt36 As Integer
        Public Opt37 As Integer
        Public Opt38 As Integer
        Public Opt39 As Integer
        Public Opt4 As Integer
        Public Opt40 As Integer
        Public Opt41 As Integer
        Public Opt42 As Integer
        Public Opt43 As Integer
        Public Opt44 As Integer
        Public Opt45 As Integer
        Public Opt46 As Integer
        Public Opt47 As Integer
        Public Opt48 As Integer
        Public Opt49 As Integer
        Public Opt5 As Integer
        Public Opt50 As Integer
        Public Opt51 As Integer
        Public Opt52 As Integer
        Public Opt53 As Integer
        Public Opt54 As Integer
        Public Opt55 As Integer
        Public Opt56 As Integer
        Public Opt57 As Integer
        Public Opt58 As Integer
        Public Opt59 As Integer
        Public Opt6 As Integer
        Public Opt60 As Integer
        Public Opt61 As Integer
        Public Opt62 As Integer
        Public Opt63 As Integer
        Public Opt64 As Integer
        Public Opt65 As Integer
        Public Opt66 As Integer
        Public Opt67 As Integer
        Public Opt68 As Integer
        Public Opt69 As Integer
        Public Opt7 As Integer
        Public Opt70 As Integer
        Public Opt71 As Integer
        Public Opt72 As Integer
        Public Opt73 As Integer
        Public Opt74 As Integer
        Public Opt75 As Integer
        Public Opt76 As Integer
        Public Opt77 As Integer
        Public Opt78 As Integer
        Public Opt79 As Integer
        Public Opt8 As Integer
        Public Opt80 As Integer
        Public Opt81 As Integer
        Public Opt82 As Integer
        Public Opt83 As Integer
        Public Opt84 As Integer
        Public Opt85 As Integer
        Public Opt86 As Integer
        Public Opt87 As Integer
        Public Opt88 As Integer
        Public Opt89 As Integer
        Public Opt9 As Integer
        Public Opt90 As Integer
        Public Opt91 As Integer
        Public Opt92 As Integer
        Public Opt93 As Integer
        Public Opt94 As Integer
        Public Opt95 As Integer
        Public Opt96 As Integer
        Public Opt97 As Integer
        Public Opt98 As Integer
        Public Opt99 As Integer
        Public Options As OptionsType
        Public P0Message As String
        Public p1 As Double
        Public p2 As Double
        Public pagestart As Double
        Public PaperSizeDesc As Integer
        Public ParametricCI As Double
        Public Pareto_Plot As Integer
        Public PartialVariables As Double
        Public PasteResults As Integer
        Public pBinom1 As Integer
        Public pBinom1P As Integer
        Public pBinom2tail As Integer
        Public pBinom2tailP As Integer
        Public pBinomCumLower As Integer
        Public pBinomCumUpper As Integer
        Public pBoth As Integer
        Public Pcon As StatTypes.P2ScoreType
        Public Pconf As StatTypes.P2ScoreType
        Public pCorr1SAsymmetric As Integer
        Public pCorr1SCoverage As Integer
        Public pCorr1SInclude As Integer
        Public pCorr1SNumber As Integer
        Public pCorrelation1S As Integer
        Public pCorrelationPValue As Integer
        Public pdf As Integer
        Public PearsonLine As Integer
        Public Pending As Double
        Public PercentFormat As String
        Public PercentInterval As StatTypes.P2ScoreType
        Public PercentOfColumn As Double
        Public PercentOfRow As Double
        Public PercentOfTable As Double
        Public PercentOfTotal As Double
        Public pFisher As Integer
        Public pFisher2 As Integer
        Public pFisherLeft As Integer
        Public pFisherLeftP As Integer
        Public pFisherRight As Integer
        Public pFisherRightP As Integer
        Public pFreqOneSampleHeader As Integer
        Public pFrequency1Sample As Integer
        Public pG1 As Integer
        Public pG1Borr1 As Integer
        Public pG1Borr2 As Integer
        Public pG1Fix As Integer
        Public pG1P As Integer
        Public pG1Rel As Integer
        Public phie As Double
        Public PhieProb As Double
        Public Pie_Plot As Integer
        Public pMann1 As Integer
        Public pMann10 As Integer
        Public pMann25 As Integer
        Public pMann2Tailed10 As Integer
        Public pMann2Tailed25 As Integer
        Public pMann2Tailed5 As Integer
        Public pMann5 As Integer
        Public pMannCorrect1 As Integer
        Public pMannSU1 As Integer
        Public pMannSU2 As Integer
        Public pMannTable1 As Integer
        Public pMannTable2 As Integer
        Public pMannU1 As Integer
        Public pMannZ1 As Integer
        Public pMannZCorr1 As Integer
        Public pNorm1 As Integer
        Public pNorm1P As Integer
        Public pNorm1Z As Integer
        Public pNorm2Tail As Integer
        Public pNorm2TailP As Integer
        Public pNorm2TailZ As Integer
        Public PooledOption As Integer
        Public PooledP As Double
        Public pPValue As Integer
        Public PR00 As Double
        Public PresentPValue As Integer
        Public PrimaryLimits As StatTypes.P2ScoreType
        Public Prob_G2 As Double
        Public ProbabilityFormat As String
        Public ProbabilityG1Upper As Double
        Public ProbabilityG2Lower As Double
        Public ProbabilityG2Upper As Double
        Public ProbFormat As String
        Public Proc001 As Integer
        Public Proc002 As Integer
        Public Proc003 As Integer
        Public Proc004 As Integer
        Public Proc005 As Integer
        Public Proc006 As Integer
        Public Proc007 As Integer
        Public Proc008 As Integer
        Public Proc009 As Integer
        Public Proc010 As Integer
        Public Proc011 As Integer
        Public Proc012 As Integer
        Public Proc013 As Integer
        Public Proc014 As Integer
        Public Proc015 As Integer
        Public Proc016 As Integer
        Public Proc017 As Integer
        Public Proc018 As Integer
        Public Proc019 As Integer
        Public Proc020 As Integer
        Public Proc021 As Integer
        Public Proc022 As Integer
        Public Proc023 As Integer
        Public Proc024 As Integer
        Public Proc025 As Integer
        Public Proc026 As Integer
        Public Proc027 As Integer
        Public Proc028 As Integer
        Public Proc029 As Integer
        Public Proc030 As Integer
        Public Proc031 As Integer
        Public Proc032 As Integer
        Public Proc033 As Integer
        Public Proc034 As Integer
        Public Proc035 As Integer
        Public Proc036 As Integer
        Public Proc037 As Integer
        Public Proc038 As Integer
        Public Proc039 As Integer
        Public Proc040 As Integer
        Public Proc041 As Integer
        Public Proc042 As Integer
        Public Proc043 As Integer
        Public Proc044 As Integer
        Public Proc045 As Integer
        Public Proc046 As Integer
        Public Proc047 As Integer
        Public Proc048 As Integer
        Public Proc049 As Integer
        Public Proc050 As Integer
        Public Proc051 As Integer
        Public Proc052 As Integer
        Public Proc053 As Integer
        Public Proc054 As Integer
        Public Proc055 As Integer
        Public Proc056 As Integer
        Public Proc057 As Integer
        Public Proc058 As Integer
        Public Proc059 As Integer
        Public Proc060 As Integer
        Public Proc061 As Integer
        Public Proc062 As Integer
        Public Proc063 As Integer
        Public Proc064 As Integer
        Public Proc065 As Integer
        Public Proc066 As Integer
        Public Proc067 As Integer
        Public Proc068 As Integer
        Public Proc069 As Integer
        Public Proc070 As Integer
        Public Proc071 As Integer
        Public Proc072 As Integer
        Public Proc073 As Integer
        Public Proc074 As Integer
        Public Proc075 As Integer
        Public Proc076 As Integer
        Public Proc077 As Integer
        Public Proc078 As Integer
        Public Proc079 As Integer
        Public Proc080 As Integer
        Public Proc081 As Integer
        Public Proc082 As Integer
        Public Proc083 As Integer
        Public Proc084 As Integer
        Public Proc085 As Integer
        Public Proc086 As Integer
        Public Proc087 As Integer
        Public Proc088 As Integer
        Public Proc089 As Integer
        Public Proc090 As Integer
        Public Proc091 As Integer
        Public Proc092 As Integer
        Public Proc093 As Integer
        Public Proc094 As Integer
        Public Proc095 As Integer
        Public Proc096 As Integer
        Public Proc097 As Integer
        Public Proc098 As Integer
        Public Proc099 As Integer
        Public Proc100 As Integer
        Public Proc101 As Integer
        Public Proc102 As Integer
        Public Proc103 As Integer
        Public Proc104 As Integer
        Public Proc105 As Integer
        Public Proc106 As Integer
        Public Proc107 As Integer
        Public Proc108 As Integer
        Public Proc109 As Integer
        Public Proc110 As Integer
        Public Proc111 As Integer
        Public Proc112 As Integer
        Public Proc113 As Integer
        Public Proc114 As Integer
        Public Proc115 As Integer
        Public Proc116 As Integer
        Public Proc117 As Integer
        Public Proc118 As Integer
        Public Proc119 As Integer
        Public Proc120 As Integer
        Public Proc121 As Integer
        Public Proc122 As Integer
        Public Proc123 As Integer
        Public Proc124 As Integer
        Public Proc125 As Integer
        Public Proc126 As Integer
        Public Proc127 As Integer
        Public Proc128 As Integer
        Public Proc129 As Integer
        Public Proc130 As Integer
        Public Proc131 As Integer
        Public Proc132 As Integer
        Public Proc133 As Integer
        Public Proc134 As Integer
        Public Proc135 As Integer
        Public Proc136 As Integer
        Public Proc137 As Integer
        Public Proc138 As Integer
        Public Proc139 As Integer
        Public Proc140 As Integer
        Public Proc141 As Integer
        Public Proc142 As Integer
        Public Proc143 As Integer
        Public Proc144 As Integer
        Public Proc145 As Integer
        Public Proc146 As Integer
        Public Proc147 As Integer
        Public Proc148 As Integer
        Public Proc149 As Integer
        Public Proc150 As Integer
        Public Proc151 As Integer
        Public Proc152 As Integer
        Public Proc153 As Integer
        Public Proc154 As Integer
        Public Proc155 As Integer
        Public Proc156 As Integer
        Public Proc157 As Integer
        Public Proc158 As Integer
        Public Proc159 As Integer
        Public Proc160 As Integer
        Public Proc161 As Integer
        Public Proc162 As Integer
        Public Proc163 As Integer
        Public Proc164 As Integer
        Public Proc165 As Integer
        Public Proc166 As Integer
        Public Proportion1 As Double
        Public Proportion2 As Double
        Public ProportionFormat As String
        Public ProportionInterval As StatTypes.P2ScoreType
        Public Ptest As StatTypes.P2ScoreType
        Public pTestStatistic As Integer
        Public Pval As StatTypes.P2ScoreType
        Public Pvalue As String
        Public r1 As Double
        Public r2 As Double
        Public RaFlag As Integer
        Public RatioFormat As String
        Public RatioInterval1 As StatTypes.P2ScoreType
        Public RatioInterval2 As StatTypes.P2ScoreType
        Public RatioLimits1 As EquivalenceTests.ConLimType
        Public RatioLimits2 As EquivalenceTests.ConLimType
        Public RatioLimits3 As EquivalenceTests.ConLimType
        Public RatioLimits4 As EquivalenceTests.ConLimType
        Public RatioLimits5 As EquivalenceTests.ConLimType
        Public RatioMargin As Double
        Public RatioMarginLower As Double
        Public RatioMarginUpper As Double
        Public RatioTestFlag1 As Double
        Public RatioTestFlag2 As Double
        Public RatioTestFlag3 As Double
        Public RelRisk As Double
        Public RENLEVOStartBoot As Double
        Public RENLEVOStartBoot001 As Double
        Public RENLEVOStartBoot002 As Double
        Public ReportFormat As Double
        Public ReportLanguageDec As Integer
        Public ReportOptions As Integer
        Public ReportProportions As Double
        Public ReportStyle As Integer
        Public ResponseFlag As Integer
        Public ResponseLabel As String
        Public ResultsReport As Integer
        Public RFlag As Integer
        Public Row1Proportion As Double
        Public Row1Total As Double
        Public Row2Total As Double
        Public RowHead1 As String
        Public RowHead2 As String
        Public RowLabel1 As String
        Public RowLabel2 As String
        Public RowNumRes As Integer
        Public RowVariable As String
        Public Ruler As PlotData.RulerType
        Public SampleCol As Integer
        Public SampleOneSame As Double
        Public SampleSize As Double
        Public SampleSize1 As Double
        Public SampleSize2 As Double
        Public SampleTwoSame As Double
        Public ScalarOutput As ScalarOutputType
        Public Scores As ScoreData
        Public SecondaryLimits As StatTypes.P2ScoreType
        Public SecondaryMaxNFlag As Integer
        Public SecondFooter As Integer
        Public SeriesFlag As Integer
        Public Settings As SettingsType
        Public SEValue As Double
        Public SFlag As Integer
        Public ShowCountReport As Double
        Public ShowGroup1 As Double
        Public ShowGroup2 As Double
        Public ShowGroup3 As Double
        Public ShowGroup4 As Double
        Public ShowGroupReports As Double
        Public ShowLimits As Integer
        Public ShowLogOdds As Integer
        Public ShowNullTests As Integer
        Public ShowOdds As Integer
        Public ShowOddsLimits As Double
        Public ShowOddsRatio As Integer
        Public ShowPercents As Double
        Public ShowRiskRatio As Integer
        Public ShowSummary As Double
        Public ShowTests As Integer
        Public SideRowVariables As Double
        Public SoDec As String
        Public SoFW As String
        Public SpecialNotes_Tab As Integer
        Public Stackedbargraph_Plot As Integer
        Public StartProb As Integer
        Public StartRow As Integer
        Public Stat10 As Double
        Public Stat11 As Double
        Public Stat12 As Double
        Public Stat13 As Double
        Public Stat14 As Double
        Public Stat15 As Double
        Public Stat16 As Double
        Public Stat17 As Double
        Public Stat18 As Double
        Public Stat19a As Double
        Public Stat19b As Double
        Public Stat20a As Double
        Public Stat20b As Double
        Public Stat21a As Double
        Public Stat21b As Double
        Public Stat4 As Double
        Public Stat5 As Double
        Public Stat6 As Double
        Public Stat7 As Double
        Public Stat8 As Double
        Public Stat9 As Double
        Public StatFormat As String
        Public StatisticFormat As String
        Public StdErrOfDiff_Plot As Integer
        Public SubjectFlag As Integer
        Public SubTitle As Integer
        Public Successes1 As Double
        Public Successes2 As Double
        Public SumFD As Double
        Public SumFW As Double
        Public Summ_Interpretation As Integer
        Public Summ_Label As Integer
        Public Summ_Pvalue As Integer
        Public Summ_Test As Integer
        Public Summary As SummaryType
        Public SummaryColumn As Integer
        Public SummaryStatistic As Integer
        Public SummaryVariable As Integer
        Public SumND As Double
        Public SumTotal As Double
        Public swtVal As Double
        Public Table As PlotData.NumericRecord
        Public TableFlag As Integer
        Public TailsList As Integer
        Public TerminateFlag As Integer
        Public Test_Assumptions As Integer
        Public Test_Instructions As Integer
        Public Test_Pvalue As Integer
        Public Test_Results As Integer
        Public TestCI As EquivalenceTests.ConLimType
        Public TestLower As Integer
        Public TestTwoSided As Integer
        Public TestUpper As Integer
        Public Threshold As Double
        Public Title As Integer
        Public tn As Double
        Public TopRowVariables As Double
        Public Total As Double
        Public Total1 As Double
        Public Total2 As Double
        Public TotalRow1 As Double
        Public TotalRow2 As Double
        Public TotalX1 As Double
        Public TotalX2 As Double
        Public TrailerValue1 As Integer
        Public TrailerValue10 As Integer
        Public TrailerValue11 As Integer
        Public TrailerValue12 As Integer
        Public TrailerValue13 As Integer
        Public TrailerValue14 As Integer
        Public TrailerValue15 As Integer
        Public TrailerValue16 As Integer
        Public TrailerValue2 As Integer
        Public TrailerValue3 As Integer
        Public TrailerValue4 As Integer
        Public TrailerValue5 As Integer
        Public TrailerValue6 As Integer
        Public TrailerValue7 As Integer
        Public TrailerValue8 As Integer
        Public TrailerValue9 As Integer
        Public TTests As Double
        Public TwoSampleEffect As Integer
        Public TwoSampleIncrement As Integer
        Public TwoSampleMaximum As Integer
        Public TwoSampleMinimum As Integer
        Public TwoSampleTypeII As Integer
        Public TxtBFactor As Integer
        Public TxtTwoSampleInc As Integer
        Public TxtTwoSampleMax As Integer
        Public TxtTwoSampleMin As Integer
        Public UnitLabel As String
        Public UseAsymptotic As Double
        Public UseDifference As Integer
        Public UseEquivalence As Double
        Public UseExact As Integer
        Public UseInequality As Double
        Public UseLikelihood As Integer
        Public UseOddsRatio As Double
        Public UseRatio As Integer
        Public ValueFormat As String
        Public Variable As PlotData.VariableInfo
        Public VariableCol As Integer
        Public VarianceFormat As String
        Public VcFlag As Integer
        Public Weights As Integer
        Public X1 As Double
        Public X1Input As Integer
        Public X2 As Double
        Public X2Input As Integer
        Public XVar As String
        Public Y1 As Double
        Public Y1Input As Integer
        Public Y2 As Double
        Public Y2Input As Integer
        Public YVar As String
        Public ZAlpha As Double
        Public ZeroAdd As Double
        Public ZeroAdjust As Double
        Public ZeroCellAdjustment As Double
        Public ZeroCorrelations As Double
        Public Zr As Double
        Public Zu As Double
        Public Zv As Double
    End Structure

    ''' <summary>
    ''' A model as the user wrote it and as it is parsed: the terms, the variables, the degrees-of-freedom blocks and the class-variable categories.
    ''' </summary>
    Public Structure MdlModelType
        Implements ICloneable
        Public Cat() As MLCatType
        Public COV As MLCovType
        Public df() As MLDFType
        Public FormError As String
        Public H As HypoTestType
        Public InModel As String
        Public Intercept As Integer
        Public MaxOrder As Integer
        Public NoInt As Integer
        Public NumTerms As Integer
        Public NumXs As Integer
        Public NumXVars As Integer
        Public OutModel As String
        Public Terms() As TermType
        Public Vars() As StatisticalTypes.FactorType
        Public VLab() As String
        Public XLab() As String

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MdlModelType = DirectCast(MemberwiseClone(), MdlModelType)
            If Cat IsNot Nothing Then
                copy.Cat = CType(Cat.Clone(), MLCatType())
                For k As Integer = 0 To UBound(Cat)
                    copy.Cat(k) = CType(Cat(k).Clone(), MLCatType)
                Next
            End If
            If df IsNot Nothing Then
                copy.df = CType(df.Clone(), MLDFType())
                For k As Integer = 0 To UBound(df)
                    copy.df(k) = CType(df(k).Clone(), MLDFType)
                Next
            End If
            If Terms IsNot Nothing Then
                copy.Terms = CType(Terms.Clone(), TermType())
                For k As Integer = 0 To UBound(Terms)
                    copy.Terms(k) = CType(Terms(k).Clone(), TermType)
                Next
            End If
            If Vars IsNot Nothing Then
                copy.Vars = CType(Vars.Clone(), StatisticalTypes.FactorType())
            End If
            If VLab IsNot Nothing Then
                copy.VLab = CType(VLab.Clone(), String())
            End If
            If XLab IsNot Nothing Then
                copy.XLab = CType(XLab.Clone(), String())
            End If
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' A candidate model in the subset search of multiple regression: its active terms, its matrices and its model.
    ''' </summary>
    Public Structure MRSubMDLType
        Implements ICloneable
        Public i() As Integer
        Public Mat As RegressionTypes.MRMatType
        Public Mdl As MdlModelType
        Public NumActiveXs As Integer
        Public R2 As Double
        Public R2Best As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MRSubMDLType = DirectCast(MemberwiseClone(), MRSubMDLType)
            If i IsNot Nothing Then
                copy.i = CType(i.Clone(), Integer())
            End If
            copy.Mdl = CType(Mdl.Clone(), MdlModelType)
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' One degrees-of-freedom block of a model term: the variables and levels it covers and its least-squares mean tests.
    ''' </summary>
    Public Structure MLDFType
        Implements ICloneable
        Public Active As Integer
        Public Label As String
        Public LSMean() As LinTestType
        Public Lvl() As Integer
        Public NameVars() As String
        Public NumVars As Integer
        Public Term As Integer
        Public Type As Integer
        Public V As ClassVarsType
        Public VarId() As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MLDFType = DirectCast(MemberwiseClone(), MLDFType)
            If LSMean IsNot Nothing Then
                copy.LSMean = CType(LSMean.Clone(), LinTestType())
                For k As Integer = 0 To UBound(LSMean)
                    copy.LSMean(k) = CType(LSMean(k).Clone(), LinTestType)
                Next
            End If
            If Lvl IsNot Nothing Then
                copy.Lvl = CType(Lvl.Clone(), Integer())
            End If
            If NameVars IsNot Nothing Then
                copy.NameVars = CType(NameVars.Clone(), String())
            End If
            copy.V = CType(V.Clone(), ClassVarsType)
            If VarId IsNot Nothing Then
                copy.VarId = CType(VarId.Clone(), Integer())
            End If
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' The categories of one class variable of a model: their contrast values and confidence limits.
    ''' </summary>
    Public Structure MLCatType
        Implements ICloneable
        Public C() As Object
        Public CI() As Integer
        Public CIS() As Integer
        Public NumC As Integer
        Public RefIndex As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MLCatType = DirectCast(MemberwiseClone(), MLCatType)
            If C IsNot Nothing Then
                copy.C = CType(C.Clone(), Object())
            End If
            If CI IsNot Nothing Then
                copy.CI = CType(CI.Clone(), Integer())
            End If
            If CIS IsNot Nothing Then
                copy.CIS = CType(CIS.Clone(), Integer())
            End If
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' A linear hypothesis test on the model coefficients: the L matrix, the contrast and its settings.
    ''' </summary>
    Public Structure LinTestType
        Implements ICloneable
        Public Active As Integer
        Public C As ContrastType
        Public L As MatDataType
        Public Ls As LsType
        Public Name As String

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As LinTestType = DirectCast(MemberwiseClone(), LinTestType)
            copy.C = CType(C.Clone(), ContrastType)
            copy.L = CType(L.Clone(), MatDataType)
            copy.Ls = CType(Ls.Clone(), LsType)
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' The variables and the number of mean columns that one contrast hypothesis covers; for
    ''' the means of a model also their levels, every combination of the levels (Mu, one row per
    ''' combination) and which design columns each combination takes (DMat).
    ''' </summary>
    Public Structure HypoTestType
        Public DMat(,) As Double
        Public Levels() As Integer
        Public Mu(,) As Integer
        Public NumDfs As Integer
        Public NumMuCols As Integer
        Public NumMuRows As Integer
        Public VarId() As Integer
        Public Vars() As StatisticalTypes.FactorType
    End Structure

    ''' <summary>
    ''' The covariates of a model and the combinations of their values at which means are taken:
    ''' Value(combination, covariate).
    ''' </summary>
    Public Structure MLCovType
        Public CovVarId() As Integer
        Public NumCombos As Integer
        Public NumCovVars As Integer
        Public Value(,) As Double
    End Structure

    ''' <summary>
    ''' The contrast matrices of a hypothesis, one per variable.
    ''' </summary>
    Public Structure ContrastType
        Implements ICloneable
        Public NumVars As Integer
        Public V() As MatDataType

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As ContrastType = DirectCast(MemberwiseClone(), ContrastType)
            If V IsNot Nothing Then
                copy.V = CType(V.Clone(), MatDataType())
                For k As Integer = 0 To UBound(V)
                    copy.V(k) = CType(V(k).Clone(), MatDataType)
                Next
            End If
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' A contrast matrix with the estimability flag of each row.
    ''' </summary>
    Public Structure CDetailType
        Public Estimable() As Double
        Public NCols As Integer
        Public Nrows As Integer
        Public X(,) As Double
    End Structure

    ''' <summary>
    ''' The state of a profile-likelihood or population search over a grid of values.
    ''' </summary>
    Public Structure ScoreData
        Public BestFitness As Double
        Public BestIndex As Integer
        Public BestValue As Double
        Public Candidates() As Double
        Public Fitness() As Double
        Public Generation As Integer
        Public GridCount As Integer
        Public GridLikelihood() As Double
        Public GridScore() As Double
        Public GridValues() As Double
        Public GridX() As Double
        Public InitialSpread As Double
        Public LowerBound As Double
        Public LowerLimit As Double
        Public MaxAt As Double
        Public MaxGenerations As Integer
        Public MaxLikelihood As Double
        Public MaxScore As Double
        Public MaxValue As Double
        Public MinValue As Double
        Public MutationThreshold As Double
        Public NumPoints As Integer
        Public PopulationSize As Integer
        Public Rate As Double
        Public UpperBound As Double
        Public UpperLimit As Double
    End Structure

    Public Structure CountsType
        Public Alpha As Double
        Public Cell11 As Double
        Public Cell12 As Double
        Public Cell21 As Double
        Public Cell22 As Double
    End Structure

    Public Structure EstimateType
        Public OddsRatio As Double
        Public Ratio As Double
    End Structure

    Public Structure ExactTestType
        Public Proportion1 As Double
        Public Proportion2 As Double
        Public Statistic1 As Double
        Public Statistic2 As Double
        Public Statistic3 As Double
        Public Status As Double
    End Structure

    Public Structure HeartStatsType
        Public DiMSD As Double
        Public DiMSDLCL As Double
        Public DiMSDUCL As Double
        Public SlabSlopeCI As EquivalenceTests.ConLimType
        Public SlabSlopeO2 As EquivalenceTests.ConLimType
        Public SlabSlopeS As EquivalenceTests.ConLimType
        Public SlabSlopeSig As EquivalenceTests.ConLimType
        Public SlabSlopeSlab As EquivalenceTests.ConLimType
        Public SlabSlopeSW As EquivalenceTests.ConLimType
        Public SlopeMSD As Double
        Public SlopeMSDLCL As Double
        Public SlopeMSDUCL As Double
    End Structure

    Public Structure HeartStdDevType
        Public Sig As Double
        Public Value As Double
    End Structure

    Public Structure InputValuesType
        Public Cell11 As Double
        Public Cell12 As Double
        Public Cell21 As Double
        Public Cell22 As Double
        Public ColumnIndex As Integer
        Public cw_Endogenous_1_Vars_N1 As Double
        Public cw_Model_p1 As Integer
        Public cw_Power2 As Double
        Public Threshold As Double
        Public Value1 As Double
        Public Value2 As Double
        Public Value3 As Double
        Public Value4 As Double
        Public X1 As Double
        Public X2 As Double
        Public Y1 As Double
        Public Y2 As Double
    End Structure

    Public Structure OptionsType
        Public Alpha As Double
    End Structure

    Public Structure ScalarOutputType
        Public dConfidence As Double
    End Structure

    Public Structure SettingsType
        Public Active As Integer
        Public Level As Double
    End Structure

    Public Structure SummaryType
        Public OddsLimits1 As EquivalenceTests.ConLimType
        Public OddsLimits2 As EquivalenceTests.ConLimType
        Public OddsLimits3 As EquivalenceTests.ConLimType
        Public OddsLimits4 As EquivalenceTests.ConLimType
        Public OddsLimits5 As EquivalenceTests.ConLimType
        Public OddsRatio As Double
        Public OddsRatioLower As Double
        Public OddsRatioUpper As Double
        Public Proportion1 As Double
        Public Proportion2 As Double
        Public RiskRatio As Double
        Public RiskRatioLower As Double
        Public RiskRatioUpper As Double
        Public Status As Double
        Public TestValue1 As Double
        Public TestValue2 As Double
        Public TestValue3 As Double
    End Structure

    Public Structure TermType
        Implements ICloneable
        Public Active As Integer
        Public df() As Integer
        Public LogLike As Double
        Public Name As String
        Public NameCase As String
        Public NumDF As Integer
        Public NumSubTerms As Integer
        Public NumVars As Integer
        Public Order As Integer
        Public R2 As Double
        Public SubTerms() As Integer
        Public Type As Integer
        Public V As ClassVarsType
        Public VarId() As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As TermType = DirectCast(MemberwiseClone(), TermType)
            If df IsNot Nothing Then
                copy.df = CType(df.Clone(), Integer())
            End If
            If SubTerms IsNot Nothing Then
                copy.SubTerms = CType(SubTerms.Clone(), Integer())
            End If
            copy.V = CType(V.Clone(), ClassVarsType)
            If VarId IsNot Nothing Then
                copy.VarId = CType(VarId.Clone(), Integer())
            End If
            Return copy
        End Function
    End Structure

    Public Structure ClassVarsType
        Implements ICloneable
        Public ClassLvl() As Integer
        Public ClassVarId() As Integer
        Public NumClassVars As Integer
        Public NumContinuousVars As Integer
        Public NumLevels As Integer

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As ClassVarsType = DirectCast(MemberwiseClone(), ClassVarsType)
            If ClassLvl IsNot Nothing Then
                copy.ClassLvl = CType(ClassLvl.Clone(), Integer())
            End If
            If ClassVarId IsNot Nothing Then
                copy.ClassVarId = CType(ClassVarId.Clone(), Integer())
            End If
            Return copy
        End Function
    End Structure

    Public Structure MatDataType
        Implements ICloneable
        Public NCols As Integer
        Public Nrows As Integer
        Public X(,) As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As MatDataType = DirectCast(MemberwiseClone(), MatDataType)
            If X IsNot Nothing Then
                copy.X = CType(X.Clone(), Double(,))
            End If
            Return copy
        End Function
    End Structure

    Public Structure LsType
        Implements ICloneable
        Public Alpha As Double
        Public Mean As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As LsType = DirectCast(MemberwiseClone(), LsType)
            Return copy
        End Function
    End Structure

End Module
End Namespace
