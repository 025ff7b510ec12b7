Imports Charting

Public Class CurveFitCloneTests
    <Fact>
    Public Sub ClonedFitSharesNoArrayWithTheOriginal()
        Dim fit As CurveFit.CFitType
        ReDim fit.XRaw(2)
        ReDim fit.FPT.Beta(2)
        ReDim fit.Iter(1)
        ReDim fit.Iter(1).Beta(2)
        fit.XRaw(1) = 1.0 : fit.FPT.Beta(1) = 2.0 : fit.Iter(1).Beta(1) = 3.0

        Dim copy As CurveFit.CFitType = CType(fit.Clone, CurveFit.CFitType)
        copy.XRaw(1) = 10.0 : copy.FPT.Beta(1) = 20.0 : copy.Iter(1).Beta(1) = 30.0

        Assert.Equal(1.0, fit.XRaw(1))
        Assert.Equal(2.0, fit.FPT.Beta(1))
        Assert.Equal(3.0, fit.Iter(1).Beta(1))
    End Sub
End Class
