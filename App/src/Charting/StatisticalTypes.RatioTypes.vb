Namespace Charting
Partial Module StatisticalTypes

    ''' <summary>
    ''' The ratio limits of a ratio study (ExportHelpers.CalculateRatios): a limit is checked when
    ''' its flag is 1.
    ''' </summary>
    Structure RatioBoundaryType
        Public MinRatioFlag As Integer
        Public MinRatio As Double
        Public MaxRatioFlag As Integer
        Public MaxRatio As Double
    End Structure

    ''' <summary>
    ''' A record removed from a ratio study: its ratio, group, row and the reasons (Reason1 for the
    ''' ratio limits, Reason2 for the $/sqft levels).
    ''' </summary>
    Structure RemovedValueType
        Public RatioValue As Double
        Public Group As Object
        Public Reason1 As String
        Public Reason2 As String
        Public Row As Integer
    End Structure

    ''' <summary>
    ''' The appraisal and sale variables whose values are summed into a ratio, 1-based.
    ''' </summary>
    Structure RatioVariableSet
        Public AppraisalCount As Integer
        Public AppraisalVars() As FactorType
        Public SaleCount As Integer
        Public SaleVars() As FactorType
    End Structure

End Module
End Namespace
