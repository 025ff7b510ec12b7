' Estimates bootstrap limits for a fitted curve group, and builds jittered scatter-plot test data.
' RunBootstrapCycle expands the usable observations into a base group and adjusts their residuals.
' It then repeatedly resamples that group with replacement, refits the model and stores each
' replicate's parameters and predictions. Finally it turns the stored replicates into limits with
' BootstrapRegression.ComputeBootstrapLimits. BuildScatterPlotData places the same jittered point
' pattern in one horizontal band per group inside the axis limits.
Namespace Charting
Partial Module BootstrapModule


    Public Sub RunBootstrapCycle(ByRef Model As CurveFit.CFitType, ByRef Pred As CurveFit.CFGroupType, ByRef PanelFrm As BRAVATRO.PanelFrm)
        Dim Jc As Integer
        Dim G(1) As CurveFit.CFGroupType
        Dim ObsNo() As Integer
        Dim I, J, Cnt, N, Nb As Integer
        '
        Dim Pred_PV As CurveFit.PredValueType

        Dim Ed() As Double
        Dim Av, Sd, Z1, Z As Double
        Dim K As Integer

        ' Pred takes a copy of the model's bootstrap settings, and G(0), a clone of Pred sized to
        ' SumCnt rows, becomes the base sample for every replicate.
        Pred.BT = CType(Model.BT.Clone, Network.BootType)
        G(0) = CType(Pred.Clone, CurveFit.CFGroupType)
        G(0).NumObs = CInt(Pred.SumCnt)
        ReDim G(0).D(G(0).NumObs)
        ReDim Ed(G(0).NumObs)
        Sd = 0
        N = 0

        For I = 1 To Pred.NumObs
            ' An observation with count Cnt is repeated Cnt times with count 1, so a count of 3
            ' gives three rows. Rows whose residual holds the -1.7E+308 sentinel are skipped.
            If Pred.D(I).Cnt > 0 Then
                If Pred.D(I).ResidTran <> -1.7E+308 Then
                    For Jc = 1 To Pred.D(I).Cnt
                        N += 1
                        G(0).D(N) = CType(Pred.D(I).Clone, CurveFit.CFDataType)
                        G(0).D(N).Cnt = 1
                        Ed(N) = G(0).D(N).ResidTran
                        Sd += Ed(N)
                    Next 'Cnt
                End If
            End If
        Next 'I
        ' With fewer usable rows than parameters no fit is possible, so the sub leaves without
        ' computing any limits.
        If N < G(0).NumParms Then Exit Sub 'Next G
        ' Despite its name, Sd now holds the mean residual, which is used for centering.
        Sd /= N
        '
        'and center and adjust the studentized empirical residuals
        'mean zero, Var = 1
        Av = 1 / Math.Sqrt(Math.Abs(1 - 1 / N))
        '
        ReDim Preserve G(0).D(N)
        G(0).NumObs = N
        G(0).BT.N = N
        ' Av = 1/sqrt(1-1/N) rescales the centered residuals. For N = 5 it is 1/sqrt(0.8), about
        ' 1.118.
        For I = 1 To N
            Ed(I) = (Ed(I) - Sd) * Av
        Next I
        'reset BT values;
        Nb = Pred.BT.Nb
        '
        ReDim Pred.BT.Beta(Pred.NumParms)
        ReDim Pred.BT.MRB.B(Pred.NumParms)
        ' Each parameter gets Nb replicate slots and keeps its original estimate as Value. Min and
        ' Max start at the widest Double bounds.
        For J = 1 To Pred.NumParms
            ReDim Pred.BT.MRB.B(J).X(Nb)
            Pred.BT.MRB.B(J).Value = Pred.Beta(J)
            Pred.BT.MRB.B(J).Min = -1.7E+308
            Pred.BT.MRB.B(J).Max = System.Math.Abs(-1.7E+308)
        Next 'J
        '
        ReDim Pred.BT.MRB.YCL(Pred.BT.NXVals)
        ReDim Pred.BT.MRB.YPL(Pred.BT.NXVals)
        ' The prediction from the original fit at each X becomes the Value of both the confidence
        ' (YCL) and the prediction (YPL) entries.
        For K = 1 To Pred.BT.NXVals
            ReDim Pred.BT.MRB.YCL(K).X(Nb)
            ReDim Pred.BT.MRB.YPL(K).X(Nb)
            Call PredictWithLimits(0, Pred.BT.XVals(K), Model, Pred, Pred_PV)
            Pred.BT.MRB.YCL(K).Value = Pred_PV.Yhat
            Pred.BT.MRB.YPL(K).Value = Pred_PV.Yhat
            Pred.BT.MRB.YCL(K).Min = -1.7E+308
            Pred.BT.MRB.YCL(K).Max = System.Math.Abs(-1.7E+308)
            Pred.BT.MRB.YPL(K).Min = -1.7E+308
            Pred.BT.MRB.YPL(K).Max = System.Math.Abs(-1.7E+308)
        Next K
        '
        For I = 1 To Nb
            'New pseudo parms and response; I=BootSampNo 1 To Nb
            G(1) = CType(G(0).Clone, CurveFit.CFGroupType)
            'G(1).NumObs in fit sub;
            G(1).BT.j = I
            ' A progress note is written every 20 replicates, and the tick runs every 100.
            If I Mod 20 = 0 Then
                With PanelFrm
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(834732) & CStr(I))
                    If I Mod 100 = 0 Then
                        AppHelpers.Tick()
                    End If
                End With
            End If
            ' The sample is redrawn up to Redos times until a fit succeeds. If every attempt
            ' fails, the last attempt's Beta is still stored.
            For Cnt = 1 To Model.BT.Redos
                'random sample with repl from G(0)
                Call AppHelpers.SampleWithReplacement(N, ObsNo)
                For J = 1 To N
                    G(1).D(J) = CType(G(0).D(ObsNo(J)).Clone, CurveFit.CFDataType)
                Next J
                '
                FitModel(Model, G(1), PanelFrm)
                If G(1).CantCompute = 0 Then Exit For 'Next Cnt
            Next Cnt
            For J = 1 To Pred.NumParms
                Pred.BT.MRB.B(J).X(I) = G(1).Beta(J)
            Next J
            Av = RandomSource.NextDouble()
            ' This picks a residual index from 1 to N. With N = 10 and a draw of 0.37, Int(4.7)
            ' gives 4.
            Cnt = CInt(Int(N * Av + 1))
            '
            For K = 1 To Pred.BT.NXVals
                Call PredictWithLimits(0, Pred.BT.XVals(K), Model, G(1), Pred_PV)
                Pred.BT.MRB.YCL(K).X(I) = Pred_PV.Yhat
                ' Prediction replicates add the drawn residual to the fitted value, while
                ' confidence replicates use the fitted value alone.
                Pred.BT.MRB.YPL(K).X(I) = Pred_PV.Yhat + Ed(Cnt)
            Next K
            ' 
            If G(1).BT.Trouble > 0 Then Exit Sub 'Next G
            If G(1).BT.j Mod 100 = 0 Then
                With PanelFrm
                    RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(834732) & CStr(I))
                    If I Mod 100 = 0 Then
                        AppHelpers.Tick()
                    End If
                End With
            End If
        Next I
        '
        'Then get CLs and STs
        For K = 1 To Pred.BT.NXVals
            ' The Nb replicates of each X value and each parameter are reduced to limits using the
            ' shared alpha and percentile settings.
            Call BootstrapRegression.ComputeBootstrapLimits(Nb, Pred.BT.NAlphas, Pred.BT.Percentiles, Pred.BT.CL_Type, Pred.BT.Alpha, Pred.BT.MRB.YCL(K))
            Call BootstrapRegression.ComputeBootstrapLimits(Nb, Pred.BT.NAlphas, Pred.BT.Percentiles, Pred.BT.CL_Type, Pred.BT.Alpha, Pred.BT.MRB.YPL(K))
        Next K
        For J = 1 To Pred.NumParms
            Call BootstrapRegression.ComputeBootstrapLimits(Nb, Pred.BT.NAlphas, Pred.BT.Percentiles, Pred.BT.CL_Type, Pred.BT.Alpha, Pred.BT.MRB.B(J))
        Next J
    End Sub

    Public Sub BuildScatterPlotData(ByRef CoordinateData As ChartStructures.ScatterPlotInType, ByRef Limits As ChartStructures.DataLimitsType, ByRef XParm As ChartStructures.AxisParmsType, ByRef YParm As ChartStructures.AxisParmsType)
        Dim Margin, XMean, XSigma As Double
        Dim Max_, XMin_, XMax_, YMax_, YMin_ As Double
        Dim W, YPost As Double
        Dim I, K, N, Cnt As Integer
        Dim XPoint(), YPoint() As Double
        '
        XMin_ = 0
        ' A 0 to 100 box is used unless Limits.Custom is 1.
        XMax_ = 100
        YMin_ = 0
        YMax_ = 100
        '
        CoordinateData.SPL.NumGroups = Limits.NumGroups
        CoordinateData.SPL.NumRows = Limits.NumGroups * Limits.NumPointsPerGroup
        If Limits.Custom = 1 Then
            XMin_ = Limits.XMin
            XMax_ = Limits.XMax
            YMin_ = Limits.YMin
            YMax_ = Limits.YMax
        End If
        If XMin_ > XMax_ Then
            Call MathHelper.OrderLimits(XMin_, XMax_)
        End If
        If YMin_ > YMax_ Then
            Call MathHelper.OrderLimits(YMin_, YMax_)
        End If
        ' A zero-width range is widened by 10 so that the divisions below stay finite.
        If XMin_ = XMax_ Then
            XMax_ = XMin_ + 10
        End If
        If YMin_ = YMax_ Then
            YMax_ = YMin_ + 10
        End If
        '
        CoordinateData.SPL.Labels.Clear()
        ReDim CoordinateData.XYData(CoordinateData.SPL.NumRows)
        '
        YPost = (YMax_ - YMin_) / (Limits.NumGroups)
        '
        W = XMax_ - XMin_
        ReDim CoordinateData.SPL.GroupName(Limits.NumGroups)
        N = 0
        Margin = 3
        ' XSigma and Max_ track the smallest and largest jittered X, and XMean later holds their
        ' range, not a mean.
        XSigma = 1.0E+308
        Max_ = -1.0E+308
        '
        ReDim XPoint(Limits.NumPointsPerGroup)
        ReDim YPoint(Limits.NumPointsPerGroup)
        For I = 1 To Limits.NumPointsPerGroup
            XPoint(I) = (I + AxisRangeCalculator.RandomValue(-Margin, Margin, False)) / (Limits.NumPointsPerGroup + 1)
            YPoint(I) = (I + AxisRangeCalculator.RandomValue(-Margin, Margin, False)) / (Limits.NumPointsPerGroup + 1)
            XPoint(I) *= W
            YPoint(I) *= YPost
            If XPoint(I) < XSigma Then
                XSigma = XPoint(I)
            End If
            If XPoint(I) > Max_ Then
                Max_ = XPoint(I)
            End If
        Next
        XMean = Max_ - XSigma
        If XMean = 0 Then
            XMean = 1
        End If
        For I = 1 To Limits.NumPointsPerGroup
            ' This maps the smallest X to XMin_ and the largest to XMax_, so the points span the
            ' full width.
            XPoint(I) = (XPoint(I) - XSigma) / XMean
            XPoint(I) = XPoint(I) * W + XMin_
        Next
        '
        For K = 1 To Limits.NumGroups
            CoordinateData.SPL.GroupName(K) = StringTable2.GetText(60663) & K.ToString
            For I = 1 To Limits.NumPointsPerGroup
                N += 1
                If I = 1 Then
                    Cnt = N
                End If
                CoordinateData.XYData(N).Group = K
                CoordinateData.XYData(N).X = XPoint(I)
                ' Every group reuses the same X and Y pattern, shifted up by (K-1) band heights
                ' from YMin_.
                CoordinateData.XYData(N).Y = YPoint(I) + (K - 1) * YPost + YMin_
                CoordinateData.XYData(N).F = 1
                CoordinateData.XYData(N).W = 1
            Next I
        Next K
    End Sub

End Module
End Namespace
