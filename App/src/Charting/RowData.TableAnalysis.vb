Namespace Charting
    Partial Module RowData
        ''' <summary>
        ''' A 2 x 2 table (Cell11..Cell22, row then column) with its continuity-corrected chi-square,
        ''' phi, the proportions of the rows and the exact (Fisher) tail probabilities.
        ''' ErrorCode 1 marks an empty margin.
        ''' </summary>
        Partial Public Structure TableAnalysis
            Dim Cell11 As Double
            Dim Cell12 As Double
            Dim Cell21 As Double
            Dim Cell22 As Double
            Dim ChiSquare As Double
            Dim ChiSquareProbability As Double
            Dim Phi As Double
            Dim Proportion1 As Double
            Dim Proportion2 As Double
            Dim ProportionDifference As Double
            Dim LowerTailProbability As Double
            Dim UpperTailProbability As Double
            Dim TwoTailProbability As Double
            Dim ErrorCode As Integer
        End Structure
    End Module
End Namespace
