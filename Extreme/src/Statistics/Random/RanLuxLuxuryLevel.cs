namespace Extreme.Statistics.Random
{
    /// <summary>
    /// Specifies the luxury level of the RANLUX algorithm.
    /// </summary>
    public enum RanLuxLuxuryLevel
    {
        /// <summary>
        /// The default luxury level.
        /// </summary>
        Default = 0,
        /// <summary>
        /// A luxury level of 202.
        /// </summary>
        Better = 202,
        /// <summary>
        /// A luxury level of 397.
        /// </summary>
        Best = 397
    }
}
