Namespace Charting
Partial Module RegressionEngine
    ''' <summary>
    ''' Stores one step, growing the array by 50 when stepIndex passes maxSteps. maxSteps is updated
    ''' for the caller, and it grows only once per call.
    ''' </summary>
    Public Sub RecordPoissonStep(ByRef maxSteps As Integer, ByRef stepIndex As Integer, ByRef action As Integer, ByRef varIn As Integer, ByRef varOut As Integer, ByRef r2 As Double, ByRef mx As Integer, ByRef termCount As Integer, ByRef steps() As StatisticalRecords.PoisSSDetType)
        'Check to see if the array is large enough. If not, increase its size
        If stepIndex > maxSteps Then
            maxSteps = maxSteps + 50
            ReDim Preserve steps(maxSteps)
        End If
        'Now store the results in the array
        steps(stepIndex).Action = action
        steps(stepIndex).Varin = varIn
        steps(stepIndex).VarOut = varOut
        steps(stepIndex).R2 = r2
        steps(stepIndex).MX = mx
        steps(stepIndex).NumTerms = termCount
    End Sub

End Module
End Namespace
