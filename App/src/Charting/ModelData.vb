Namespace Charting
    ''' <summary>
    ''' A Poisson (log-linear) regression fitted by iteratively reweighted least squares: the model
    ''' terms, the row counts, the iteration limits and the fit statistics (deviance, Pearson
    ''' chi-square, dispersion and the scale factor taken from it when ScaleOption is 1).
    ''' CategoricalOffset is the position of the first categorical factor among the factors.
    ''' </summary>
    Friend Structure ModelData
        Dim ModelSpec As Statistics.MdlModelType
        Dim RowCounts As Network.MRNumRowsType
        Dim RowsUsed As Integer
        Dim SumWeights As Double
        Dim CategoricalOffset As Integer
        Dim MaxIterations As Double
        Dim ConvergenceCriterion As Double
        Dim MaxGradient As Double
        Dim LogLikeConstant As Double
        Dim Deviance As Double
        Dim PearsonChiSquare As Double
        Dim Dispersion As Double
        Dim ScaleOption As Integer
        Dim ScaleFactor As Double
    End Structure
End Namespace
