Imports Charting

Public Class MixedModelPoolCloneTests
    <Fact>
    Public Sub ClonedPoolSharesNoArrayWithTheSource()
        Dim pool As New MixedModelTypes.MxM_PoolType
        ReDim pool.GR(1)
        ReDim pool.GR(1).Grp(1)
        ReDim pool.GR(1).Grp(1).ParmG(1)
        ReDim pool.Hy.Pmat(1, 1)
        ReDim pool.Hy.Pmat(1, 1).S(1, 1)
        pool.GR(1).Grp(1).ParmG(1) = 2.0
        pool.Hy.Pmat(1, 1).S(1, 1) = 3.0

        Dim copy As MixedModelTypes.MxM_PoolType = CType(pool.Clone(), MixedModelTypes.MxM_PoolType)
        pool.GR(1).Grp(1).ParmG(1) = -1.0
        pool.Hy.Pmat(1, 1).S(1, 1) = -1.0

        Assert.Equal(2.0, copy.GR(1).Grp(1).ParmG(1))
        Assert.Equal(3.0, copy.Hy.Pmat(1, 1).S(1, 1))
    End Sub
End Class
