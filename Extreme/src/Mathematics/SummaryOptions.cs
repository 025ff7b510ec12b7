namespace Extreme.Mathematics
{
    /// <summary>
    /// Says how a text summary of an object is laid out.
    /// </summary>
    public class SummaryOptions
    {
        /// <summary>
        /// Gets or sets the format string for numbers, or <see langword="null"/> for the
        /// default format.
        /// </summary>
        public string NumberFormat { get; set; }

        /// <summary>
        /// Gets or sets the number of first rows shown when rows are left out.
        /// </summary>
        public int HeadRows { get; set; } = 5;

        /// <summary>
        /// Gets or sets the number of last rows shown when rows are left out.
        /// </summary>
        public int TailRows { get; set; } = 5;
    }
}
