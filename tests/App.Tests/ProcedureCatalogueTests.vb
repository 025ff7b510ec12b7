Public Class ProcedureCatalogueTests
    <Fact>
    Public Sub AProcedureOpenedFromTheMenuIsListedAmongTheOpenOnes()
        ' Procedure 72 opens its own window; ShowProcedure marks it opened (Status), the open list reads State.
        Assert.True(Charting.FrameNavigator.ShowProcedure(72))
        Charting.FavoritesModule.ResetPanelState()
        Dim open = Charting.ReportSettings.ActiveEntries
        Assert.Contains("72", open.Skip(1).Take(CInt(open(0))))
        Charting.AppContext.ChartFormFactory.ProbCalcFrm.Close()
    End Sub
End Class
