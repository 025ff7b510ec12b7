Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' Clears the confidence settings of a one-sample analysis before a variable is read; the
    ''' tolerance and significance level are set again before the tests run.
    ''' </summary>
    Public Sub ResetInterval(ByRef settings As TestResultTypes.ConfidenceSettings)
        settings = New TestResultTypes.ConfidenceSettings
    End Sub

End Module
End Namespace
