namespace Extreme
{
    using System;
    using System.Linq;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Provides a trivial implementation of <see cref="IAggregator2{A}"/> that processes no values and
    /// simply returns the aggregator's missing value.
    /// </summary>
    /// <typeparam name="A">
    /// The element type of the result vector (same as the input elements' type).
    /// </typeparam>
    internal class NullAggregator2<A> : IAggregator2<A>, IAggregator2 
    {
        /// <summary>
        /// A common instance of the <see cref="NullAggregator2{A}"/> to avoid redundant instances.
        /// </summary>
        public static readonly IAggregator2<A> Instance = new NullAggregator2<A>();

        // Explicitly implement the aggregate method for maximum performance.
        Vector<A> IAggregator2<A>.AggregateInto(
            IVector values1, IVector values2, IGrouping grouping, Vector<A> result)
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

        // Explicitly implement the aggregate method for maximum performance.
        IVector IAggregator2.AggregateInto(
            IVector values1, IVector values2, IGrouping grouping, IVector result)
        {
            if (object.ReferenceEquals(result, null))
            {
                return Vector<A>.CreateConstant(grouping.Count, ElementType<A>.MissingValue);
            }
            else
            {
                var ignore = result.As<A>().SetValue(ElementType<A>.MissingValue);
                return result;
            }
        }

        // Explicitly implement the aggregate method for maximum performance.
        bool IAggregator2<A>.TryAggregate(IVector values1, IVector values2, out A result)
        {
            result = ElementType<A>.MissingValue;
            return false;
        }

        // Explicitly implement the aggregate method for maximum performance.
        bool IAggregator2<A>.TryAggregate(
            IVector values1, IVector values2, Array1D<int> indexes, int length, out A result)
        {
            result = ElementType<A>.MissingValue;
            return false;
        }

        // Explicitly implement the aggregate method for maximum performance.
        bool IAggregator2<A>.TryAggregate(
            IVector values1, IVector values2, int startIndex, int endIndex, out A result)
        {
            result = ElementType<A>.MissingValue;
            return false;
        }

        bool IAggregator2.EmptyGroupsHaveValue
        {
            get
            {
                return false;
            }
        }
    }
}
