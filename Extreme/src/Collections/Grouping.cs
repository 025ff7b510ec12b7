namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Creates groupings.
    /// </summary>
    public static partial class Grouping
    {
        /// <summary>
        /// Groups the positions of a list by their key: one group for each different key, in
        /// the order the keys first occur.
        /// </summary>
        public static Grouping<T> Group<T>(IList<T> keys)
        {
            ArgumentCheck.NotNull(keys, "keys");
            var values = new T[keys.Count];
            keys.CopyTo(values, 0);
            var index = new SmallIndex<T>(values, false, true);
            var levels = new int[values.Length];
            for (int i = 0; i < levels.Length; i++)
                levels[i] = index.Lookup(values[i]);
            return new Grouping<T>(index, levels);
        }
    }

    /// <summary>
    /// A grouping of the positions of a vector by keys of type <typeparamref name="K"/>.
    /// </summary>
    public sealed class Grouping<K> : IGrouping
    {
        private readonly Index<K> index;
        private readonly int[] levels;
        // The positions of group g are members[starts[g]] to members[starts[g + 1] - 1].
        private readonly int[] starts;
        private readonly int[] members;

        internal Grouping(Index<K> index, int[] levels)
        {
            this.index = index;
            this.levels = levels;
            starts = new int[index.Length + 1];
            foreach (int level in levels)
                starts[level + 1]++;
            for (int g = 0; g < index.Length; g++)
                starts[g + 1] += starts[g];
            members = new int[levels.Length];
            var next = (int[])starts.Clone();
            for (int i = 0; i < levels.Length; i++)
                members[next[levels[i]]++] = i;
        }

        /// <summary>Gets the number of groups.</summary>
        public int Count
        {
            get { return index.Length; }
        }

        /// <summary>Gets the keys of the groups, in group order.</summary>
        public Index<K> Index
        {
            get { return index; }
        }

        IIndex IGrouping.Index
        {
            get { return index; }
        }

        private Vector<U> Prepare<T, U>(Vector<T> values, Vector<U> result)
        {
            if (values.Length != levels.Length)
                throw new ArgumentException("The vector does not have the same length as the grouping.", "values");
            return object.ReferenceEquals(result, null) ? Vector<U>.Create(Count) : result;
        }

        /// <summary>
        /// Aggregates the values of each group into element g of <paramref name="result"/> (a new
        /// vector when it is <see langword="null"/>). A group the aggregator gives no value for
        /// gets the missing value.
        /// </summary>
        public Vector<U> AggregateInto<T, U>(Vector<T> values, Aggregator<T, U> aggregator, Vector<U> result)
        {
            ArgumentCheck.NotNull(aggregator, "aggregator");
            result = Prepare(values, result);
            if (aggregator.SupportsDirectAggregation)
                return aggregator.AggregateInto(values, levels, result);
            for (int g = 0; g < Count; g++)
            {
                U value;
                if (!aggregator.TryAggregate(values, new Array1D<int>(members, starts[g]), starts[g + 1] - starts[g], out value))
                    value = ElementType<U>.MissingValue;
                result.SetValue(value, g);
            }
            return result;
        }

        /// <summary>
        /// Aggregates the pairs of values of each group into element g of <paramref name="result"/>
        /// (a new vector when it is <see langword="null"/>). A group the aggregator gives no value
        /// for gets the missing value.
        /// </summary>
        public Vector<U> AggregateInto<T, U>(Vector<T> values1, Vector<T> values2, Aggregator2<T, U> aggregator, Vector<U> result)
        {
            ArgumentCheck.NotNull(aggregator, "aggregator");
            result = Prepare(values1, result);
            if (aggregator.SupportsDirectAggregation)
                return aggregator.AggregateInto(values1, values2, levels, result);
            for (int g = 0; g < Count; g++)
            {
                U value;
                if (!aggregator.TryAggregate(values1, values2, new Array1D<int>(members, starts[g]), starts[g + 1] - starts[g], out value))
                    value = ElementType<U>.MissingValue;
                result.SetValue(value, g);
            }
            return result;
        }
    }
}
