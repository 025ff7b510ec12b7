/*
 * Stands in as an aggregator that ignores its input and produces the element type's missing value.
 * Grouped calls return one missing entry per group, and scalar calls report failure. A static
 * Instance is kept for each A so callers can share one object.
 */
namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Provides a trivial implementation of <see cref="IAggregator{A}"/> that processes no values and
    /// simply returns the missing value.
    /// </summary>
    /// <typeparam name="A">
    /// The element type of the result vector.
    /// </typeparam>
    internal class NullAggregator<A> : IAggregator<A>, IAggregator
    {
        /// <summary>
        /// A common instance of the <see cref="NullAggregator{A}"/> to avoid redundant instances.
        /// </summary>
        public static readonly IAggregator<A> Instance = new NullAggregator<A>();

        /// <summary>
        /// A null result gets a new constant vector of grouping.Count missing values; otherwise the
        /// caller's vector is overwritten in place and returned with its own length.
        /// </summary>
        Vector<A> IAggregator<A>.AggregateInto(IVector values, IGrouping grouping, Vector<A> result)
        {
            if (object.ReferenceEquals(result, null))
            {
                return Vector<A>.CreateConstant(grouping.Count, ElementType<A>.MissingValue);
            }
            else
            {
                var ignore = result.SetValue(ElementType<A>.MissingValue);
                return result;
            }
        }

        IVector IAggregator.AggregateInto(IVector values, IGrouping grouping, IVector result)
        {
            if (object.ReferenceEquals(result, null))
            {
                return Vector<A>.CreateConstant(grouping.Count, ElementType<A>.MissingValue);
            }
            else
            {
                // The untyped result must be viewed as Vector<A> to be filled, and the same object
                // is then returned.
                var ignore = result.As<A>().SetValue(ElementType<A>.MissingValue);
                return result;
            }
        }

        /// <summary>
        /// False tells callers nothing was computed; the out value is still assigned, as C#
        /// requires.
        /// </summary>
        bool IAggregator<A>.TryAggregate(IVector values, out A result)
        {
            result = ElementType<A>.MissingValue;
            return false;
        }

        bool IAggregator<A>.TryAggregate(IVector values, Array1D<int> indexes, int length, out A result)
        {
            result = ElementType<A>.MissingValue;
            return false;
        }

        bool IAggregator<A>.TryAggregate(IVector values, int startIndex, int endIndex, out A result)
        {
            result = ElementType<A>.MissingValue;
            return false;
        }

        /// <summary>
        /// Empty groups therefore get missing, not zero.
        /// </summary>
        bool IAggregator.EmptyGroupsHaveValue
        {
            get
            {
                return false;
            }
        }
    }
}
