Namespace Charting
    ''' <summary>
    ''' One row of a Poisson regression: the count Y, its exposure and weight, the factor values
    ''' (XValues) and levels of the categorical factors (LevelIndex), the design row built from
    ''' them, the predicted count and the raw, Pearson and deviance residuals. Missing and Dropped
    ''' (nonzero) leave the row out of the fit.
    ''' </summary>
    Public Structure ObservationRecord
        Dim Y As Double
        Dim Exposure As Double
        Dim Weight As Double
        Dim Missing As Integer
        Dim Dropped As Integer
        Dim XValues() As Double
        Dim LevelIndex() As Integer
        Dim DesignRow() As Double
        Dim Predicted As Double
        Dim RawResidual As Double
        Dim PearsonResidual As Double
        Dim DevianceResidual As Double
    End Structure
End Namespace
