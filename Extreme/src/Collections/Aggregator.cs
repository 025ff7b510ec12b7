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
	/// Performs an aggregation on the values of a vector.
	/// </summary>
	/// <typeparam name="T">The domain type. This is the type of the
	/// individual values.</typeparam>
	/// <typeparam name="U">The range type. This is the type of the
	/// aggregated result.</typeparam>
	/// <remarks>An aggregation uses all the values in a vector to compute
	/// a single result.</remarks>
	public abstract class Aggregator<T, U> : IAggregator<U>, IAggregator
	{
		#region Abstract methods

		/// <summary>
		/// Determines if the specified sequence of values can be aggregated.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
		/// <param name="result">Contains the aggregrated result.</param>
		/// <returns><see langword="true" /> if the values could be aggregated; otherwise, <see langword="false"/>.</returns>
		public abstract bool TryAggregate(Vector<T> values, out U result);
		#endregion // Abstract methods

		#region Methods

		#region Accumulator methods

		/// <summary>
		/// Tries to return an <see cref="IAccumulator{T, U}"/> object that can
		/// be used to accumulate values incrementally.
		/// </summary>
		/// <param name="canRemove"><see langword="true"/> if the caller wants
		/// the accumulator to be able to remove values; otherwise, <see langword="false"/>.</param>
		/// <param name="accumulator">Contains the <see cref="IAccumulator{T, U}"/> that can be used
		/// to accumulate values.</param>
		/// <returns><see langword="true"/> if the aggregator supports accumulation;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>
		/// <para>Classes that derive from <see cref="Aggregator{T,U}"/> can override
		/// this method to provide accumulator support.</para>
		/// <para>This methods in this class always set <paramref name="accumulator"/> to
		/// <see langword="null"/> and returns <see langword="false"/>.</para>
		/// </remarks>
		public virtual
			bool TryGetAccumulator(
			bool canRemove,
			out IAccumulator<T, U> accumulator)
		{
			// The base class offers no incremental accumulation, so callers must fall back to
			// aggregating whole vectors.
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
		public static implicit operator Aggregator<T, U>(Func<Vector<T>, U> f)
		{
			// The returned aggregator wraps the delegate as given; nothing here checks it for
			// null.
			return new DelegateAggregator(f);
		}

		/// <summary>
		/// This wrapper applies the delegate to the whole vector.
		/// </summary>
		internal class DelegateAggregator
			: Aggregator<T, U>
		{
			Func<Vector<T>, U> _f;
			public DelegateAggregator(Func<Vector<T>, U> f)
			{
				_f = f;
			}

			public override bool TryAggregate(Vector<T> values, out U result)
			{
				result = _f(values);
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
				// When false, empty groups are treated as having no value instead of a default
				// result.
				return false;
			}
		}

		bool IAggregator<U>.TryAggregate(IVector values, out U result)
		{
			// The untyped vector is viewed as a Vector of T before the typed overload runs, so a
			// vector whose element type does not match T fails here.
			return TryAggregate(values.As<T>(), out result);
		}

		bool IAggregator<U>.TryAggregate(IVector values, Array1D<int> indexes, int length, out U result)
		{
			return TryAggregate(values.As<T>(), indexes, length, out result);
		}

		bool IAggregator<U>.TryAggregate(IVector values, int startIndex, int endIndex, out U result)
		{
			return TryAggregate(values.As<T>(), startIndex, endIndex, out result);
		}

		IVector IAggregator.AggregateInto(IVector values, IGrouping grouping, IVector result)
		{
			// A null result is passed through as null so the grouping can allocate the output
			// vector itself.
			return AggregateInto(values.As<T>(), grouping, result == null ? null : result.As<U>());
		}

		Vector<U> IAggregator<U>.AggregateInto(IVector values, IGrouping grouping, Vector<U> result)
		{
			return AggregateInto(values.As<T>(), grouping, result);
		}
		#endregion // IAggregator<T> Members

		#region Methods

		/// <summary>
		/// Tries to aggregate the specified values.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
		/// <param name="checkForMissingValues"><see langword="true"/> if missing values
		/// should be checked for and excluded; otherwise, <see langword="false"/>.</param>
		/// <param name="result">Contains the result of the aggregation.</param>
		/// <returns><see langword="true"/> if the aggregation was successful;
		/// otherwise, <see langword="false"/>.</returns>
		public virtual bool TryAggregate(
			IEnumerable<T> values, bool checkForMissingValues, out U result)
		{
			// The sequence is copied into a new vector and checkForMissingValues is not used here,
			// so missing values are excluded only where the vector overload does so.
			return TryAggregate(
				Vector<T>.Create(values.ToArray()), out result);
		}

		/// <summary>
		/// Tries to aggregate the specified values.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
		/// <param name="indexes">An array containing the indexes of the 
		/// values to be included.</param>
		/// <param name="length">The number of elements, in <paramref name="indexes"/>,
		/// to be included.</param>
		/// <param name="result">Contains the result of the aggregation.</param>
		/// <returns><see langword="true"/> if the aggregation was successful;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>
		/// <para>This overload is used when an aggregation operation must be
		/// performed on a subset of the values of the vector. The <paramref name="indexes"/>
		/// argument contains the indexes of the values that must be included.</para>
		/// <para>This is used when a vector is grouped, or when only a portion of
		/// a vector must be aggregated.</para>
		/// </remarks>
		public virtual bool TryAggregate(
			Vector<T> values, Array1D<int> indexes, int length, out U result)
		{
			// Only the first length entries of indexes are used; the remaining capacity of the
			// array is ignored.
			return TryAggregate(
				values[indexes.ToArray(length)], out result);
		}

		/// <summary>
		/// Tries to aggregate the specified values.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
		/// <param name="startIndex">The index of the first value to be included
		/// in the aggregation.</param>
		/// <param name="endIndex">The index of the last value to be included
		/// in the aggregation.</param>
		/// <param name="result">Contains the result of the aggregation.</param>
		/// <returns><see langword="true"/> if the aggregation was successful;
		/// otherwise, <see langword="false"/>.</returns>
		/// <remarks>This overload is used when only a slice of a vector
		/// must be included in the aggregration.</remarks>
		public virtual bool TryAggregate(
			Vector<T> values, int startIndex, int endIndex, out U result)
		{
			// Both bounds are inclusive, so startIndex 2 and endIndex 4 aggregate three values.
			return TryAggregate(
				values.GetSubvector(startIndex, endIndex), out result);
		}
		#endregion // Methods

		#region Aggregating groups of vectors

		/// <summary>
		/// Groups the <see cref="Vector{T}"/> according to the
		/// specified groupings and applies the aggregator to each group.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
		/// <param name="grouping">A <see cref="IGrouping"/> object that defines
		/// how to group the values.</param>
		/// <returns>A <see cref="Vector{T}"/> whose values represent the aggregations.</returns>
		/// <exception cref="ArgumentException"><paramref name="values"/> does not have the same
		/// <see cref="ArrayBase.Length"/> as the
		/// grouping.</exception>
		/// <remarks>
		/// <para>For example, a grouping operation by month would create twelve
		/// separate groups whose values are month numbers. An aggregation with a
		/// <see cref="Mean"/> aggregator would then produce a new vector
		/// whose values are the average of each month.</para>
		/// </remarks>
		public Vector<U> Aggregate(Vector<T> values, IGrouping grouping)
		{
			// A null result lets the grouping create a new output vector.
			return AggregateInto(values, grouping, null);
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
				// Derived classes that override the levels-based AggregateInto must also return
				// true here.
				return false;
			}
		}

		/// <summary>
		/// Aggregates the specified sequence of values, returning the 
		/// result in a vector of a given length.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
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
			Vector<U> AggregateInto(Vector<T> values, int[] levels, Vector<U> result)
		{
			// The default implementation has no direct path; callers should check
			// SupportsDirectAggregation first.
			throw new NotSupportedException();
		}
		#endregion

		#region Indirect aggregation

		/// <summary>
		/// Groups the <see cref="Vector{T}"/> according to the
		/// specified grouping and applies the aggregator to each group, returning the result in
		/// an existing <see cref="Vector{T}"/>.
		/// </summary>
		/// <param name="values">The values of the vector to be aggregated.</param>
		/// <param name="grouping">A <see cref="IGrouping"/> object that specifies
		/// how the values are grouped.</param>
		/// <param name="result">The vector to which the results should be added.</param>
		/// <returns>A <see cref="Vector{T}"/> whose values represent aggregations.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="result"/> is
		/// <see langword="null"/>.</exception>
		/// <remarks>
		/// <para>For example, a grouping operation by month would create twelve
		/// separate groups whose values are month numbers. An aggregation with a
		/// <see cref="Mean"/> aggregator would then produce a new vector
		/// whose values are the average of each month.</para>
		/// </remarks>
		public virtual Vector<U> AggregateInto(Vector<T> values, IGrouping grouping, Vector<U> result)
		{
			// The grouping drives the per-group iteration and calls back into this aggregator for
			// each group.
			return grouping.AggregateInto<T, U>(values, this, result);
		}
		#endregion
	}
}
