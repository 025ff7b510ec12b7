Imports Charting

' Values that the code reads and that the fragments left unset: the Box-Cox λ search, the notes box
' the plot dialog writes to.
<Collection("Chart defaults")>
Public Class UnsetValuesTests
    <Fact>
    Public Sub BoxCoxLambdaOfValuesSymmetricInTheLogIsZero()
        ' Procedure 301 from its entry: one Y column 1/4, 1/2, 2, 4 in the data window. Geometric
        ' mean exp((ln 1/4 + ln 1/2 + ln 2 + ln 4) / 4) = 1, and x -> 1/x swaps the values, so the
        ' scaled sum of squares is the same at λ and -λ. At λ = 0 (the log) the values are
        ' -1.386294, -0.693147, 0.693147, 1.386294 about mean 0: SS = 2 (1.921812 + 0.480453) =
        ' 4.804530, SD = Sqrt(4.80453 / 3) = 1.265510. Its smallest value is at λ = 0; the limits lie
        ' where it reaches 4.8045 * exp(3.8415 / 4), the same distance either side.
        ChartMetafileTests.LoadChartDefaults()
        Dim type = GetType(ReportSettings).Assembly.GetType("Charting.BoxCoxAnalyzer")
        Dim bc = Activator.CreateInstance(type, True)
        ' The Y variable and the search limits are read by no file: set here.
        SetField(bc, "NumYVars", 1) : SetField(bc, "OrigVarNum", New Integer() {0, 60})
        SetField(bc, "LambdaLow", -2.0) : SetField(bc, "LambdaHigh", 2.0) : SetField(bc, "StepNum", 20)
        SetField(bc, "NumIterations", 60) : SetField(bc, "ToleranceBC", 0.0001) : SetField(bc, "DeltaPercent", 95.0)
        Dim records = Cells(70)
        WithColumn(60, New Double() {4, 0.5, 2, 0.25}, Sub()
                                                            Using panel As New BRAVATRO.PanelFrm()
                                                                type.GetMethod("Run").Invoke(bc, New Object() {301, records, panel})
                                                            End Using
                                                        End Sub)
        Dim table = CType(GetField(bc, "BoxCoxVal"), StatisticalTypes.BoxCoxType())
        Assert.Equal(21, CInt(GetField(bc, "JBC")))
        Assert.Equal(24, table.Length - 1)
        Assert.Equal(1.0, table(0).GeoMean, 9)
        ' Grid point 11 is λ = 0, the log.
        Assert.Equal(0.0, table(11).Lambda, 9)
        Assert.Equal(4.80453, table(11).SumOfSquares, 4)
        Assert.Equal(1.26551, table(11).StandardDeviation, 4)
        Assert.Equal(0.0, table(22).Lambda, 2)
        Assert.True(table(23).Lambda < -0.5 And table(24).Lambda > 0.5)
        Assert.Equal(-table(24).Lambda, table(23).Lambda, 2)
    End Sub

    <Fact>
    Public Sub PlotDialogNotesGoToThePanelNotesBox()
        ' The plot dialog is handed the panel (late bound) and writes its status note there; with no
        ' rows it draws nothing.
        Dim sp As New ChartStructures.SpInParmsType
        Dim xy(0) As ChartStructures.PlotArrayType
        Dim names() As String = {""}
        Using panel As New BRAVATRO.PanelFrm()
            Dim before = panel.RichTextBox_Notes.Text.Length
            BootstrapModule.ShowPlotDialog(sp, xy, 0, names, "", CObj(panel))
            Assert.True(panel.RichTextBox_Notes.Text.Length > before)
            Assert.Contains("Calculations, Please Wait", panel.RichTextBox_Notes.Text)
        End Using
    End Sub
End Class
