Imports System.Reflection
Imports Charting

' Values that the code reads and that the fragments left unset: the Box-Cox λ search, the notes box
' the plot dialog writes to.
Public Class UnsetValuesTests
    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    <Fact>
    Public Sub BoxCoxLambdaOfValuesSymmetricInTheLogIsZero()
        ' One group 1/4, 1/2, 2, 4: geometric mean 1, and x -> 1/x swaps the values, so the scaled
        ' sum of squares is the same at λ and -λ. Its smallest value is at λ = 0 (the log), 4.8045;
        ' the limits lie where it reaches 4.8045 * exp(3.8415 / 4), the same distance either side.
        Dim type = GetType(ReportSettings).Assembly.GetType("Charting.BoxCoxAnalyzer")
        Dim bc = Activator.CreateInstance(type, True)
        Using panel As New BRAVATRO.PanelFrm()
            SetField(bc, "panel", panel)
            SetField(bc, "predictedSums", New Double() {0, 4, 0.5, 2, 0.25})
            SetField(bc, "FreqByGroup", New Integer() {0, 1, 1, 1, 1})
            SetField(bc, "JIndex", New Integer() {0, 1})
            Dim first As New StatisticalTypes.BoxCoxType
            first.NumNotMissing = 4 : first.DeltaType = 0 : first.YMinimum = 0.25 : first.YMaximum = 4
            SetField(bc, "BoxCoxVal", New StatisticalTypes.BoxCoxType() {first})
            Dim mean = CType(GetField(bc, "MeanN_all"), TestResultTypes.MeanType)
            mean.N = 4
            SetField(bc, "MeanN_all", mean)
            SetField(bc, "LambdaLow", -2.0) : SetField(bc, "LambdaHigh", 2.0) : SetField(bc, "StepNum", 20)
            SetField(bc, "NumIterations", 60) : SetField(bc, "ToleranceBC", 0.0001) : SetField(bc, "DeltaPercent", 95.0)
            type.GetMethod("ComputeLambdaTable", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bc, Nothing)
        End Using
        Dim table = CType(GetField(bc, "BoxCoxVal"), StatisticalTypes.BoxCoxType())
        Assert.Equal(21, CInt(GetField(bc, "JBC")))
        Assert.Equal(24, table.Length - 1)
        ' Grid point 11 is λ = 0, the log: 4.8045 as above.
        Assert.Equal(0.0, table(11).Lambda, 9)
        Assert.Equal(4.80453, table(11).SumOfSquares, 4)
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
