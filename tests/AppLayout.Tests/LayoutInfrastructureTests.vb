Imports App.Layout

Public Class LayoutInfrastructureTests
    <Fact>
    Public Sub LookupGivesOneTokenPerNumber()
        Assert.Equal(StringTable.Lookup(596287), StringTable.Lookup(596287))
        Assert.Equal(StringTable.Lookup(33410), ResourceStrings.Lookup(33410))
        Assert.Equal(ResourceStrings.Lookup(2041), ResourceStrings.GetString(2041))
        Assert.NotEqual(StringTable.Lookup(3341), StringTable.Lookup(33410))
        Assert.False(StringTable.Lookup(33410).Contains(StringTable.Lookup(3341)))
    End Sub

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

    <Fact>
    Public Sub NormalizeSelectionRewritesNumbersAndKeepsOtherValues()
        ' NormalizeSelection calls the string function Left, not the panel's Left position.
        Dim panel As LabelLayout.PanelState
        Assert.Equal(StringTable.Lookup(220665) & "2", panel.NormalizeSelection("-2.5"))
        Assert.Equal("abc", panel.NormalizeSelection("abc"))
        Assert.Equal("7", panel.NormalizeSelection("7", "7"))
    End Sub

    <Fact>
    Public Sub ExactPowerOfTheUpperOneSidedBinomialTest()
        Dim run As PassTypes.PASSProp1aType
        Dim settings As PassTypes.PassProp1Type
        settings.AltHypo = BRAVATRO.Enums._AltHypo.OneSidedRight
        run.P0 = 0.5 : run.P1 = 0.7 : run.N = 20 : run.Alpha = 0.05
        ReDim run.T(0)
        PowerCalculator2.ComputeCriticalValues(run, settings)
        PowerCalculator2.ComputeTrialPower(run, settings)
        ' Reject above 14 successes: P(X > 14 | 0.5) = 0.0207, P(X > 14 | 0.7) = 0.4164.
        Assert.Equal(14.0, run.R0)
        Assert.Equal(0.0207, run.ActAlpha, 4)
        Assert.Equal(0.4164, run.PowerTrial, 4)
    End Sub
End Class
