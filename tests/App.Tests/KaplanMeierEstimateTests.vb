Imports Charting

Public Class KaplanMeierEstimateTests
    <Fact>
    Public Sub SurvivalAndGreenwoodErrorOfAFiveSubjectSample()
        ' Times 1 (death), 2 (censored), 3 (two deaths), 4 (death), all entering at 0: at risk 5, 4,
        ' 3, 1. S(1) = 4/5, S(2) = 4/5, S(3) = 4/5 * (1 - 2/3) = 4/15, S(4) = 0.
        ' Greenwood at 3: S * sqrt(1/(5*4) + 2/(3*1)) = 4/15 * sqrt(0.716667) = 0.225750.
        Dim rows(4) As ChartDataModule.KMRowType
        Dim times() As Double = {0, 1, 2, 3, 4}
        Dim counts() As Double = {0, 1, 1, 2, 1}
        Dim censor() As Integer = {0, 1, 0, 1, 1}
        For i As Integer = 1 To 4
            rows(i).Time = times(i) : rows(i).Count = counts(i) : rows(i).Censor = censor(i)
        Next i
        Dim km As ChartDataModule.KMType
        KaplanMeierAnalysis.ComputeKaplanMeier(4, km, rows)
        Assert.Equal(5.0, rows(1).Risk)
        Assert.Equal(0.8, rows(2).ST.Value, 9)
        Assert.Equal(4.0 / 15.0, rows(3).ST.Value, 9)
        Assert.Equal(4.0 / 15.0 * Math.Sqrt(0.05 + 2.0 / 3.0), rows(3).ST.SE, 9)
        Assert.Equal(0.0, rows(4).ST.Value, 9)
    End Sub

    <Fact>
    Public Sub HazardTestsTakeAFailureThatEntersAtItsOwnTime()
        ' Group 1: a death at 1 and a censoring at 2, both entering at 0. Group 2: one subject who
        ' enters at 5 and dies at 5, so nobody is at risk at that time. Only the death at 1 adds to
        ' the pair's counts: observed 1, expected 2 * 1 / 2 = 1.
        Dim rows(3) As ChartDataModule.KMRowType
        Dim times() As Double = {0, 1, 2, 5}
        Dim entries() As Double = {0, 0, 0, 5}
        Dim censor() As Integer = {0, 1, 0, 1}
        Dim groups() As Integer = {0, 1, 1, 2}
        For i As Integer = 1 To 3
            rows(i).Time = times(i) : rows(i).Time0 = entries(i) : rows(i).Censor = censor(i)
            rows(i).Count = 1 : rows(i).GroupNum = groups(i)
        Next i
        Dim km As ChartDataModule.KMType
        km.N = 3 : km.NumGroups = 2 : km.ZAlpha = 1.96
        Using panel As New BRAVATRO.PanelFrm()
            KaplanMeierAnalysis.ComputeHazardRatios(km, rows, panel)
        End Using
        Assert.Equal(1.0, km.HazardStrata(1, 2).ObservedA, 9)
        Assert.Equal(1.0, km.HazardStrata(1, 2).ExpectedA, 9)
    End Sub

    <Fact>
    Public Sub HazardTableLeavesAGroupWithoutFailuresBlank()
        ' At time 2 group A has its death at 1 behind it (cumulative hazard 0.3125); group B has
        ' only censored rows, so its hazard cells stay empty instead of repeating A's.
        Dim r(4) As ChartDataModule.KMRowType
        Dim times() As Double = {0, 1, 2, 3, 4}
        Dim censor() As Integer = {0, 1, 0, 0, 0}
        Dim groups() As Integer = {0, 1, 1, 2, 2}
        For i As Integer = 1 To 4
            r(i).Time = times(i) : r(i).Censor = censor(i) : r(i).GroupNum = groups(i) : r(i).Risk = 5 - i
        Next i
        r(1).HT.Value = 0.3125 : r(1).HT.SE = 0.0625 : r(1).HT.Lower = 0.1875 : r(1).HT.Upper = 0.4375
        Dim so As ChartDataModule.KMType
        so.N = 4 : so.NumGroups = 2 : so.NumRelTimes = 1 : so.RelTimes = New Double() {0, 2}
        so.GOrder = New Integer() {0, 1, 2} : so.GroupLabels = New String() {"", "A", "B"}
        so.GroupLastObs = New Integer() {0, 2, 4}
        so.FmtTime = "0" : so.FmtPct = "0.0000" : so.CLAlphaStr = "95"
        Dim body(11) As PlotData.RulerType
        Dim head As PlotData.HeType = Report("Survival")
        Dim maxRows As Integer = ReportSettings.MaxRows
        ReportSettings.MaxRows = 100
        Dim text As String
        Try
            text = ReportText(Sub(panel) KaplanMeierAnalysis.WriteSection(6, so, r, Nothing, body, head, panel))
        Finally
            ReportSettings.MaxRows = maxRows
        End Try
        Assert.Contains("A" & vbTab & "2" & vbTab & "0.3125", text)
        Assert.Equal(1, text.Split(New String() {"0.3125"}, StringSplitOptions.None).Length - 1)
    End Sub
End Class
