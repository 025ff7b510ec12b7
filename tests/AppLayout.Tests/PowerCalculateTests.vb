Imports App.Layout
Imports System.Windows.Forms

''' <summary>A procedure panel's Calculate: its entries checked by the panel's validation, the power calculated and reported.</summary>
Public Class PowerCalculateTests
    ' Items of a page with the given entries in the given slots, as value boxes (kind 80) one
    ' below the other on the first tab; the other slots unused.
    Private Shared Function Items(ByVal last As Integer, ByVal ParamArray entries() As Object) As SharedTypes.PanelObjType()
        Dim result(last) As SharedTypes.PanelObjType
        For k As Integer = 1 To last
            result(k).Type = -1
            result(k).Page = -1
        Next
        For k As Integer = 0 To UBound(entries) Step 2
            With result(CInt(entries(k)))
                .Type = 80
                .RangeMin = Double.MinValue
                .RangeMax = Double.MaxValue
                .Page = 0
                .Top = 10 + 15 * k
                .LeftEdge = 10
                .Width = 100
                .NumControls = 2
                .ControlType = New Integer() {0, 19, 18}
                .V = New Object() {entries(k + 1)}
                .D = New Object() {entries(k + 1)}
            End With
        Next
        Return result
    End Function

    Private Shared Function ReportRows(ByVal report As String, ByVal start As String) As List(Of String)
        Dim rows As New List(Of String)
        For Each line As String In report.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            If line.StartsWith(start) Then rows.Add(line)
        Next
        Return rows
    End Function

    <Fact>
    Public Sub OneProportionPowerOfEachSampleSizeGoesToTheOutputWindow()
        ' Page 370's panel (P0, P1, N, alpha in items 2, 3, 6, 8), built as the main window builds it;
        ' P0 0.5 against P1 0.8, two-sided, alpha 0.05, N 10 and 20 entered, then its Calculate.
        Dim fields() As SharedTypes.PanelObjType = Items(9, 2, "0.5", 3, "0.8", 6, "1", 8, "0.05")
        Dim panel As New BRAVATRO.PanelFrm
        panel.ProcIdNum = 370
        panel.InitFromFields(fields, 9, "")
        panel.Panel_Init()
        LabelLayout.UpdatePanelControls(fields, 9, panel)
        PowerCalculate.Attach(panel)
        panel.Textbox1(6).Text = "10 20"
        SharedState.MainOutputForm = New BRAVATRO.OutputFrm(Charting.DpiScaler.SizeMode.Normal, 0)
        SharedState.MainOutputForm.StartOutputFrm()
        ' (A refused entry would stop Calculate at its message box.)
        Dim msg As String = "", bad As Integer
        Assert.True(PowerCalculate.CheckPanel(panel, msg, bad))
        PowerCalculate.FindMenuItem(panel.MainMenuStrip.Items, "Menu_Panel_Calculate").PerformClick()
        Dim report As String = SharedState.MainOutputForm.Controls.Find("textControl1", True)(0).Text
        Assert.Equal(2, ReportRows(report, "0.5" & vbTab & "0.8" & vbTab).Count)
        ' N 10: P(X <= 1 | 0.5) = 11/1024 <= 0.025 < 56/1024, so 0, 1 and 9, 10 are rejected:
        ' power = 0.2^10 + 10 * 0.8 * 0.2^9 + 10 * 0.8^9 * 0.2 + 0.8^10 = 0.375814.
        Dim row() As String = ReportRows(report, "0.5" & vbTab & "0.8" & vbTab & "10" & vbTab)(0).Split(CChar(vbTab))
        Assert.Equal(0.375814, CDbl(row(4)), 6)
        SharedState.MainOutputForm.Dispose()
        panel.Dispose()
    End Sub

    <Fact>
    Public Sub TwoMeansTTestPowerIsReported()
        ' Means 1 and 0, SD 1 in both groups of 10, alpha 0.05 two-sided: df 18, t(0.975) = 2.100922,
        ' noncentrality Sqrt(5); power = 1 - P(-2.100922 < T'(18, 2.236068) < 2.100922) = 0.562007.
        Dim report As String = PowerCalculate.Run(149, Items(317, 2, "1", 3, "0", 4, "1", 112, "1", 8, "0.05", 317, "10", 117, "10"))
        Dim row() As String = ReportRows(report, "10" & vbTab & "10" & vbTab)(0).Split(CChar(vbTab))
        Assert.Equal(0.562007, CDbl(row(7)), 5)
    End Sub

    Private Shared Function OpenPanel(ByVal procId As Integer, ByVal status As ReportModule.StatusCode) As BRAVATRO.PanelFrm
        IniFile.Open(IO.Path.GetTempFileName())
        SharedState.Store = New ReportModule.ExportOptions()
        SharedState.Store.Status = status
        CatalogBuilder.Build()
        Dim main As New PASSFrm()
        ' The panel's Load reaches App's data window for the tab font; what it raises is kept here.
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) Return
        AddHandler Application.ThreadException, handler
        Try
            main.OpenProcedure(procId)
        Finally
            RemoveHandler Application.ThreadException, handler
        End Try
        main.Dispose()
        Return SharedState.PanelForms(procId)
    End Function

    <Fact>
    Public Sub AlphaOfTwoIsRefusedByThePanel()
        Dim panel As BRAVATRO.PanelFrm = OpenPanel(383, ReportModule.StatusCode.Pending)
        ' Page 383: proportions in 2 and 3, alpha in 4, power in 5, sizes in 45 and 47.
        For Each entry As String() In {New String() {"2", "0.5"}, New String() {"3", "0.8"}, New String() {"4", "2"}, New String() {"5", "0.9"}, New String() {"45", "10"}, New String() {"47", "10"}}
            panel.Textbox1(CInt(entry(0))).Text = entry(1)
        Next
        Dim msg As String = "", bad As Integer
        Assert.False(PowerCalculate.CheckPanel(panel, msg, bad))
        Assert.Equal(4, bad)
        Assert.Equal("2", msg)
        panel.Textbox1(4).Text = "0.05"
        Assert.True(PowerCalculate.CheckPanel(panel, msg, bad))
        panel.Dispose()
    End Sub

    <Fact>
    Public Sub RestrictedTrialHoldsTheCalculatedAlpha()
        ' A trial past its days (status None): the alpha row is held to its trial default.
        Dim panel As BRAVATRO.PanelFrm = OpenPanel(383, ReportModule.StatusCode.None)
        panel.Textbox1(4).Text = "0.05"
        Assert.Equal(0.15, CDbl(PowerCalculate.PanelItems(panel)(4).V(0)))
        panel.Dispose()
    End Sub
End Class
