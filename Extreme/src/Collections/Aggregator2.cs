using System;
using System.Collections.Generic;
using System.Linq;

using Extreme;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Extreme.Statistics;

namespace Extreme.Collections
{
	/// <summary>
	/// Performs an aggregation on the values of two vectors.
	/// </summary>
	/// <typeparam name="T">The domain type. This is the type of the
	/// individual values in the individual vectors.</typeparam>
	/// <typeparam name="U">The range type. This is the type of the
	/// aggregated result.</typeparam>
	/// <remarks>An aggregation uses all the values in two vectors to compute
	/// a single result. The values are obtained pair wise from the two vectors.</remarks>
	public abstract class Aggregator2<T, U> : IAggregator2<U>, IAggregator2
	{
		#region Abstract methods

		/// <summary>
		/// Determines if the specified sequences of values can be aggregated.
		/// </summary>
		/// <param name="values1">A vector containing the first set of values.</param>
		/// <param name="values2">A vector containing the second set of values.</param>
		/// <param name="result">Contains the aggregrated result.</param>
		/// <returns><see langword="true" /> if the values could be aggregated; otherwise, <see langword="false"/>.</returns>
		public abstract bool TryAggregate(Vector<T> values1, Vector<T> values2, out U result);
		#endregion // Abstract methods

		#region Methods

		#region Accumulator methods

		/// <summary>
		/// Tries to return an <see cref="IAccumulator2{T, U}"/> object that can
		/// be used to accumulate values incrementally.
		/// </summary>
		/// <param name="canRemove"><see langword="true"/> if the caller wants
		/// the accumulator to be able to remove values; otherwise, <see langword="false"/>.</param>
		/// <param name="accumulator">Contains the <see cref="IAccumulator2{T, U}"/> that can be used
		/// to accumulate values.</param>
		/// <returns><see langword="true"/> if the aggregator supports accumulation;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>
		/// <para>Classes that derive from <see cref="Aggregator2{T,U}"/> can override
		/// this method to provide accumulator support.</para>
		/// <para>This methods in this class always set <paramref name="accumulator"/> to
		/// <see langword="null"/> and returns <see langword="false"/>.</para>
		/// </remarks>
		public virtual
			bool TryGetAccumulator(
			bool canRemove,
			out IAccumulator2<T, U> accumulator)
		{
			// The base class offers no paired accumulator, so callers must aggregate whole
			// vectors.
			accumulator = null;
			return false;
		}
		#endregion

		#region Casting from a delegate

		/// <summary>
		/// Implicitly converts a delegate to an aggregator.
		/// </summary>
		/// <param name="f">The function to convert into an aggregator.</param>
		/// <returns>An aggregator that calculates <paramref name="f"/>.</returns>
		public static implicit operator Aggregator2<T, U>(Func<Vector<T>, Vector<T>, U> f)
		{
			// The delegate is wrapped as given; nothing here checks it for null.
			return new DelegateAggregator(f);
		}

		/// <summary>
		/// This wrapper applies the delegate to the whole pair of vectors.
		/// </summary>
		internal class DelegateAggregator
			: Aggregator2<T, U>
		{
			Func<Vector<T>, Vector<T>, U> _f;
			public DelegateAggregator(Func<Vector<T>, Vector<T>, U> f)
			{
				_f = f;
			}

			public override bool TryAggregate(Vector<T> values1, Vector<T> values2, out U result)
			{
				result = _f(values1, values2);
				return true;
			}
		}
		#endregion

		#endregion

		#region IAggregator<U> Members

		/// <summary>
		/// Gets a value that indicates if empty groups result in a [0] value.
		/// </summary>
		public virtual bool EmptyGroupsHaveValue
		{
			get
			{
				return false;
			}
		}

		bool IAggregator2<U>.TryAggregate(IVector values1, IVector values2, out U result)
		{
			// Both untyped vectors are viewed as T; a mismatched element type fails here.
			return TryAggregate(values1.As<T>(), values2.As<T>(), out result);
		}

