namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Defines pairing of samples (for samples of equal length).
    /// </summary>
    public enum SamplePairing
    {
        /// <summary>
        /// The data points in the different samples are not paired.
        /// </summary>
        Unpaired,
        /// <summary>
        /// The data points in the different samples are paired.
        /// </summary>
        Paired
    }

    /// <summary>
    /// Specifies whether the assumption of equal variances is used in a statistical test.
    /// </summary>
    public enum VarianceAssumption
    {
        /// <summary>
        /// No variance pooling is used (use for samples of unequal size).
        /// </summary>
        None,

        /// <summary>
        /// Assume equal variances.
        /// </summary>
        AssumeEqual
    }

    /// <summary>
    /// Indicates the type of hypothesis being tested.
    /// </summary>
	public enum HypothesisType
    {
		/// <summary>
		/// A two-tailed hypothesis is tested.
		/// </summary>
        TwoTailed,
		/// <summary>
		/// A one-tailed hypothesis is tested in which the tail
		/// is less than the value.
		/// </summary>
        OneTailedLower,
		/// <summary>
		/// A one-tailed hypothesis is tested in which the tail
		/// is greater than the value.
		/// </summary>
        OneTailedUpper
    }

    /// <summary>
    /// Default has value 0, so an unset field of this type means Default rather than Exact.
    /// </summary>
    public enum Exactness
    {
        Default,
        Exact,
        Approximate
    }

    /// <summary>
    /// Specifies measure of location used in Levene's test.
    /// </summary>
    public enum LeveneTestLocationMeasure
    {
        /// <summary>
        /// Create a Levene's test using the mean (this is the original test proposed by Levene).
        /// </summary>
        Mean = -1,
        /// <summary>
        /// Create a Levene's test using the median (recommended by Levene).
        /// </summary>
        Median = 0,
        /// <summary>
        /// Create a Levene's test using the trimmed mean.
        /// </summary>
        TrimmedMean = 1
    }
}
