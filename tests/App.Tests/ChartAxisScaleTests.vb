Imports Charting

Public Class ChartAxisScaleTests
    <Fact>
    Public Sub LogAxisPlacesPowersOfTheBaseAtWholeExponents()
        ' Scale 2 is the log axis; LogBaseId 8 is base 10, so 1000 sits at 3 and comes back as 1000.
        Assert.Equal(3.0, AxisRangeCalculator.TransformValue(1000, 2, 8), 10)
        Assert.Equal(1000.0, AxisRangeCalculator.AxisValue(3, 2, 8), 8)
        ' LogBaseId 0 is base 2: 8 sits at 3.
        Assert.Equal(3.0, AxisRangeCalculator.TransformValue(8, 2, 0), 10)
    End Sub

    <Fact>
    Public Sub LogAxisHasNoPlaceForValuesAtOrBelowZero()
        Assert.Equal(-1.7E+308, AxisRangeCalculator.TransformValue(0, 2, 8))
        Assert.Equal(-1.7E+308, AxisRangeCalculator.TransformValue(-5, 2, 8))
        ' A linear axis keeps them.
        Assert.Equal(-5.0, AxisRangeCalculator.TransformValue(-5, 1, 8))
    End Sub

    <Fact>
    Public Sub TypedTickListIsReadAsSortedNumbers()
        ' A major tick list typed as "50, 10;  x 30": the word that is no number is left out.
        Dim count As Integer
        Dim values() As Double = Nothing
        ListParser.ParseSortedNumbers("50, 10;  x 30", count, values)
        Assert.Equal(3, count)
        Assert.Equal({10.0, 30.0, 50.0}, {values(1), values(2), values(3)})
    End Sub

    <Fact>
    Public Sub AxisRangeMapsOntoItsPixelsAndAxisLinesCrossAtTheirValue()
        ' A value axis 0..50 drawn from pixel 400 (bottom) up to pixel 100: 25 lies at 250.
        Dim intercept, slope As Double
        AxisGeometry.ComputeSlopeIntercept(0, 50, 400, 100, intercept, slope)
        Assert.Equal(250.0, AxisGeometry.ToPixel(25, 25, intercept, slope), 8)
        ' A vertical axis set to cross this one at 10 stands at pixel 340; with nothing typed it stays at its
        ' own side, and a value past the other side is kept at that side.
        Assert.Equal(340, AxisGeometry.AxisLineLoc("10", 1, 8, 400, 100, intercept, slope))
        Assert.Equal(400, AxisGeometry.AxisLineLoc("", 1, 8, 400, 100, intercept, slope))
        Assert.Equal(100, AxisGeometry.AxisLineLoc("80", 1, 8, 400, 100, intercept, slope))
    End Sub

    <Fact>
    Public Sub SeparateAxesMoveDataOntoAnAxisOnlyShiftedFromIt()
        ' A control chart on separate axes: X data 0..10 on an X axis 10..20 (same width), Y data on its own 0..10.
        Dim plot As New AxisLayoutModule.QCPlotType
        plot.Axis = New ChartStructures.AxisParmsType(3) {}
        plot.Axis(3).Ref.Minimum = 10 : plot.Axis(3).Ref.Maximum = 20 : plot.Axis(3).Ref.DataMaxNice = 10
        plot.Axis(0).Ref.Maximum = 10 : plot.Axis(0).Ref.DataMaxNice = 10
        plot.DataBounds.XMin = -1.7E+308 : plot.DataBounds.XMax = -1.7E+308
        plot.DataBounds.YMin = -1.7E+308 : plot.DataBounds.YMax = -1.7E+308
        plot.MaxDataIndex = 1 : plot.ActiveLines = {1} : plot.PD.NumGroups = 1
        Dim lines(1) As AxisLayoutModule.QCPlotLineDataType
        lines(1).Groups = New AxisLayoutModule.QCPlotPointArrayType(1) {}
        lines(1).Groups(1).NumDataPoints = 1
        lines(1).Groups(1).XYData = {Nothing, New AxisLayoutModule.QCPointType With {.X = 5, .Y = 5, .Lower = -1.7E+308, .Upper = -1.7E+308}}
        Dim args() As Object = {plot, lines}
        GetType(AxisLayoutModule).GetMethod("RescaleLineData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, args)
        lines = CType(args(1), AxisLayoutModule.QCPlotLineDataType())
        Assert.Equal(15.0, lines(1).Groups(1).XYData(1).X)
        Assert.Equal(5.0, lines(1).Groups(1).XYData(1).Y)
    End Sub
End Class
