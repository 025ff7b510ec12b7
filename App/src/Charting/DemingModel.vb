Namespace Charting
Partial Module DemingModel

    ''' <summary>
    ''' How the Y or X values of a Deming regression are given. The report code names two kinds
    ''' twice: MultVariables (first variable read) is SingleVariable, and OneVariable (the listed
    ''' variables averaged per row) is MultipleVariables.
    ''' </summary>
    Public Enum InputKind
        SingleVariable = 0
        MultipleVariables = 1
        Median = 2
        Replicate = 3
        MultVariables = SingleVariable
        OneVariable = MultipleVariables
    End Enum

    ''' <summary>The kind of Deming regression.</summary>
    Public Enum RegressionKind
        Linear = 0
        Weighted = 1
        Power = 2
        Nonlinear = 3
        Generalized = 4
    End Enum

    ''' <summary>How the standard errors are found.</summary>
    Public Enum ErrorKind
        ModelBased = 0
        Unbiased = 1
        JackKnife = 2
    End Enum

    ''' <summary>The degrees of freedom used with the Deming statistics.</summary>
    Public Enum DfKind
        Standard = 0
        SampleSize = 1
        Weighted = 2
    End Enum

    ''' <summary>
    ''' The data and results of one group of a Deming regression. Arrays over the group's rows
    ''' are used from index 1; Beta and its statistics hold the intercept (0) and slope (1).
    ''' </summary>
    <Serializable()> _
    Public Structure DemingRegGroupType
        Implements ICloneable
        Public N As Integer
        Public Row() As Integer
        Public Weights() As Double
        Public XData() As Double
        Public YData() As Double
        Public X(,) As Double
        Public Y(,) As Double
        Public SumWeights As Double
        Public SumX As Double
        Public SumXX As Double
        Public SumY As Double
        Public XMean As Double
        Public YMean As Double
        Public Corr As Double
        Public DF As Double
        Public Lambda As Double
        Public S2ex As Double
        Public S2ey As Double
        Public Iters As Integer
        Public BetaError As Boolean
        Public Beta() As Double
        Public BetaSE() As Double
        Public BetaLCL() As Double
        Public BetaUCL() As Double
        Public TStat() As Double
        Public PValue() As Double
        Public TValue_CI As Double
        Public Xhat() As Double
        Public Yhat() As Double
        Public XResid() As Double
        Public YResid() As Double
        Public RawYResid() As Double
        Public WeightedResid() As Double
        Public YPred_Data() As Double
        Public YPredSE_Data() As Double
        Public YPredLCL_Data() As Double
        Public YPredUCL_Data() As Double
        Public YPred_X() As Double
        Public YPredSE_X() As Double
        Public YPredLCL_X() As Double
        Public YPredUCL_X() As Double

        ''' <summary>
        ''' Sizes the arrays for up to maxRows rows of numY Y and numX X variables and clears the
        ''' counts and sums.
        ''' </summary>
        Public Sub SetupGroupSums(ByVal maxRows As Integer, ByVal numY As Integer, ByVal numX As Integer)
            N = 0
            SumWeights = 0 : SumX = 0 : SumXX = 0 : SumY = 0
            XMean = 0 : YMean = 0
            BetaError = False
            ReDim Row(maxRows), Weights(maxRows), XData(maxRows), YData(maxRows)
            ReDim X(numX, maxRows), Y(numY, maxRows)
            ReDim Xhat(maxRows), Yhat(maxRows), XResid(maxRows), YResid(maxRows)
            ReDim RawYResid(maxRows), WeightedResid(maxRows)
            ReDim YPred_Data(maxRows), YPredSE_Data(maxRows), YPredLCL_Data(maxRows), YPredUCL_Data(maxRows)
            ReDim Beta(1), BetaSE(1), BetaLCL(1), BetaUCL(1), TStat(1), PValue(1)
        End Sub

        ''' <summary>
        ''' Finishes the sums gathered row by row: the means of X and Y over the N rows.
        ''' </summary>
        Public Sub ComputeSums(ByVal numY As Integer, ByVal numX As Integer)
            If N > 0 Then
                XMean = SumX / N
                YMean = SumY / N
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As DemingRegGroupType = DirectCast(MemberwiseClone(), DemingRegGroupType)
            If Row IsNot Nothing Then Copy.Row = DirectCast(Row.Clone(), Integer())
            If Weights IsNot Nothing Then Copy.Weights = DirectCast(Weights.Clone(), Double())
            If XData IsNot Nothing Then Copy.XData = DirectCast(XData.Clone(), Double())
            If YData IsNot Nothing Then Copy.YData = DirectCast(YData.Clone(), Double())
            If X IsNot Nothing Then Copy.X = DirectCast(X.Clone(), Double(,))
            If Y IsNot Nothing Then Copy.Y = DirectCast(Y.Clone(), Double(,))
            If Beta IsNot Nothing Then Copy.Beta = DirectCast(Beta.Clone(), Double())
            If BetaSE IsNot Nothing Then Copy.BetaSE = DirectCast(BetaSE.Clone(), Double())
            If BetaLCL IsNot Nothing Then Copy.BetaLCL = DirectCast(BetaLCL.Clone(), Double())
            If BetaUCL IsNot Nothing Then Copy.BetaUCL = DirectCast(BetaUCL.Clone(), Double())
            If TStat IsNot Nothing Then Copy.TStat = DirectCast(TStat.Clone(), Double())
            If PValue IsNot Nothing Then Copy.PValue = DirectCast(PValue.Clone(), Double())
            If Xhat IsNot Nothing Then Copy.Xhat = DirectCast(Xhat.Clone(), Double())
            If Yhat IsNot Nothing Then Copy.Yhat = DirectCast(Yhat.Clone(), Double())
            If XResid IsNot Nothing Then Copy.XResid = DirectCast(XResid.Clone(), Double())
            If YResid IsNot Nothing Then Copy.YResid = DirectCast(YResid.Clone(), Double())
            If RawYResid IsNot Nothing Then Copy.RawYResid = DirectCast(RawYResid.Clone(), Double())
            If WeightedResid IsNot Nothing Then Copy.WeightedResid = DirectCast(WeightedResid.Clone(), Double())
            If YPred_Data IsNot Nothing Then Copy.YPred_Data = DirectCast(YPred_Data.Clone(), Double())
            If YPredSE_Data IsNot Nothing Then Copy.YPredSE_Data = DirectCast(YPredSE_Data.Clone(), Double())
            If YPredLCL_Data IsNot Nothing Then Copy.YPredLCL_Data = DirectCast(YPredLCL_Data.Clone(), Double())
            If YPredUCL_Data IsNot Nothing Then Copy.YPredUCL_Data = DirectCast(YPredUCL_Data.Clone(), Double())
            If YPred_X IsNot Nothing Then Copy.YPred_X = DirectCast(YPred_X.Clone(), Double())
            If YPredSE_X IsNot Nothing Then Copy.YPredSE_X = DirectCast(YPredSE_X.Clone(), Double())
            If YPredLCL_X IsNot Nothing Then Copy.YPredLCL_X = DirectCast(YPredLCL_X.Clone(), Double())
            If YPredUCL_X IsNot Nothing Then Copy.YPredUCL_X = DirectCast(YPredUCL_X.Clone(), Double())
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' A Deming regression: its variables and input kinds, the kind of fit and of standard
    ''' errors, the levels of the grouping variable and one DemingRegGroupType per level (from 1).
    ''' </summary>
    <Serializable()> _
    Public Structure DemingRegType
        Implements ICloneable
        Public Y_InputType As InputKind
        Public X_InputType As InputKind
        Public Reg_Type As RegressionKind
        Public SE_Type As ErrorKind
        Public Deming_DF_Type As DfKind
        Public Alpha_CI As Double
        Public Alpha_Test As Double
        Public MaxIters As Integer
        Public NumYVars As Integer
        Public NumXVars As Integer
        Public NumGroupingVars As Integer
        Public YVars() As StatisticalTypes.FactorType
        Public XVars() As StatisticalTypes.FactorType
        Public GroupingVars() As StatisticalTypes.FactorType
        Public NumGroupingLevels As Integer
        Public GroupingLevels() As String
        Public GroupingLabels() As String
        Public Group() As DemingRegGroupType
        Public NumRowsProcessed As Integer
        Public MissingCount As Integer
        Public NumXPredVals As Integer
        Public XPredVals() As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As DemingRegType = DirectCast(MemberwiseClone(), DemingRegType)
            If YVars IsNot Nothing Then Copy.YVars = Array.ConvertAll(YVars, Function(F) DirectCast(F.Clone(), StatisticalTypes.FactorType))
            If XVars IsNot Nothing Then Copy.XVars = Array.ConvertAll(XVars, Function(F) DirectCast(F.Clone(), StatisticalTypes.FactorType))
            If GroupingVars IsNot Nothing Then Copy.GroupingVars = Array.ConvertAll(GroupingVars, Function(F) DirectCast(F.Clone(), StatisticalTypes.FactorType))
            If GroupingLevels IsNot Nothing Then Copy.GroupingLevels = DirectCast(GroupingLevels.Clone(), String())
            If GroupingLabels IsNot Nothing Then Copy.GroupingLabels = DirectCast(GroupingLabels.Clone(), String())
            If XPredVals IsNot Nothing Then Copy.XPredVals = DirectCast(XPredVals.Clone(), Double())
            If Group IsNot Nothing Then
                ReDim Copy.Group(Group.GetUpperBound(0))
                For I As Integer = 0 To Group.GetUpperBound(0)
                    Copy.Group(I) = DirectCast(Group(I).Clone(), DemingRegGroupType)
                Next
            End If
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' Interval of a prediction: its limits and standard error.
    ''' </summary>
    Public Structure IntervalType
        Public Lower As Double
        Public Upper As Double
        Public StdError As Double
    End Structure

    ''' <summary>
    ''' A simple linear regression of Y on X (and X on Y): counts, sums of squares, the
    ''' coefficients (0 intercept, 1 slope) with their tests and limits, the pure-error and
    ''' lack-of-fit tests, the bootstrap (BT) and randomization results, the report formats and
    ''' the storage layout S.
    ''' </summary>
    Partial Public Structure LinRegType
        Public N As Integer
        Public WP As Integer
        Public NoInt As Integer
        Public NP As Integer
        Public NP1 As Integer
        Public P As Integer
        Public PureErrorNG As Integer
        Public Xp As Integer
        Public Yp As Integer
        Public FP As Integer
        Public ResidFlag As Integer
        Public HMinMax As Integer
        Public NRandTest As Integer
        Public Alpha As Double
        Public TCrit As Double
        Public Fcrit As Double
        Public df As Double
        Public DFT As Double
        Public DFLOF As Double
        Public Det As Double
        Public MSE As Double
        Public SSE As Double
        Public SSM As Double
        Public SST As Double
        Public SSR As Double
        Public MSEtotal As Double
        Public R2 As Double
        Public Corr As Double
        Public RootMSE As Double
        Public CV As Double
        Public RBar As Double
        Public SDY As Double
        Public SDX As Double
        Public FRatio As Double
        Public FProb As Double
        Public PureErrorSS As Double
        Public PureErrorDF As Double
        Public PureErrorMS As Double
        Public PureErrorF As Double
        Public PureErrorPr As Double
        Public LOFSS As Double
        Public LOFMS As Double
        Public SXX As Double
        Public SXY As Double
        Public SYY As Double
        Public DetXY As Double
        Public t2 As Double
        Public MaxHat As Statistics.MinMaxType
        Public MaxResid As Statistics.MinMaxType
        Public MaxStdResid As Statistics.MinMaxType
        Public MaxRstudent As Statistics.MinMaxType
        Public MaxDffits As Statistics.MinMaxType
        Public MaxCooksD As Statistics.MinMaxType
        Public MaxDFBeta As Statistics.MinMaxType
        Public ProbRand As Double
        Public ProbRandN As Double
        Public NXVals As Double
        Public Beta() As Double
        Public SeBeta() As Double
        Public StdBeta() As Double
        Public BetaLCL() As Double
        Public BetaUCL() As Double
        Public TValue() As Double
        Public TProb() As Double
        Public Power() As Double
        Public BXY() As Double
        Public BYX() As Double
        Public AX() As Double
        Public Axx() As Double
        Public Mean() As Double
        Public Min() As Double
        Public Max() As Double
        Public XVals() As Double
        Public XX(,) As Double
        Public XXI(,) As Double
        Public Vc(,) As Double
        Public Decision() As String
        Public Collab() As String
        Public FormError As String
        Public FmtB As String
        Public FmtR2 As String
        Public FmtT As String
        Public FmtPr As String
        Public AlphaCL As String
        Public S As StatTypes.StorageType
    End Structure

    ''' <summary>
    ''' Results at one point X0 (or predicted from Y0): predictions, residual diagnostics and
    ''' their intervals. EllipseBounds of the chart helper uses Result, X and YRange.
    ''' </summary>
    Public Structure EllipseBounds
        Public X0 As Double
        Public Y0 As Double
        Public X As Double
        Public PredX As Double
        Public PredY As Double
        Public PredBXY As Double
        Public PredBYX As Double
        Public BYXY0 As Double
        Public WMult As Double
        Public Resid As Double
        Public PMSE As Double
        Public PRESID As Double
        Public STDresid As Double
        Public RStudent As Double
        Public CooksD As Double
        Public DFFITS As Double
        Public stRR As Double
        Public Result As Double
        Public DFBETAS() As Double
        Public CLIND As IntervalType
        Public CLIP As IntervalType
        Public INDINT As IntervalType
        Public INDPRD As IntervalType
        Public BAND As IntervalType
        Public DW_Y As IntervalType
        Public YRange As IntervalType
    End Structure
End Module
End Namespace
