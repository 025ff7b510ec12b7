namespace Extreme.Collections
{
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Divides the positions of a vector into groups, and applies aggregators to each group.
    /// </summary>
    public interface IGrouping
    {
        /// <summary>Gets the number of groups.</summary>
        int Count { get; }

        /// <summary>Gets the keys of the groups, in group order.</summary>
        IIndex Index { get; }

        /// <summary>
        /// Aggregates the values of each group into element g of <paramref name="result"/> (a new
        /// vector when it is <see langword="null"/>).
        /// </summary>
        Vector<U> AggregateInto<T, U>(Vector<T> values, Aggregator<T, U> aggregator, Vector<U> result);

        /// <summary>
        /// Aggregates the pairs of values of each group into element g of <paramref name="result"/>
        /// (a new vector when it is <see langword="null"/>).
        /// </summary>
        Vector<U> AggregateInto<T, U>(Vector<T> values1, Vector<T> values2, Aggregator2<T, U> aggregator, Vector<U> result);
    }
}
