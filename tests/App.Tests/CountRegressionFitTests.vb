Imports System.Reflection
Imports Charting

' The count regression (GeoRegCode, id 384) from its entry: a negative binomial fit (log link) of
' the count Y on a 0/1 variable X with an intercept. With one indicator the fitted means are the
' two groups' means whatever the dispersion (the score equations, sums of x (y - mu) / (1 + a mu),
' hold group by group): X = 0 gives counts 0, 4 (mean 2) and X = 1 gives 1, 11 (mean 6), so the
' intercept is Log(2) and the slope Log(6 / 2) = Log(3).
Public Class CountRegressionFitTests
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    <Fact>
    Public Sub GroupIndicatorSlopeIsTheLogOfTheMeanRatio()
        Dim geo As New BRAVATRO.GeoRegCode()
        Dim t = GetType(BRAVATRO.GeoRegCode)
        ' No file reads the model, the variables or the limits from the panel: they are set here.
        ' Mdl.Vars lists the model's variable X (sheet column 62), then the response Y (column 63).
        Dim summary As New BRAVATRO.GeoRegCode.GeoRegSumType
        With summary
            .Mdl.InModel = "X" : .Mdl.Intercept = 1 : .Mdl.NumXVars = 1
            ReDim .Mdl.Vars(2)
            .Mdl.Vars(1).VarName = "X" : .Mdl.Vars(1).Var.VarNo = 62
            .Mdl.Vars(2).VarName = "Y" : .Mdl.Vars(2).Var.VarNo = 63
            .Mdl.VLab = New String() {"", "X", "Y"}
            .NumVars = 2 : .NumNXVars = 1 : .YVarNo = 63 : .YPos = 2
            .MaxIterations = 200 : .MinBetaChange = 0.000000000001
        End With
        t.GetField("_summary", Hidden).SetValue(geo, summary)
        Dim columns(2) As ValueModule.ValueType
        columns(1).VarNo = 62 : columns(2).VarNo = 63
        t.GetField("_valueTypes", Hidden).SetValue(geo, columns)
        t.GetField("_rowCount", Hidden).SetValue(geo, 4)
        t.GetField("_iterationLimit", Hidden).SetValue(geo, 63)

        Dim records = Cells(900)
        Dim text As String = Nothing
        WithColumn(62, New Double() {0, 0, 1, 1}, Sub() WithColumn(63, New Double() {0, 4, 1, 11}, Sub() text = ReportText(Sub(panel) geo.Run(384, records, panel))))
        Dim model = CType(t.GetField("_subModel", Hidden).GetValue(geo), BRAVATRO.GeoRegCode.GeoSubModelType)
        Assert.Equal(Math.Log(2), model.Beta(1), 6)
        Assert.Equal(Math.Log(3), model.Beta(2), 6)
        ' The coefficient table is written (its title).
        Assert.Contains(StringTable2.GetText(547827), text)
    End Sub
    <Fact>
    Public Sub SubsetSearchGivesTheChosenModelAndItsR2()
        ' The same fit through the subset search (SSType 1). Up to two terms, it enters X after
        ' the intercept, and the model's R2 is (LogLike - LogLike0) / (LogLikeMax - LogLike0).
        Dim t = GetType(BRAVATRO.GeoRegCode)
        Dim geo = RunSubsetSearch(2)
        Dim model = CType(t.GetField("_subModel", Hidden).GetValue(geo), BRAVATRO.GeoRegCode.GeoSubModelType)
        Dim fit = CType(t.GetField("_summary", Hidden).GetValue(geo), BRAVATRO.GeoRegCode.GeoRegSumType)
        Assert.Equal(2, model.NumActiveXs)
        Assert.Equal(Math.Log(3), model.Beta(2), 6)
        Assert.Equal((model.LogLike - fit.LogLike0) / (fit.LogLikeMax - fit.LogLike0), model.R2, 9)
        ' Up to one term the intercept alone is kept: its coefficient is the log of the mean count 4.
        model = CType(t.GetField("_subModel", Hidden).GetValue(RunSubsetSearch(1)), BRAVATRO.GeoRegCode.GeoSubModelType)
        Assert.Equal(1, model.NumActiveXs)
        Assert.Equal(Math.Log(4), model.Beta(1), 6)
    End Sub

    Private Shared Function RunSubsetSearch(ByVal maxTerms As Integer) As BRAVATRO.GeoRegCode
        Dim geo As New BRAVATRO.GeoRegCode()
        Dim t = GetType(BRAVATRO.GeoRegCode)
        Dim summary As New BRAVATRO.GeoRegCode.GeoRegSumType
        With summary
            .Mdl.InModel = "X" : .Mdl.Intercept = 1 : .Mdl.NumXVars = 1
            ReDim .Mdl.Vars(2)
            .Mdl.Vars(1).VarName = "X" : .Mdl.Vars(1).Var.VarNo = 62
            .Mdl.Vars(2).VarName = "Y" : .Mdl.Vars(2).Var.VarNo = 63
            .Mdl.VLab = New String() {"", "X", "Y"}
            .NumVars = 2 : .NumNXVars = 1 : .YVarNo = 63 : .YPos = 2
            .MaxIterations = 200 : .MinBetaChange = 0.000000000001
            .SSType = 1 : .SSMaxVars = maxTerms
        End With
        t.GetField("_summary", Hidden).SetValue(geo, summary)
        Dim columns(2) As ValueModule.ValueType
        columns(1).VarNo = 62 : columns(2).VarNo = 63
        t.GetField("_valueTypes", Hidden).SetValue(geo, columns)
        t.GetField("_rowCount", Hidden).SetValue(geo, 4)
        t.GetField("_iterationLimit", Hidden).SetValue(geo, 63)
        Dim records = Cells(900)
        WithColumn(62, New Double() {0, 0, 1, 1}, Sub() WithColumn(63, New Double() {0, 4, 1, 11}, Sub() ReportText(Sub(panel) geo.Run(384, records, panel))))
        Return geo
    End Function
End Class
