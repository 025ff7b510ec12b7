' Runs the procedure selected on this panel. After a license check it blocks re-entry, resets the
' rule-highlight state and puts the panel and menu into a busy state. It then dispatches on
' ProcIdNum to a new instance of the matching procedure class, restores the UI and writes one
' result note. Each procedure class receives the id, the form's Records and the form itself, and
' some shared classes also take leading numeric arguments that tell their uses apart. StopFlag and
' RunningProcFlag keep a second run from starting while one is in progress, and CancelledFlag,
' DownloadFlag and SuppressOutput, read after the procedure returns, choose the note and whether
' page status is refreshed. When the license check fails, a message matched to the license status
' is shown and the registration form opens instead.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments: the procedure comes from the form's ProcIdNum and the data from its
    ''' Records. The chosen procedure's Run is called directly inside this method, so the panel and
    ''' menu are re-enabled only after Run returns. The form handles other input during the run only
    ''' where DoEvents is called.
    ''' </summary>
    Private Sub RunProcedure()
        ' Cleared on every call, before the license check, so even a refused run leaves
        ' ClipboardOutFlag False.
        ReportSettings.ClipboardOutFlag = False
        ' Neither color is ever assigned, so both hold the default Color value, Color.Empty.
        ' MyColor resets two button back colors below, and EmptyColor fills two color arguments of
        ' ColorSelected.
        Dim MyColor As System.Drawing.Color
        Dim EmptyColor As System.Drawing.Color

        ' VB's Or evaluates both sides, so LicenseInfo.Status is read even when IsRegistered is
        ' already True. A registered copy runs whatever its status; an unregistered one runs only
        ' when Status is Valid. Every other combination goes to the message-and-registration path
        ' at the end.
        If ReportSettings.LicenseInfo.IsRegistered Or ReportSettings.LicenseInfo.Status = MessageKinds.MessageKind.Valid Then
            ' StopFlag is the re-entry guard. It is set to True before the first DoEvents below,
            ' so a click handled during that pumping that calls RunProcedure again lands in the
            ' Else branch instead of starting a second run.
            If Not StopFlag Then
                ' NoUpdateRows starts every run at zero.
                StateHolder.NoUpdateRows = 0
                ' When a rule is active (RuleFlag = 1), the current rule's row is recolored
                ' through RuleRunner using the saved and highlight colors. This has to happen
                ' before the reset just below, because the call uses CurrentRule to find the row
                ' and passes SavedColor. After the reset it would always target rule 0 with no
                ' saved color.
                If StateHolder.RuleFlag = 1 Then
                    RuleRunner.ColorSelected(StateHolder.RuleRows(StateHolder.CurrentRule).RowIndex, StateHolder.SavedColor, EmptyColor, StateHolder.HighlightColor, EmptyColor, Records, Me)
                End If

                ' With the highlight handled, the rule state starts over: StartRowNum and
                ' CurrentRule go back to 0 and SavedColor is cleared.
                StateHolder.StartRowNum = 0
                StateHolder.SavedColor = Nothing
                StateHolder.CurrentRule = 0

                ' The status label is drawn in white while the run is in progress.
                Label_Status.ForeColor = System.Drawing.Color.White
                ' Assigning Color.Empty to a WinForms control's BackColor makes it fall back to
                ' its ambient or default color, which drops any custom color set on these two
                ' buttons earlier.
                Button_StopNow.BackColor = MyColor
                Button_Help.BackColor = MyColor

                ' The Run button's caption is taken from the string table and its image from
                ' ImageResources. The image is passed through DpiScaler with a factor of 1.0
                ' before it is assigned.
                Button_RunNow.Text = StringTable2.GetText(392499)
                Button_RunNow.Image = DpiScaler.ResizeImage(ImageResources.GuideMe, 1.0, True)

                ' The editor host and this form are both marked as running (ProcNotRunning =
                ' False) before output is configured. ReportPrinter.ProcedureForm is pointed at
                ' this form first, so the next line and ConfigureOutputForm act on this panel
                ' rather than on a form assigned by an earlier run.
                ReportSettings.EditorHost.ProcNotRunning = False
                ReportPrinter.ProcedureForm = Me
                ReportPrinter.ProcedureForm.ProcNotRunning = False
                ReportPrinter.ConfigureOutputForm(ReportSettings.EditorHost)

                ' Set before DoEvents on purpose. DoEvents processes pending input, including
                ' another click on the Run button, and any such re-entry must already see StopFlag
                ' = True.
                StopFlag = True
                ' Lets the form repaint the new label color, button colors and caption before the
                ' run begins. It also dispatches queued clicks, which is why StopFlag was set
                ' first.
                System.Windows.Forms.Application.DoEvents()

                ' Cursor.Current reverts once the application processes messages, so the wait
                ' cursor is set here and again after the next DoEvents and control changes.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' This is the second guard: RunningProcFlag is 0 only while no procedure is in
                ' progress. If it is non-zero, nothing is dispatched, but ProcActiveFlag,
                ' CancelledFlag and DownloadFlag are still cleared after the block and StopFlag is
                ' reset.
                If ReportSettings.RunningProcFlag = 0 Then

                    ' Set to 1 before yielding with DoEvents, so anything handled during the pump
                    ' sees a procedure in progress. It goes back to 0 only after the result note
                    ' and re-enabling at the end of this block.
                    ReportSettings.RunningProcFlag = 1
                    ' This second pump runs with both StopFlag and RunningProcFlag set, so a
                    ' request handled now cannot start another run.
                    System.Windows.Forms.Application.DoEvents()

                    ' Disables the panel's controls for the run. The matching call with True after
                    ' the run re-enables them with the same third argument.
                    Call SetControlsEnabled(Me, False, True)

                    ' The id is copied to ReportSettings before dispatch, so it is already in
                    ' place while the procedure runs.
                    ReportSettings.SaveProcessId = ProcIdNum

                    ' The id is passed to the macro recorder and the recent-items list before the
                    ' procedure runs. Both entries are therefore made whether or not the run later
                    ' finishes normally or is cancelled.
                    MacroRecorder.RecordCommand(ProcIdNum)
                    FavoritesModule.PushRecentItem(ProcIdNum)

                    ' Re-applied because the DoEvents and control changes since the first
                    ' assignment can reset Cursor.Current.
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    ' Menu options stay disabled for the whole run and are turned back on by
                    ' EnableOptions after the result note.
                    Call ReportSettings.MenuForm.DisableOptions()

                    ' ProcActiveFlag marks the run active. CancelledFlag and DownloadFlag are
                    ' cleared just before dispatch because the result branch after End Select
                    ' reads them once Run returns, so only values set during this run take effect.
                    ReportSettings.ProcActiveFlag = True
                    ReportSettings.CancelledFlag = False
                    ReportSettings.DownloadFlag = False

                    ' Each listed id creates a new instance of its class and calls Run with the
                    ' id, this form's Records and Me, so the procedure works on the panel's data
                    ' and can reach back to this form. The instance exists only inside its Case.
                    ' There is no Case Else: an unlisted id such as 22 runs nothing. With both
                    ' flags still False, the result branch then treats it as a normal finish,
                    ' refreshing page status and adding the completion note unless output is
                    ' suppressed.
                    Select Case ProcIdNum
                        ' The ids run contiguously from 1 to 21. After that the table has gaps,
                        ' and each gap behaves like any other unlisted id.
                        Case 1
                            Dim MF360 As New ReportBuilder6
                            MF360.Run(ProcIdNum, Records, Me)
                        Case 2
                            Dim MF361 As New Procedure002Runner
                            MF361.Run(ProcIdNum, Records, Me)
                        Case 3
                            Dim MF362 As New CombinatorialAnalyzer
                            MF362.Run(ProcIdNum, Records, Me)
                        Case 4
                            Dim MF363 As New Procedure004Runner
                            MF363.Run(ProcIdNum, Records, Me)
                        Case 5
                            Dim MF364 As New StatisticalReport
                            MF364.Run(ProcIdNum, Records, Me)
                        Case 6
                            Dim MF365 As New HierarchicalClusterer
                            MF365.Run(ProcIdNum, Records, Me)
                        Case 7
                            Dim MF366 As New Procedure007Runner
                            MF366.Run(ProcIdNum, Records, Me)
                        Case 8
                            Dim DS1 As New DataAnalyzer
                            DS1.Run(ProcIdNum, Records, Me)
                        Case 9
                            Dim DS2 As New ClusterAnalysis4
                            DS2.Run(ProcIdNum, Records, Me)
                        Case 10
                            Dim ES1 As New SectionAnalyzer
                            ES1.Run(ProcIdNum, Records, Me)
                        Case 11
                            Dim ES2 As New FunctionPlotter
                            ES2.Run(ProcIdNum, Records, Me)
                        Case 12
                            Dim CG As New BoxPlotBuilder2
                            CG.Run(ProcIdNum, Records, Me)
                        Case 13
                            Dim MC As New NonlinearFitter
                            MC.Run(ProcIdNum, Records, Me)
                        Case 14
                            Dim CC As New PlotSolver
                            CC.Run(ProcIdNum, Records, Me)
                        Case 15
                            Dim CT As New ActiveSetSolver
                            CT.Run(ProcIdNum, Records, Me)
                        Case 16
                            Dim XCOR As New Procedure016Runner
                            XCOR.Run(ProcIdNum, Records, Me)
                        Case 17
                            Dim CointG As New NonlinearRegressionFit
                            CointG.Run(ProcIdNum, Records, Me)
                        Case 18
                            Dim CointB As New PolynomialFitter
                            CointB.Run(ProcIdNum, Records, Me)
                        Case 19
                            Dim MA1 As New Procedure019Runner
                            MA1.Run(ProcIdNum, Records, Me)
                        Case 20
                            Dim MA21 As New CurveFitter
                            MA21.Run(ProcIdNum, Records, Me)
                        Case 21
                            Dim MA3 As New PageBuilder
                            MA3.Run(ProcIdNum, Records, Me)
                        ' Id 22 has no Case, so the table jumps from 21 to 23 here.
                        Case 23
                            Dim Rel As New SequenceAnalyzer
                            Rel.Run(ProcIdNum, Records, Me)
                        Case 24
                            Dim LifeTab As New RulerSetup
                            LifeTab.Run(ProcIdNum, Records, Me)
                        Case 27
                            Dim CI1 As New ReportTableBuilder
                            CI1.Run(ProcIdNum, Records, Me)
                        Case 28
                            Dim MBK1 As New ReportBuilder12
                            MBK1.Run(ProcIdNum, Records, Me)
                        Case 29
                            Dim CryoBreed_Narrative As New Procedure029Runner
                            CryoBreed_Narrative.Run(ProcIdNum, Records, Me)
                        Case 30
                            Dim VarValidation As New RulerLayout2
                            VarValidation.Run(ProcIdNum, Records, Me)
                        Case 31
                            Dim RecodeData As New Procedure031Runner
                            RecodeData.Run(ProcIdNum, Records, Me)
                        Case 32
                            Dim GeneralUtilities As New Procedure032Runner
                            GeneralUtilities.Run(ProcIdNum, Records, Me)
                        Case 33
                            Dim SortData As New Procedure033Runner
                            SortData.Run(ProcIdNum, Records, Me)
                        Case 34
                            Dim DecisionTrees As New CorrelogramReport
                            DecisionTrees.Run(ProcIdNum, Records, Me)
                        Case 35
                            Dim DiscriminantFunc As New SeriesAnalyzer
                            DiscriminantFunc.Run(ProcIdNum, Records, Me)
                        Case 36
                            Dim CorrResults As New ReportBuilder7
                            CorrResults.Run(ProcIdNum, Records, Me)
                        Case 37
                            Dim MantelHaenszelTest As New SeriesPlotter
                            MantelHaenszelTest.Run(ProcIdNum, Records, Me)
                        Case 38
                            Dim McNemarsTest As New Procedure038Runner
                            McNemarsTest.Run(ProcIdNum, Records, Me)
                        Case 39
                            Dim ContingencyTable As New ARIMA11
                            ContingencyTable.Run(ProcIdNum, Records, Me)
                        Case 40
                            Dim RegDiagnostics As New ForecastCalculator
                            RegDiagnostics.Run(ProcIdNum, Records, Me)
                        Case 41
                            Dim CorrCoeffInfogene As New SeriesReportBuilder
                            CorrCoeffInfogene.Run(ProcIdNum, Records, Me)
                        Case 42
                            Dim CronbachsAlphaTest As New SpectrumAnalyzer
                            CronbachsAlphaTest.Run(ProcIdNum, Records, Me)
                        Case 43
                            Dim Descriptive11 As New ReportBuilder9
                            Descriptive11.Run(ProcIdNum, Records, Me)
                        Case 44
                            Dim QuickStats As New ReportBuilder3
                            QuickStats.Run(ProcIdNum, Records, Me)
                        Case 45
                            Dim FreqTables As New Procedure045Runner
                            FreqTables.Run(ProcIdNum, Records, Me)
                        Case 46
                            Dim CrossTabToDatabase As New GridBuilder
                            CrossTabToDatabase.Run(ProcIdNum, Records, Me)
                        Case 47
                            Dim ReliabilityStats As New TableReport
                            ReliabilityStats.Run(ProcIdNum, Records, Me)
                        Case 48
                            ' ReportBuilder10 also serves id 53. The two cases pass the same
                            ' arguments apart from ProcIdNum.
                            Dim Graphs As New ReportBuilder10
                            Graphs.Run(ProcIdNum, Records, Me)
                        Case 49
                            Dim LinGraphs As New Procedure049Runner
                            LinGraphs.Run(ProcIdNum, Records, Me)
                        Case 50
                            Dim Probplots As New Procedure050Runner
                            Probplots.Run(ProcIdNum, Records, Me)
                        Case 51
                            Dim PowerCharts As New DescriptiveStatistics
                            PowerCharts.Run(ProcIdNum, Records, Me)
                        Case 52
                            Dim StratifiedGraphs As New ClusterAnalysis3
                            StratifiedGraphs.Run(ProcIdNum, Records, Me)
                        Case 53
                            ' Same class and call shape as id 48, so ProcIdNum is the only input
                            ' that separates these two runs.
                            Dim Graphs2 As New ReportBuilder10
                            Graphs2.Run(ProcIdNum, Records, Me)
                        Case 54
                            Dim ScatterDiagnostics As New PlotReportBuilder2
                            ScatterDiagnostics.Run(ProcIdNum, Records, Me)

                        ' Id 55 has no Case, so the table jumps from 54 to 56 here.
                        Case 56
                            Dim Databuilder As New CorrelationAnalysis
                            Databuilder.Run(ProcIdNum, Records, Me)
                        Case 57
                            Dim SorDDataBuilder As New Procedure057Runner
                            SorDDataBuilder.Run(ProcIdNum, Records, Me)
                        Case 58
                            Dim DataUtility As New Procedure058Runner
                            DataUtility.Run(ProcIdNum, Records, Me)
                        Case 61
                            Dim GraphBuilder As New ProfileReport
                            GraphBuilder.Run(ProcIdNum, Records, Me)
                        Case 63
                            Dim MultipleDotPlotsForm As New PlotDataBuilder
                            MultipleDotPlotsForm.Run(ProcIdNum, Records, Me)
                        Case 70
                            Dim MachineLearningForm As New Procedure070Runner
                            MachineLearningForm.Run(ProcIdNum, Records, Me)

                        Case 74
                            Dim NormalityForm As New PlotReportBuilder
                            ' PlotReportBuilder takes an extra first argument ahead of the usual
                            ' three. It serves ids 74, 76, 79, 82, 88, 110 to 117, 176, 391 and
                            ' 392, each with its own leading number. The numbers are mostly
                            ' distinct, but 88 and 391 both pass 47 and 111 and 392 both pass 48,
                            ' so for those pairs only ProcIdNum differs. Keep the leading number
                            ' and the Case id in step when adding or renumbering a case.
                            NormalityForm.Run(36, ProcIdNum, Records, Me)
                        Case 75
                            Dim Stepwise As New Procedure075Runner
                            Stepwise.Run(ProcIdNum, Records, Me)
                        Case 76
                            Dim PolyFit As New PlotReportBuilder
                            ' Id 76 passes 37, one more than id 74's 36; the two cases are
                            ' otherwise identical in shape.
                            PolyFit.Run(37, ProcIdNum, Records, Me)
                        Case 78
                            Dim OneSampT As New Procedure078Runner
                            OneSampT.Run(ProcIdNum, Records, Me)
                        Case 79
                            Dim TwoSampT1 As New PlotReportBuilder
                            TwoSampT1.Run(43, ProcIdNum, Records, Me)
                        Case 81
                            Dim Propn1Inference As New Procedure081Runner
                            Propn1Inference.Run(ProcIdNum, Records, Me)
                        Case 82
                            Dim Propn2Inference As New PlotReportBuilder
                            Propn2Inference.Run(45, ProcIdNum, Records, Me)
                        Case 83
                            Dim ContinTab As New ScatterPlotBuilder2
                            ContinTab.Run(ProcIdNum, Records, Me)
                        Case 84
                            Dim ExactMultinomial As New ReportBuilder
                            ExactMultinomial.Run(ProcIdNum, Records, Me)
                        Case 85
                            Dim ExactConfLimits As New Procedure085Runner
                            ExactConfLimits.Run(ProcIdNum, Records, Me)
                        Case 86
                            Dim PoissonRates As New Procedure086Runner
                            PoissonRates.Run(ProcIdNum, Records, Me)
                        Case 87
                            Dim Wilcoxon1Samp As New PlotDataBuilder2
                            ' PlotDataBuilder2 takes two leading arguments. Across its four ids
                            ' they form a grid: 87 passes (49, 0), 109 passes (50, 0), 118 passes
                            ' (49, 2) and 119 passes (50, 2), so the first number varies
                            ' independently of the second.
                            Wilcoxon1Samp.Run(49, 0, ProcIdNum, Records, Me)
                        Case 88
                            Dim MedianTest1 As New PlotReportBuilder
                            ' Id 88 passes 47, the same leading value that id 391 passes further
                            ' down.
                            MedianTest1.Run(47, ProcIdNum, Records, Me)

                        Case 89
                            Dim BlandAltman As New PieChartLauncher
                            BlandAltman.Run(ProcIdNum, Records, Me)
                        Case 91
                            Dim CompMeasureBA As New ScatterPlotReport
                            CompMeasureBA.Run(ProcIdNum, Records, Me)
                        Case 92
                            Dim AnovaBA1 As New SurfacePlotLauncher
                            AnovaBA1.Run(ProcIdNum, Records, Me)
                        Case 93
                            Dim LinMixedEff As New Procedure093Runner
                            LinMixedEff.Run(ProcIdNum, Records, Me)
                        Case 96
                            Dim HierarchicalAnova As New RulerReport
                            HierarchicalAnova.Run(ProcIdNum, Records, Me)
                        Case 97
                            Dim RepeatedMeasures As New ReportBuilder2
                            RepeatedMeasures.Run(ProcIdNum, Records, Me)
                        Case 98
                            Dim SampSizeTests As New ReportBuilder15
                            SampSizeTests.Run(ProcIdNum, Records, Me)
                        Case 99
                            Dim PowerOneProportion As New Procedure099Runner
                            PowerOneProportion.Run(ProcIdNum, Records, Me)
                        Case 100
                            Dim PowerTwoProportions As New WeibullReport
                            PowerTwoProportions.Run(ProcIdNum, Records, Me)
                        Case 101
                            Dim PowerOneMean As New WeibullReportBuilder
                            PowerOneMean.Run(ProcIdNum, Records, Me)
                        Case 102
                            Dim PowerTwoMeans As New Procedure102Runner
                            PowerTwoMeans.Run(ProcIdNum, Records, Me)
                        Case 103
                            Dim PowerStandDevComp As New Procedure103Runner
                            PowerStandDevComp.Run(ProcIdNum, Records, Me)
                        Case 104
                            Dim PowerOneCorr As New Procedure104Runner
                            PowerOneCorr.Run(ProcIdNum, Records, Me)
                        Case 105
                            Dim PowerWilcoxonMann As New ReportWriter5
                            PowerWilcoxonMann.Run(ProcIdNum, Records, Me)
                        Case 106
                            Dim PowerTTestSample As New ScatterPlotBuilder
                            PowerTTestSample.Run(ProcIdNum, Records, Me)
                        Case 107
                            Dim PowerExactConfLimit As New Procedure107Runner
                            PowerExactConfLimit.Run(ProcIdNum, Records, Me)
                        Case 108
                            Dim PowerCochranArmitage As New Procedure108Runner
                            PowerCochranArmitage.Run(ProcIdNum, Records, Me)
                        Case 109
                            Dim Wilcoxon1Samp As New PlotDataBuilder2
                            ' The local name Wilcoxon1Samp is also declared for id 87. Each Case
                            ' body is its own scope, so the repeated name is legal and the two
                            ' instances are separate.
                            Wilcoxon1Samp.Run(50, 0, ProcIdNum, Records, Me)
                        Case 110
                            Dim Poly1Fit As New PlotReportBuilder
                            Poly1Fit.Run(25, ProcIdNum, Records, Me)
                        Case 111
                            Dim RandomizedBlock As New PlotReportBuilder
                            ' Id 111 passes 48, the same leading value that id 392 passes later.
                            RandomizedBlock.Run(48, ProcIdNum, Records, Me)
                        Case 112
                            Dim ANOVA2SampledesForm As New PlotReportBuilder
                            ANOVA2SampledesForm.Run(38, ProcIdNum, Records, Me)
                        Case 113
                            Dim ANOVABal2Form As New PlotReportBuilder
                            ANOVABal2Form.Run(44, ProcIdNum, Records, Me)
                        Case 114
                            Dim ANOVABal4Form As New PlotReportBuilder
                            ANOVABal4Form.Run(46, ProcIdNum, Records, Me)
                        Case 115
                            Dim BalancedANOVAForm As New PlotReportBuilder
                            BalancedANOVAForm.Run(55, ProcIdNum, Records, Me)
                        Case 116
                            Dim AncovaForm As New PlotReportBuilder
                            AncovaForm.Run(63, ProcIdNum, Records, Me)
                        Case 117
                            Dim ChangeOverForm As New PlotReportBuilder
                            ChangeOverForm.Run(64, ProcIdNum, Records, Me)

                        Case 118
                            Dim OneSampProbePlot As New PlotDataBuilder2
                            ' Ids 118 and 119 repeat the first values of ids 87 and 109 (49 and
                            ' 50) but pass 2 instead of 0 as the second argument.
                            OneSampProbePlot.Run(49, 2, ProcIdNum, Records, Me)
                        Case 119
                            Dim OneSampTPlot As New PlotDataBuilder2
                            OneSampTPlot.Run(50, 2, ProcIdNum, Records, Me)
                        Case 120
                            Dim CorrelationMatrix As New FactorialReport
                            ' FactorialReport uses the same two-number prefix form as
                            ' PlotDataBuilder2, here 71 and 0.
                            CorrelationMatrix.Run(71, 0, ProcIdNum, Records, Me)
                        Case 121
                            Dim CorrelationPlots As New Procedure121Runner
                            CorrelationPlots.Run(ProcIdNum, Records, Me)
                        Case 136
                            Dim ReliabilityNonIdentical As New Procedure136Runner
                            ReliabilityNonIdentical.Run(ProcIdNum, Records, Me)

                        Case 145
                            Dim MultipleRegressForm As New ReportBuilder8
                            MultipleRegressForm.Run(ProcIdNum, Records, Me)
                        Case 147
                            Dim OneVarStepwise As New ReportWriter4
                            OneVarStepwise.Run(ProcIdNum, Records, Me)
                        Case 150
                            Dim ExponIntercept As New SurvivalReportWriter
                            ExponIntercept.Run(ProcIdNum, Records, Me)
                        Case 151
                            Dim PowerSimpleRegress As New KaplanMeierReport
                            PowerSimpleRegress.Run(ProcIdNum, Records, Me)
                        Case 153
                            Dim NonLinearRegress As New Procedure153Runner
                            NonLinearRegress.Run(ProcIdNum, Records, Me)
                        Case 154
                            Dim Probit As New ReportWriter2
                            Probit.Run(ProcIdNum, Records, Me)
                        Case 155
                            Dim Descrim As New ReportBuilder5
                            Descrim.Run(ProcIdNum, Records, Me)
                        Case 156
                            Dim QuadRegressForm As New Procedure156Runner
                            QuadRegressForm.Run(ProcIdNum, Records, Me)
                        Case 157
                            Dim DiagnosticsForm As New Procedure157Runner
                            DiagnosticsForm.Run(ProcIdNum, Records, Me)
                        Case 158
                            Dim ProbitLevel As New Procedure158Runner
                            ProbitLevel.Run(ProcIdNum, Records, Me)
                        Case 159
                            Dim EditYatesForm As New Procedure159Runner
                            EditYatesForm.Run(ProcIdNum, Records, Me)
                        Case 160
                            Dim KappaForm As New Procedure160Runner
                            KappaForm.Run(ProcIdNum, Records, Me)
                        Case 161
                            Dim McNemarForm As New Procedure161Runner
                            McNemarForm.Run(ProcIdNum, Records, Me)
                        Case 162
                            Dim Logistic1nomForm As New Procedure162Runner
                            Logistic1nomForm.Run(ProcIdNum, Records, Me)
                        Case 164
                            Dim LogitPlotForm As New Procedure164Runner
                            LogitPlotForm.Run(ProcIdNum, Records, Me)
                        Case 165
                            Dim BinaryDiagnostic As New ReportBuilder4
                            BinaryDiagnostic.Run(ProcIdNum, Records, Me)
                        Case 166
                            Dim FreqTables As New FreqTables9
                            ' FreqTables is also the local name in the id 45 case. Because each
                            ' Case is a separate block, the two declarations do not clash even
                            ' though their types differ.
                            FreqTables.Run(ProcIdNum, Records, Me)
                        Case 171
                            Dim PoisReg As New ChartReportBuilder2
                            PoisReg.Run(ProcIdNum, Records, Me)
                        Case 172
                            Dim MulReg As New Procedure172Runner
                            MulReg.Run(ProcIdNum, Records, Me)
                        Case 173
                            Dim RegressForms As New Procedure173Runner
                            RegressForms.Run(ProcIdNum, Records, Me)
                        Case 174
                            Dim NeuralPredPBPG As New Procedure174Runner
                            NeuralPredPBPG.Run(ProcIdNum, Records, Me)
                        Case 175
                            Dim BoxCoxForm As New Procedure175Runner
                            BoxCoxForm.Run(ProcIdNum, Records, Me)
                        Case 176
                            Dim MultipleRegressTrials As New PlotReportBuilder
                            MultipleRegressTrials.Run(54, ProcIdNum, Records, Me)
                        Case 177
                            Dim MultileRegContigency As New Procedure177Runner
                            MultileRegContigency.Run(ProcIdNum, Records, Me)
                        Case 178
                            Dim MCL_Plots_1WaySSL As New Procedure178Runner
                            MCL_Plots_1WaySSL.Run(ProcIdNum, Records, Me)
                        Case 179
                            Dim SPCp_q_1Way As New Procedure179Runner
                            SPCp_q_1Way.Run(ProcIdNum, Records, Me)
                        Case 180
                            Dim MCL_Plots_2WaySSL As New Procedure180Runner
                            MCL_Plots_2WaySSL.Run(ProcIdNum, Records, Me)
                        Case 181
                            Dim SPCp_q_2Way As New Procedure181Runner
                            SPCp_q_2Way.Run(ProcIdNum, Records, Me)
                        Case 182
                            Dim IPLcusum As New Procedure182Runner
                            IPLcusum.Run(ProcIdNum, Records, Me)
                        Case 184
                            Dim IPLShwarts As New Procedure184Runner
                            IPLShwarts.Run(ProcIdNum, Records, Me)
                        Case 186
                            Dim IPLShwartsXbarS As New Procedure186Runner
                            IPLShwartsXbarS.Run(ProcIdNum, Records, Me)
                        Case 187
                            Dim IPVCusum As New CapabilityAnalyzer
                            IPVCusum.Run(ProcIdNum, Records, Me)
                        Case 201
                            Dim SPC_COC_cdlist As New Procedure201Runner
                            SPC_COC_cdlist.Run(ProcIdNum, Records, Me)
                        Case 202
                            Dim SPC_COP_cumsum As New Procedure202Runner
                            SPC_COP_cumsum.Run(ProcIdNum, Records, Me)
                        Case 203
                            Dim SPC_COP_EWMS As New Procedure203Runner
                            SPC_COP_EWMS.Run(ProcIdNum, Records, Me)
                        Case 260
                            Dim NonInfTest2Props As New CaseImporter
                            NonInfTest2Props.Run(ProcIdNum, Records, Me)
                        Case 261
                            Dim EquivTest2Props As New Procedure261Runner
                            EquivTest2Props.Run(ProcIdNum, Records, Me)
                        Case 262
                            Dim NonInfEquivTestGoF As New ReportBuilder11
                            NonInfEquivTestGoF.Run(ProcIdNum, Records, Me)
                        Case 263
                            Dim SampleSizeGoFTest As New StressReportBuilder
                            SampleSizeGoFTest.Run(ProcIdNum, Records, Me)
                        Case 282
                            Dim Logistic2 As New Procedure282Runner
                            Logistic2.Run(ProcIdNum, Records, Me)
                        Case 286
                            Dim RegressLogistic5 As New Procedure286Runner
                            RegressLogistic5.Run(ProcIdNum, Records, Me)
                        Case 287
                            Dim StepwiseLogistic3 As New Procedure287Runner
                            StepwiseLogistic3.Run(ProcIdNum, Records, Me)
                        Case 288
                            Dim CurvilinearReg As New Procedure288Runner
                            CurvilinearReg.Run(ProcIdNum, Records, Me)
                        Case 297
                            Dim CuSumAnom As New Procedure297Runner
                            CuSumAnom.Run(ProcIdNum, Records, Me)
                        Case 298
                            Dim CuSumSEC2 As New Procedure298Runner
                            CuSumSEC2.Run(ProcIdNum, Records, Me)
                        Case 299
                            Dim CuSumCOC As New Procedure299Runner
                            CuSumCOC.Run(ProcIdNum, Records, Me)
                        Case 300
                            Dim NonParamNormMean As New BoxCoxAnalysis
                            NonParamNormMean.Run(ProcIdNum, Records, Me)
                        Case 301
                            Dim GLM As New BoxCoxAnalyzer
                            GLM.Run(ProcIdNum, Records, Me)
                        Case 302
                            Dim GLR As New BoxCoxCalculator
                            GLR.Run(ProcIdNum, Records, Me)
                        Case 303
                            Dim PointBiserial As New PointBiserialCorr
                            PointBiserial.Run(ProcIdNum, Records, Me)
                        Case 304
                            Dim PowellsExpRegForm As New Procedure304Runner
                            PowellsExpRegForm.Run(ProcIdNum, Records, Me)
                        Case 305
                            Dim EffectSize As New StatisticsReport
                            EffectSize.Run(ProcIdNum, Records, Me)
                        Case 306
                            Dim MichaelisMentenForm As New MichaelisMenten
                            MichaelisMentenForm.Run(ProcIdNum, Records, Me)
                        Case 307
                            Dim CorrelationCoefficientMT As New Procedure307Runner
                            CorrelationCoefficientMT.Run(ProcIdNum, Records, Me)
                        Case 308
                            Dim InterRaterAg As New DemingReportWriter
                            InterRaterAg.Run(ProcIdNum, Records, Me)
                        Case 309
                            Dim BALanalysisWorkbook As New BoxPlotBuilder
                            ' BoxPlotBuilder covers ids 309, 310, 314 and 315 with the leading
                            ' pairs (75, 0), (76, 0), (75, 2) and (76, 2). This is the same
                            ' first-number-by-second-number layout used for PlotDataBuilder2. The
                            ' repeated local name BALanalysisWorkbook is legal because each Case
                            ' body is a separate scope.
                            BALanalysisWorkbook.Run(75, 0, ProcIdNum, Records, Me)
                        Case 310
                            Dim BALanalysisWorkbook As New BoxPlotBuilder
                            BALanalysisWorkbook.Run(76, 0, ProcIdNum, Records, Me)
                        Case 311
                            Dim Outliers As New OutlierTests
                            Outliers.Run(ProcIdNum, Records, Me)
                        Case 312
                            Dim TTestPaired As New TTestPairedEq
                            TTestPaired.Run(ProcIdNum, Records, Me)
                        Case 313
                            Dim TTestNonInfFromPairedDif As New TTestPairedNI
                            TTestNonInfFromPairedDif.Run(ProcIdNum, Records, Me)
                        Case 314
                            Dim BALanalysisWorkbook As New BoxPlotBuilder
                            ' Ids 314 and 315 mirror 309 and 310 with 2 in place of 0 as the
                            ' second argument.
                            BALanalysisWorkbook.Run(75, 2, ProcIdNum, Records, Me)
                        Case 315
                            Dim BALanalysisWorkbook As New BoxPlotBuilder
                            BALanalysisWorkbook.Run(76, 2, ProcIdNum, Records, Me)
                        Case 316
                            Dim ScatterPlot As New Procedure316Runner
                            ScatterPlot.Run(ProcIdNum, Records, Me)
                        Case 317
                            Dim DesignMatrixVeneer As New Procedure317Runner
                            DesignMatrixVeneer.Run(ProcIdNum, Records, Me)
                        Case 318
                            Dim MLRtrialAnalysis As New NonlinearFitter2
                            MLRtrialAnalysis.Run(ProcIdNum, Records, Me)
                        Case 319
                            Dim StemLeafA As New StemLeafClass
                            StemLeafA.Run(ProcIdNum, Records, Me)
                        Case 320
                            Dim StemLeafB As New StemLeafBBClass
                            StemLeafB.Run(ProcIdNum, Records, Me)
                        Case 321
                            Dim BoxPlotAC As New ChartReportBuilder
                            BoxPlotAC.Run(ProcIdNum, Records, Me)
                        Case 322
                            Dim BoxPlotBC As New ChartDataBuilder
                            BoxPlotBC.Run(ProcIdNum, Records, Me)
                        Case 323
                            Dim DotPlot As New ChartBuilder
                            DotPlot.Run(ProcIdNum, Records, Me)
                        Case 324
                            Dim Histogram As New ControlChartCalculator
                            Histogram.Run(ProcIdNum, Records, Me)
                        Case 325
                            Dim Boxplots As New ChartParameters
                            Boxplots.Run(ProcIdNum, Records, Me)
                        Case 326
                            Dim ScatsMatrix As New ControlChartBuilder
                            ScatsMatrix.Run(ProcIdNum, Records, Me)
                        Case 327
                            Dim ShiftLogPlot As New ControlChartBuilder2
                            ShiftLogPlot.Run(ProcIdNum, Records, Me)
                        Case 328
                            Dim QQNorm As New ChartData
                            QQNorm.Run(ProcIdNum, Records, Me)
                        Case 329
                            Dim ParsonsPlot As New ChartReportBuilder3
                            ParsonsPlot.Run(ProcIdNum, Records, Me)
                        Case 330
                            Dim DualYScatPlot As New ReportBuilder13
                            DualYScatPlot.Run(ProcIdNum, Records, Me)
                        Case 331
                            Dim NormalityTests As New NormalityTestsType
                            NormalityTests.Run(ProcIdNum, Records, Me)
                        Case 332
                            ' Prop2Inference2014 serves ids 332 and 335 through 338, all with the
                            ' standard three arguments, so ProcIdNum is the only argument that
                            ' differs between those uses. OneSampT is also declared for id 78 with
                            ' another type, which is allowed because each Case is its own scope.
                            Dim OneSampT As New Prop2Inference2014
                            OneSampT.Run(ProcIdNum, Records, Me)
                        Case 333
                            Dim Prop2InfOneSampFT As New LagPlotBuilder
                            Prop2InfOneSampFT.Run(ProcIdNum, Records, Me)
                        Case 334
                            Dim TwoSampF As New DescriptiveStats
                            TwoSampF.Run(ProcIdNum, Records, Me)
                        Case 335
                            ' Ids 335 to 338 return to the class used for 332, while 333 and 334
                            ' in between use different classes.
                            Dim One_T As New Prop2Inference2014
                            One_T.Run(ProcIdNum, Records, Me)
                        Case 336
                            Dim TwoSampTinf As New Prop2Inference2014
                            TwoSampTinf.Run(ProcIdNum, Records, Me)
                        Case 337
                            Dim TwoSampTnonInf As New Prop2Inference2014
                            TwoSampTnonInf.Run(ProcIdNum, Records, Me)
                        Case 338
                            Dim Equiv2Samp As New Prop2Inference2014
                            Equiv2Samp.Run(ProcIdNum, Records, Me)
                        Case 339
                            ' Props2corr2014 serves ids 339 and 349 to 351, again with only
                            ' ProcIdNum differing.
                            Dim RegressCorr1 As New Props2corr2014
                            RegressCorr1.Run(ProcIdNum, Records, Me)
                        Case 340
                            ' ProbPlotSettings handles the nine consecutive ids 340 to 348. As
                            ' with the other shared classes, ProcIdNum is the only argument that
                            ' changes between them.
                            Dim ANOVA1 As New ProbPlotSettings
                            ANOVA1.Run(ProcIdNum, Records, Me)
                        Case 341
                            Dim ANOVA2 As New ProbPlotSettings
                            ANOVA2.Run(ProcIdNum, Records, Me)
                        Case 342
                            Dim ANOVA2R As New ProbPlotSettings
                            ANOVA2R.Run(ProcIdNum, Records, Me)
                        Case 343
                            Dim ANOVA3 As New ProbPlotSettings
                            ANOVA3.Run(ProcIdNum, Records, Me)
                        Case 344
                            Dim ANOVA3R As New ProbPlotSettings
                            ANOVA3R.Run(ProcIdNum, Records, Me)
                        Case 345
                            Dim ANCOVA As New ProbPlotSettings
                            ANCOVA.Run(ProcIdNum, Records, Me)
                        Case 346
                            Dim ChangeOverAnova As New ProbPlotSettings
                            ChangeOverAnova.Run(ProcIdNum, Records, Me)
                        Case 347
                            Dim Split_PlotAnova As New ProbPlotSettings
                            Split_PlotAnova.Run(ProcIdNum, Records, Me)
                        Case 348
                            Dim NRANOVA As New ProbPlotSettings
                            NRANOVA.Run(ProcIdNum, Records, Me)
                        Case 349
                            Dim RegressCorr2 As New Props2corr2014
                            RegressCorr2.Run(ProcIdNum, Records, Me)
                        Case 350
                            Dim RegressCorr3 As New Props2corr2014
                            RegressCorr3.Run(ProcIdNum, Records, Me)
                        Case 351
                            Dim RegressCorr4 As New Props2corr2014
                            RegressCorr4.Run(ProcIdNum, Records, Me)
                        Case 352
                            ' Id 352 continues the same local naming pattern but creates
                            ' Procedure352Runner rather than Props2corr2014.
                            Dim RegressCorr5 As New Procedure352Runner
                            RegressCorr5.Run(ProcIdNum, Records, Me)
                        Case 353
                            Dim PearsonRho As New Procedure353Runner
                            PearsonRho.Run(ProcIdNum, Records, Me)
                        Case 354
                            Dim PearsonRegRho As New Procedure354Runner
                            PearsonRegRho.Run(ProcIdNum, Records, Me)
                        Case 355
                            Dim PearsonMutualRho As New Procedure355Runner
                            PearsonMutualRho.Run(ProcIdNum, Records, Me)
                        Case 356
                            Dim CronbachAlpha As New FitReportWriter2
                            CronbachAlpha.Run(ProcIdNum, Records, Me)
                        Case 361
                            Dim LP11 As New LP11Code
                            LP11.Run(ProcIdNum, Records, Me)
                        Case 362
                            Dim MixedIntegerLP As New MILPcode
                            MixedIntegerLP.Run(ProcIdNum, Records, Me)
                        Case 363
                            Dim QuadProgram As New QPcode
                            QuadProgram.Run(ProcIdNum, Records, Me)
                        Case 364
                            Dim TranportationAlg As New TransAlgCode
                            TranportationAlg.Run(ProcIdNum, Records, Me)
                        Case 365
                            Dim AssignmentAlg As New AssignmentCode
                            AssignmentAlg.Run(ProcIdNum, Records, Me)
                        Case 366
                            Dim MinimumSpanAlg As New MinSpanTreeCode
                            MinimumSpanAlg.Run(ProcIdNum, Records, Me)
                        Case 367
                            Dim ShortestRouteAlg As New ShortestRouteCode
                            ShortestRouteAlg.Run(ProcIdNum, Records, Me)
                        Case 368
                            Dim MaxFlowModel As New MaxFlowCode
                            MaxFlowModel.Run(ProcIdNum, Records, Me)
                        Case 369
                            Dim MinCostFlowModel As New MinCostFlowCode
                            MinCostFlowModel.Run(ProcIdNum, Records, Me)
                        Case 370
                            Dim Eigen As New Procedure370Runner
                            Eigen.Run(ProcIdNum, Records, Me)
                        Case 371
                            Dim SVD As New ReportWriter
                            SVD.Run(ProcIdNum, Records, Me)
                        Case 372
                            Dim LU As New ReportBuilder14
                            LU.Run(ProcIdNum, Records, Me)
                        Case 373
                            Dim Cholesky As New Procedure373Runner
                            Cholesky.Run(ProcIdNum, Records, Me)
                        Case 374
                            Dim PrincipleAxis As New Procedure374Runner
                            PrincipleAxis.Run(ProcIdNum, Records, Me)
                        Case 375
                            Dim Vectors As New PowerSolver
                            Vectors.Run(ProcIdNum, Records, Me)
                        Case 376
                            Dim Circle As New PowerHelpers
                            Circle.Run(ProcIdNum, Records, Me)
                        Case 377
                            Dim Sphere As New Procedure377Runner
                            Sphere.Run(ProcIdNum, Records, Me)
                        Case 378
                            Dim Simplex As New Procedure378Runner
                            Simplex.Run(ProcIdNum, Records, Me)
                        Case 379
                            Dim Pentahedron As New Procedure379Runner
                            Pentahedron.Run(ProcIdNum, Records, Me)
                        Case 380
                            Dim TransshipmentAlg As New TransshipmentCode
                            TransshipmentAlg.Run(ProcIdNum, Records, Me)
                        Case 381
                            Dim Salesman As New Procedure381Runner
                            Salesman.Run(ProcIdNum, Records, Me)
                        Case 382
                            ' Id 382 creates Procedure157Runner, the same class as id 157. Nothing
                            ' but ProcIdNum distinguishes the two calls.
                            Dim MinSpanTreeheuristics As New Procedure157Runner
                            MinSpanTreeheuristics.Run(ProcIdNum, Records, Me)
                        Case 383
                            Dim GeospatialRichPop As New Procedure383Runner
                            GeospatialRichPop.Run(ProcIdNum, Records, Me)
                        Case 384
                            Dim GeospatialGroupLabel As New GeoRegCode
                            GeospatialGroupLabel.Run(ProcIdNum, Records, Me)
                        Case 385
                            Dim GeoSpatialLocation As New Procedure385Runner
                            GeoSpatialLocation.Run(ProcIdNum, Records, Me)
                        Case 386
                            Dim LogisticsFacLocation As New Procedure386Runner
                            LogisticsFacLocation.Run(ProcIdNum, Records, Me)
                        Case 387
                            Dim GeospatialNeighbors As New Procedure387Runner
                            GeospatialNeighbors.Run(ProcIdNum, Records, Me)
                        Case 388
                            ' Id 388 reuses Procedure387Runner from id 387, with only ProcIdNum
                            ' changed.
                            Dim GeospatialWithin As New Procedure387Runner
                            GeospatialWithin.Run(ProcIdNum, Records, Me)
                        Case 389
                            Dim ZIPCodeGeometry As New ZIPcode
                            ZIPCodeGeometry.Run(ProcIdNum, Records, Me)
                        Case 390
                            Dim GeoSpatialCursor As New Procedure390Runner
                            GeoSpatialCursor.Run(ProcIdNum, Records, Me)
                        Case 391
                            ' Ids 391 and 392 pass 47 and 48 to PlotReportBuilder, the same
                            ' leading values as ids 88 and 111. The ProcIdNum passed alongside is
                            ' the only argument that differs from those earlier cases.
                            Dim CalculateCoordinates As New PlotReportBuilder
                            CalculateCoordinates.Run(47, ProcIdNum, Records, Me)
                        Case 392
                            Dim MDS As New PlotReportBuilder
                            MDS.Run(48, ProcIdNum, Records, Me)
                        Case 393
                            Dim DescriptiveTables As New DescTables11
                            DescriptiveTables.Run(ProcIdNum, Records, Me)
                        Case 394
                            Dim DescTableVet As New FitReportWriter
                            DescTableVet.Run(ProcIdNum, Records, Me)
                        Case 395
                            Dim ConfusionMatrix As New DemingRegressionReport
                            ConfusionMatrix.Run(ProcIdNum, Records, Me)
                        Case 396
                            Dim ConfusionMatrixBeta As New DemingReportBuilder
                            ConfusionMatrixBeta.Run(ProcIdNum, Records, Me)
                        Case 397
                            Dim DescTableToDB As New DescTablesToDatabase
                            DescTableToDB.Run(ProcIdNum, Records, Me)
                        Case 398
                            Dim CicularCorrelation As New CircularCorr
                            CicularCorrelation.Run(ProcIdNum, Records, Me)
                        Case 399
                            ' This is the last entry. Any higher id, like any gap, matches no Case
                            ' and runs nothing.
                            Dim RefIntervals As New ReferenceIntervals
                            RefIntervals.Run(ProcIdNum, Records, Me)

                    End Select

                    ' The result branch is checked in priority order: cancelled, then download,
                    ' then normal finish with output, then normal finish with output suppressed.
                    ' If a procedure set both CancelledFlag and DownloadFlag, only the cancel note
                    ' is written. Each path appends exactly one note to RichTextBox_Notes.
                    If ReportSettings.CancelledFlag Then
                        ' When output is not suppressed, page status is refreshed with False and
                        ' focus goes to the main panel form stored for this id. MainPanelForms is
                        ' indexed by ProcIdNum, so it needs an entry at that id.
                        If Not ReportSettings.SuppressOutput Then
                            ReportPrinter.RefreshPageStatus(False)
                            ReportSettings.MainPanelForms(ProcIdNum).Focus()
                        End If
                        ' The cancel note is appended even when SuppressOutput is True.
                        RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(400337))
                    ElseIf ReportSettings.DownloadFlag Then
                        If Not ReportSettings.SuppressOutput Then
                            ' The download path refreshes page status with True and, unlike the
                            ' other output paths, does not move focus.
                            ReportPrinter.RefreshPageStatus(True)
                        End If
                        RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(400430))
                    ElseIf Not ReportSettings.SuppressOutput Then
                        ReportPrinter.RefreshPageStatus(False)
                        ReportSettings.MainPanelForms(ProcIdNum).Focus()
                        RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(400517))
                    Else
                        ' Output is suppressed and neither flag is set, so only the note is
                        ' written; page status and focus are left as they are.
                        RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(400671))
                    End If

                    ' The busy state is undone in reverse order: menu options, then panel
                    ' controls, then RunningProcFlag back to 0 last. The run therefore counts as
                    ' in progress until everything else is restored.
                    Call ReportSettings.MenuForm.EnableOptions()
                    Call SetControlsEnabled(Me, True, True)

                    ReportSettings.RunningProcFlag = 0
                End If

                ' Cleared whether or not the guarded block ran, so after this point
                ' ProcActiveFlag, CancelledFlag and DownloadFlag are all False, even when a
                ' non-zero RunningProcFlag blocked dispatch.
                ReportSettings.ProcActiveFlag = False
                ReportSettings.CancelledFlag = False
                ReportSettings.DownloadFlag = False
            Else
                ' Reached when RunProcedure is entered while StopFlag is already set, for example
                ' from a click dispatched by DoEvents during setup. Nothing is started. The 2 is
                ' written only while a run is in progress, and that call writes 0 here when it
                ' finishes, replacing this 2.
                If ReportSettings.RunningProcFlag <> 0 Then
                    ReportSettings.RunningProcFlag = 2
                End If
            End If
            ' Reached from both the run branch and the re-entry branch. StopFlag goes back to
            ' False so a later click can start a run.
            StopFlag = False

        Else
            ' Only reached when the copy is not registered and Status is not Valid. Each listed
            ' status builds its message from string-table pieces and ProgramName. A status without
            ' a Case shows no message box but still continues to the registration form.
            Select Case ReportSettings.LicenseInfo.Status
                Case MessageKinds.MessageKind.TrialExpired
                    ' ExpiryDate is held as an OLE Automation date number. Date.FromOADate turns
                    ' it into a Date, and ToShortDateString formats it with the current culture's
                    ' short date pattern. The three expiry messages share this layout and differ
                    ' only in the middle fragment.
                    MessageBox.Show(StringTable2.GetText(400714) & ReportSettings.ProgramName & StringTable2.GetText(400725) & Date.FromOADate(ReportSettings.LicenseInfo.ExpiryDate).ToShortDateString() & StringTable2.GetText(172067), ReportSettings.ProgramName & StringTable2.GetText(400766), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Case MessageKinds.MessageKind.LicenseExpired
                    MessageBox.Show(StringTable2.GetText(400714) & ReportSettings.ProgramName & StringTable2.GetText(400819) & Date.FromOADate(ReportSettings.LicenseInfo.ExpiryDate).ToShortDateString() & StringTable2.GetText(172067), ReportSettings.ProgramName & StringTable2.GetText(400766), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Case MessageKinds.MessageKind.MaintenanceExpired
                    MessageBox.Show(StringTable2.GetText(400714) & ReportSettings.ProgramName & StringTable2.GetText(400876) & Date.FromOADate(ReportSettings.LicenseInfo.ExpiryDate).ToShortDateString() & StringTable2.GetText(172067), ReportSettings.ProgramName & StringTable2.GetText(400766), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Case MessageKinds.MessageKind.RunLimitReached
                    ' The run-limit message puts UsageCount where the others put the expiry date,
                    ' and it uses its own caption fragment.
                    MessageBox.Show(StringTable2.GetText(400714) & ReportSettings.UsageCount & StringTable2.GetText(400941) & ReportSettings.ProgramName & StringTable2.GetText(400972), ReportSettings.ProgramName & StringTable2.GetText(400999), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Case MessageKinds.MessageKind.NotActivated
                    ' The not-activated and invalid-license messages carry no date or count, only
                    ' ProgramName between string-table fragments.
                    MessageBox.Show(StringTable2.GetText(401048) & ReportSettings.ProgramName & StringTable2.GetText(401057), ReportSettings.ProgramName & StringTable2.GetText(401158), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Case MessageKinds.MessageKind.InvalidLicense
                    MessageBox.Show(StringTable2.GetText(401227) & ReportSettings.ProgramName & StringTable2.GetText(172067), ReportSettings.ProgramName & StringTable2.GetText(401318), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End Select

            ' After any refusal, the registration form is positioned relative to this panel, with
            ' 1 as the first argument, and then opened with ShowRegistration, so its position is
            ' set before it is shown.
            AppHelpers.PositionForm(1, Me, My.Forms.RegistrationFrm)
            My.Forms.RegistrationFrm.ShowRegistration()
        End If
    End Sub

End Class
End Namespace
