Namespace Charting
Partial Module StatisticalRecords

	''' <summary>A test statistic and its probability.</summary>
	Public Structure RoseTest
		Public Value As Double
		Public Prob As Double
	End Structure

	''' <summary>A test statistic with its lower and upper tail probabilities.</summary>
	Public Structure RoseTwoTailTest
		Public Value As Double
		Public Prob1 As Double
		Public Prob2 As Double
	End Structure

	''' <summary>
	''' The circular statistics of one group of angles (RoseStatistics): the count, the sums and
	''' means of the sines and cosines (first and second moments, and about the reference
	''' direction: Sin0, Cos0, Rbar0), the resultant R and its mean length Rbar, the mean angle
	''' with its limits, the concentration kappa with its estimate and limits, the spread and shape
	''' measures, and the group's tests (uniformity, mean direction, concentration, goodness of
	''' fit against the von Mises distribution).
	''' </summary>
	Public Structure RoseGroup
		Public validRowsCount As Double
		Public SumSin As Double
		Public SumCos As Double
		Public Sin2 As Double
		Public Cos2 As Double
		Public Sin0 As Double
		Public Cos0 As Double
		Public SinMean As Double
		Public CosMean As Double
		Public R As Double
		Public Rbar As Double
		Public Rbar0 As Double
		Public Rbar2 As Double
		Public MeanResultant As Double
		Public MeanAngle As Double
		Public MeanAngle2 As Double
		Public MeanCI As EquivalenceTests.ConLimType
		Public MeanCI2 As EquivalenceTests.ConLimType
		Public InitialStep As Double
		Public Kappa As Double
		Public KappaHat As Double
		Public KappaCI As EquivalenceTests.ConLimType
		Public CircVariance As Double
		Public CircStdDev As Double
		Public Skewness As Double
		Public Kurtosis As Double
		Public Conc As RoseTest
		Public CHT As RoseTest
		Public QPT As RoseTest
		Public Raylt As RoseTest
		Public KappaTest As RoseTwoTailTest
		Public KuiperValue As Double
		Public KuiperProb As Double
		Public HodgesValue As Double
		Public HodgesProb As Double
		Public HodgesModValue As Double
		Public HodgesModProb As Double
		Public VMSTValue As Double
		Public VMSTProb As Double
		Public WAGValue As Double
		Public WAGProb As Double
		Public NHSTValue As Double
		Public NHSTProb As Double
	End Structure

	''' <summary>
	''' The circular correlation of two angle variables (RoseStatistics): the complete pairs, the
	''' mean sines and cosines and mean angles of both, the sums of sine products, the
	''' correlation, its test score and probability.
	''' </summary>
	Public Structure RoseCell
		Public validRowsCount As Double
		Public SinMean1 As Double
		Public SinMean2 As Double
		Public CosMean1 As Double
		Public CosMean2 As Double
		Public rad1 As Double
		Public rad2 As Double
		Public SinJSinK As Double
		Public SinJSinJ As Double
		Public SinKSinK As Double
		Public SinJSinJK2 As Double
		Public CorVal As Double
		Public TScore As Double
		Public PValue As Double
	End Structure

	''' <summary>
	''' The prediction for one row of a multiple regression (RegressionCalculations): the row's
	''' values, its actual response and the fitted value, leverage, residual and the confidence
	''' and prediction limits.
	''' </summary>
	Public Structure PredictionResult
		Public Obs As MLObsType
		Public ActualY As Double
		Public Stats As PredictionStats
	End Structure

	''' <summary>The fitted value, leverage and residual of a row with its mean (ConfLimit) and individual (PredLimit) limits.</summary>
	Public Structure PredictionStats
		Public Yhat As Double
		Public Hat As Double
		Public Residual As Double
		Public ConfLimit As EquivalenceTests.ConLimType
		Public PredLimit As EquivalenceTests.ConLimType
	End Structure

End Module
End Namespace
