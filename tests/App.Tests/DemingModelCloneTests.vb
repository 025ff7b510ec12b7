Imports Charting

Public Class DemingModelCloneTests
    <Fact>
    Public Sub CloneGivesEachGroupArraysOfItsOwn()
        Dim reg As New DemingModel.DemingRegType
        reg.NumGroupingLevels = 1
        ReDim reg.Group(1)
        reg.Group(1).SetupGroupSums(3, 1, 1)
        reg.Group(1).XData(1) = 2.5
        reg.Group(1).Beta(1) = 0.75
        Dim copy = CType(reg.Clone(), DemingModel.DemingRegType)
        copy.Group(1).XData(1) = 9
        copy.Group(1).Beta(1) = 1
        Assert.Equal(2.5, reg.Group(1).XData(1))
        Assert.Equal(0.75, reg.Group(1).Beta(1))
    End Sub
End Class
