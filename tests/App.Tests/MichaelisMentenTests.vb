Imports System.Reflection
Imports Charting

' The Michaelis-Menten fit (procedure 306): the class reads its panel and the data window, then
' fits each group. Exact data from Vmax = 10 and Km = 2, y = 10 x / (2 + x).
Public Class MichaelisMentenTests
    ' Reads the panel and the sheet (x = 1, 2, 4, 8 with y = 10/3, 5, 20/3, 8) and fits. A
    ' nonzero offset moves the rates off the curve, in turn down and up by that amount.
    Private Shared Function FittedExactRates(Optional offset As Double = 0) As BRAVATRO.MichaelisMenten
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim xs() As Double = {1, 2, 4, 8}
        Dim records = Cells(160, "")
        records(1).Values(0) = "61" : records(3).Values(0) = "60"
        ' Transform list entry 5 is form 6, the values unchanged; flag 0 takes the default
        ' bounds and start of both parameters.
        records(2).Values(0) = 5 : records(4).Values(0) = 5
        records(151).Values(0) = 0 : records(155).Values(0) = 0
        Dim mm As New BRAVATRO.MichaelisMenten()
        SetField(mm, "FieldTable", records)
        ' Variables are named by column number up to the sheet's column count.
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Try
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, xs(r - 1))
                ExportHelpers.SetCellValueSafe(sheet, r, 61, 10 * xs(r - 1) / (2 + xs(r - 1)) + offset * (-1) ^ r)
            Next
            RunStep(mm, "ReadInputs", "ReadData")
        Finally
            ReportSettings.SortColumnIndex = columns
            For r As Integer = 1 To 4
                ExportHelpers.SetCellValueSafe(sheet, r, 60, "")
                ExportHelpers.SetCellValueSafe(sheet, r, 61, "")
            Next
        End Try
        ' The parameter rows are matched to the model by the letters A and B, which are hidden
        ' strings (2624 and 2604); the table is not here, so the letters are put in.
        Dim cf = CType(GetField(mm, "CF"), CurveFit.CFitType)
        cf.Bound(1).Parm = "A" : cf.Bound(2).Parm = "B"
        SetField(mm, "CF", cf)
        RunStep(mm, "FitGroups")
        Return mm
    End Function

    <Fact>
    Public Sub ExactRatesGiveVmaxTenAndKmTwo()
        ' With U = y / x = 10/3, 5/2, 5/3, 1 every point lies on y = 10 - 2 U, so the linearized
        ' estimate is Km 2 and Vmax 10 with no error (MMCnt 4), and the least-squares search ends
        ' at the same Vmax and Km.
        Dim mm = FittedExactRates()
        Dim cf = CType(GetField(mm, "CF"), CurveFit.CFitType)
        Dim cg = CType(GetField(mm, "CG"), CurveFit.CFGroupType())
        Assert.Equal(1, cf.NGrps)
        Assert.Equal(4, cg(1).NumObs)
        Assert.Equal(2.0, cg(1).Km, 9)
        Assert.Equal(10.0, cg(1).Vmax, 9)
        Assert.Equal(4.0, cg(1).MMCnt)
        Assert.Equal(10.0, cg(1).Beta(1), 4)
        Assert.Equal(2.0, cg(1).Beta(2), 4)
    End Sub

    <Fact>
    Public Sub StoredPredictionsAreTheFittedCurveNotTheRates()
        ' With the rates 0.1 off the curve, each row stores the fitted Vmax x / (Km + x) as its
        ' prediction, not its observed rate.
        Dim mm = FittedExactRates(0.1)
        Dim cg = CType(GetField(mm, "CG"), CurveFit.CFGroupType())
        For r As Integer = 1 To 4
            With cg(1).D(r)
                Assert.Equal(cg(1).Beta(1) * .XTran / (cg(1).Beta(2) + .XTran), .PredVal, 4)
            End With
        Next
    End Sub

    <Fact>
    Public Sub KmVmaxSectionReportsVmaxUnderTheFitsTitle()
        Dim mm = FittedExactRates()
        Dim frm As New BRAVATRO.OutputFrm(DpiScaler.SizeMode.Normal, 1)
        frm.StartOutputFrm()
        Dim previous As BRAVATRO.OutputFrm = ReportSettings.EditorHost
        ReportSettings.EditorHost = frm
        Dim cf = CType(GetField(mm, "CF"), CurveFit.CFitType)
        cf.FmtB = "0.000"
        Dim rulers(3) As PlotData.RulerType
        Dim he As New PlotData.HeType
        he.PageTitle.Title = "Michaelis-Menten" : he.FirstTopTitle = 1
        Dim args() As Object = {&H14, 1, cf, GetField(mm, "CG"), he, rulers}
        ' The section names the Y variable by its label in the sheet's label list.
        Dim labels() As String = ReportSettings.ColumnLabels
        ReportSettings.ColumnLabels = New String(100) {}
        Try
            mm.GetType().GetMethod("Report", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mm, args)
        Finally
            ReportSettings.ColumnLabels = labels
            ReportSettings.EditorHost = previous
        End Try
        Dim text As String = frm.textControl1.Text
        ' The title block: the section title, then the model line of the group.
        Dim title As String = StringTable2.GetText(1018972)
        Assert.True(text.IndexOf(title) >= 0 And text.IndexOf(title) < text.IndexOf("10.000"), text)
        Assert.Contains("2.000", text)
    End Sub
End Class
