namespace Extreme.Statistics.Distributions
{
	/// <summary>
	/// Specifies the method to use when estimating parameters for a probability distribution.
	/// </summary>
	public enum EstimationMethod
	{
		/// <summary>
		/// The estimation method depends on the particular distribution and may vary between
		/// versions of the software.
		/// </summary>
		Default,
		/// <summary>
		/// The estimated parameters are calculated using a matching moment approach.
		/// </summary>
		MatchingMoments,
		/// <summary>
		/// The estimated parameters are calculated using a maximum-likelihood approach.
		/// </summary>
		MaximumLikelihood,
	}

	/// <summary>
	/// Specifies the variant of the Pareto distribution.
	/// </summary>
	public enum ParetoDistributionVariant
	{
		/// <summary>
		/// The one-parameter variant.
		/// </summary>
		OneParameter,
		/// <summary>
		/// The two-parameter variant.
		/// </summary>
		TwoParameter,
	}
}
