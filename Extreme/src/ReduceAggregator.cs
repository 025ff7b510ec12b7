/*
 * Folds the values of a vector into one value of the same type by applying a binary function left
 * to right, optionally starting from a seed. The whole-vector form delegates to the range form,
 * while the index-list form and the range form each scan their own positions. AggregateInto folds
 * every group at once using a level per element. Missing values are skipped only when the vector's
 * attributes ask for missing-value checks. Whether a seed was given decides the result for empty
 * or all-missing input and the value of EmptyGroupsHaveValue.
 */
namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Aggregator that reduces the values of a vector to a single value by successively applying
    /// a binary function to the accumulated value and the next non-missing value, optionally
    /// starting from a seed value.
    /// </summary>
    /// <typeparam name="A">
    /// The type of the values the aggregator processes.
    /// </typeparam>
    internal class ReduceAggregator<A> : Aggregator<A, A>
    {
        /// <summary>
        /// Decides whether empty input counts as success and whether the first value is combined
        /// with the seed or taken as is.
        /// </summary>
        private bool isSeeded;
        private A seed;
        private Func<A, A, A> aggregatorFunction;

        /// <summary>
        /// Initializes a new instance of the <see cref="ReduceAggregator{A}"/> class
        /// without a seed value.
        /// </summary>
        public ReduceAggregator(Func<A, A, A> aggregator)
        {
            this.aggregatorFunction = aggregator;
            this.isSeeded = false;
            // Unseeded instances keep the element type's missing value as the seed, so
            // AggregateInto leaves groups that receive no values missing.
            this.seed = ElementType<A>.MissingValue;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ReduceAggregator{A}"/> class
        /// with the specified seed value.
        /// </summary>
        public ReduceAggregator(Func<A, A, A> aggregator, A seed)
        {
            this.aggregatorFunction = aggregator;
            this.isSeeded = true;
            this.seed = seed;
        }

        public override bool EmptyGroupsHaveValue
        {
            get
            {
                // A seeded reducer reports a value for empty groups because the seed itself is the
                // result there.
                return this.isSeeded;
            }
        }

        /// <summary>
        /// Aggregates all values of the specified vector using a binary function.
        /// </summary>
        public override bool TryAggregate(Vector<A> values, out A result)
        {
            // An empty vector gives an endIndex of -1, so the range overload takes its startIndex
            // > endIndex branch and returns isSeeded, with the seed or the missing value as the
            // result.
            return this.TryAggregate(values, 0, values.Length - 1, out result);
        }

        /// <summary>
        /// Aggregates all elements at indexes specified in the indexes array.
        /// </summary>
        public override bool TryAggregate(Vector<A> values, Array1D<int> indexes, int length, out A result)
        {
            // The result is preset here so that every early return leaves it at the seed or the
            // missing value.
            result = this.isSeeded ? this.seed : values.MissingValue;

            if (length == 0)
            {
                return this.isSeeded;
            }

            if (values.Attributes.CheckForMissingValues)
            {
                // Find the first non-missing value.
                var i = -1;
                var j = 0;
                while (j < length)
                {
                    // After the loop breaks, i still holds the position of the first non-missing
                    // element; only j shows whether the scan ran past the end.
                    i = indexes[j];
                    if (!values.IsMissing(i))
                    {
                        break;
                    }
                    j++;
                }

                // All values are missing.
                if (j == length)
                {
                    return this.isSeeded;
                }

                if (this.isSeeded)
                {
                    // The seed enters as the left operand of the first call to the function.
                    result = aggregatorFunction(result, values.GetValue(i));
                }
                else
                {
                    result = values.GetValue(i);
                }

                j++;
                while (j < length)
                {
                    i = indexes[j];
                    if (!values.IsMissing(i))
                    {
                        var value = values.GetValue(i);
                        result = aggregatorFunction(result, value);
                    }

                    j++;
                }
            }
            else
            {
                // Without missing-value checks, the fold starts from the value at indexes[0] and
                // takes the remaining length - 1 positions in the order they are given.
                result = values.GetValue(indexes[0]);

                for (var j = 1; j < length; j++)
                {
                    var i = indexes[j];
                    var value = values.GetValue(i);
                    result = aggregatorFunction(result, value);
                }
            }

            return true;
        }

        /// <summary>
        /// Aggregates all values of the specified vector between the specified indexes.
        /// </summary>
        public override bool TryAggregate(Vector<A> values, int startIndex, int endIndex, out A result)
        {
            result = this.isSeeded ? this.seed : values.MissingValue;

            if (startIndex > endIndex)
            {
                return this.isSeeded;
            }

            if (values.Attributes.CheckForMissingValues)
            {
                // Find the first non-missing value.
                var j = startIndex;
                while (j <= endIndex)
                {
                    if (!values.IsMissing(j))
                    {
                        break;
                    }
                    j++;
                }

                // All values are missing.
                if (j > endIndex)
                {
                    return this.isSeeded;
                }

                // Example with addition, seed 10, values [2, missing, 5] and missing checks on:
                // the first non-missing value is 2, f(10, 2) = 12, the missing slot is skipped,
                // then f(12, 5) = 17.
                result = values.GetValue(j);
                if (this.isSeeded)
                {
                    result = aggregatorFunction(this.seed, result);
                }

                j++;
                while (j <= endIndex)
                {
                    if (!values.IsMissing(j))
                    {
                        var value = values.GetValue(j);
                        result = aggregatorFunction(result, value);
                    }

                    j++;
                }
            }
            else
            {
                result = values.GetValue(startIndex);

                for (var j = startIndex + 1; j <= endIndex; j++)
                {
                    var value = values.GetValue(j);
                    result = aggregatorFunction(result, value);
                }
            }

            return true;
        }

        public override Vector<A> AggregateInto(Vector<A> values, int[] levels, Vector<A> result)
        {
            int resultLength = result.Length;
            // Every group starts at the seed (the missing value when unseeded), and a group that
            // receives no values keeps it.
            result.SetValue(this.seed);
            // Counts act only as flags: for an unseeded reducer, a zero count means the next value
            // replaces the placeholder rather than being combined with it.
            var counts = new int[resultLength];

            if (values.Attributes.CheckForMissingValues)
            {
                // The loop runs over levels.Length, so values needs at least that many elements,
                // each level must lie in [0, result.Length), and result must not be null.
                for (int i = 0; i < levels.Length; i++)
                {
                    if (values.IsMissing(i))
                    {
                        continue;
                    }

                    var value = values[i];
                    var resultIndex = levels[i];
                    var count = counts[resultIndex];
                    if (this.isSeeded || count != 0)
                    {
                        // Example with max, unseeded, levels [0, 1, 0] and values [3, 4, 5]: group
                        // 0 takes 3, group 1 takes 4, then group 0 becomes max(3, 5) = 5.
                        result[resultIndex] = aggregatorFunction(result[resultIndex], value);
                    }
                    else
                    {
                        result[resultIndex] = value;
                    }

                    counts[resultIndex] = count + 1;
                }
            }
            else
            {
                for (int i = 0; i < levels.Length; i++)
                {
                    var value = values[i];
                    var resultIndex = levels[i];
                    var count = counts[resultIndex];
                    if (this.isSeeded || count != 0)
                    {
                        result[resultIndex] = aggregatorFunction(result[resultIndex], value);
                    }
                    else
                    {
                        result[resultIndex] = value;
                    }

                    counts[resultIndex] = count + 1;
                }
            }

            return result;
        }
    }
}
