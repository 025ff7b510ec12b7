Namespace Charting
Partial Module CoxRegression

    ''' <summary>
    ''' The run of a multinomial logistic regression: the model, the observations and categories
    ''' (NumCats, the reference category, CatOffset of the categorical factors), the counts,
    ''' weights and log weights per category (index 0 the totals), the prior probabilities, the
    ''' iteration settings, the null log likelihood, the fitted equations, the classification and
    ''' validation tables with the percent correct per category, the ranges of the residuals and
    ''' influence statistics, and the grid of predicted probabilities of the goodness-of-fit table.
    ''' </summary>
    Public Structure ModelContext
        Public Model As Statistics.MdlModelType
        Public NumObs As Integer
        Public NumCats As Integer
        Public NumNonRefCats As Integer
        Public RefCategory As Integer
        Public CatOffset As Integer
        Public CatCounts() As Double
        Public CatWeights() As Double
        Public LogCatWeights() As Double
        Public PriorProbs() As Double
        Public MaxIterations As Integer
        Public ConvergenceTolerance As Double
        Public HessianDim As Integer
        Public LogLikeNull As Double
        Public Precision As Integer
        Public SuppressNotes As Integer
        Public FinalClassify As Integer
        Public ComputeDFBeta As Integer
        Public ZValue As Double
        Public ErrorMessage As String
        Public Equations() As String
        Public ClassTable(,) As Double
        Public ValidationTable(,) As Double
        Public PredCorr() As Double
        Public ResidRange As Statistics.MinMaxType
        Public ResidPRange As Statistics.MinMaxType
        Public ResidDRange As Statistics.MinMaxType
        Public HatRange As Statistics.MinMaxType
        Public DFCRange As Statistics.MinMaxType
        Public DFCBarRange As Statistics.MinMaxType
        Public DFDevRange As Statistics.MinMaxType
        Public DFChi2Range As Statistics.MinMaxType
        Public DFBetaRange() As Statistics.MinMaxType
        Public NumSplits As Integer
        Public GridProbs() As Double
        Public CountGrid(,,) As Double
    End Structure

End Module
End Namespace
