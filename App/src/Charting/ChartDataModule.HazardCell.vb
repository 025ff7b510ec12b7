Namespace Charting
Partial Module ChartDataModule

    ''' <summary>
    ''' One cell of a life table (group, time interval): the counts at risk, failed and censored,
    ''' the interval bounds, width and centre, the effective number at risk (Power), the
    ''' conditional hazard and survival, and the estimates with standard errors and limits of the
    ''' cumulative survival, cumulative hazard, density (MedianSS), hazard at the midpoint and the
    ''' median residual lifetime.
    ''' </summary>
    Public Structure HazardCell
        Dim NAtRisk As Double
        Dim NWentDead As Double
        Dim NCensored As Double
        Dim TMin As Double
        Dim TMax As Double
        Dim Width As Double
        Dim Center As Double
        Dim Power As Double
        Dim HazardRate As Double
        Dim SurvivalProb As Double
        Dim Survival As EquivalenceTests.ConLimType
        Dim CumHazard As EquivalenceTests.ConLimType
        Dim MedianSS As EquivalenceTests.ConLimType
        Dim MedianHazard As EquivalenceTests.ConLimType
        Dim TimeHalfSurvival As EquivalenceTests.ConLimType
    End Structure

End Module
End Namespace
