Imports Charting

Public Class BoxCoxShiftTests
    <Fact>
    Public Sub DefaultShiftMakesEveryValuePositiveBeforeTheGeometricMean()
        ' Values 8, -2, 0: the range is 10, so the default shift is 2 + 10 * 0.01 = 2.1 and the
        ' shifted values 0.1, 2.1, 10.1 have the geometric mean (0.1 * 2.1 * 10.1)^(1/3).
        Dim bc As New StatisticalTypes.BoxCoxType
        bc.NumNotMissing = 3 : bc.DeltaType = 2 : bc.YMinimum = -2 : bc.YMaximum = 8
        Dim values() As Double = {0, 8, -2, 0}
        Dim geo() As Double = Nothing
        BoxCoxTransformer.ComputeGeometricMean(values, geo, bc)
        Assert.Equal(2.1, bc.Delta, 9)
        Assert.Equal(3, bc.NumNotMissing)
        Assert.Equal((0.1 * 2.1 * 10.1) ^ (1 / 3.0), bc.GeoMean, 9)
    End Sub
End Class
