Namespace Charting
Partial Module Statistics

    ''' <summary>
    ''' The settings and results of one proportion or table procedure: the panel fills it, the computations read and write it and the report writers print from it.
    ''' </summary>
    Public Structure AnalysisInput
        Public A1 As Double
        Public A2 As Double
        Public Alpha As Double
        Public Alpha_one_sided As Double
        Public AlphaText As Double
        Public AlphaValue As Double
        Public AlternativeType As Double
        Public AnovaFlag As Integer
        Public ApplyEditFormats As Double
        Public ArCL As Double
        Public B1 As Double
        Public B2 As Double
        Public Bargraph_Plot As Double
        Public BayesianFlag As Integer
        Public BorderThicknessDesignTable As Double
        Public CaFlag As Integer
        Public Calc1Phat As Double
        Public Calc1Val As Double
        Public Calc2Phat As Double
        Public CalcTest1 As Double
        Public CalcTest2 As Double
        Public CalcTest3 As Double
        Public Calculated As Double
        Public Caption As String
        Public CauseFlag As Integer
        Public CauseName As Double
        Public CauseTitle As Double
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
        Public ChannelName As Double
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
        Public CI_Assumptions As Double
        Public CI_Instructions As Double
        Public CI_Method As Double
        Public CI_Results As Double
        Public CIDisplay As Double
        Public CmbAdjustmentList As Integer
        Public CmbAdjustmentList3 As Integer
        Public CmbCompList As Integer
        Public CmbComputeList As Integer
        Public CmbSampleList As Integer
        Public Col1Proportion As Double
        Public Col1Total As Double
        Public Col2Total As Double
        Public ColHead1 As Double
        Public ColHead2 As Double
        Public ColumnFlag As Integer
        Public ColumnHeading As Double
        Public ColumnIndex As Integer
        Public ColumnLabel1 As String
        Public ColumnLabel2 As String
        Public ColumnVariable As Double
        Public ConCI As Double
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
        Public ConditionsTitle As Double
        Public ConfidenceOption As Double
        Public ConfidenceTitle As String
        Public ConfLevelList As Integer
        Public ConLim0 As Double
        Public ConLim1 As Double
        Public ConLim103 As Double
        Public ConLim119 As Double
        Public ConLim120 As Double
        Public ConLim19 As Double
        Public ConLim2 As Double
        Public ConLim20 As Double
        Public ConLim203 As Double
        Public ConLim219 As Double
        Public ConLim3 As Double
        Public ConLim5 As Double
        Public ConLim6 As Double
        Public ConLim9 As Double
        Public ConstantFormat As Double
        Public CornerLabel As Double
        Public CorrectionAdjust As Double
        Public CorrectionType As Double
        Public Count1 As Integer
        Public Count2 As Integer
        Public CountFormat As String
        Public Counts As CountsType
        Public CovarianceFormat As Double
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
        Public DecimalPointDec As Double
        Public DesignRuler As PlotData.RulerType
        Public DeviationFormat As Double
        Public df As Double
        Public DfCorrected As Double
        Public DfError As Double
        Public DifferenceInprops_Plot As Double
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
        Public DiffNCPV_Plot As Double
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
        Public EffectName As Double
        Public EffectTitle As Double
        Public EFlag As Integer
        Public EntireCorrelations As Double
        Public EpiOption As Double
        Public ES As Double
        Public ESFmt As String
        Public EstdifferenceNCPV_Plot As Double
        Public Estimate As EstimateType
        Public EstStdErrNCPV_Plot As Double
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
        Public FactorLabel As Double
        Public Failures1 As Double
        Public Failures2 As Double
        Public figureSwitch As Double
        Public FirstFooter As Double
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
        ' Read as StatisticalRecords.HypoType by the callers; Object until StatisticalRecords.vb is in the build.
        Public Hypotheses() As Object
        Public HypothesisCount As Integer
        Public HypothesizedValue As Double
        Public HypSign As Integer
        Public HypTestOption As Double
        Public IndividualProps_Plot As Double
        Public InputCorrelations As Double
        Public InputType As Double
        Public InputValues As InputValuesType
        Public LabelFormat As Double
        Public Labels As Integer
        Public Labels_Subtitle_Grp As Double
        Public Labels_Tab As Double
        Public Labels_Var1_Title_Grp As Double
        Public Labels_Var2_Title_Grp As Double
        Public LblBFactor As Integer
        Public LblNTwoCaption As Integer
        Public LblTwoSampleMin As Integer
        Public LevelFlag As Integer
        Public Limits As StatTypes.P2ScoreType
        Public Line30 As Double
        Public Line31 As Double
        Public Line41b As Double
        Public Line41c As Double
        Public LogLH As Double
        Public m_Chi_Sq As TestResultTypes.Hypo2Type
        Public m_Hypo2 As TestResultTypes.Hypo2Type
        Public m_SOF As Double
        Public MaFlag As Integer
        Public ManualSolve As Integer
        Public MarginCorrectionTableCell As String
        Public MaxDiffNCPV_Plot As Double
        Public MaxDiffprops_Plot As Double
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
        Public Opt1 As Double
        Public Opt10 As Double
        Public Opt100 As Double
        Public Opt101 As Double
        Public Opt102 As Double
        Public Opt103 As Double
        Public Opt104 As Double
        Public Opt105 As Double
        Public Opt106 As Double
        Public Opt107 As Double
        Public Opt108 As Double
        Public Opt109 As Double
        Public Opt11 As Double
        Public Opt110 As Double
        Public Opt111 As Double
        Public Opt112 As Double
        Public Opt113 As Double
        Public Opt114 As Double
        Public Opt115 As Double
        Public Opt116 As Double
        Public Opt117 As Double
        Public Opt118 As Double
        Public Opt119 As Double
        Public Opt12 As Double
        Public Opt120 As Double
        Public Opt121 As Double
        Public Opt122 As Double
        Public Opt123 As Double
        Public Opt124 As Double
        Public Opt125 As Double
        Public Opt126 As Double
        Public Opt127 As Double
        Public Opt128 As Double
        Public Opt129 As Double
        Public Opt13 As Double
        Public Opt130 As Double
        Public Opt131 As Double
        Public Opt132 As Double
        Public Opt133 As Double
        Public Opt134 As Double
        Public Opt135 As Double
        Public Opt136 As Double
        Public Opt137 As Double
        Public Opt138 As Double
        Public Opt139 As Double
        Public Opt14 As Double
        Public Opt140 As Double
        Public Opt141 As Double
        Public Opt142 As Double
        Public Opt143 As Double
        Public Opt144 As Double
        Public Opt145 As Double
        Public Opt146 As Double
        Public Opt147 As Double
        Public Opt148 As Double
        Public Opt149 As Double
        Public Opt15 As Double
        Public Opt150 As Double
        Public Opt151 As Double
        Public Opt152 As Double
        Public Opt153 As Double
        Public Opt154 As Double
        Public Opt155 As Double
        Public Opt156 As Double
        Public Opt157 As Double
        Public Opt158 As Double
        Public Opt159 As Double
        Public Opt16 As Double
        Public Opt160 As Double
        Public Opt161 As Double
        Public Opt162 As Double
        Public Opt163 As Double
        Public Opt164 As Double
        Public Opt165 As Double
        Public Opt166 As Double
        Public Opt17 As Double
        Public Opt18 As Double
        Public Opt19 As Double
        Public Opt2 As Double
        Public Opt20 As Double
        Public Opt21 As Double
        Public Opt22 As Double
        Public Opt23 As Double
        Public Opt24 As Double
        Public Opt25 As Double
        Public Opt26 As Double
        Public Opt27 As Double
        Public Opt28 As Double
        Public Opt29 As Double
        Public Opt3 As Double
        Public Opt30 As Double
        Public Opt31 As Double
        Public Opt32 As Double
        Public Opt33 As Double
        Public Opt34 As Double
        Public Opt35 As Double
        Public Opt36 As Double
        Public Opt37 As Double
        Public Opt38 As Double
        Public Opt39 As Double
        Public Opt4 As Double
        Public Opt40 As Double
        Public Opt41 As Double
        Public Opt42 As Double
        Public Opt43 As Double
        Public Opt44 As Double
        Public Opt45 As Double
        Public Opt46 As Double
        Public Opt47 As Double
        Public Opt48 As Double
        Public Opt49 As Double
        Public Opt5 As Double
        Public Opt50 As Double
        Public Opt51 As Double
        Public Opt52 As Double
        Public Opt53 As Double
        Public Opt54 As Double
        Public Opt55 As Double
        Public Opt56 As Double
        Public Opt57 As Double
        Public Opt58 As Double
        Public Opt59 As Double
        Public Opt6 As Double
        Public Opt60 As Double
        Public Opt61 As Double
        Public Opt62 As Double
        Public Opt63 As Double
        Public Opt64 As Double
        Public Opt65 As Double
        Public Opt66 As Double
        Public Opt67 As Double
        Public Opt68 As Double
        Public Opt69 As Double
        Public Opt7 As Double
        Public Opt70 As Double
        Public Opt71 As Double
        Public Opt72 As Double
        Public Opt73 As Double
        Public Opt74 As Double
        Public Opt75 As Double
        Public Opt76 As Double
        Public Opt77 As Double
        Public Opt78 As Double
        Public Opt79 As Double
        Public Opt8 As Double
        Public Opt80 As Double
        Public Opt81 As Double
        Public Opt82 As Double
        Public Opt83 As Double
        Public Opt84 As Double
        Public Opt85 As Double
        Public Opt86 As Double
        Public Opt87 As Double
        Public Opt88 As Double
        Public Opt89 As Double
        Public Opt9 As Double
        Public Opt90 As Double
        Public Opt91 As Double
        Public Opt92 As Double
        Public Opt93 As Double
        Public Opt94 As Double
        Public Opt95 As Double
        Public Opt96 As Double
        Public Opt97 As Double
        Public Opt98 As Double
        Public Opt99 As Double
        Public Options As OptionsType
        Public P0Message As String
        Public p1 As Double
        Public p2 As Double
        Public pagestart As Double
        Public PaperSizeDesc As Double
        Public ParametricCI As Double
        Public Pareto_Plot As Double
        Public PartialVariables As Double
        Public PasteResults As Double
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
        Public Pie_Plot As Double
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
        Public PresentPValue As Double
        Public PrimaryLimits As StatTypes.P2ScoreType
        Public Prob_G2 As Double
        Public ProbabilityFormat As String
        Public ProbabilityG1Upper As Double
        Public ProbabilityG2Lower As Double
        Public ProbabilityG2Upper As Double
        Public ProbFormat As String
        Public Proc001 As Double
        Public Proc002 As Double
        Public Proc003 As Double
        Public Proc004 As Double
        Public Proc005 As Double
        Public Proc006 As Double
        Public Proc007 As Double
        Public Proc008 As Double
        Public Proc009 As Double
        Public Proc010 As Double
        Public Proc011 As Double
        Public Proc012 As Double
        Public Proc013 As Double
        Public Proc014 As Double
        Public Proc015 As Double
        Public Proc016 As Double
        Public Proc017 As Double
        Public Proc018 As Double
        Public Proc019 As Double
        Public Proc020 As Double
        Public Proc021 As Double
        Public Proc022 As Double
        Public Proc023 As Double
        Public Proc024 As Double
        Public Proc025 As Double
        Public Proc026 As Double
        Public Proc027 As Double
        Public Proc028 As Double
        Public Proc029 As Double
        Public Proc030 As Double
        Public Proc031 As Double
        Public Proc032 As Double
        Public Proc033 As Double
        Public Proc034 As Double
        Public Proc035 As Double
        Public Proc036 As Double
        Public Proc037 As Double
        Public Proc038 As Double
        Public Proc039 As Double
        Public Proc040 As Double
        Public Proc041 As Double
        Public Proc042 As Double
        Public Proc043 As Double
        Public Proc044 As Double
        Public Proc045 As Double
        Public Proc046 As Double
        Public Proc047 As Double
        Public Proc048 As Double
        Public Proc049 As Double
        Public Proc050 As Double
        Public Proc051 As Double
        Public Proc052 As Double
        Public Proc053 As Double
        Public Proc054 As Double
        Public Proc055 As Double
        Public Proc056 As Double
        Public Proc057 As Double
        Public Proc058 As Double
        Public Proc059 As Double
        Public Proc060 As Double
        Public Proc061 As Double
        Public Proc062 As Double
        Public Proc063 As Double
        Public Proc064 As Double
        Public Proc065 As Double
        Public Proc066 As Double
        Public Proc067 As Double
        Public Proc068 As Double
        Public Proc069 As Double
        Public Proc070 As Double
        Public Proc071 As Double
        Public Proc072 As Double
        Public Proc073 As Double
        Public Proc074 As Double
        Public Proc075 As Double
        Public Proc076 As Double
        Public Proc077 As Double
        Public Proc078 As Double
        Public Proc079 As Double
        Public Proc080 As Double
        Public Proc081 As Double
        Public Proc082 As Double
        Public Proc083 As Double
        Public Proc084 As Double
        Public Proc085 As Double
        Public Proc086 As Double
        Public Proc087 As Double
        Public Proc088 As Double
        Public Proc089 As Double
        Public Proc090 As Double
        Public Proc091 As Double
        Public Proc092 As Double
        Public Proc093 As Double
        Public Proc094 As Double
        Public Proc095 As Double
        Public Proc096 As Double
        Public Proc097 As Double
        Public Proc098 As Double
        Public Proc099 As Double
        Public Proc100 As Double
        Public Proc101 As Double
        Public Proc102 As Double
        Public Proc103 As Double
        Public Proc104 As Double
        Public Proc105 As Double
        Public Proc106 As Double
        Public Proc107 As Double
        Public Proc108 As Double
        Public Proc109 As Double
        Public Proc110 As Double
        Public Proc111 As Double
        Public Proc112 As Double
        Public Proc113 As Double
        Public Proc114 As Double
        Public Proc115 As Double
        Public Proc116 As Double
        Public Proc117 As Double
        Public Proc118 As Double
        Public Proc119 As Double
        Public Proc120 As Double
        Public Proc121 As Double
        Public Proc122 As Double
        Public Proc123 As Double
        Public Proc124 As Double
        Public Proc125 As Double
        Public Proc126 As Double
        Public Proc127 As Double
        Public Proc128 As Double
        Public Proc129 As Double
        Public Proc130 As Double
        Public Proc131 As Double
        Public Proc132 As Double
        Public Proc133 As Double
        Public Proc134 As Double
        Public Proc135 As Double
        Public Proc136 As Double
        Public Proc137 As Double
        Public Proc138 As Double
        Public Proc139 As Double
        Public Proc140 As Double
        Public Proc141 As Double
        Public Proc142 As Double
        Public Proc143 As Double
        Public Proc144 As Double
        Public Proc145 As Double
        Public Proc146 As Double
        Public Proc147 As Double
        Public Proc148 As Double
        Public Proc149 As Double
        Public Proc150 As Double
        Public Proc151 As Double
        Public Proc152 As Double
        Public Proc153 As Double
        Public Proc154 As Double
        Public Proc155 As Double
        Public Proc156 As Double
        Public Proc157 As Double
        Public Proc158 As Double
        Public Proc159 As Double
        Public Proc160 As Double
        Public Proc161 As Double
        Public Proc162 As Double
        Public Proc163 As Double
        Public Proc164 As Double
        Public Proc165 As Double
        Public Proc166 As Double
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
        Public ReportLanguageDec As Double
        Public ReportOptions As Double
        Public ReportProportions As Double
        Public ReportStyle As Double
        Public ResponseFlag As Integer
        Public ResponseLabel As Double
        Public ResultsReport As Double
        Public RFlag As Integer
        Public Row1Proportion As Double
        Public Row1Total As Double
        Public Row2Total As Double
        Public RowHead1 As String
        Public RowHead2 As String
        Public RowLabel1 As Double
        Public RowLabel2 As Double
        Public RowNumRes As Integer
        Public RowVariable As Double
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
        Public SecondFooter As Double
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
        Public ShowLogOdds As Double
        Public ShowNullTests As Double
        Public ShowOdds As Double
        Public ShowOddsLimits As Double
        Public ShowOddsRatio As Double
        Public ShowPercents As Double
        Public ShowRiskRatio As Double
        Public ShowSummary As Double
        Public ShowTests As Double
        Public SideRowVariables As Double
        Public SoDec As String
        Public SoFW As String
        Public SpecialNotes_Tab As Double
        Public Stackedbargraph_Plot As Double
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
        Public StdErrOfDiff_Plot As Double
        Public SubjectFlag As Integer
        Public SubTitle As Double
        Public Successes1 As Double
        Public Successes2 As Double
        Public SumFD As Double
        Public SumFW As Double
        Public Summ_Interpretation As Double
        Public Summ_Label As Double
        Public Summ_Pvalue As Double
        Public Summ_Test As Double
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
        Public Test_Assumptions As Double
        Public Test_Instructions As Double
        Public Test_Pvalue As Double
        Public Test_Results As Double
        Public TestCI As EquivalenceTests.ConLimType
        Public TestLower As Integer
        Public TestTwoSided As Integer
        Public TestUpper As Integer
        Public Threshold As Double
        Public Title As Double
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
        Public UseDifference As Double
        Public UseEquivalence As Double
        Public UseExact As Double
        Public UseInequality As Double
        Public UseLikelihood As Double
        Public UseOddsRatio As Double
        Public UseRatio As Double
        Public ValueFormat As String
        Public Variable As PlotData.VariableInfo
        Public VariableCol As Integer
        Public VarianceFormat As Double
        Public VcFlag As Integer
        Public Weights As Integer
        Public X1 As Double
        Public X1Input As Integer
        Public X2 As Double
        Public X2Input As Integer
        Public XVar As Double
        Public Y1 As Double
        Public Y1Input As Integer
        Public Y2 As Double
        Public Y2Input As Integer
        Public YVar As Double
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
        Public df() As MLDFType
        Public FormError As String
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
        Public CIS() As Double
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
                copy.CIS = CType(CIS.Clone(), Double())
            End If
            Return copy
        End Function
    End Structure

    ''' <summary>
    ''' A linear hypothesis test on the model coefficients: the L matrix, the contrast and its settings.
    ''' </summary>
    Public Structure LinTestType
        Implements ICloneable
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
    ''' The variables and the number of mean columns that one contrast hypothesis covers.
    ''' </summary>
    Public Structure HypoTestType
        Public NumMuCols As Integer
        Public VarId() As Integer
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

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As LsType = DirectCast(MemberwiseClone(), LsType)
            Return copy
        End Function
    End Structure

End Module
End Namespace
