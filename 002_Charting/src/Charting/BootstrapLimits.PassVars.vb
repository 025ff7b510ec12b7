Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' Starts a variance-test record as "not run": Faccept 1 and the ratio and probability at the
    ''' missing marker -1.7E+308, which is what an early exit of the test leaves.
    ''' </summary>
    Public Sub PassVars(ByRef result As TestResultTypes.EqualVarianceType)
        result.Faccept = 1
        result.FRatio = -1.7E+308
        result.FProb = -1.7E+308
    End Sub

End Module
End Namespace
