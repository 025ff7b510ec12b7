Imports App.Layout

Public Class CatalogBuildTests
    <Fact>
    Public Sub BuildFillsTheTwentyThreeGroupsAndARebuildDoesNotDoubleTheRollUp()
        CatalogBuilder.Build()
        Dim first As String = CatalogBuilder.Catalog.Groups(1).Caption
        Assert.Equal(23, CatalogBuilder.Catalog.Capacity)
        Assert.Equal(PASS_15.Enums._OutLineTop.ClusterRandomized, CatalogBuilder.Catalog.Groups(1).Anchor)
        Assert.Equal(PASS_15.Enums._OutLineTop.Tools, CatalogBuilder.Catalog.Groups(23).Anchor)
        Assert.Contains(StringTable.Lookup(34324), first)

        CatalogBuilder.Build()
        Assert.Equal(first, CatalogBuilder.Catalog.Groups(1).Caption)
    End Sub
End Class