		bool IAggregator2<U>.TryAggregate(IVector values1, IVector values2, Array1D<int> indexes, int length, out U result)
		{
			return TryAggregate(values1.As<T>(), values2.As<T>(), indexes, length, out result);
		}

		bool IAggregator2<U>.TryAggregate(IVector values1, IVector values2, int startIndex, int endIndex, out U result)
		{
			return TryAggregate(values1.As<T>(), values2.As<T>(), startIndex, endIndex, out result);
		}

		IVector IAggregator2.AggregateInto(IVector values1, IVector values2, IGrouping grouping, IVector result)
		{
			// A null result is passed through as null so the grouping can allocate the output.
			return AggregateInto(values1.As<T>(), values2.As<T>(), grouping, result == null ? null : result.As<U>());
		}

		Vector<U> IAggregator2<U>.AggregateInto(IVector values1, IVector values2, IGrouping grouping, Vector<U> result)
		{
			var result2 = AggregateInto(values1.As<T>(), values2.As<T>(), grouping, result);
			return result2;
		}
		#endregion // IAggregator2<T> Members

		#region Methods

		/// <summary>
		/// Tries to aggregate the specified values.
		/// </summary>
		/// <param name="values1">A sequence containing the first set of values.</param>
		/// <param name="values2">A sequence containing the second set of values.</param>
		/// <param name="checkForMissingValues"><see langword="true"/> if missing values
		/// should be checked for and excluded; otherwise, <see langword="false"/>.</param>
		/// <param name="result">Contains the result of the aggregration.</param>
		/// <returns><see langword="true"/> if the aggregation was successful;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>The two sequences should yield the same number of values.</remarks>
		public virtual bool TryAggregate(
			IEnumerable<T> values1, IEnumerable<T> values2, bool checkForMissingValues, out U result)
		{
			// Each sequence is copied into its own vector and checkForMissingValues is not used,
			// so unequal lengths are left for the vector overload to deal with.
			return TryAggregate(
				Vector<T>.Create(values1.ToArray(), true),
				Vector<T>.Create(values2.ToArray(), true),
				out result);
		}

		/// <summary>
		/// Tries to aggregate the specified values.
		/// </summary>
		/// <param name="values1">A vector containing the first set of values.</param>
		/// <param name="values2">A vector containing the second set of values.</param>
		/// <param name="indexes">An array containing the indexes of the 
		/// values to be aggregated.</param>
		/// <param name="length">The number of elements, in <paramref name="indexes"/>,
		/// to be included.</param>
		/// <param name="result">Contains the result of the aggregation.</param>
		/// <returns><see langword="true"/> if the aggregation was successful;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>The <paramref name="indexes"/> will be used to extract
		/// values frome both vectors, and should therefore contain indexes
		/// that are in range for both sets.</remarks>
		public virtual bool TryAggregate(
			Vector<T> values1, Vector<T> values2, Array1D<int> indexes, int length, out U result)
		{
			// The same index array selects from both vectors, which keeps the pairs aligned.
			var index = indexes.ToArray(length);
			return TryAggregate(values1[index], values2[index], out result);
		}

		/// <summary>
		/// Tries to aggregate the specified values.
		/// </summary>
		/// <param name="values1">A vector containing the first set of values.</param>
		/// <param name="values2">A vector containing the second set of values.</param>
		/// <param name="startIndex">The index of the first value to be included
		/// in the aggregation.</param>
		/// <param name="endIndex">The index of the last value to be included
		/// in the aggregation.</param>
		/// <param name="result">Contains the result of the aggregation.</param>
		/// <returns><see langword="true"/> if the aggregation was successful;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>The range between <paramref name="startIndex"/> and <paramref name="endIndex"/>
		/// inclusive should be valid for if both vectors.</remarks>
		public virtual bool TryAggregate(
			Vector<T> values1, Vector<T> values2, int startIndex, int endIndex, out U result)
		{
			// Both subvectors use the same inclusive range, which must be valid for both vectors.
			return TryAggregate(
				values1.GetSubvector(startIndex, endIndex),
				values2.GetSubvector(startIndex, endIndex),
				out result);
		}
		#endregion // Methods

