Option Strict Off
Option Explicit On

' The procedures of the ids listed below are not in the project's files: PanelFrm.RunProcedure
' (PanelFrm.RunProcedure.vb) names a class for each of them, but no file holds that class or any other code
' of the procedure. Each name here is a plain stand-in. Like an id with no case, which the comment
' in RunProcedure says starts nothing, its Run starts nothing; the outcome check after the Select
' then runs as for such an id.
Namespace Charting

    Friend MustInherit Class ProcedureNotInFiles
        ''' <summary>Starts nothing: the procedure is not in the files.</summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As PlotData.VariableInfo, ByVal Panel As BRAVATRO.PanelFrm)
        End Sub
    End Class

    Friend NotInheritable Class ReportBuilder6 : Inherits ProcedureNotInFiles : End Class ' id 1
    Friend NotInheritable Class Procedure002Runner : Inherits ProcedureNotInFiles : End Class ' id 2
    Friend NotInheritable Class Procedure004Runner : Inherits ProcedureNotInFiles : End Class ' id 4
    Friend NotInheritable Class StatisticalReport : Inherits ProcedureNotInFiles : End Class ' id 5
    Friend NotInheritable Class HierarchicalClusterer : Inherits ProcedureNotInFiles : End Class ' id 6
    Friend NotInheritable Class Procedure007Runner : Inherits ProcedureNotInFiles : End Class ' id 7
    Friend NotInheritable Class ClusterAnalysis4 : Inherits ProcedureNotInFiles : End Class ' id 9
    Friend NotInheritable Class SectionAnalyzer : Inherits ProcedureNotInFiles : End Class ' id 10
    Friend NotInheritable Class FunctionPlotter : Inherits ProcedureNotInFiles : End Class ' id 11
    Friend NotInheritable Class NonlinearFitter : Inherits ProcedureNotInFiles : End Class ' id 13
    Friend NotInheritable Class PlotSolver : Inherits ProcedureNotInFiles : End Class ' id 14
    Friend NotInheritable Class Procedure016Runner : Inherits ProcedureNotInFiles : End Class ' id 16
    Friend NotInheritable Class NonlinearRegressionFit : Inherits ProcedureNotInFiles : End Class ' id 17
    Friend NotInheritable Class PolynomialFitter : Inherits ProcedureNotInFiles : End Class ' id 18
    Friend NotInheritable Class Procedure019Runner : Inherits ProcedureNotInFiles : End Class ' id 19
    Friend NotInheritable Class CurveFitter : Inherits ProcedureNotInFiles : End Class ' id 20
    Friend NotInheritable Class SequenceAnalyzer : Inherits ProcedureNotInFiles : End Class ' id 23
    Friend NotInheritable Class RulerSetup : Inherits ProcedureNotInFiles : End Class ' id 24
    Friend NotInheritable Class Procedure029Runner : Inherits ProcedureNotInFiles : End Class ' id 29
    Friend NotInheritable Class Procedure031Runner : Inherits ProcedureNotInFiles : End Class ' id 31
    Friend NotInheritable Class Procedure032Runner : Inherits ProcedureNotInFiles : End Class ' id 32
    Friend NotInheritable Class Procedure033Runner : Inherits ProcedureNotInFiles : End Class ' id 33
    Friend NotInheritable Class SeriesAnalyzer : Inherits ProcedureNotInFiles : End Class ' id 35
    Friend NotInheritable Class ReportBuilder7 : Inherits ProcedureNotInFiles : End Class ' id 36
    Friend NotInheritable Class Procedure038Runner : Inherits ProcedureNotInFiles : End Class ' id 38
    Friend NotInheritable Class ForecastCalculator : Inherits ProcedureNotInFiles : End Class ' id 40
    Friend NotInheritable Class SeriesReportBuilder : Inherits ProcedureNotInFiles : End Class ' id 41
    Friend NotInheritable Class SpectrumAnalyzer : Inherits ProcedureNotInFiles : End Class ' id 42
    Friend NotInheritable Class ReportBuilder9 : Inherits ProcedureNotInFiles : End Class ' id 43
    Friend NotInheritable Class Procedure045Runner : Inherits ProcedureNotInFiles : End Class ' id 45
    Friend NotInheritable Class TableReport : Inherits ProcedureNotInFiles : End Class ' id 47
    Friend NotInheritable Class ReportBuilder10 : Inherits ProcedureNotInFiles : End Class ' id 48, 53
    Friend NotInheritable Class Procedure049Runner : Inherits ProcedureNotInFiles : End Class ' id 49
    Friend NotInheritable Class Procedure050Runner : Inherits ProcedureNotInFiles : End Class ' id 50
    Friend NotInheritable Class PlotReportBuilder2 : Inherits ProcedureNotInFiles : End Class ' id 54
    Friend NotInheritable Class Procedure057Runner : Inherits ProcedureNotInFiles : End Class ' id 57
    Friend NotInheritable Class Procedure058Runner : Inherits ProcedureNotInFiles : End Class ' id 58
    Friend NotInheritable Class PlotDataBuilder : Inherits ProcedureNotInFiles : End Class ' id 63
    Friend NotInheritable Class Procedure070Runner : Inherits ProcedureNotInFiles : End Class ' id 70
    Friend NotInheritable Class Procedure075Runner : Inherits ProcedureNotInFiles : End Class ' id 75
    Friend NotInheritable Class Procedure078Runner : Inherits ProcedureNotInFiles : End Class ' id 78
    Friend NotInheritable Class Procedure081Runner : Inherits ProcedureNotInFiles : End Class ' id 81
    Friend NotInheritable Class ScatterPlotBuilder2 : Inherits ProcedureNotInFiles : End Class ' id 83
    Friend NotInheritable Class Procedure085Runner : Inherits ProcedureNotInFiles : End Class ' id 85
    Friend NotInheritable Class Procedure086Runner : Inherits ProcedureNotInFiles : End Class ' id 86
    Friend NotInheritable Class Procedure093Runner : Inherits ProcedureNotInFiles : End Class ' id 93
    Friend NotInheritable Class RulerReport : Inherits ProcedureNotInFiles : End Class ' id 96
    Friend NotInheritable Class Procedure099Runner : Inherits ProcedureNotInFiles : End Class ' id 99
    Friend NotInheritable Class WeibullReport : Inherits ProcedureNotInFiles : End Class ' id 100
    Friend NotInheritable Class WeibullReportBuilder : Inherits ProcedureNotInFiles : End Class ' id 101
    Friend NotInheritable Class Procedure102Runner : Inherits ProcedureNotInFiles : End Class ' id 102
    Friend NotInheritable Class Procedure103Runner : Inherits ProcedureNotInFiles : End Class ' id 103
    Friend NotInheritable Class Procedure104Runner : Inherits ProcedureNotInFiles : End Class ' id 104
    Friend NotInheritable Class ReportWriter5 : Inherits ProcedureNotInFiles : End Class ' id 105
    Friend NotInheritable Class ScatterPlotBuilder : Inherits ProcedureNotInFiles : End Class ' id 106
    Friend NotInheritable Class Procedure107Runner : Inherits ProcedureNotInFiles : End Class ' id 107
    Friend NotInheritable Class Procedure108Runner : Inherits ProcedureNotInFiles : End Class ' id 108
    ' id 120, called as Run(71, 0, ProcIdNum, Records, Me).
    Friend NotInheritable Class FactorialReport
        Inherits ProcedureNotInFiles
        Public Overloads Sub Run(ByVal TableNo As Integer, ByVal SubType As Integer, ByVal ProcIdNum As Integer, ByRef Records() As PlotData.VariableInfo, ByVal Panel As BRAVATRO.PanelFrm)
        End Sub
    End Class
    Friend NotInheritable Class Procedure121Runner : Inherits ProcedureNotInFiles : End Class ' id 121
    Friend NotInheritable Class Procedure136Runner : Inherits ProcedureNotInFiles : End Class ' id 136
    Friend NotInheritable Class ReportWriter4 : Inherits ProcedureNotInFiles : End Class ' id 147
    Friend NotInheritable Class SurvivalReportWriter : Inherits ProcedureNotInFiles : End Class ' id 150
    Friend NotInheritable Class KaplanMeierReport : Inherits ProcedureNotInFiles : End Class ' id 151
    Friend NotInheritable Class Procedure153Runner : Inherits ProcedureNotInFiles : End Class ' id 153
    Friend NotInheritable Class ReportWriter2 : Inherits ProcedureNotInFiles : End Class ' id 154
    Friend NotInheritable Class ReportBuilder5 : Inherits ProcedureNotInFiles : End Class ' id 155
    Friend NotInheritable Class Procedure156Runner : Inherits ProcedureNotInFiles : End Class ' id 156
    Friend NotInheritable Class Procedure157Runner : Inherits ProcedureNotInFiles : End Class ' id 157, 382
    Friend NotInheritable Class Procedure158Runner : Inherits ProcedureNotInFiles : End Class ' id 158
    Friend NotInheritable Class Procedure159Runner : Inherits ProcedureNotInFiles : End Class ' id 159
    Friend NotInheritable Class Procedure160Runner : Inherits ProcedureNotInFiles : End Class ' id 160
    Friend NotInheritable Class Procedure161Runner : Inherits ProcedureNotInFiles : End Class ' id 161
    Friend NotInheritable Class Procedure162Runner : Inherits ProcedureNotInFiles : End Class ' id 162
    Friend NotInheritable Class Procedure164Runner : Inherits ProcedureNotInFiles : End Class ' id 164
    Friend NotInheritable Class ReportBuilder4 : Inherits ProcedureNotInFiles : End Class ' id 165
    Friend NotInheritable Class FreqTables9 : Inherits ProcedureNotInFiles : End Class ' id 166
    Friend NotInheritable Class ChartReportBuilder2 : Inherits ProcedureNotInFiles : End Class ' id 171
    Friend NotInheritable Class Procedure172Runner : Inherits ProcedureNotInFiles : End Class ' id 172
    Friend NotInheritable Class Procedure173Runner : Inherits ProcedureNotInFiles : End Class ' id 173
    Friend NotInheritable Class Procedure174Runner : Inherits ProcedureNotInFiles : End Class ' id 174
    Friend NotInheritable Class Procedure175Runner : Inherits ProcedureNotInFiles : End Class ' id 175
    Friend NotInheritable Class Procedure177Runner : Inherits ProcedureNotInFiles : End Class ' id 177
    Friend NotInheritable Class Procedure178Runner : Inherits ProcedureNotInFiles : End Class ' id 178
    Friend NotInheritable Class Procedure179Runner : Inherits ProcedureNotInFiles : End Class ' id 179
    Friend NotInheritable Class Procedure180Runner : Inherits ProcedureNotInFiles : End Class ' id 180
    Friend NotInheritable Class Procedure181Runner : Inherits ProcedureNotInFiles : End Class ' id 181
    Friend NotInheritable Class Procedure182Runner : Inherits ProcedureNotInFiles : End Class ' id 182
    Friend NotInheritable Class Procedure184Runner : Inherits ProcedureNotInFiles : End Class ' id 184
    Friend NotInheritable Class Procedure186Runner : Inherits ProcedureNotInFiles : End Class ' id 186
    Friend NotInheritable Class Procedure201Runner : Inherits ProcedureNotInFiles : End Class ' id 201
    Friend NotInheritable Class Procedure202Runner : Inherits ProcedureNotInFiles : End Class ' id 202
    Friend NotInheritable Class Procedure203Runner : Inherits ProcedureNotInFiles : End Class ' id 203
    Friend NotInheritable Class Procedure261Runner : Inherits ProcedureNotInFiles : End Class ' id 261
    Friend NotInheritable Class ReportBuilder11 : Inherits ProcedureNotInFiles : End Class ' id 262
    Friend NotInheritable Class StressReportBuilder : Inherits ProcedureNotInFiles : End Class ' id 263
    Friend NotInheritable Class Procedure282Runner : Inherits ProcedureNotInFiles : End Class ' id 282
    Friend NotInheritable Class Procedure286Runner : Inherits ProcedureNotInFiles : End Class ' id 286
    Friend NotInheritable Class Procedure287Runner : Inherits ProcedureNotInFiles : End Class ' id 287
    Friend NotInheritable Class Procedure288Runner : Inherits ProcedureNotInFiles : End Class ' id 288
    Friend NotInheritable Class Procedure297Runner : Inherits ProcedureNotInFiles : End Class ' id 297
    Friend NotInheritable Class Procedure298Runner : Inherits ProcedureNotInFiles : End Class ' id 298
    Friend NotInheritable Class Procedure299Runner : Inherits ProcedureNotInFiles : End Class ' id 299
    Friend NotInheritable Class PointBiserialCorr : Inherits ProcedureNotInFiles : End Class ' id 303
    Friend NotInheritable Class Procedure304Runner : Inherits ProcedureNotInFiles : End Class ' id 304
    Friend NotInheritable Class StatisticsReport : Inherits ProcedureNotInFiles : End Class ' id 305
    Friend NotInheritable Class Procedure307Runner : Inherits ProcedureNotInFiles : End Class ' id 307
    Friend NotInheritable Class TTestPairedEq : Inherits ProcedureNotInFiles : End Class ' id 312
    Friend NotInheritable Class TTestPairedNI : Inherits ProcedureNotInFiles : End Class ' id 313
    Friend NotInheritable Class Procedure316Runner : Inherits ProcedureNotInFiles : End Class ' id 316
    Friend NotInheritable Class Procedure317Runner : Inherits ProcedureNotInFiles : End Class ' id 317
    Friend NotInheritable Class NonlinearFitter2 : Inherits ProcedureNotInFiles : End Class ' id 318
    Friend NotInheritable Class StemLeafClass : Inherits ProcedureNotInFiles : End Class ' id 319
    Friend NotInheritable Class StemLeafBBClass : Inherits ProcedureNotInFiles : End Class ' id 320
    Friend NotInheritable Class NormalityTestsType : Inherits ProcedureNotInFiles : End Class ' id 331
    Friend NotInheritable Class LagPlotBuilder : Inherits ProcedureNotInFiles : End Class ' id 333
    Friend NotInheritable Class Procedure352Runner : Inherits ProcedureNotInFiles : End Class ' id 352
    Friend NotInheritable Class Procedure353Runner : Inherits ProcedureNotInFiles : End Class ' id 353
    Friend NotInheritable Class Procedure354Runner : Inherits ProcedureNotInFiles : End Class ' id 354
    Friend NotInheritable Class Procedure355Runner : Inherits ProcedureNotInFiles : End Class ' id 355
    Friend NotInheritable Class TransAlgCode : Inherits ProcedureNotInFiles : End Class ' id 364
    Friend NotInheritable Class AssignmentCode : Inherits ProcedureNotInFiles : End Class ' id 365
    Friend NotInheritable Class MinSpanTreeCode : Inherits ProcedureNotInFiles : End Class ' id 366
    Friend NotInheritable Class MinCostFlowCode : Inherits ProcedureNotInFiles : End Class ' id 369
    Friend NotInheritable Class Procedure370Runner : Inherits ProcedureNotInFiles : End Class ' id 370
    Friend NotInheritable Class ReportBuilder14 : Inherits ProcedureNotInFiles : End Class ' id 372
    Friend NotInheritable Class Procedure373Runner : Inherits ProcedureNotInFiles : End Class ' id 373
    Friend NotInheritable Class Procedure374Runner : Inherits ProcedureNotInFiles : End Class ' id 374
    Friend NotInheritable Class Procedure377Runner : Inherits ProcedureNotInFiles : End Class ' id 377
    Friend NotInheritable Class Procedure378Runner : Inherits ProcedureNotInFiles : End Class ' id 378
    Friend NotInheritable Class Procedure379Runner : Inherits ProcedureNotInFiles : End Class ' id 379
    Friend NotInheritable Class Procedure381Runner : Inherits ProcedureNotInFiles : End Class ' id 381
    Friend NotInheritable Class Procedure383Runner : Inherits ProcedureNotInFiles : End Class ' id 383
    Friend NotInheritable Class Procedure385Runner : Inherits ProcedureNotInFiles : End Class ' id 385
    Friend NotInheritable Class Procedure386Runner : Inherits ProcedureNotInFiles : End Class ' id 386
    Friend NotInheritable Class Procedure387Runner : Inherits ProcedureNotInFiles : End Class ' id 387, 388
    Friend NotInheritable Class ZIPcode : Inherits ProcedureNotInFiles : End Class ' id 389
    Friend NotInheritable Class Procedure390Runner : Inherits ProcedureNotInFiles : End Class ' id 390
    Friend NotInheritable Class DemingRegressionReport : Inherits ProcedureNotInFiles : End Class ' id 395
    Friend NotInheritable Class DemingReportBuilder : Inherits ProcedureNotInFiles : End Class ' id 396
    Friend NotInheritable Class CircularCorr : Inherits ProcedureNotInFiles : End Class ' id 398
    Friend NotInheritable Class ReferenceIntervals : Inherits ProcedureNotInFiles : End Class ' id 399

End Namespace
