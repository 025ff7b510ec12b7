namespace Extreme
{
    using System;
    using System.Linq;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Holds the state of an accumulation: the number of accumulated values, the change of the
    /// accumulator, the initial accumulator value and the previous and current values.
    /// </summary>
    /// <typeparam name="A">
    /// The type of the accumulated values.
    /// </typeparam>
    internal struct AccumulatorState<A>
    {
        public int Count;
        public A Change;
        public A Initial;
        public A Previous;
        public A Current;

        public AccumulatorState(int accuCount, A accuChange, A initAccu, A prevValue, A curValue)
        {
            this.Count = accuCount;
            this.Change = accuChange;
            this.Initial = initAccu;
            this.Previous = prevValue;
            this.Current = curValue;
        }
    }

    /// <summary>
    /// Binary aggregator that reduces the values of the first source vector to a single value by
    /// successively applying a binary function to the accumulated value and the next non-missing
    /// value, optionally starting from a seed value.
    /// </summary>
    internal class ReduceAggregator2<A> : Aggregator2<A, A>
    {
        private bool isSeeded;
        private A seed;
        private Func<A, A, A> aggregatorFunction;

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="ReduceAggregator2{A}"/> class.
        /// </summary>
        public ReduceAggregator2(Func<A, A, A> aggregator)
        {
            this.aggregatorFunction = aggregator;
            this.isSeeded = false;
            this.seed = ElementType<A>.MissingValue;
        }
        
        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="ReduceAggregator2{A}"/> class.
        /// </summary>
        public ReduceAggregator2(Func<A, A, A> aggregator, A seed)
        {
            this.aggregatorFunction = aggregator;
            this.isSeeded = true;
            this.seed = seed;
        }

        public override bool EmptyGroupsHaveValue
        {
            get
            {
                return this.isSeeded;
            }
        }

        /// <summary>
        /// Aggregates all values of the specified vector using a binary function.
        /// </summary>
        /// <param name="values1">
        /// The array with values to process.
        /// </param>
        /// <param name="values2">
        /// The array with values to process.
        /// </param>
        /// <returns>
        /// The accumulated result of applying the binary function to all elements of the vector.
        /// </returns>
        public override bool TryAggregate(Vector<A> values1, Vector<A> values2, out A result)
        {
            return this.TryAggregate(values1, values2, 0, values1.Length - 1, out result);
        }

        /// <summary>
        /// Aggregates all elements at indexes specified in the indexes array.
        /// </summary>
        /// <param name="values1">
        /// The <see cref="Vector{T}"/> to process.
        /// </param>
        /// <param name="values2">
        /// The <see cref="Vector{T}"/> to process.
        /// </param>
        /// <param name="indexes">
        /// The one-dimensional array around which element positions to aggregate.
        /// </param>
        /// <param name="length">
        /// The number of valid indexes in the specified array (since the specified <see cref="Array1D{Int32}"/>
        /// object usually holds a buffer that is generally larger than the number of valid entries.
        /// </param>
        /// <returns>
        /// The result of applying the aggregator to the values of the specified array.
        /// </returns>
        public override bool TryAggregate(Vector<A> values1, Vector<A> values2, Array1D<int> indexes, int length, out A result)
        {
            result = this.isSeeded ? this.seed : values1.MissingValue;

            if (length == 0)
            {
                return this.isSeeded;
            }

            // There may be missing values in the array. 
            if (values1.Attributes.CheckForMissingValues)
            {
                // Find the first non-missing value in the array.
                var i = -1;
                var j = 0;
                while (j < length)
                {
                    i = indexes[j];
                    if (!values1.IsMissing(i))
                    {
                        break;
                    }
                    j++;
                }

                // Have all values in the array been recognized as missing values?
                if (j == length)
                {
                    // then remain at the default (zero or missing) value.
                    return this.isSeeded;
                }

                // Assign the first non-missing value from the array to the accumulator.
                if (this.isSeeded)
                {
                    result = aggregatorFunction(result, values1.GetValue(i));
                }
                else
                {
                    result = values1.GetValue(i);
                }

                // Combine the remaining non-missing values with the accumulator.
                j++; // start with the element after the first non-missing one.
                while (j < length)
                {
                    i = indexes[j];
                    if (!values1.IsMissing(i))
                    {
                        var value = values1.GetValue(i);
                        result = aggregatorFunction(result, value);
                    }

                    j++;
                }
            }
            else
            {
                // There are no missing values, so we can use the array directly.
                result = values1.GetValue(indexes[0]);

                // Pass on all values to the aggregation function.
                for (var j = 1; j < length; j++)
                {
                    var i = indexes[j];
                    var value = values1.GetValue(i);
                    result = aggregatorFunction(result, value);
                }
            }

            return true;
        }

        /// <summary>
        /// Aggregates all values of the specified vector between the specified indexes.
        /// </summary>
        /// <param name="values1">
        /// The <see cref="Vector{T}"/> to process.
        /// </param>
        /// <param name="values2">
        /// The <see cref="Vector{T}"/> to process.
        /// </param>
        /// <param name="startIndex">
        /// The start index of the range within which to apply the function.
        /// </param>
        /// <param name="endIndex">
        /// The end index of the range within which to apply the function.
        /// </param>
        /// <returns>
        /// The result of applying the binary function to the values of the specified vector.
        /// </returns>
        public override bool TryAggregate(Vector<A> values1, Vector<A> values2, int startIndex, int endIndex, out A result)
        {
            // The default is the function's default value.
            result = this.isSeeded ? this.seed : values1.MissingValue;

            if (startIndex > endIndex)
            {
                return this.isSeeded;
            }

            // There may be missing values in the array. 
            if (values1.Attributes.CheckForMissingValues)
            {
                // Find the first non-missing value in the array.
                var j = startIndex;
                while (j <= endIndex)
                {
                    if (!values1.IsMissing(j))
                    {
                        break;
                    }
                    j++;
                }

                // Have all values in the array been recognized as missing values?
                if (j > endIndex)
                {
                    // then remain at the default (zero or missing) value.
                    return this.isSeeded;
                }

                // Assign the first non-missing value from the array to the accumulator.
                result = values1.GetValue(j);
                if (this.isSeeded)
                {
                    result = aggregatorFunction(this.seed, result);
                }

                // Combine the remaining non-missing values with the accumulator.
                j++; // start with the element after the first non-missing one.
                while (j <= endIndex)
                {
                    if (!values1.IsMissing(j))
                    {
                        var value = values1.GetValue(j);
                        result = aggregatorFunction(result, value);
                    }

                    j++;
                }
            }
            else
            {
                // There are no missing values, so we can use the array directly.

                result = values1.GetValue(startIndex);

                // Pass on all values to the aggregation function.
                for (var j = startIndex + 1; j <= endIndex; j++)
                {
                    var value = values1.GetValue(j);
                    result = aggregatorFunction(result, value);
                }
            }

            return true;
        }

        public override Vector<A> AggregateInto(
            Vector<A> values1, Vector<A> values2, int[] levels, Vector<A> result)
        {
            int resultLength = result.Length;
            result.SetValue(this.seed);
            var counts = new int[resultLength];

            if (values1.Attributes.CheckForMissingValues)
            {
                for (int i = 0; i < levels.Length; i++)
                {
                    if (values1.IsMissing(i))
                    {
                        continue;
                    }

                    var value = values1[i];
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
            else
            {
                for (int i = 0; i < levels.Length; i++)
                {
                    var value = values1[i];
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
