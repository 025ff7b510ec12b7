Imports Charting

Public Class ComputeModulesTests
    <Fact>
    Public Sub ProbabilityPlotFitOnTheBase10Scale()
        ' Failures at 1, 10 and 100, mean ranks 1/4, 2/4, 3/4: x = -0.6745, 0, 0.6745 (normal
        ' quantiles), y = log10(t) = 0, 1, 2. The y-on-x line has intercept 1 (log10 of the median
        ' 10) and slope 1/0.6745 = 1.4826.
        Dim vr As New StatisticalRecords.ChartSettings
        vr.CurrentGroup = 1 : vr.DistributionType = 5 : vr.TimeTransform = 2 : vr.PlottingPositionType = 2
        ReDim vr.Groups(1)
        vr.Groups(1).N = 3 : vr.Groups(1).SumTotalCount = 3
        Dim rows(3) As StatisticalRecords.WeibullRowType
        Dim times() As Double = {0, 1, 10, 100}
        For i As Integer = 1 To 3
            rows(i).Time = times(i) : rows(i).Censor = 1 : rows(i).Count = 1
        Next
        WeibullAnalysis.FitLinearRegression(vr, rows)
        Assert.Equal(2.0, rows(3).Y, 9)
        Assert.Equal(1.0, vr.Groups(1).wPP.Shape.Value, 6)
        Assert.Equal(1.482602, vr.Groups(1).wPP.Scale.Value, 5)
    End Sub
    <Fact>
    Public Sub ProbabilityPlotCountsACensoredLastRowTiedWithTheFailureBeforeIt()
        ' Failures at 1 and 2 and a right-censored unit at 2, rows sorted by time: the censored unit
        ' leaves before the failure at 2, so its rank is 1 + (4 - 1) / (4 - 2) = 2.5 and its mean-rank
        ' position 2.5 / 4 = 0.625, normal quantile 0.318639.
        Dim vr As New StatisticalRecords.ChartSettings
        vr.CurrentGroup = 1 : vr.DistributionType = 5 : vr.TimeTransform = 0 : vr.PlottingPositionType = 2
        ReDim vr.Groups(1)
        vr.Groups(1).N = 3 : vr.Groups(1).SumTotalCount = 3
        Dim rows(3) As StatisticalRecords.WeibullRowType
        Dim times() As Double = {0, 1, 2, 2}
        Dim censors() As Integer = {0, 1, 1, 0}
        For i As Integer = 1 To 3
            rows(i).Time = times(i) : rows(i).Censor = censors(i) : rows(i).Count = 1
        Next
        WeibullAnalysis.FitLinearRegression(vr, rows)
        Assert.Equal(0.318639, rows(2).X, 5)
    End Sub
    <Fact>
    Public Sub RegressionOnDataWindowRowsAndAPredictedRow()
        ' x = 1, 2, 3 with y = 2, 4, 7, and x = 4 with no y (only predicted): Sxx = 2, Sxy = 5,
        ' slope 2.5, intercept 13/3 - 2.5 * 2 = -2/3, Syy = 38/3; the fourth row is predicted at -2/3 + 10.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim xs() As Double = {1, 2, 3, 4}
        Dim ys() As Object = {2.0, 4.0, 7.0, ""}
        For r As Integer = 1 To 4
            ExportHelpers.SetCellValueSafe(sheet, r, 50, xs(r - 1))
            ExportHelpers.SetCellValueSafe(sheet, r, 51, ys(r - 1))
        Next
        Dim mr As New Network.MRType
        ReDim mr.Mdl.Vars(2)
        For v As Integer = 1 To 2
            mr.Mdl.Vars(v).Var.VarNo = 49 + v
            mr.Mdl.Vars(v).Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
        Next
        mr.YPos = 2
        mr.Mdl.NumXs = 2 : mr.Mdl.Intercept = 1
        ReDim mr.Mdl.df(2)
        mr.Mdl.df(2).NumVars = 1 : mr.Mdl.df(2).VarId = New Integer() {0, 1}
        Try
            RegressionEngine.InitializeDesign(mr, Nothing)
            ObservationLoader.PrepareRows(mr, Nothing)
            ObservationLoader.ValidateData(mr, Nothing)
            ObservationLoader.ReexpressData(mr, Nothing)
            ReDim mr.Rob.Beta(0, mr.NX) : ReDim mr.Rob.LastBeta(mr.NX) : ReDim mr.Rob.MaxChange(0)
            RegressionEngine.FitRobustWeighted(mr, Nothing)
        Finally
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 50, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 51, "")
            Next
        End Try
        Assert.Equal(0, mr.ErrorSpec)
        Assert.Equal(3, mr.NumRows.Used)
        Assert.Equal(38.0 / 3.0, mr.SST, 9)
        Assert.Equal(4, mr.A.RowNY(1))
        Assert.Equal(2.5, mr.Mat.Beta(1), 9)
        Assert.Equal(-2.0 / 3.0, mr.Mat.Beta(0), 9)
        Dim obs As StatisticalRecords.MLObsType
        ExportHelpers.SetCellValueSafe(sheet, 4, 50, 4.0)
        ObservationLoader.LoadObservation(4, mr, obs)
        ExportHelpers.SetCellValueSafe(sheet, 4, 50, "")
        ObservationLoader.PredictObservation(4, mr, obs)
        Assert.Equal(-2.0 / 3.0 + 10, mr.Row.Yhat, 9)
    End Sub
    <Fact>
    Public Sub RandomizationTestOfASlopeCountsOnlyLargerSlopes()
        ' Two points, x = 0, 1 and y = 0, 1: each shuffle of y gives slope +1 or -1. Against an
        ' observed slope of 1 no shuffle is strictly larger, so 10 runs give 1/10; against 0.5
        ' every shuffle is, giving 10/10. Either way whatever the random order.
        Dim x() As Double = {0, 0, 1}
        Dim y() As Double = {0, 0, 1}
        Dim w() As Double = {0, 1, 1}
        Dim lr As New DemingModel.LinRegType
        lr.N = 2 : lr.NRandTest = 10
        lr.Beta = New Double() {0, 1}
        RandomizationTests.ComputeRegressionRandomizationTest(x, y, w, lr, Nothing)
        Assert.Equal(0.1, lr.ProbRand, 12)
        Assert.Equal(10.0, lr.ProbRandN)
        lr.Beta(1) = 0.5
        RandomizationTests.ComputeRegressionRandomizationTest(x, y, w, lr, Nothing)
        Assert.Equal(1.0, lr.ProbRand, 12)
    End Sub
    <Fact>
    Public Sub FitReportPredictsARationalModel()
        ' Beta 1, 3, 4 with term 1 = x in the numerator and term 2 = 1/x in the denominator: at
        ' x = 2 the fitted value is (1 + 3 * 2) / (1 + 4 * 0.5) = 7/3.
        Dim fit As New CurveFit.CFitType
        fit.FPT.NumParms = 3 : fit.FPT.InnNumerLimit = 1
        fit.FPT.Beta = New Double() {0, 1, 3, 4}
        fit.FPT.Model1 = New Integer() {0, 1, 2}
        fit.FPT.Inn = New Integer() {0, 6, 2}
        fit.FPT.Add = New Double() {0, 0, 0}
        fit.FPT.Mult = New Double() {1, 1, 1}
        fit.Row = 1 : fit.XTran = New Double() {0, 2}
        FitReportWriter.ComputeFittedValue(fit)
        Assert.Equal(7.0 / 3.0, fit.YYHat, 12)
    End Sub
    <Fact>
    Public Sub DemingRegressionSlopeAndItsStandardError()
        ' x = 1, 2, 3, 4 and y = 1, 3, 2, 4 with error ratio 1: Sxx = Syy = 5, Sxy = 4, so the
        ' slope is (0 + sqrt(4 * 16)) / 8 = 1, the intercept 0 and r = 0.8; the approximate slope
        ' SE is sqrt(1 * (1 - 0.64) / 0.64 / 2) = 0.530330.
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim ys() As Double = {1, 3, 2, 4}
        For r As Integer = 1 To 4
            ExportHelpers.SetCellValueSafe(sheet, r, 52, CDbl(r))
            ExportHelpers.SetCellValueSafe(sheet, r, 53, ys(r - 1))
        Next
        Dim reg As New DemingModel.DemingRegType
        reg.NumYVars = 1 : reg.NumXVars = 1 : reg.Alpha_CI = 0.05
        ReDim reg.YVars(1) : ReDim reg.XVars(1)
        reg.YVars(1).Var.VarNo = 53 : reg.XVars(1).Var.VarNo = 52
        Dim writer As New DemingReportWriter()
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Try
            Using panel As New BRAVATRO.PanelFrm()
                GetType(DemingReportWriter).GetField("_regression", flags).SetValue(writer, reg)
                GetType(DemingReportWriter).GetField("_panelForm", flags).SetValue(writer, panel)
                GetType(DemingReportWriter).GetMethod("RunRegression", flags).Invoke(writer, Nothing)
            End Using
        Finally
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 52, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 53, "")
            Next
        End Try
        reg = CType(GetType(DemingReportWriter).GetField("_regression", flags).GetValue(writer), DemingModel.DemingRegType)
        Assert.Equal(4, reg.Group(1).N)
        Assert.Equal(1.0, reg.Group(1).Beta(1), 9)
        Assert.Equal(0.0, reg.Group(1).Beta(0), 9)
        Assert.Equal(Math.Sqrt(0.28125), reg.Group(1).BetaSE(1), 9)
    End Sub
    <Fact>
    Public Sub LackOfFitFromReplicatedX()
        ' x = 1, 1, 2, 2, 3 and y = 2, 4, 3, 5, 6: the replicate pairs give pure-error SS 2 + 2 = 4
        ' on 2 df. With SSE 7 on 3 df the lack of fit is 3 on 1 df, F = 3 / 2 = 1.5, and for
        ' F(1, 2) the upper tail is 1 - sqrt(1.5 / 3.5) = 0.345346.
        Dim x() As Double = {0, 1, 1, 2, 2, 3}
        Dim y() As Double = {0, 2, 4, 3, 5, 6}
        Dim w(5) As Double
        Dim lr As New DemingModel.LinRegType
        lr.N = 5 : lr.df = 3 : lr.SSE = 7 : lr.MSE = 7.0 / 3.0
        BootstrapRegression.ComputePureError(x, y, w, lr)
        Assert.Equal(2, lr.PureErrorNG)
        Assert.Equal(4.0, lr.PureErrorSS, 12)
        Assert.Equal(1.5, lr.PureErrorF, 12)
        Assert.Equal(1 - Math.Sqrt(1.5 / 3.5), lr.PureErrorPr, 6)
    End Sub
End Class
