namespace Extreme.Collections
{
    /// <summary>
    /// Accumulates values one at a time and gives the aggregated result at any point.
    /// </summary>
    /// <typeparam name="T">The type of the values.</typeparam>
    /// <typeparam name="R">The type of the result.</typeparam>
    public interface IAccumulator<T, R>
    {
        /// <summary>Clears the accumulated state.</summary>
        void Reset();

        /// <summary>Adds a value.</summary>
        void Add(T value);

        /// <summary>Removes a value that was added before.</summary>
        void Remove(T value);

        /// <summary>Gets the result for the values accumulated so far.</summary>
        R CurrentValue { get; }

        /// <summary>Gets whether enough values were accumulated for the result to mean something.</summary>
        bool HasValue { get; }
    }

    /// <summary>
    /// Accumulates pairs of values one at a time and gives the aggregated result at any point.
    /// </summary>
    public interface IAccumulator2<T1, T2, R>
    {
        /// <summary>Clears the accumulated state.</summary>
        void Reset();

        /// <summary>Adds a pair of values.</summary>
        void Add(T1 value1, T2 value2);

        /// <summary>Removes a pair of values that was added before.</summary>
        void Remove(T1 value1, T2 value2);

        /// <summary>Gets the result for the pairs accumulated so far.</summary>
        R CurrentValue { get; }

        /// <summary>Gets whether enough pairs were accumulated for the result to mean something.</summary>
        bool HasValue { get; }
    }

    /// <summary>
    /// Accumulates pairs of values of one type.
    /// </summary>
    public interface IAccumulator2<T, R> : IAccumulator2<T, T, R>
    {
    }
}
