Namespace Charting
    ''' <summary>
    ''' A chi-square test between life-data groups: the statistic (Chi), its degrees of freedom
    ''' (Cabs) and upper-tail probability; -1.7E+308 marks a value not computed, and ErrorState
    ''' is set when the test could not be formed.
    ''' </summary>
    Public Structure EstimateResult
        Dim Chi As Double
        Dim Cabs As Double
        Dim PValue As Double
        Dim ErrorState As Boolean
    End Structure
End Namespace
