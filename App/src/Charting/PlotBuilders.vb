' Builds charts of a fitted model's results and hands each one to a plotting dialog. It draws bar
' charts of least-squares means for terms with one or two class factors, and scatter plots of
' response values per subject or of predicted values grouped by a class factor. Each routine
' returns at once when its State switch is zero. Otherwise it reads options from fixed sInput
' slots, fills a chart input structure from State's GLM and model tables, and passes it with panel
' P, plus State's running chart count and name list, to BarChartRenderer or ChartHelpers. Arrays
' are filled from index 1, so slot 0 is never filled.
Imports System.IO

Namespace Charting
    Module PlotBuilders

        ''' <summary>
        ''' Draws one bar chart of least-squares means per qualifying term and per covariate
        ''' combination. Qualifying terms have no continuous variables and one or two class
        ''' variables. Two-class terms are drawn twice, once with each factor on the x-axis.
        ''' </summary>
        Public Sub BuildBoxPlots(ByRef sInput() As PlotData.VariableInfo, ByRef State As AnalysisTypes.AnalysisState, ByRef P As BRAVATRO.PanelFrm)
            Dim LowI As Integer, uBound As Integer, Lvl As Integer
            Dim VYName As String
            Dim XCFType As BoxPlotModule.BoxPlotInStructure
            Dim KSeed As Integer, Lvl1 As Integer, Lvl2 As Integer, N1 As Integer
            Dim NLvl(2) As Integer
            Dim NumDF As Integer
            ' When VTI, the first checkbox of slot 128, is nonzero, all charts share one Y range
            ' that is computed before any chart is drawn.
            Dim VTI As Integer = CInt(sInput(128).CheckBox(0))

            If (State.LSMeanBar = 0) Then Exit Sub

            Dim FormNo As Integer, Var As Integer, N2 As Integer, XVar As Integer, VVar As Integer
            Dim V1Name As String, V2Name As String
            Dim K As Integer, i As Integer, ic As Integer, DF As Integer
            Dim K2 As Integer, i2 As Integer, ic2 As Integer
            Dim GrpText As String
            Dim Cat() As String
            Dim Y() As Double
            Dim Cat1() As String, Cat2() As String
            Dim Y2(,) As Double
            Dim L1 As Integer, L2 As Integer

            With P
                RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(806457))
            End With

            ' With no covariate combinations the ic loops run once, with index 0. Otherwise they
            ' run once per combination, 1 to NumCombos, and that index also selects the entry in
            ' each LSMean array.
            If (State.GLM.COV.NumCombos = 0) Then
                LowI = 0
                uBound = 0
            Else
                LowI = 1
                uBound = State.GLM.COV.NumCombos
            End If

            'Compute the min and max over all data when VTI=1
            If (VTI <> 0) Then
                ' Starts near the ends of the Double range so that the first least-squares mean
                ' seen replaces both Min and Max.
                XCFType.YMinMax.Init = 1
                XCFType.YMinMax.Min = 1.7E+308
                XCFType.YMinMax.Max = -1.7E+308
                ' Uses the same three passes as the drawing loop below, so the range covers
                ' exactly the means that get plotted. Two-class terms are visited twice here,
                ' which cannot change a min or max.
                For K = 1 To 3
                    Select Case K
                        Case 1
                            N1 = 1
                            Var = 1
                        Case 2
                            N1 = 2
                            Var = 1
                            N2 = 2
                        Case Else
                            N1 = 2
                            Var = 2
                            N2 = 1
                    End Select
                    For i = 1 To State.GLM.NumTerms
                        For ic = LowI To uBound
                            If (State.GLM.Terms(i).V.NumContinuousVars = 0 And State.GLM.Terms(i).V.NumClassVars = N1) Then
                                'Find Max and Min for this case
                                NumDF = State.GLM.Terms(i).NumDF
                                For DF = 1 To NumDF
                                    Lvl = State.GLM.Terms(i).df(DF)
                                    With State.GLM.df(Lvl)
                                        If (.LSMean(ic).Ls.Mean < XCFType.YMinMax.Min) Then XCFType.YMinMax.Min = .LSMean(ic).Ls.Mean
                                        If (.LSMean(ic).Ls.Mean > XCFType.YMinMax.Max) Then XCFType.YMinMax.Max = .LSMean(ic).Ls.Mean
                                    End With
                                Next DF
                            End If
                        Next ic
                    Next i
                Next K
            End If

            ' Pass 1 takes one-class terms, and passes 2 and 3 take two-class terms. Var and N2
            ' are swapped between them, so pass 2 puts the term's first variable on the x-axis and
            ' pass 3 puts its second there. In pass 1, N2 keeps its last value but is not read.
            For K2 = 1 To 3
                Select Case K2
                    Case 1
                        N1 = 1
                        Var = 1
                    Case 2
                        N1 = 2
                        Var = 1
                        N2 = 2
                    Case Else
                        N1 = 2
                        Var = 2
                        N2 = 1
                End Select

                For i2 = 1 To State.GLM.NumTerms
                    For ic2 = LowI To uBound
                        If ((State.GLM.Terms(i2).V.NumContinuousVars = 0) And (State.GLM.Terms(i2).V.NumClassVars = N1)) Then
                            If (State.GLM.COV.NumCombos > 0) Then
                                ' Drops the first 12 characters of the covariate name to leave the
                                ' group label. GrpText is assigned only when combinations exist,
                                ' and it feeds the subtitle and the Z label.
                                GrpText = GlmLabels.CovName(ic2, State)
                                GrpText = Right(GrpText, Len(GrpText) - 12)
                            End If

                            If (N1 = 1) Then

                                NumDF = State.GLM.Terms(i2).NumDF
                                XVar = State.GLM.Terms(i2).VarId(Var)
                                NLvl(Var) = State.GLM.Vars(XVar).NumLevels
                                ' V2Name is the variable right after the NumXVars X variables, and
                                ' it names the value axis and appears in the title.
                                V2Name = State.GLM.Vars(State.GLM.NumXVars + 1).VarName
                                V1Name = State.GLM.Vars(State.GLM.Terms(i2).VarId(Var)).VarName
                                VYName = ""
                                ' FormNo and KSeed pick the sInput slots whose first checkbox is
                                ' passed to the dialog. Single-factor charts use slots 31 and 32.
                                FormNo = 31
                                KSeed = 32
                                'Load the labels and the X and Y data
                                ReDim Y(NLvl(1))
                                ReDim Cat(NLvl(1))
                                For L1 = 1 To NLvl(1)
                                    Cat(L1) = State.GLM.Vars(XVar).MixedModelInput.Class_Item.Cat(L1)
                                Next L1
                                ' Each degree of freedom of the term is one bar. Lvl indexes
                                ' State.GLM.df, and that entry's Lvl(Var) gives the level where
                                ' the mean is placed.
                                For DF = 1 To NumDF
                                    Lvl = State.GLM.Terms(i2).df(DF)
                                    With State.GLM.df(Lvl)
                                        Lvl1 = .Lvl(Var)
                                        ' Y is indexed by the df's level of the variable, so it
                                        ' follows the same level order as Cat.
                                        Y(Lvl1) = .LSMean(ic2).Ls.Mean
                                    End With
                                Next DF

                                'Build the chart. Function builds a single Bar chart with 1 series.
                                Call BarChartRenderer.InitSingleFactorData(NumDF, Y, Cat, V1Name, V2Name, StringTable2.GetText(802725) & V2Name, StringTable2.GetText(1042229) & GrpText, XCFType)
                                XCFType.SPL.Labels.Z = GrpText
                                ' Single-factor charts are counted and named in
                                ' State.OneWayChartCount and OneWayChartNames.
                                Call BarChartRenderer.ConfigurePlotAndShowDialog(BRAVATRO.Enums._FormType.BarChartObjFRM1, BarChartRenderer.PlotKind.MULT_SCT, NumDF, XCFType, State.OneWayChartCount, State.OneWayChartNames, sInput(FormNo).CheckBox(0), CInt(sInput(KSeed).CheckBox(0)), P, True)

                            Else 'N1=2 so 2 x factor plot

                                NumDF = State.GLM.Terms(i2).NumDF
                                XVar = State.GLM.Terms(i2).VarId(Var)
                                VVar = State.GLM.Terms(i2).VarId(N2)
                                NLvl(1) = State.GLM.Vars(XVar).NumLevels
                                NLvl(2) = State.GLM.Vars(VVar).NumLevels
                                V2Name = State.GLM.Vars(State.GLM.NumXVars + 1).VarName
                                V1Name = State.GLM.Vars(State.GLM.Terms(i2).VarId(Var)).VarName
                                VYName = State.GLM.Vars(State.GLM.Terms(i2).VarId(N2)).VarName

                                ' Two-factor charts read their dialog options from slots 64 and
                                ' 65.
                                FormNo = 64

                                KSeed = 65
                                'Load the labels and the X and Y data
                                ReDim Y2(NLvl(1), NLvl(2))
                                ReDim Cat1(NLvl(1))
                                ReDim Cat2(NLvl(2))

                                For L1 = 1 To NLvl(1)
                                    Cat1(L1) = State.GLM.Vars(XVar).MixedModelInput.Class_Item.Cat(L1)
                                Next L1
                                For L2 = 1 To NLvl(2)
                                    Cat2(L2) = State.GLM.Vars(VVar).MixedModelInput.Class_Item.Cat(L2)
                                Next L2

                                For DF = 1 To NumDF
                                    Lvl = State.GLM.Terms(i2).df(DF)
                                    With State.GLM.df(Lvl)
                                        Lvl1 = .Lvl(Var)
                                        ' When the series factor has a single level, every mean
                                        ' goes in column 1. Example: in pass 3 (Var=2, N2=1), a df
                                        ' at levels (2,3) gives Lvl1=.Lvl(2)=3 and Lvl2=.Lvl(1)=2,
                                        ' so its mean goes in Y2(3, 2).
                                        If (NLvl(2) > 1) Then Lvl2 = .Lvl(N2) Else Lvl2 = 1
                                        Y2(Lvl1, Lvl2) = .LSMean(ic2).Ls.Mean
                                    End With
                                Next DF

                                Call BarChartRenderer.InitTwoFactorData(NLvl(1), NLvl(2), Y2, Cat1, Cat2, V1Name, V2Name, VYName, StringTable2.GetText(802725) & V2Name & StringTable2.GetText(512488) & VYName, StringTable2.GetText(1042229) & GrpText, XCFType)
                                XCFType.SPL.Labels.Z = GrpText
                                ' Two-factor charts are counted and named in
                                ' State.TwoWayChartCount and TwoWayChartNames, separately from
                                ' single-factor charts.
                                Call BarChartRenderer.ConfigurePlotAndShowDialog(BRAVATRO.Enums._FormType.BarChartObjFRM2, BarChartRenderer.PlotKind.MULT_SCT, NumDF, XCFType, State.TwoWayChartCount, State.TwoWayChartNames, sInput(FormNo).CheckBox(0), CInt(sInput(KSeed).CheckBox(0)), P, True)

                            End If

                        End If
                    Next ic2
                Next i2
            Next K2

        End Sub

        ''' <summary>
        ''' Plots response values against the X variable, or against time, with one group per
        ''' subject. Each subject's Y values come from the residual file.
        ''' </summary>
        Public Sub BuildGroupScatterPlot(ByRef sInput() As PlotData.VariableInfo, ByRef State As AnalysisTypes.AnalysisState, ByRef P As BRAVATRO.PanelFrm)
            Dim ScatterIn As ChartStructures.ScatterPlotInType
            Dim MxMSData(0) As MixedModelTypes.MxM_SDataType

            If (State.ScatterPlots = 0) Then Exit Sub

            Dim FormNo As Integer = 94
            ScatterIn.SPL.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            ' Upper bound on the point count, since each subject can give at most MaxObsPerSubject
            ' points. The array is trimmed to the real count after the loop.
            ScatterIn.SPL.NumRows = State.MaxObsPerSubject * State.NumSubjects
            ScatterIn.SPL.NumGroups = State.NumSubjects
            ScatterIn.SPL.NumGrp1s = ScatterIn.SPL.NumGroups
            ScatterIn.SPL.NumGrp2s = 1
            ReDim ScatterIn.SPL.GroupName(ScatterIn.SPL.NumGroups)
            ReDim ScatterIn.SPL.Grp1Name(ScatterIn.SPL.NumGroups)

            Dim Count As Integer
            Dim XVal As Double, YVal As Double
            Dim G As Integer, S As Integer, R As Integer

            For G = 1 To ScatterIn.SPL.NumGroups
                ' Group G is subject G, so its name is the G-th category of the grouping variable.
                ScatterIn.SPL.GroupName(G) = CStr(State.Model.Mdl.Cat(State.GroupVarIndex).C(G))
                ScatterIn.SPL.Grp1Name(G) = ScatterIn.SPL.GroupName(G)
            Next G

            ScatterIn.SPL.VariableLabels = 1
            ' The interactive-edit flag comes from slot 95, and the plot style options come from
            ' slot 94.
            ScatterIn.SPL.EditInteractive = CInt(sInput(95).CheckBox(0))
            ScatterIn.SPL.Overlay = 0
            ScatterIn.SPL.PlotSubType = sInput(FormNo).PlotSubType
            ScatterIn.SPL.ShowRadiusPct = sInput(FormNo).ShowRadiusPct
            ScatterIn.SPL.ShowAlpha = sInput(FormNo).ShowAlpha
            ScatterIn.SPL.ShowNoInt = sInput(FormNo).ShowNoInt

            ' With an X variable, the axis takes its name and data type. Without one, x values are
            ' the subjects' time values, and the axis gets a fixed label and the Ascending2 kind.
            If (State.XVariable.Var.VarNo > 0) Then
                ScatterIn.SPL.Labels.X = State.XVariable.VarName
                ScatterIn.SPL.Labels.XVarDataType = ExportHelpers.GetVarType(State.XVariable.Var.VarNo)
            Else
                ScatterIn.SPL.Labels.X = StringTable2.GetText(1042268)
                ScatterIn.SPL.Labels.XVarDataType = ValueModule.DataKind.Ascending2
            End If
            ScatterIn.SPL.Labels.Y = State.Model.Mdl.Vars(State.Model.YPos).VarName
            ScatterIn.SPL.Labels.G = State.Model.CVars(State.GroupVarIndex).VarName
            ScatterIn.SPL.Labels.T = ScatterIn.SPL.Labels.Y & StringTable2.GetText(512479) & ScatterIn.SPL.Labels.X & StringTable2.GetText(512488) & ScatterIn.SPL.Labels.G
            ScatterIn.SPL.Labels.T2 = ""
            ScatterIn.SPL.OutMsg = StringTable2.GetText(1042299)
            ReDim ScatterIn.XYData(ScatterIn.SPL.NumRows)

            Count = 0
            ' Rewinds so that records are read from the start. The S-th record read is used for
            ' subject S, so the file must hold one record per subject, in subject order.
            State.ResidualFile.Seek(0, SeekOrigin.Begin)

            For S = 1 To State.NumSubjects
                State.ResidualFile.ReadRecord(MxMSData(0))
                For R = 1 To State.Subjects(S).validRowsCount
                    If (State.XVariable.Var.VarNo > 0) Then
                        XVal = State.Subjects(S).X(R)
                    Else
                        XVal = State.Subjects(S).TimeValues(R)
                    End If
                    YVal = MxMSData(0).Yi(R)
                    ' The value -1.7E+308 marks a missing value, and a point is dropped if either
                    ' coordinate has it. Example: 3 subjects with MaxObsPerSubject 4 give 12
                    ' slots, and with 2 missing readings Count ends at 10.
                    If Not (XVal = -1.7E+308) And Not (YVal = -1.7E+308) Then
                        Count = Count + 1
                        With ScatterIn.XYData(Count)
                            ' Group and Grp1 both hold the subject number, matching the group
                            ' names set above.
                            .Grp1 = S
                            .Grp2 = 1
                            .Group = S
                            .Y = YVal
                            .X = XVal
                            .F = 1
                            .W = 1
                        End With
                    End If
                Next R
            Next S

            ' Trims to the filled points and keeps NumRows equal to that count for the plot call.
            ReDim Preserve ScatterIn.XYData(Count)
            ScatterIn.SPL.NumRows = Count

            Call ChartHelpers.ShowScatterPlot(ScatterIn.SPL, ScatterIn.XYData, State.ScatterChartCount, State.ScatterChartNames, sInput(FormNo).CheckBox(0), P)
        End Sub

        ''' <summary>
        ''' Plots each row's predicted value against its X, grouped by the row's level of the term's
        ''' first class variable. Rows are visited subject by subject.
        ''' </summary>
        Public Sub BuildSubjectScatterPlot(ByRef TermNo As Integer, ByRef sInput() As PlotData.VariableInfo, ByRef State As AnalysisTypes.AnalysisState, ByRef P As BRAVATRO.PanelFrm)
            Dim CVarPos As Integer, XVar As Integer, XVarNo As Integer
            Dim ScatterIn As ChartStructures.ScatterPlotInType
            Dim Count As Integer
            Dim NLvl() As Integer

            If (State.ScatterPlots = 0) Then Exit Sub

            ' XVar indexes State.GLM.Vars. Its VarNo is used to find the same variable in the
            ' model's list of class variables.
            XVar = State.GLM.Terms(TermNo).VarId(1)
            XVarNo = State.GLM.Vars(XVar).Var.VarNo

            CVarPos = 0
            Dim FormNo As Integer, K As Integer, VarPos As Integer, G As Integer, S As Integer, R As Integer, RowNo As Integer
            ' Class X variables sit after the NumNXVars other X variables in Mdl.Vars, so position
            ' K+NumNXVars is the K-th class variable. CVarPos keeps K, the index that paramIndex
            ' uses, and stays 0 when nothing matches.
            For K = 1 To State.Model.NumCXVars
                VarPos = K + State.Model.NumNXVars
                If (State.Model.Mdl.Vars(VarPos).Var.VarNo = XVarNo) Then
                    CVarPos = K
                    Exit For
                End If
            Next K

            ReDim NLvl(2)
            NLvl(1) = State.MaxObsPerSubject
            NLvl(2) = State.GLM.Terms(TermNo).NumDF

            FormNo = 94
            ScatterIn.SPL.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            ScatterIn.SPL.NumRows = State.MaxObsPerSubject * State.NumSubjects
            ' One group per degree of freedom of the term, named from the class variable's
            ' categories in order.
            ScatterIn.SPL.NumGroups = State.GLM.Terms(TermNo).NumDF
            ScatterIn.SPL.NumGrp1s = ScatterIn.SPL.NumGroups
            ScatterIn.SPL.NumGrp2s = 1
            ReDim ScatterIn.SPL.GroupName(ScatterIn.SPL.NumGroups)
            ReDim ScatterIn.SPL.Grp1Name(ScatterIn.SPL.NumGroups)

            For G = 1 To ScatterIn.SPL.NumGroups
                ScatterIn.SPL.GroupName(G) = State.GLM.Vars(XVar).MixedModelInput.Class_Item.Cat(G)
                ScatterIn.SPL.Grp1Name(G) = ScatterIn.SPL.GroupName(G)
            Next G

            ScatterIn.SPL.VariableLabels = 1
            ScatterIn.SPL.EditInteractive = CInt(sInput(95).CheckBox(0))
            ScatterIn.SPL.Overlay = 0
            ScatterIn.SPL.PlotSubType = sInput(FormNo).PlotSubType
            ScatterIn.SPL.ShowRadiusPct = sInput(FormNo).ShowRadiusPct
            ScatterIn.SPL.ShowAlpha = sInput(FormNo).ShowAlpha
            ScatterIn.SPL.ShowNoInt = sInput(FormNo).ShowNoInt

            If (State.XVariable.Var.VarNo > 0) Then
                ScatterIn.SPL.Labels.X = State.XVariable.VarName
                ScatterIn.SPL.Labels.XVarDataType = ExportHelpers.GetVarType(State.XVariable.Var.VarNo)
            Else
                ScatterIn.SPL.Labels.X = StringTable2.GetText(1042268)
                ScatterIn.SPL.Labels.XVarDataType = ValueModule.DataKind.Ascending2
            End If
            ScatterIn.SPL.Labels.Y = State.Model.Mdl.Vars(State.Model.YPos).VarName
            ScatterIn.SPL.Labels.G = State.GLM.Vars(XVar).VarName
            ScatterIn.SPL.Labels.T = ScatterIn.SPL.Labels.Y & StringTable2.GetText(512479) & ScatterIn.SPL.Labels.X & StringTable2.GetText(512488) & ScatterIn.SPL.Labels.G
            ScatterIn.SPL.Labels.T2 = ""
            ScatterIn.SPL.OutMsg = StringTable2.GetText(1042334)
            ReDim ScatterIn.XYData(ScatterIn.SPL.NumRows)

            Count = 0
            For S = 1 To State.NumSubjects
                For R = 1 To State.Subjects(S).validRowsCount
                    ' innerLoop maps the subject's R-th valid row to its index in State.Rows.
                    RowNo = State.Subjects(S).innerLoop(R)
                    Count = Count + 1
                    With ScatterIn.XYData(Count)
                        ' The row's level of the class variable picks its group.
                        .Grp1 = State.Rows(RowNo).paramIndex(CVarPos)
                        .Grp2 = 1
                        ' The first row of each subject gets a negative subject number, so the
                        ' sign marks where each subject's run of points begins.
                        If (R = 1) Then
                            .Subject = -S
                        Else
                            .Subject = S
                        End If
                        .Group = .Grp1
                        ' This loop has no missing-value check, so every valid row becomes a point
                        ' and Count equals the sum of validRowsCount.
                        .Y = State.Rows(RowNo).predictedSums(0)
                        .X = State.Rows(RowNo).X
                        .F = 1
                        .W = 1
                    End With
                Next R
            Next S

            ' Trims to the filled points and keeps NumRows equal to that count.
            ReDim Preserve ScatterIn.XYData(Count)
            ScatterIn.SPL.NumRows = Count

            Call ChartHelpers.ShowScatterPlot(ScatterIn.SPL, ScatterIn.XYData, State.ScatterChartCount, State.ScatterChartNames, sInput(FormNo).CheckBox(0), P)
        End Sub

    End Module
End Namespace
