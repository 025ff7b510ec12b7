Namespace Charting
Partial Module StatisticalTypes

    ''' <summary>
    ''' The test of one term of a repeated-measures analysis: its F and chi-square tests, their
    ''' degrees of freedom, Mauchly's sphericity test and the three epsilon corrections.
    ''' </summary>
    <Serializable()> _
    Public Structure SampleStats
        Public TermName As String
        Public IsRepeated As Integer
        Public TestValue As Double
        Public NumeratorDF As Double
        Public DenominatorDF As Double
        Public ReportedDF As Double
        Public FRatio As Double
        Public FProb As Double
        Public ChiSquare As Double
        Public ChiSquareProb As Double
        Public MauchlyW As Double
        Public MauchlyChiSquare As Double
        Public MauchlyDF As Double
        Public MauchlyProb As Double
        Public GeisserGreenhouseEpsilon As Double
        Public HuynhFeldtEpsilon As Double
        Public LowerBoundEpsilon As Double
    End Structure

    ''' <summary>
    ''' The report settings of a repeated-measures run: the test levels, the number format, the
    ''' label mode, the section number and the error and total sums of squares.
    ''' </summary>
    <Serializable()> _
    Public Structure RunOptions
        Public Alpha As Double
        Public TestAlpha As Double
        Public DecimalFormat As Integer
        Public LabelMode As Integer
        Public SectionNumber As Integer
        Public SubjectCountText As String
        Public ErrorMeanSquare As Double
        Public ErrorSumSquares As Double
        Public TotalSumSquares As Double
    End Structure

End Module
End Namespace
