Namespace Charting
Partial Module StatTypes

    ''' <summary>
    ''' The summary of one estimated beta over the search replications: VarLevel values in
    ''' Data(1..VarLevel), their extremes, hinges and median, mean, variance, standard deviation,
    ''' mean absolute deviation from the median and the two coefficients of variation (percent).
    ''' </summary>
    Public Structure BetaItem
        Dim VarLevel As Integer
        Dim Data() As Double
        Dim LowerQuartile As Double
        Dim UpperQuartile As Double
        Dim LowerHingeOfVar As Double
        Dim MedianOfVar As Double
        Dim UpperHingeOfVar As Double
        Dim RangeHinge As Double
        Dim RangeVar As Double
        Dim MeanOfVar As Double
        Dim VarVar As Double
        Dim StdDev As Double
        Dim MeanDevVar As Double
        Dim CVMedian As Double
        Dim CVVar As Double
    End Structure

End Module
End Namespace
