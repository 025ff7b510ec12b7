Imports Charting

' Procedures run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum, Records, panel)):
' the Box-Cox λ of a regression (302) and the one-proportion sample size (375).
<Collection("Chart defaults")>
Public Class BoxCoxPowerEntryTests
    Private Shared Function Create(name As String) As Object
        Return Activator.CreateInstance(GetType(ReportSettings).Assembly.GetType(name), True)
    End Function

    <Fact>
    Public Sub BoxCoxLambdaOfARegressionOnTheLogLineIsZero_VariablesReadByNoFile()
        ' Y = 2^X at X = -2, -1, 1, 2: Y 1/4, 1/2, 2, 4, geometric mean 1. At λ = 0 the scaled
        ' values are ln Y = X ln 2, a straight line in X: residual SS 0, the smallest. At λ = 1 the
        ' values are Y - 1: Sxx = 10, Sxy = -0.5 - 0.5 + 2 + 8 = 9, Syy = 20.3125 - 4 * 1.6875^2 =
        ' 8.921875, SSE = 8.921875 - 9^2 / 10 = 0.821875, SD = Sqrt(0.821875 / 2) = 0.641044.
        ChartMetafileTests.LoadChartDefaults()
        Dim bc = Create("Charting.BoxCoxCalculator")
        SetField(bc, "NumYVars", 1) : SetField(bc, "XVariable", New Integer() {0, 60}) : SetField(bc, "PlotVariable", New Integer() {0, 61})
        SetField(bc, "NumBoxCox", 21) : SetField(bc, "MinLambda", -2.0) : SetField(bc, "MaxLambda", 2.0)
        SetField(bc, "TolerL", 0.0001) : SetField(bc, "NumParts", 60) : SetField(bc, "AmtLimit", 95.0)
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim xs() As Double = {-2, -1, 1, 2}
        Try
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, xs(r - 1))
                ExportHelpers.SetCellValueSafe(sheet, r, 61, 2 ^ xs(r - 1))
            Next
            Using panel As New BRAVATRO.PanelFrm()
                bc.GetType().GetMethod("Run").Invoke(bc, New Object() {302, Cells(70), panel})
            End Using
        Finally
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 61, "")
            Next
        End Try
        Dim table = CType(GetField(bc, "BoxCox"), StatisticalTypes.BoxCoxType())
        Assert.Equal(24, table.Length - 1)
        Assert.Equal(4, table(0).N)
        Assert.Equal(1.0, table(0).GeoMean, 9)
        ' Grid point 11 is λ = 0, 16 is λ = 1.
        Assert.Equal(0.0, table(11).SS, 9)
        Assert.Equal(0.821875, table(16).SS, 6)
        Assert.Equal(0.641044, table(16).SD, 6)
        Assert.Equal(0.0, table(22).Lambda, 2)
    End Sub

    <Fact>
    Public Sub SampleSizeOfOneProportionReachingNinetyPercentPower_Layout375NotInFiles()
        ' H0 P0 = 0.5 against P1 = 0.7, one-sided alpha 0.05, beta 0.1 (power 0.9), normal
        ' approximation: power(n) = 1 - Phi((Sqrt(n) (0.5 - 0.7) + 1.644854 * 0.5) / Sqrt(0.21)).
        ' n = 49: Phi((-1.4 + 0.822427) / 0.458258) = Phi(-1.26037) = 0.10377, power 0.89623;
        ' n = 50: Phi(-1.29138) = 0.09829, power 0.901715. The smallest N is 50.
        Dim ps = Create("Charting.PowerSolver")
        Dim values(5, 1) As Double
        values(1, 1) = 0.5 : values(2, 1) = 0.7 : values(3, 1) = 10 : values(4, 1) = 0.05 : values(5, 1) = 0.1
        SetField(ps, "passValues", values)
        Dim accept As New PassTypes.PassProp1Type
        accept.AltHypo2 = BRAVATRO.EnumsFromPASS._AltHypo2.OneSided
        accept.CalcApproxPower = 1
        accept.MaxNExactPower = 1000
        SetField(ps, "acceptInput", accept)
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        ReportSettings.LayoutSettings.MaxCount = 100
        Try
            Using panel As New BRAVATRO.PanelFrm()
                ps.GetType().GetMethod("Run").Invoke(ps, New Object() {375, Cells(70), panel})
            End Using
        Finally
            ReportSettings.EditorHost = previous
            frm.Dispose()
        End Try
        Dim result = CType(GetField(ps, "results"), PassTypes.PASSProp1aType())(1)
        Assert.Equal(0.7, result.P1, 12)
        Assert.Equal(50.0, result.N)
        Assert.Equal(0.901715, result.PowerTrial, 6)
    End Sub
End Class
