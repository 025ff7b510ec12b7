namespace Extreme.Statistics.TimeSeriesAnalysis
{
    /// <summary>
    /// Specifies the method to use when performing exponential smoothing.
    /// </summary>
    public enum ExponentialSmoothingMethod
    {
        /// <summary>
        /// First-order exponential smoothing, also called single exponential smoothing.
        /// </summary>
        Single,

        /// <summary>
        /// Second-order exponential smoothing.
        /// </summary>
        Double
    }

    /// <summary>
    /// Specifies the initial trend estimator.
    /// </summary>
    public enum ExponentialSmoothingTrendEstimator
    {
        /// <summary>
        /// Average of first three consecutive second differences.
        /// </summary>
        Initial,

        /// <summary>
        /// Estimate based on difference of averages of first and second data halves.
        /// </summary>
        Initial2,

        /// <summary>
        /// Estimate based on difference of regression constants for segregated and 
        /// combined values.
        /// </summary>
        Initial3,

        /// <summary>
        /// Estimate based on all values.
        /// </summary>
        Complete
    }

    /// <summary>
    /// Describes the innovation distribution types.
    /// </summary>
    public enum GarchInnovationDistribution
    {
        /// <summary>
        /// Normal distribution.
        /// </summary>
        Normal,
        /// <summary>
        /// Student's t distribution.
        /// </summary>
        StudentT,
        /// <summary>
        /// Student's t distribution with a specified number of degrees-of-freedom.
        /// </summary>
        StudentTWithFixedDegreesOfFreedom
    }
}
