Namespace Charting
    Partial Module MultivariateRoutines

        ''' <summary>
        ''' The score of one row on factor col: the sum over the variables of scoreCoefs(k, col)
        ''' times the row's value centred on its mean. The coefficients work on standardized values
        ''' (divided by the standard deviation) when the factors come from correlations or were
        ''' rotated, since both use loadings on the correlation scale; unrotated factors of a
        ''' covariance matrix use the centred values as they are.
        ''' </summary>
        Public Function ComputeComponentScore(ByRef CA As TestResultTypes.AnalysisState, ByVal col As Integer, ByRef xrow() As Double, ByRef means() As Double, ByRef stddevs() As Double, ByRef scoreCoefs(,) As Double) As Double
            Dim k As Integer
            Dim value As Double
            Dim score As Double = 0.0#
            Dim standardize As Boolean = (CA.use_correlation = 1 Or CA.rotation_method <> 0)
            For k = 1 To CA.icol_var
                value = xrow(k) - means(k)
                If standardize Then
                    If stddevs(k) > 0.0# Then value = value / stddevs(k) Else value = 0.0#
                End If
                score += scoreCoefs(k, col) * value
            Next k
            Return score
        End Function

    End Module
End Namespace
