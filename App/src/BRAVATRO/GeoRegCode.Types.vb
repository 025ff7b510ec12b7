Namespace BRAVATRO

Partial Public NotInheritable Class GeoRegCode

    ''' <summary>
    ''' One row of the count regression: the count D, its frequency F, the exposure T with
    ''' its log LnT (the offset of the fit), the values X, the design row JDX and the
    ''' categories CIndx, the flags of an invalid count, weight or time (YVar, FVar, TVar), and what the fit leaves: the
    ''' prediction, the raw, Pearson and deviance residuals, and the claim figures of the report.
    ''' </summary>
    Private Structure DataPoint
        Public ISeq As Integer
        Public ID As Object
        Public D As Double
        Public F As Double
        Public T As Double
        Public LnT As Double
        Public LogGamma As Double
        Public X() As Double
        Public JDX() As Double
        Public CIndx() As Integer
        Public YVar As Integer
        Public FVar As Integer
        Public TVar As Integer
        Public Predicted As Double
        Public Residual As Double
        Public PearsonResidual As Double
        Public DevianceResidual As Double
        Public EXP As Double
        Public AMT As Double
        Public CLM As Double
        Public CLM1 As Double
        Public CLM2 As Double
        Public CLM4 As Double
    End Structure

    ''' <summary>
    ''' The whole count regression: the model and its variables (Y, frequency, exposure), the row
    ''' counts and sums the null and saturated log likelihoods come from, the search settings
    ''' (iterations, dispersion, subset search), the term status, the fit statistics and the
    ''' storage of saved values.
    ''' </summary>
    Friend Structure GeoRegSumType
        Public Mdl As Charting.Statistics.MdlModelType
        Public S As Charting.StatTypes.StorageType
        Public NumRows As Charting.Network.MRNumRowsType
        Public FormError As String
        Public CcStr As String
        Public YName As String
        Public TName As String
        Public YVarNo As Integer
        Public FVarNo As Integer
        Public TVarNo As Integer
        Public YPos As Integer
        Public TPos As Integer
        Public NumVars As Integer
        Public NumNXVars As Integer
        Public NumCXVars As Integer
        Public NumTVars As Integer
        Public NumFreqs As Integer
        Public NX As Integer
        Public N As Integer
        Public Nrows As Integer
        Public Nobs As Double
        Public SumWeights As Double
        Public SumY As Double
        Public SumT As Double
        Public SumYLnT As Double
        Public SumYLnY As Double
        Public SumLogGammaY1 As Double
        Public MuBar As Double
        Public LogLike0 As Double
        Public LogLikeMax As Double
        Public LogLike As Double
        Public DevP As Double
        Public Pearson As Double
        Public R2 As Double
        Public Iterations As Integer
        Public MaxIterations As Double
        Public MinBetaChange As Double
        Public AlphaDisp As Double
        Public AlphaDispFlag As Integer
        Public ZAlpha As Double
        Public Hierarchical As Integer
        Public SSType As Integer
        Public SSMaxVars As Integer
        Public Status() As Integer
        Public SkipChars As Integer
        Public Exposure As Double
        Public NumECnts As Integer
        Public ECnt() As Double
    End Structure

    ''' <summary>
    ''' One fitted model of the search: its active X columns (IXD, NumActiveXs), the coefficients
    ''' (Beta(0) the dispersion) with the Newton step's gradient and Hessian, the log likelihoods,
    ''' deviance, pseudo R-squared and information criteria.
    ''' </summary>
    Friend Structure GeoSubModelType
        Implements ICloneable
        Public NumActiveXs As Integer
        Public IXD() As Integer
        Public Beta() As Double
        Public BetaNew() As Double
        Public Grad() As Double
        Public Hess(,) As Double
        Public HessInv(,) As Double
        Public Iterations As Integer
        Public SumLogFactorialY As Double
        Public LogLike As Double
        Public LogLikeMax As Double
        Public LLBest As Double
        Public PctDiffLL As Double
        Public Deviance As Double
        Public R2 As Double
        Public AIC1 As Double
        Public AICn As Double
        Public BIC_L As Double
        Public BIC_Q As Double
        Public BIC_R As Double

        ''' <summary>A copy with arrays of its own.</summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As GeoSubModelType = DirectCast(MemberwiseClone(), GeoSubModelType)
            If IXD IsNot Nothing Then copy.IXD = CType(IXD.Clone(), Integer())
            If Beta IsNot Nothing Then copy.Beta = CType(Beta.Clone(), Double())
            If BetaNew IsNot Nothing Then copy.BetaNew = CType(BetaNew.Clone(), Double())
            If Grad IsNot Nothing Then copy.Grad = CType(Grad.Clone(), Double())
            If Hess IsNot Nothing Then copy.Hess = CType(Hess.Clone(), Double(,))
            If HessInv IsNot Nothing Then copy.HessInv = CType(HessInv.Clone(), Double(,))
            Return copy
        End Function
    End Structure

    ''' <summary>One step of the subset search: the term entered or removed and the model it gives.</summary>
    Private Structure GeoSSDetType
        Public Action As Integer
        Public Varin As Integer
        Public VarOut As Integer
        Public MX As Integer
        Public NumTerms As Integer
        Public R2 As Double
        Public LogLike As Double
        Public Deviance As Double
        Public AIC1 As Double
        Public AICn As Double
    End Structure

    ''' <summary>The best model of the subset search with a given number of terms.</summary>
    Private Structure GeoSSSumType
        Public NumXs As Integer
        Public NumTerms As Integer
        Public R2 As Double
        Public LogLike As Double
        Public Deviance As Double
        Public AIC1 As Double
        Public AICn As Double
    End Structure

End Class
End Namespace
