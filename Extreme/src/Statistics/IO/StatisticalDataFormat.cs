namespace Extreme.Statistics.IO
{
    /// <summary>
    /// Specifies the matrix storage format.
    /// </summary>
    public enum StatisticalDataFormat
    {
        // ReSharper disable InconsistentNaming

        /// <summary>
        /// In general delimited text matrix format. This is the default matrix storage
        /// option.
        /// </summary>
        DelimitedText,
        /// <summary>
        /// Matrix stored as fixed-width text.
        /// </summary>
        FixedWidthText,
        /// <summary>
        /// The Stata data file format.
        /// </summary>
        Stata,
    }
}
