namespace Extreme.Statistics
{
    /// <summary>
    /// Combines ranges of the values of a variable into one value each.
    /// </summary>
    public abstract class Aggregator
    {
        /// <summary>
        /// Returns a variable with one value for each pair of consecutive indexes: value i
        /// combines the rows from indexes[i] up to, but not including, indexes[i + 1].
        /// </summary>
        public abstract Variable Apply(Variable variable, int[] indexes);
    }
}
