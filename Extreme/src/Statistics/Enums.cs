namespace Extreme.Statistics
{
	/// <summary>
	/// Enumeration of values specifying which missing values should be ignored.
	/// </summary>
	public enum MissingValueAction
    {
		/// <summary>
		/// The default action.
		/// </summary>
		Default,
		/// <summary>
		/// Missing values will be discarded.
		/// </summary>
		Discard = Default,
		/// <summary>
		/// Missing values will be ignored.
		/// </summary>
		Ignore,
		/// <summary>
		/// Missing values will be ignored.
		/// </summary>
		Nothing = Ignore,
		/// <summary>
		/// An exception will be thrown if there are missing values.
		/// </summary>
		Fail,
		/// <summary>
		/// Missing values will be replaced with the previous element.
		/// </summary>
        ReplaceWithPrevious,
		/// <summary>
		/// Missing values will be replaced with the next element.
		/// </summary>
		ReplaceWithNext,
		/// <summary>
		/// Missing values will be replaced with a specified value.
		/// </summary>
		ReplaceWithValue
    }

	/// <summary>
	/// Enumeration of values specifying which missing values should be ignored in cases where more than one
	/// variable is under consideration.
	/// </summary>
	public enum MultipleMissingValueAction
    {
		/// <summary>
		/// The default action.
		/// </summary>
		Default,
		/// <summary>
		/// All occurrences of missing values in any variable will be discarded.
		/// </summary>
		DiscardListwise = Default,
		/// <summary>
		/// Only occurrences of missing values in single variables will be ignored, 
		/// where the rest of the variables are not missing.
		/// </summary>
		DiscardPairwise,
		/// <summary>
		/// An the smallest set of complete observations will be discarded.
		/// </summary>
		DiscardMinimal,
		/// <summary>
		/// An exception will be thrown if any variable contains missing values.
		/// </summary>
		Fail,
		/// <summary>
		/// Missing values are ignored, that is each variable is treated as if it did not contain
		/// any missing values.
		/// </summary>
		Ignore
    }

	/// <summary>
	/// Describes the types of rows of the ANOVA table.
	/// </summary>
	public enum AnovaRowType
    {
		/// <summary>
		/// The row describes the model.
		/// </summary>
		Model,
		/// <summary>
		/// The row describes the error.
		/// </summary>
		Error,
		/// <summary>
		/// The row describes the full model.
		/// </summary>
		Total
    }

	/// <summary>
	/// Specifies a unit of time.
	/// </summary>
	[System.Obsolete("Use the Extreme.Collections.DateTimeUnit type instead.")]
	public enum DateTimeUnit
	{
		/// <summary>
		/// The values do not follow size order (Hour is 1 and Second is 8), so do not compare units
		/// by their numeric value.
		/// </summary>
		None = 0,
		Second = 8,
		Minute = 9,
		Hour = 1,
		Day = 2,
		Week = 3,
		Month = 4,
		Quarter = 5,
		Semester = 7,
		Year = 6,
	}

	/// <summary>
	/// Specifies which parts of a model are serialized.
	/// </summary>
	public enum ModelSerialization
	{
		/// <summary>
		/// The values are explicit, so reordering the members does not change stored settings.
		/// </summary>
		All = 0,
		Predictive = 1,
		AllComputed = 2,
	}

	/// <summary>
	/// Specifies the algorithm used to compute the nearest correlation matrix.
	/// </summary>
	public enum NearestCorrelationMatrixAlgorithm
	{
		/// <summary>
		/// ScaledProjection has value 0, so it is what an unset field of this type holds.
		/// </summary>
		ScaledProjection = 0,
		AlternatingProjections = 1,
	}

	/// <summary>
	/// Enumeration of values used to specify ways of handling
	/// ties in scores of a ranking.
	/// </summary>
	public enum RankTiebreaker
	{
		/// <summary>
		/// In case of ties, the average rank is assigned to a tied case.
		/// </summary>
		Average = 0,
		/// <summary>
		/// In case of ties, the lowest rank is assigned to a tied case.
		/// </summary>
		Lowest = 1,
		/// <summary>
		/// In case of ties, the highest rank is assigned to a tied case.
		/// </summary>
		Highest = 2,
		/// <summary>
		/// In case of ties, a random rank is assigned to the tied case.
		/// </summary>
		Random = 3,
		/// <summary>
		/// In case of ties, the lowest rank is assigned, and the higher ranks
		/// only increase if the case's score is different. This produces 
		/// ranks that are compressed.
		/// </summary>
		Compress = 4
	}

	/// <summary>
	/// Specifies the sorting order to be applied.
	/// </summary>
	public enum SortOrder
	{
		/// <summary>
		/// The data is not sorted.
		/// </summary>
		None,
		/// <summary>
		/// The data is sorted in ascending order.
		/// </summary>
		Ascending,
		/// <summary>
		/// The data is sorted in descending order.
		/// </summary>
		Descending
	}

	/// <summary>
	/// Specifies the special data range to add to a histogram.
	/// </summary>
	/// <seealso cref="Histogram.Histogram(double[],SpecialBins)"/>
	[System.Flags]
	public enum SpecialBins
	{
		/// <summary>
		/// No special bins are added.
		/// </summary>
		None = 0,
		/// <summary>
		/// A special data bin is added for values below the minimum.
		/// </summary>
		BelowMinimum = 1,
		/// <summary>
		/// A special data bin is added for values outside the range.
		/// </summary>
		AboveMaximum = 2,
		/// <summary>
		/// A special data bin is added for values outside the range.
		/// </summary>
		OutOfRange = 4,
		/// <summary>
		/// A special data bin is added for missing values.
		/// </summary>
		Missing = 8
	}

	/// <summary>
	/// Determines how the boundary is drawn in an interval.
	/// </summary>
	/// <seealso cref="Histogram(double[],Double,Double,int,BoundaryIntervalBehavior)"/>
	public enum BoundaryIntervalBehavior
	{
		/// <summary>
		/// The boundary value is not drawn into the interval.
		/// </summary>
		Exclude,
		/// <summary>
		/// The boundary value in included into the interval.
		/// </summary>
		Include,
		/// <summary>
		/// The lower bound of the first interval and the upper bound of the last 
		/// interval are moved slightly. In effect, this means the maximum and minimum
		/// values of the data are included <b>and</b> excluded for the first and last
		/// intervals and these two correspond to two bins.
		/// </summary>
		CompleteAndInclude
	}

	/// <summary>
	/// Specifies how new variables are added to a regression model.
	/// </summary>
	public enum StepwiseRegressionMethod
	{
		/// <summary>
		/// All variables are included the model.
		/// </summary>
		AllVariables,
		/// <summary>
		/// Stepwise forward method where variables are added one by one,
		/// but also removed if more variables are added.
		/// </summary>
		ForwardStepwise,
		/// <summary>
		/// Forward selection method where the variable with the best criterion is 
		/// selected first. No variable is removed later, but the next variable is 
		/// added only if its criterion is better than that of the variables already
		/// in the model.
		/// </summary>
		ForwardSelection,
		/// <summary>
		/// Stepwise forward method where all variables are first added, and then 
		/// variables removed one by one if the criterion for such a variable is 
		/// "unacceptable", but these variables might be added again later.
		/// </summary>
		BackwardStepwise,
		/// <summary>
		/// Backwards selection method where all variables are first added, then 
		/// variables are removed one by one if the criterion for such a variable is 
		/// "unacceptable". Variables are not added once they are eliminated.
		/// </summary>
		BackwardElimination
	}

	/// <summary>
	/// Specifies the criterion to use when doing stepwise regression.
	/// </summary>
	public enum StepwiseCriterion
	{
		/// <summary>
		/// The addition of variables is based on the statistic.
		/// </summary>
		Statistic,
		/// <summary>
		/// The addition of variables is based on the p-value.
		/// </summary>
		PValue
	}

	/// <summary>
	/// Specifies the kind of logistic regression model.
	/// </summary>
	public enum LogisticRegressionMethod
	{
		/// <summary>
		/// The data is binary.
		/// </summary>
		Binary,
		/// <summary>
		/// The data is nominal.
		/// </summary>
		Nominal
	}

	/// <summary>
	/// Specifies the kind of simple regression model.
	/// </summary>
	/// <seealso cref="SimpleRegressionModel"/>
	public enum SimpleRegressionKind
	{
		/// <summary>
		/// Ordinary linear least squares.
		/// </summary>
		Linear,
		/// <summary>
		/// Logarithmic least squares.
		/// </summary>
		Logarithmic,
		/// <summary>
		/// Least squares with inverse function.
		/// </summary>
		Inverse,
		/// <summary>
		/// Least squares with exponential function.
		/// </summary>
		Exponential,
		/// <summary>
		/// Least squares with power function.
		/// </summary>
		Power
	}

	/// <summary>
	/// Specifies scaling method used in assement of generalzied linear models.
	/// </summary>
	/// <see cref="GeneralizedLinearModel"/>
	public enum ScaleFittingMethod
	{
		/// <summary>
		/// The scale factor is constant.
		/// </summary>
		Constant,

		/// <summary>
		/// The scale factor is estimated using a maximum likelihood 
		/// approach.
		/// </summary>
		MaximumLikelihood,

		/// <summary>
		/// The scale factor is estimated using the Pearson Chi-Square statistic.
		/// </summary>
		PearsonChiSquare,

		/// <summary>
		/// The scale factor is estimated using the deviance statistic.
		/// </summary>
		Deviance
	}

	/// <summary>
	/// Specifies the type of tests for homogeneity of variances.
	/// </summary>
	public enum TestOfHomogeneityOfVariances
	{
		/// <summary>
		/// A Levene's test will be applied.
		/// </summary>
		Levene,

		/// <summary>
		/// A Bartlett's test will be applied.
		/// </summary>
		Bartlett
	}

	/// <summary>
	/// Specifies the type of tests for normality of distribution.
	/// </summary>
	public enum TestOfNormality
	{
		/// <summary>
		/// The Anderson-Darling test.
		/// </summary>
		AndersonDarling,
		/// <summary>
		/// The Chi-Squared test.
		/// </summary>
		ChiSquared,
		/// <summary>
		/// The Shapiro-Wilk test.
		/// </summary>
		ShapiroWilk
	}
}
