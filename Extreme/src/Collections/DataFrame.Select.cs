using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Mathematics.Generic;

namespace Extreme.Collections {
	// The constructor, row selection, column mapping and aggregation that the members of
	// DataFrame.cs build on.
	public partial class DataFrame<R, C> {
		/// <summary>
		/// Creates an empty data frame: no rows and no columns.
		/// </summary>
		public DataFrame() {
			rowIndex = typeof(R) == typeof(long)
				? (Index<R>)(object)new IndexInt64(0)
				: new SmallIndex<R>(new R[0], false, false);
			columnIndex = new SmallIndex<C>(new C[0], false, false);
			currentData = new ColumnListStorage();
		}

		/// <summary>
		/// Returns a frame of the rows <paramref name="startIndex"/> to <paramref name="endIndex"/>
		/// (both included), every <paramref name="stride"/>-th one, keyed by <paramref name="index"/>.
		/// </summary>
		protected virtual DataFrame<R1, C> SelectRows<R1>(Index<R1> index, int startIndex, int endIndex, int stride) {
			return new DataFrame<R1, C>(
				currentData.Select((c) => c.GetValues(startIndex, endIndex, stride)).ToArray(),
				index, columnIndex);
		}

		/// <summary>
		/// Returns a frame whose row k is row <paramref name="rowIndexes"/>[k] of this frame, keyed
		/// by <paramref name="index"/>.
		/// </summary>
		protected virtual DataFrame<R1, C> SelectRows<R1>(Index<R1> index, int[] rowIndexes) {
			return new DataFrame<R1, C>(
				currentData.Select((c) => c.GetValues(rowIndexes)).ToArray(),
				index, columnIndex);
		}

		/// <summary>
		/// Returns a frame with the same column keys whose columns are the results of
		/// <paramref name="function"/> on the columns of this frame, keyed by
		/// <paramref name="newRowIndex"/>.
		/// </summary>
		DataFrame<R1, C> MapColumns<R1>(Index<R1> newRowIndex, Func<IVector, IVector> function) {
			return new DataFrame<R1, C>(currentData.Select(function).ToArray(), newRowIndex, columnIndex);
		}

		/// <summary>
		/// Applies the aggregator to each column: one value per column, labelled with the column
		/// keys. A column the aggregator gives no value for gets the missing value.
		/// </summary>
		public Vector<U> Aggregate<U>(AggregatorGroup<U> aggregator) {
			ArgumentCheck.NotNull(aggregator, "aggregator");
			var result = Vector<U>.Create(ColumnCount);
			for (int j = 0; j < ColumnCount; ++j) {
				U value;
				if (!aggregator.Specialize(currentData[j].ElementType).TryAggregate(currentData[j], out value))
					value = Extreme.Mathematics.ElementType<U>.MissingValue;
				result.SetValue(value, j);
			}
			result.Index = columnIndex;
			return result;
		}

		/// <summary>
		/// Applies each aggregator to each column: one row for each aggregator, keyed by its name,
		/// and one column for each column of this frame.
		/// </summary>
		public DataFrame<string, C> Aggregate<U>(AggregatorGroup<U>[] aggregators) {
			ArgumentCheck.NotNull(aggregators, "aggregators");
			var columns = new IVector[ColumnCount];
			for (int j = 0; j < ColumnCount; ++j) {
				var column = Vector<U>.Create(aggregators.Length);
				for (int i = 0; i < aggregators.Length; ++i) {
					U value;
					if (!aggregators[i].Specialize(currentData[j].ElementType).TryAggregate(currentData[j], out value))
						value = Extreme.Mathematics.ElementType<U>.MissingValue;
					column.SetValue(value, i);
				}
				columns[j] = column;
			}
			var rowKeys = Index.Create(ArrayUtilities.ConvertAll(aggregators, (a) => a.Name));
			return new DataFrame<string, C>(columns, rowKeys, columnIndex);
		}

		/// <summary>
		/// Aggregates each column over the groups: one row for each group, keyed by the group
		/// keys, and one column for each column of this frame.
		/// </summary>
		public DataFrame<R1, C> AggregateBy<R1, T>(IGrouping grouping, AggregatorGroup<T> aggregator) {
			ArgumentCheck.NotNull(grouping, "grouping");
			ArgumentCheck.NotNull(aggregator, "aggregator");
			var columns = new IVector[ColumnCount];
			for (int j = 0; j < ColumnCount; ++j)
				columns[j] = aggregator.Specialize(currentData[j].ElementType)
					.AggregateInto(currentData[j], grouping, (Vector<T>)null);
			return new DataFrame<R1, C>(columns, grouping.Index as Index<R1>, columnIndex);
		}
	}
}