		#region Aggregating groups of vectors

		/// <summary>
		/// Groups both vectors according to the
		/// specified groupings and applies the aggregator to each group.
		/// </summary>
		/// <param name="values1">A vector containing the first set of values.</param>
		/// <param name="values2">A vector containing the second set of values.</param>
		/// <param name="grouping">A <see cref="IGrouping"/> object that defines
		/// how to group the values.</param>
		/// <returns>A <see cref="Vector{T}"/> whose values represent the aggregations.</returns>
		/// <exception cref="ArgumentException"><paramref name="values1"/> or <paramref name="values2"/> does not have the same
		/// <see cref="ArrayBase.Length"/> as the
		/// grouping.</exception>
		public Vector<U> Aggregate(Vector<T> values1, Vector<T> values2, IGrouping grouping)
		{
			// A null result lets the grouping create the output vector.
			return AggregateInto(values1, values2, grouping, null);
		}
		#endregion // Aggregating groups of vectors

		#region Direct aggregation

		/// <summary>
		/// Gets a value that indicates if the aggregator supports
		/// direct aggregation.
		/// </summary>
		public virtual bool SupportsDirectAggregation
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Aggregates the specified sequences of values, returning the 
		/// result in a vector of a given length.
		/// </summary>
		/// <param name="values1">A vector containing the first set of values.</param>
		/// <param name="values2">A vector containing the second set of values.</param>
		/// <param name="levels">An array containing the indexes of the groups the
		/// corresponding values belong to.</param>
		/// <param name="result">The vector to which the results should be added.</param>
		/// <returns>A <see cref="Vector{T}"/> whose values are the results of the 
		/// aggregations.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="result"/> is
		/// <see langword="null"/>.</exception>
		/// <exception cref="NotSupportedException"><see cref="SupportsDirectAggregation"/> is
		/// <see langword="false"/>.</exception>
		/// <remarks>
		/// <para>This method calculates the aggregate values for a number of
		/// groups of values.</para>
		/// <para>For example, suppose the values represents the test scores of a
		/// number of students, and <paramref name="levels"/> contains the number of
		/// the class each student belongs to. The following example calculates the 
		/// average score for each class.</para>
		/// <code language="cs">
		/// var classAverages = new Vector&lt;double&gt;(numberOfClasses);
		/// Mean.AggregateInto(testScores, studentsToClass, classScores);
		/// </code>
		/// </remarks>
		public virtual
			Vector<U> AggregateInto(
			Vector<T> values1, Vector<T> values2, int[] levels, Vector<U> result)
		{
			// The default has no direct path; callers should check SupportsDirectAggregation
			// first.
			throw new NotSupportedException();
		}
		#endregion

		#region Indirect aggregation

		/// <summary>
		/// Groups both <see cref="Vector{T}"/> objects according to the
		/// specified grouping and applies the aggregator to each group, returning the result in
		/// an existing <see cref="Vector{T}"/>.
		/// </summary>
		/// <param name="values1">A vector containing the first set of values.</param>
		/// <param name="values2">A vector containing the second set of values.</param>
		/// <param name="grouping">A <see cref="IGrouping"/> object that specifies
		/// how the values are grouped.</param>
		/// <param name="result">The vector to which the results should be added.</param>
		/// <returns>A <see cref="Vector{T}"/> whose values represent aggregations.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="result"/> is
		/// <see langword="null"/>.</exception>
		/// <remarks>
		/// <para>For example, a grouping operation by month would create twelve
		/// separate groups whose values are month numbers. An aggregation with a
		/// <see cref="Covariance"/> aggregator would then produce a new vector
		/// whose values are the covariance between the values in both vectors for each month.</para>
		/// </remarks>
		public virtual
			Vector<U> AggregateInto(
			Vector<T> values1, Vector<T> values2, IGrouping grouping, Vector<U> result)
		{
			// The grouping iterates the groups and calls back into this aggregator with both
			// vectors.
			return grouping.AggregateInto<T, U>(values1, values2, this, result);
		}
		#endregion
	}
}
