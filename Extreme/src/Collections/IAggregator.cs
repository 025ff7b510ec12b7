namespace Extreme.Collections
{
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// An aggregator of the values of a vector whatever their element type.
    /// </summary>
    public interface IAggregator
    {
        /// <summary>
        /// Gets whether an empty group gets a value (such as 0) rather than a missing value.
        /// </summary>
        bool EmptyGroupsHaveValue { get; }

        /// <summary>
        /// Aggregates each group of the values into <paramref name="result"/>, or into a new
        /// vector when <paramref name="result"/> is <see langword="null"/>.
        /// </summary>
        IVector AggregateInto(IVector values, IGrouping grouping, IVector result);
    }

    /// <summary>
    /// An aggregator of the values of a vector whose result is of type <typeparamref name="T"/>.
    /// </summary>
    public interface IAggregator<T> : IAggregator
    {
        /// <summary>Tries to aggregate all the values.</summary>
        bool TryAggregate(IVector values, out T result);

        /// <summary>Tries to aggregate the values at the first <paramref name="length"/>
        /// positions in <paramref name="indexes"/>.</summary>
        bool TryAggregate(IVector values, Array1D<int> indexes, int length, out T result);

        /// <summary>Tries to aggregate the values from <paramref name="startIndex"/> to
        /// <paramref name="endIndex"/> (both included).</summary>
        bool TryAggregate(IVector values, int startIndex, int endIndex, out T result);

        /// <summary>
        /// Aggregates each group of the values into <paramref name="result"/>, or into a new
        /// vector when <paramref name="result"/> is <see langword="null"/>.
        /// </summary>
        Vector<T> AggregateInto(IVector values, IGrouping grouping, Vector<T> result);
    }

    /// <summary>
    /// An aggregator of pairs of values of two vectors whatever their element type.
    /// </summary>
    public interface IAggregator2
    {
        /// <summary>
        /// Gets whether an empty group gets a value (such as 0) rather than a missing value.
        /// </summary>
        bool EmptyGroupsHaveValue { get; }

        /// <summary>
        /// Aggregates each group of the pairs into <paramref name="result"/>, or into a new
        /// vector when <paramref name="result"/> is <see langword="null"/>.
        /// </summary>
        IVector AggregateInto(IVector values1, IVector values2, IGrouping grouping, IVector result);
    }

    /// <summary>
    /// An aggregator of pairs of values of two vectors whose result is of type <typeparamref name="T"/>.
    /// </summary>
    public interface IAggregator2<T> : IAggregator2
    {
        /// <summary>Tries to aggregate all the pairs.</summary>
        bool TryAggregate(IVector values1, IVector values2, out T result);

        /// <summary>Tries to aggregate the pairs at the first <paramref name="length"/>
        /// positions in <paramref name="indexes"/>.</summary>
        bool TryAggregate(IVector values1, IVector values2, Array1D<int> indexes, int length, out T result);

        /// <summary>Tries to aggregate the pairs from <paramref name="startIndex"/> to
        /// <paramref name="endIndex"/> (both included).</summary>
        bool TryAggregate(IVector values1, IVector values2, int startIndex, int endIndex, out T result);

        /// <summary>
        /// Aggregates each group of the pairs into <paramref name="result"/>, or into a new
        /// vector when <paramref name="result"/> is <see langword="null"/>.
        /// </summary>
        Vector<T> AggregateInto(IVector values1, IVector values2, IGrouping grouping, Vector<T> result);
    }
}
