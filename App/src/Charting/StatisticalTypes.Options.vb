Namespace Charting
Partial Module StatisticalTypes

    ''' <summary>
    ''' The layout of a factorial analysis: its factors, groups, subjects and terms, where the
    ''' repeated factors start, the error term, its degrees of freedom and its code string.
    ''' </summary>
    <Serializable()> _
    Public Structure Options
        Public FactorCount As Integer
        Public RepeatedFactorCount As Integer
        Public FactorOffset As Integer
        Public GroupCount As Integer
        Public SubjectCount As Integer
        Public TotalCount As Integer
        Public TermCount As Integer
        Public TermLength As Integer
        Public TermLabelMode As Integer
        Public ErrorTermIndex As Integer
        Public ErrorDF As Integer
        Public ErrorCodes As String
    End Structure

End Module
End Namespace
