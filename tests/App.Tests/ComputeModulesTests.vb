Imports Charting

Public Class ComputeModulesTests
    <Fact>
    Public Sub ProbabilityPlotFitOnTheBase10Scale()
        ' Failures at 1, 10 and 100, mean ranks 1/4, 2/4, 3/4: x = -0.6745, 0, 0.6745 (normal
        ' quantiles), y = log10(t) = 0, 1, 2. The y-on-x line has intercept 1 (log10 of the median
        ' 10) and slope 1/0.6745 = 1.4826.
        Dim vr As New StatisticalRecords.ChartSettings
        vr.ShowSymbols = 1 : vr.ShowCaption = 5 : vr.ShowErrorBars = 2 : vr.ShowBars = 2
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
End Class
