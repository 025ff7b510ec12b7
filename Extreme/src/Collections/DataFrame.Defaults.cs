namespace Extreme.Collections
{
    /// <summary>
    /// Settings shared by all data frames.
    /// </summary>
    public static class DataFrame
    {
        /// <summary>Gets the text shown for a missing value.</summary>
        public static string DefaultMissingValueLabel { get; } = "NA";
    }
}
