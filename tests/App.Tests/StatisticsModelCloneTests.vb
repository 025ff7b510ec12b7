Imports Charting

Public Class StatisticsModelCloneTests
    <Fact>
    Public Sub CloneOfASubModelSharesNoArraysWithTheOriginal()
        ' The subset search changes its clone of a candidate; the candidate it came from must not change.
        Dim original As Statistics.MRSubMDLType
        ReDim original.i(2)
        ReDim original.Mdl.Terms(1)
        ReDim original.Mdl.df(1)
        ReDim original.Mdl.df(1).LSMean(0)
        ReDim original.Mdl.df(1).LSMean(0).L.X(1, 1)
        original.i(1) = 5
        original.Mdl.Terms(1).Name = "A"
        original.Mdl.df(1).LSMean(0).L.X(1, 1) = 2.0

        Dim copy As Statistics.MRSubMDLType = CType(original.Clone(), Statistics.MRSubMDLType)
        copy.i(1) = 7
        copy.Mdl.Terms(1).Name = "B"
        copy.Mdl.df(1).LSMean(0).L.X(1, 1) = 3.0

        Assert.Equal(5, original.i(1))
        Assert.Equal("A", original.Mdl.Terms(1).Name)
        Assert.Equal(2.0, original.Mdl.df(1).LSMean(0).L.X(1, 1))
    End Sub
End Class
