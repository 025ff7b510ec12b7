Imports System.Reflection

' The count regression (GeoRegCode, id 384): its negative binomial Newton fit. With the intercept
' only and a log link the fitted mean is the sample mean whatever the dispersion: counts 1, 2, 3,
' 6 give mean 3, so the intercept is Log(3).
Public Class CountRegressionFitTests
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ' The records are structures: Visual Basic copies a boxed structure held as Object, so they are
    ' held as ValueType and the changed box is handed back.
    Private Shared Function SetField(target As ValueType, name As String, value As Object) As ValueType
        target.GetType().GetField(name, Hidden).SetValue(target, value)
        Return target
    End Function

    <Fact>
    Public Sub InterceptOnlyFitGivesTheLogOfTheMeanCount()
        Dim t = GetType(BRAVATRO.GeoRegCode)
        Dim summary As ValueType = Activator.CreateInstance(t.GetNestedType("GeoRegSumType", BindingFlags.NonPublic))
        summary = SetField(summary, "MaxIterations", 200.0)
        summary = SetField(summary, "MinBetaChange", 0.000000000001)
        Dim rows As ValueType = summary.GetType().GetField("NumRows").GetValue(summary)
        rows = SetField(rows, "Total", 4)
        summary = SetField(summary, "NumRows", rows)
        Dim model As ValueType = Activator.CreateInstance(t.GetNestedType("GeoSubModelType", BindingFlags.NonPublic))
        model = SetField(model, "NumActiveXs", 1)
        model = SetField(model, "IXD", New Integer() {0, 1})
        Dim pointType = t.GetNestedType("DataPoint", BindingFlags.NonPublic)
        Dim points = Array.CreateInstance(pointType, 5)
        Dim counts() As Double = {0, 1, 2, 3, 6}
        For i As Integer = 1 To 4
            Dim p As ValueType = Activator.CreateInstance(pointType)
            p = SetField(p, "D", counts(i)) : p = SetField(p, "F", 1.0) : p = SetField(p, "X", New Double() {0, 1})
            points.SetValue(p, i)
        Next
        Using panel As New BRAVATRO.PanelFrm()
            Dim args() As Object = {summary, model, points, panel}
            t.GetMethod("FitLogisticModel", Hidden).Invoke(New BRAVATRO.GeoRegCode(), args)
            Dim beta = CType(args(1).GetType().GetField("Beta").GetValue(args(1)), Double())
            Assert.Equal(Math.Log(3), beta(1), 6)
        End Using
    End Sub
End Class
