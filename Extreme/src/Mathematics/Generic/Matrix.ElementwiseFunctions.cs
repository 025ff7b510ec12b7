using System;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.ComponentModel;

namespace Extreme.Mathematics.Generic
{
	/// <summary>
	/// Represents a matrix.
	/// </summary>
	/// <remarks>
	/// <para>This class represents a matrix, a rectangular one- or
	/// two-dimensional array of type <typeparamref name="T"/>.
	/// It is the base for the implementation of various different kinds
	/// of matrices such as dense and sparse matrices.</para>
	/// <para>Matrices are indexed like <see cref="Array">arrays</see> in C#,
	/// where the first element has an index of zero. The first dimension
	/// is called the row dimension, and the second dimension is the column
	/// dimension.</para>
	/// <para>The semantics of this class is similar to that of the matrix
	/// implementations in MATLAB and R.</para>
	/// </remarks>
	public abstract partial class Matrix<T> :
		LinearOperator<T>,
		IFormattable,
		IDisposable,
		ISummarizable,
		IEquatable<Matrix<T>>
    {
		/// <summary>
		/// Returns the value at the specified position.
		/// </summary>
		/// <param name="row">The zero-based row index of the value.</param>
		/// <param name="column">The zero-based column index of the value.</param>
		/// <returns>
		/// The value at the specified position.
		/// </returns>
		public abstract T GetValue(int row, int column);

		/// <summary>
		/// Specifies a value at the specified matrix position.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <param name="row">The zero-based row index.</param>
		/// <param name="column">The zero-based column index.</param>
		public abstract void SetValue(T value, int row, int column);

	    /// <summary>
	    /// Builds a new matrix whose rows and columns are picked by position from this one. A null
	    /// specification keeps that dimension unchanged; a negative entry yields a row or column
	    /// filled with metaData.BB instead of source values. With both specifications null, the
	    /// current instance itself is returned, not a copy.
	    /// </summary>
	    internal Matrix<T> Reindex(int[] rowSpecification, int[] columnSpecification)
	    {
	        if (rowSpecification != null)
	        {
	            if (columnSpecification != null)
	            {
	                // Both row and column specifications given:
	                var result = Create(rowSpecification.Length, columnSpecification.Length);
	                // Every element of a row or column whose specification entry is negative
	                // receives this value.
	                var zero = metaData.BB;
	                // Writes go straight into the backing array of the new result, starting at its
	                // storage offset. This assumes column-major storage with a leading dimension
	                // equal to the result's row count.
	                var destination = result.Storage.Values;
	                var destinationIndex = result.Storage.Offset;

	                // Fills the result one column at a time so that destinationIndex advances
	                // through the storage contiguously. Each column writes exactly
	                // rowSpecification.Length elements.
	                for (int c = 0; c < columnSpecification.Length; c++)
	                {
	                    // Marks where the current column ends in storage. For example, with an
	                    // offset of 0 and 3 selected rows, column 2 covers indexes 6 to 8.
	                    int end = destinationIndex + rowSpecification.Length;
	                    int s = columnSpecification[c];
	                    // A negative column entry writes the fill value down the whole column and
	                    // skips the row lookups entirely.
	                    if (s < 0)
	                    {
	                        for (; destinationIndex < end; destinationIndex++)
	                            destination[destinationIndex] = zero;
	                    }
	                    else
	                    {
	                        for (int r = 0; r < rowSpecification.Length; r++)
	                        {
	                            int d = rowSpecification[r];
	                            // A negative row entry inside a selected column also yields the
	                            // fill value, so missing rows and missing columns are handled
	                            // independently.
	                            destination[destinationIndex++] = d < 0 ? zero : GetValue(d, s);
	                        }
	                    }
	                }

	                // The result has exactly the requested shape, and duplicate entries in either
	                // specification give repeated rows or columns.
	                return result;
	            }
	            else
	            {
	                // Only rows specification given:
	                var result = Create(rowSpecification.Length, ColumnCount);
	                var zero = metaData.BB;
	                var destination = result.Storage.Values;
	                var destinationIndex = result.Storage.Offset;

	                // destinationIndex tracks the start of each result row. Because storage is
	                // column-major, the element in column c of that row lies c * result.RowCount
	                // further on.
	                for (int r = 0; r < rowSpecification.Length; r++, destinationIndex++)
	                {
	                    int s = rowSpecification[r];
	                    if (s < 0)
	                    {
	                        // A negative entry writes the fill value across every column of this
	                        // result row.
	                        for (int c = 0; c < ColumnCount; c++)
	                            destination[destinationIndex + c * result.RowCount] = zero;
	                    }
	                    else
	                    {
	                        // Columns are strided rather than contiguous in this branch. For
	                        // example, with 4 result rows, row 1's element in column 2 sits at
	                        // offset + 1 + 2*4 = offset + 9.
	                        for (int c = 0; c < ColumnCount; c++)
	                            destination[destinationIndex + c * result.RowCount] = GetValue(s, c);
	                    }
	                }

	                // The result keeps this matrix's column count and has one row for each
	                // specification entry.
	                return result;
	            }
	        }
	        else
	        {
	            if (columnSpecification != null)
	            {
	                // Only column specification given:
	                var result = Create(RowCount, columnSpecification.Length);
	                var zero = metaData.BB;
	                var destination = result.Storage.Values;
	                var destinationIndex = result.Storage.Offset;

	                // Each result column is a contiguous block of RowCount elements, so a whole
	                // source column can be copied as one unit.
	                for (int c = 0; c < columnSpecification.Length; c++)
	                {
	                    // The end of the current column block. It is set before the branch, so
	                    // both paths leave destinationIndex at the same place.
	                    int end = destinationIndex + RowCount;
	                    int d = columnSpecification[c];
	                    if (d < 0)
	                    {
	                        for (; destinationIndex < end; destinationIndex++)
	                            destination[destinationIndex] = zero;
	                    }
	                    else
	                    {
	                        // CopyTo does not move destinationIndex forward, so the index is
	                        // advanced by hand on the next line to stay aligned with the next
	                        // column.
	                        GetColumn(d).CopyTo(destination, destinationIndex);
	                        destinationIndex = end;
	                    }
	                }

	                return result;
	            }
	            else
	            {
	                // The same instance is returned, not a copy. Later writes to the returned
	                // matrix therefore change this matrix.
	                return this;
	            }
	        }
	    }

	    /// <summary>
	    /// Fetches the row index as a typed index. It throws InvalidOperationException when there
	    /// is no row index, and InvalidCastException when the index is not keyed by TKey. Callers
	    /// never receive null from it.
	    /// </summary>
	    private Index<TKey> GetRowIndex<TKey>()
        {
            var idx = RowIndex;
            if (ReferenceEquals(idx, null))
                throw new InvalidOperationException("The matrix does not have a row index.");
            var index = idx as Index<TKey>;
            if (ReferenceEquals(index, null))
                throw new InvalidCastException();
            return index;
        }

        /// <summary>
        /// Column counterpart of GetRowIndex, with the same two failure modes.
        /// </summary>
        private Index<TKey> GetColumnIndex<TKey>()
        {
            var idx = ColumnIndex;
            if (ReferenceEquals(idx, null))
                throw new InvalidOperationException("The matrix does not have a column index.");
            var index = idx as Index<TKey>;
            if (ReferenceEquals(index, null))
                throw new InvalidCastException();
            return index;
        }

        /// <summary>
        /// Returns the value that corresponds to the specified row and column name
        /// pair.
		/// </summary>
		/// <returns>
		/// The value.
		/// </returns>
        public T GetValue<R, C>(R rowKey, C columnKey)
        {
            // GetRowIndex and GetColumnIndex already throw rather than return null, so the null
            // checks that follow never trigger.
            var rowIndex = GetRowIndex<R>();
            if (ReferenceEquals(rowIndex, null))
                throw new InvalidCastException();
            var columnIndex = GetColumnIndex<C>();
            if (ReferenceEquals(columnIndex, null))
                throw new InvalidCastException();

            int row, column;

            // The column key is looked up only if the row key was found, because the &&
            // short-circuits.
            if (rowIndex.TryLookup(rowKey, out row) && columnIndex.TryLookup(columnKey, out column))
                return this[row, column];
            else
                return metaData.BB;
        }

        /// <summary>
        /// Lets you set the value that corresponds to the specified column
        /// name pair.
        /// </summary>
        public void SetValue<R, C>(T value, R rowKey, C columnKey)
        {
            var rowIndex = GetRowIndex<R>();
            if (ReferenceEquals(rowIndex, null))
                throw new InvalidCastException();
            var columnIndex = GetColumnIndex<C>();
            if (ReferenceEquals(columnIndex, null))
                throw new InvalidCastException();

            int row, column;
            // Unlike GetValue, a key that is not found throws here, so no write is ever silently
            // dropped.
            if (rowIndex.TryLookup(rowKey, out row) && columnIndex.TryLookup(columnKey, out column))
                this[row, column] = value;
            else
                throw new KeyNotFoundException();
        }

        /// <summary>
        /// The meaning of a key that is not found depends on Index.Lookup; no check is made here
        /// before the position is passed to GetRow.
        /// </summary>
        public Vector<T> GetRow<R>(R key)
        {
            var rowIndex = GetRowIndex<R>();
            return GetRow(rowIndex.Lookup(key));
        }

        /// <summary>
        /// LookupNearest resolves a key that is not present to a neighbouring entry in the given
        /// direction.
        /// </summary>
        public Vector<T> GetNearestRow<R>(R key, Direction direction)
        {
            var rowIndex = GetRowIndex<R>();
            return GetRow(rowIndex.LookupNearest(key, direction));
        }

        /// <summary>
        /// Selects rows by key, in the order the keys are enumerated. Duplicate keys give repeated
        /// rows.
        /// </summary>
        public Matrix<T> GetRows<R>(IEnumerable<R> keys)
        {
            if (ReferenceEquals(keys, null))
                throw new ArgumentNullException("keys");

            var index = GetRowIndex<R>();
            // Keys are turned into positions once. The selection then goes through the
            // integer-keyed GetRows overload.
            int[] specification = index.Lookup(keys);
            var labels = index[specification];
            return GetRows<int>(specification);
        }

        public Matrix<T> GetNearestRows<R>(
            IEnumerable<R> keys,
            Direction direction)
        {
            if (ReferenceEquals(keys, null))
                throw new ArgumentNullException("keys");

            var index = GetRowIndex<R>();
            int[] specification = index.LookupNearest(keys, direction);
            var labels = index[specification];
            return GetRows<int>(specification);
        }

        public Vector<T> GetColumn<C>(C key)
        {
            var columnIndex = GetColumnIndex<C>();
            return GetColumn(columnIndex.Lookup(key));
        }

        public Vector<T> GetNearestColumn<C>(C key, Direction direction)
        {
            var columnIndex = GetColumnIndex<C>();
            return GetColumn(columnIndex.LookupNearest(key, direction));
        }

        /// <summary>
        /// Column counterpart of GetRows, selecting by column key in enumeration order.
        /// </summary>
        public Matrix<T> GetColumns<C>(IEnumerable<C> keys)
        {
            if (ReferenceEquals(keys, null))
                throw new ArgumentNullException("keys");

            var index = GetColumnIndex<C>();
            int[] specification = index.Lookup(keys);
            var labels = index[specification];
            return GetColumns<int>(specification);
        }

        public Matrix<T> GetNearestColumns<C>(
            IEnumerable<C> keys,
            Direction direction)
        {
            if (ReferenceEquals(keys, null))
                throw new ArgumentNullException("keys");

            var index = GetColumnIndex<C>();
            int[] specification = index.LookupNearest(keys, direction);
            var labels = index[specification];
            return GetColumns<int>(specification);
        }

		/// <summary>
		/// Wraps the delegate in an AggregatorGroup so it follows the same aggregation path as the
		/// built-in aggregators.
		/// </summary>
		public Vector<U> AggregateColumns<U>(Func<Vector<T>, U> aggregator)
		{
			return AggregateColumns(new AggregatorGroup<U>.FunctionAggregatorGroup<T>(aggregator));
		}

        /// <summary>
        /// Groups the columns by the values in the column found by groupingColumnKey, then
        /// aggregates every column, including that grouping column, within each group.
        /// </summary>
        public Matrix<U> AggregateColumnsBy<C, U>(C groupingColumnKey, Func<Vector<T>, U> aggregator)
        {
            var columnIndex = GetColumnIndex<C>();
            var position = columnIndex.Lookup(groupingColumnKey);

            // A position below zero from Lookup means the key was not found, and that is reported
            // as KeyNotFoundException.
            if (position < 0)
                throw new KeyNotFoundException();

            // The grouping is built from the values of this matrix's own column, so the groups are
            // the distinct values of type T.
            var grouping = Grouping.Group((IList<T>)GetColumn(position));
            return AggregateColumnsBy<U>((IGrouping)grouping,
                new AggregatorGroup<U>.FunctionAggregatorGroup<T>(aggregator));
        }

        public Matrix<U> AggregateColumnsBy<C, U>(C groupingColumnKey, AggregatorGroup<U> aggregator)
        {
            var columnIndex = GetColumnIndex<C>();
            var position = columnIndex.Lookup(groupingColumnKey);

            if (position < 0)
                throw new KeyNotFoundException();

            var grouping = Grouping.Group((IList<T>)GetColumn(position));
            return AggregateColumnsBy<U>((IGrouping)grouping, aggregator);
        }

        /// <summary>
        /// The grouping vector supplies one key per element. Its length is checked against
        /// ColumnCount before grouping.
        /// </summary>
        public Matrix<U> AggregateColumnsBy<K, U>(IList<K> groupingVector, AggregatorGroup<U> aggregator)
        {
            if (groupingVector.Count != ColumnCount)
                throw new DimensionMismatchException(DimensionType.Length, "groupingVector", DimensionType.Column);
            var grouping = Grouping.Group(groupingVector);
            return AggregateColumnsBy<U>((IGrouping)grouping, aggregator);
        }

        /// <summary>
        /// The result has one row per group and one column per source column. Each column is
        /// aggregated separately over the groups.
        /// </summary>
        public Matrix<U> AggregateColumnsBy<U>(IGrouping grouping, AggregatorGroup<U> aggregator)
        {
            // The aggregator is specialized once for the element type and then reused for every
            // column.
            var specializedAggregator = aggregator.Specialize(typeof(T));
            var result = Matrix<U>.Create(grouping.Count, ColumnCount);

            for (int c = 0; c < ColumnCount;c++)
            {
                specializedAggregator.AggregateInto(Columns[c], grouping, result.Columns[c]);
            }

            // Labels the result: group keys become the row index, and the source column index is
            // carried over unchanged.
            result.FinishResultWithLabels(grouping.Index, ColumnIndex);

            return result;
        }

		public Vector<U> AggregateRows<U>(Func<Vector<T>, U> aggregator)
		{
			return AggregateRows(new AggregatorGroup<U>.FunctionAggregatorGroup<T>(aggregator));
		}

        /// <summary>
        /// Row counterpart of AggregateColumnsBy, grouping on the values in the row found by
        /// groupingRowKey.
        /// </summary>
        public Matrix<U> AggregateRowsBy<R, U>(R groupingRowKey, Func<Vector<T>, U> aggregator)
        {
            var rowIndex = GetRowIndex<R>();
            var position = rowIndex.Lookup(groupingRowKey);

            if (position < 0)
                throw new KeyNotFoundException();

            var grouping = Grouping.Group((IList<T>)GetRow(position));
            return AggregateRowsBy<U>((IGrouping)grouping,
                new AggregatorGroup<U>.FunctionAggregatorGroup<T>(aggregator));
        }

        public Matrix<U> AggregateRowsBy<C, U>(C groupingRowKey, AggregatorGroup<U> aggregator)
        {
            var rowIndex = GetRowIndex<C>();
            var position = rowIndex.Lookup(groupingRowKey);

            if (position < 0)
                throw new KeyNotFoundException();

            var grouping = Grouping.Group((IList<T>)GetRow(position));
            return AggregateRowsBy<U>((IGrouping)grouping, aggregator);
        }

        /// <summary>
        /// The grouping vector must have exactly one entry per row.
        /// </summary>
        public Matrix<U> AggregateRowsBy<K, U>(IList<K> groupingVector, AggregatorGroup<U> aggregator)
        {
            if (groupingVector.Count != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "groupingVector", DimensionType.Row);
            var grouping = Grouping.Group(groupingVector);
            return AggregateRowsBy<U>((IGrouping)grouping, aggregator);
        }

        /// <summary>
        /// The result is created as RowCount by groups, and row c of the source is aggregated into
        /// row c of the result.
        /// </summary>
        public Matrix<U> AggregateRowsBy<U>(IGrouping grouping, AggregatorGroup<U> aggregator)
        {
            var specializedAggregator = aggregator.Specialize(typeof(T));
            // The shape is RowCount by grouping.Count, so each source row is aggregated into a
            // result row with one entry per group.
            var result = Matrix<U>.Create(RowCount, grouping.Count);

            for (int c = 0; c < RowCount; c++)
            {
                specializedAggregator.AggregateInto(Rows[c], grouping, result.Rows[c]);
            }

            // This matrix's row index is carried over, and the group keys become the column
            // index.
            result.FinishResultWithLabels(RowIndex, grouping.Index);

            return result;
        }

        /// <summary>
        /// Replaces all missing values with the specified value.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
		/// A matrix that represents the current matrix with 
		/// all missing values replaced with the specified value.
		/// </returns>
        public Matrix<T> FillMissingValuesInto(T value, Matrix<T> result)
        {
            // With no result supplied, a clone is filled and returned, and this matrix is left
            // unchanged. A supplied result first receives a copy of every element.
            if (result == null)
            {
                result = Clone();
            }
            else
            {
                result.EnsureWritable();
                CopyTo(result);
            }

            // When this matrix's options say missing values are not tracked, no element is
            // inspected, and the copy is returned with only its flag cleared.
            if (Attributes.CheckForMissingValues)
            {
                for (int r = 0; r < RowCount; r++)
                    for (int c = 0; c < ColumnCount; c++)
                    {
                        // Missing positions are tested on this matrix, not on result. This also
                        // works when result is this matrix, because CopyTo runs first.
                        if (IsMissing(r, c))
                            result.SetValue(value, r, c);
                    }
            }

            // After filling, the result is marked as not needing missing-value checks, so later
            // calls on it skip the scan.
            result.Attributes = result.Attributes.WithMissingValueCheck(false);

            return result;
        }

        /// <summary>
        /// Replaces all missing value with the specified value.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <returns>
		/// A reference to the current instance.
		/// </returns>
        /// <remarks>
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </remarks>
        public Matrix<T> FillMissingValuesInPlace(T value)
        {
			// Passing this as the result makes the copy step copy the matrix onto itself before
			// filling.
			return FillMissingValuesInto(value, this);
        }

		/// <summary>
		/// Replaces all missing values in this matrix with the corresponding value in the specified
		/// vector.
		/// </summary>
		/// <param name="values">The vector containing the replacement values.</param>
		/// <param name="dimension">The dimension of the data that is to be interpreted as series of values.
		/// If this parameter is <see cref="DimensionType.Row"/>, the length of the vector must match the number 
		/// of rows. The matrix is treated as series of rows. 
		/// If it is <see cref="DimensionType.Column"/>, the length of the vector must match the 
		/// number of columns, and the method is called for each column.</param>
		/// <param name="result">An optional result matrix.</param>
		public Matrix<T> FillMissingValuesInto(Vector<T> values, DimensionType dimension, Matrix<T> result)
		{
			// Same result handling as the scalar overload: either a clone is made, or the supplied
			// matrix is overwritten with a copy first.
			if (result == null)
			{
				result = Clone();
			}
			else
			{
				result.EnsureWritable();
				CopyTo(result);
			}

            // Unlike the scalar overload, this early return leaves the result's missing-value flag
            // as it was.
            if (!this.Attributes.CheckForMissingValues)
                return result;

			int i;
			switch (dimension)
			{
				case DimensionType.Row:
					// Each row i uses values[i] as its fill value, so there must be one value per
					// row.
					if (values.Length != RowCount)
						throw new DimensionMismatchException(DimensionType.Length, "values", DimensionType.Row);

					for (i = 0; i < RowCount; i++)
						GetRow(i).FillMissingValuesInto(values.GetValue(i), result.GetRow(i));
					break;
				case DimensionType.Column:
					// Each column i uses values[i] as its fill value, so the length must equal
					// ColumnCount.
					if (values.Length != ColumnCount)
						throw new DimensionMismatchException(DimensionType.Length, "values", DimensionType.Row);

					// Each column is read from this matrix and written into the matching column
					// view of result.
					for (i = 0; i < ColumnCount; i++)
						GetColumn(i).FillMissingValuesInto(values.GetValue(i), result.GetColumn(i));
					break;
				default:
					// Only Row and Column are accepted as dimensions.
					throw new ArgumentOutOfRangeException("dimension");
			}

			return result;
		}

		/// <summary>
		/// Replaces the missing values of the current matrix
		/// with the values of the specified vector.
		/// </summary>
		/// <param name="values">A vector with the replacement values.</param>
		/// <param name="dimension">The dimension along which the data is interpreted
		/// as a series.</param>
		/// <returns>
		/// A reference to the current, modified matrix.
		/// </returns>
		/// <remarks>
		/// <para>If the <paramref name="dimension"/> is Row, the values of the
		/// <paramref name="values"/> are used to replace the missing values
		/// in the respective rows. If the <paramref name="dimension"/>
		/// is Column, the values are used to replace the missing values
		/// in the respective columns.</para>
		/// <para>The <paramref name="values"/> vector must have the same length
		/// as the row or column dimension, depending on the value of
		/// <paramref name="dimension"/>.</para>
		/// </remarks>
		public Matrix<T> FillMissingValuesInPlace(Vector<T> values, DimensionType dimension)
		{
			return FillMissingValuesInto(values, dimension, this);
		}

		/// <summary>
		/// Replaces the missing values of the current matrix using the specified direction
		/// to locate the nearest non-missing value in the matrix.
		/// </summary>
		/// <param name="dimension">The dimension to use in the search for the replacement value.</param>
		/// <param name="direction">The <see cref="Direction"/> to use when searching for the next non-missing value.</param>
		/// <param name="result">An optional result matrix.</param>
		/// <param name="limit">An optional maximum number of missing values to replace per series (row or column depending on 
		/// the value of <paramref name="dimension"/>).</param>
		/// <returns>
		/// An result matrix with the replaced values.
		/// </returns>
		public Matrix<T> FillMissingValuesInto(DimensionType dimension, Direction direction, Matrix<T> result, int limit = 1073741824)
		{
			// Copies first so that elements that are not missing keep their values in result.
			if (result == null)
			{
				result = Clone();
			}
			else
			{
				result.EnsureWritable();
				CopyTo(result);
			}

            // Without missing-value tracking there is nothing to fill, so the plain copy is
            // returned.
            if (!this.Attributes.CheckForMissingValues)
                return result;

			switch (dimension)
			{
				case DimensionType.Row:
					// Each row is filled on its own. Values never carry across rows, and limit
					// caps the number of replacements per row.
					for (int r = 0; r < RowCount; r++)
						GetRow(r).FillMissingValuesInto(direction, result.GetRow(r), limit);
					break;
				case DimensionType.Column:
					// Each column is filled on its own, with limit applying per column.
					for (int c = 0; c < ColumnCount; c++)
						GetColumn(c).FillMissingValuesInto(direction, result.GetColumn(c), limit);
					break;
				default:
					throw new ArgumentOutOfRangeException("dimension");
			}

			return result;
		}

        /// <summary>
        /// Fills this matrix in place using the default per-series limit.
        /// </summary>
        public Matrix<T> FillMissingValuesInPlace(DimensionType dimension, Direction direction)
        {
            return FillMissingValuesInto(dimension, direction, this);
        }

        /// <summary>
        /// Drops every row or column that contains at least one missing value. The current instance
        /// is returned unchanged when nothing is dropped.
        /// </summary>
        public Matrix<T> RemoveWithMissingValues(DimensionType dimension)
        {
            switch (dimension)
            {
                case DimensionType.Row:
                    {
                        var positions = new List<int>(RowCount);

                        for (int r = 0; r < RowCount; r++)
                        {
                            bool rowFound = true;
                            for (int c = 0; c < ColumnCount; c++)
                            {
                                // The scan stops at the first missing value, because one is enough
                                // to exclude the row.
                                if (this.IsMissing(r, c))
                                {
                                    rowFound = false;
                                    break;
                                }
                            }
                            if (rowFound)
                                positions.Add(r);
                        }

                        // When every row is kept, the same instance is returned rather than a
                        // copy. Otherwise the kept rows are selected by position in their original
                        // order.
                        return positions.Count == RowCount ? this : GetRows<int>(positions);
                    }
                case DimensionType.Column:
                    {
                        var positions = new List<int>(ColumnCount);

                        for (int c = 0; c < ColumnCount; c++)
                        {
                            bool columnFound = true;
                            for (int r = 0; r < RowCount; r++)
                            {
                                if (this.IsMissing(r, c))
                                {
                                    columnFound = false;
                                    break;
                                }
                            }
                            if (columnFound)
                                positions.Add(c);
                        }

                        // When every column is kept, the same instance is returned. Otherwise a
                        // new matrix of the kept columns is built.
                        return positions.Count == ColumnCount ? this : GetColumns<int>(positions);
                    }
                default:
                    throw new ArgumentOutOfRangeException("dimension");
            }
        }

        // ===========================================================================
        //   Exp, Log, Log10, Sqrt
        // ===========================================================================

        /// <summary>
        /// Calculates the natural exponent of all elements of the current matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// A matrix object representing the natural exponents of the values 
        /// in the current <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> Exp(Matrix<T> matrix)
        {
            return ExpInto(matrix, null);
        }

        /// <summary>
        /// Calculates the natural exponent of all elements of the current matrix.
        /// </summary>
        /// <returns>
        /// The current instance.
        /// </returns>
        /// <remarks>
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </remarks>
        public Matrix<T> ExpInPlace()
        {
            return ExpCore(this);
        }

        /// <summary>
        /// Calculates the natural exponent of all elements of the specified matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix object representing the natural exponents of the values 
        /// in the specified matrix.
        /// </returns>
        public static Matrix<T> ExpInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			// PrepareResult may swap matrix and result for other instances, and it returns a value that is
			// handed to the FinishResult call on the core result.
			var mm = PrepareResult(ref matrix, ref result);
			// The core operation runs on the possibly replaced matrix, and its result is passed
			// through FinishResult(mm) before being returned.
			return matrix.ExpCore(result).FinishResult(mm);
        }

		/// <summary>
		/// Calculates the natural exponent of all elements of the current matrix
		/// in a specified result matrix.
		/// </summary>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
		/// A matrix object representing the natural exponents of the values 
		/// in the current instance.
		/// </returns>
		protected virtual Matrix<T> ExpCore(Matrix<T> result)
        {
            // Applies the exponent to each element. Derived types may override this for their own
            // storage.
            return MapInto(Operations<T>.Exp, result);
        }

        /// <summary>
        /// Calculates the natural logarithm of the values of the current matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// A matrix object representing the natural logarithms of the values 
        /// in the current <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> Log(Matrix<T> matrix)
        {
            return LogInto(matrix, null);
        }

        /// <summary>
        /// Calculates the natural logarithm of the values of the current matrix.
        /// </summary>
        /// <returns>
        /// The current instance.
        /// </returns>
        /// <remarks>
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </remarks>
        public Matrix<T> LogInPlace()
        {
            return LogCore(this);
        }

        /// <summary>
        /// Calculates the natural logarithm of the values of the specified matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix object representing the natural logarithms of the values 
        /// in the specified matrix.
        /// </returns>
        public static Matrix<T> LogInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			return matrix.LogCore(result).FinishResult(mm);
        }

		/// <summary>
		/// Calculates the natural logarithm of the values of this matrix
		/// in a specified result matrix.
		/// </summary>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
		/// A matrix object representing the natural logarithms of the values 
		/// in the current instance.
		/// </returns>
		protected virtual Matrix<T> LogCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Log, result);
        }

        /// <summary>
        /// Calculates the base-10 logarithm of the values of the current matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// A matrix object representing the base-10 logarithms of the values 
        /// in the specified matrix.
        /// </returns>
        public static Matrix<T> Log10(Matrix<T> matrix)
        {
            return Log10Into(matrix, null);
        }

        /// <summary>
        /// Calculates the common logarithm of all elements of the current matrix.
        /// </summary>
        /// <returns>
        /// The current instance.
        /// </returns>
        /// <remarks>
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </remarks>
        public Matrix<T> Log10InPlace()
        {
            return Log10Core(this);
        }

        /// <summary>
        /// Calculates the base-10 logarithm of the values of the current matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix object representing the base-10 logarithms of the values 
        /// in the specified <paramref name="matrix"/>.
        /// </returns>
		public static Matrix<T> Log10Into(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			return matrix.Log10Core(result).FinishResult(mm);
        }

		/// <summary>
		/// Calculates the base-10 logarithm of the values of this instance
		/// in a specified result matrix.
		/// </summary>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
		/// A matrix object representing the base-10 logarithms of the values 
		/// in the current instance.
		/// </returns>
		protected virtual Matrix<T> Log10Core(Matrix<T> result)
        {
            // Uses the change of base log10(x) = ln(x) / ln(10). For example, ln(100) / ln(10) =
            // 4.605 / 2.303 = 2.
            var two = Operations<T>.FromInt32(10);
            var log2 = Operations<T>.Log(two);
            // The natural logarithm is written into result first and then divided in place, which
            // avoids a second matrix.
            return LogCore(result).DivideInPlace(log2);
        }

        /// <summary>
        /// Calculates the logarithm with the specified base for the values 
        /// of the current matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="newBase">The logarithm base.</param>
        /// <returns>
        /// A matrix object representing the logarithms of the values 
        /// in the specified matrix with the specified base.
        /// </returns>
        public static Matrix<T> Log(Matrix<T> matrix, T newBase)
        {
            return LogInto(matrix, newBase, null);
        }

        /// <summary>
        /// Calculates the logarithm of the values of the current matrix with the 
		/// specified base.
        /// </summary>
        /// <param name="newBase">The logarithm base.</param>
        /// <returns>
        /// The current instance.
        /// </returns>
        /// <remarks>
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </remarks>
        public Matrix<T> LogInPlace(T newBase)
        {
            return LogCore(newBase, this);
        }

        /// <summary>
        /// Calculates the logarithm with the specified base of the values of 
        /// the specified matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
		/// <param name="newBase">The base of the logarithm.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix object representing the logarithms of the values 
        /// in the specified <paramref name="matrix"/> with the specified base.
        /// </returns>
		public static Matrix<T> LogInto(Matrix<T> matrix, T newBase, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			return matrix.LogCore(newBase, result).FinishResult(mm);
        }

		/// <summary>
		/// Calculates the logarithm with the specified base of the values of 
		/// the current matrix.
		/// </summary>
		/// <param name="newBase">The base of the logarithm.</param>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
		/// A matrix object representing the logarithms of the values 
		/// in the current instance with the specified base.
		/// </returns>
		protected virtual Matrix<T> LogCore(T newBase, Matrix<T> result)
        {
            // Change of base: log_b(x) = ln(x) / ln(b). For example, with b = 2 and x = 8, 2.079 /
            // 0.693 = 3.
            var logNewBase = Operations<T>.Log(newBase);
            return LogCore(result).DivideInPlace(logNewBase);
        }

        // ===========================================================================
        //   ElementwisePow
        // ===========================================================================

        /// <summary>
        /// Computes the left matrix raised to the power of the right matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
        /// <returns>
        /// A matrix with the elements of the <paramref name="left"/> matrix raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[SpecialName]
        public static Matrix<T> op_DotMultiplyMultiply(Matrix<T> left, Matrix<T> right)
        {
            return ElementwisePow(left, right);
        }

        /// <summary>
        /// Computes the left matrix raised to the power of the right matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
        /// <returns>
        /// A matrix with the elements of the <paramref name="left"/> matrix raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
        public static Matrix<T> ElementwisePow(Matrix<T> left, Matrix<T> right)
        {
            return ElementwisePowInto(left, right, null);
        }

        /// <summary>
        /// Computes the left matrix raised to the power of the right matrix
        /// and stores them in a specified result matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
		/// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the <paramref name="left"/> matrix raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
        public static Matrix<T> ElementwisePowInto(Matrix<T> left, Matrix<T> right, Matrix<T> result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            if (ReferenceEquals(right, null))
                throw new ArgumentNullException("right");

            // The operand with the higher Precedence performs the operation. The argument order
            // passed to Pow stays left-then-right either way, so the results do not depend on
            // which operand dispatches.
            if (left.Precedence >= right.Precedence)
            {
                return left.ElementwisePowAsLeftCore(right, result);
            }
            else
            {
                return right.ElementwisePowAsRightCore(left, result);
            }
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the elements of the specified matrix and retains 
		/// the results in the current matrix.
        /// </summary>
        /// <param name="exponent">A matrix.</param>
		/// <returns>A reference to the current instance.</returns>
        public virtual Matrix<T> ElementwisePowInPlace(Matrix<T> exponent)
        {
			if (ReferenceEquals(exponent, null))
                throw new ArgumentNullException("matrix");

			// Dispatches the same way as ElementwisePowInto, but always writes into this instance.
			if (Precedence >= exponent.Precedence)
				return ElementwisePowAsLeftCore(exponent, this);
			else
				return exponent.ElementwisePowAsRightCore(this, this);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the elements of the specified matrix and stores 
        /// them in a specified matrix.
        /// </summary>
        /// <param name="right">A matrix.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the corresponding elements of the
		/// <paramref name="right"/> matrix.
        /// </returns>
        protected virtual Matrix<T> ElementwisePowAsLeftCore(Matrix<T> right, Matrix<T> result)
        {
            return MapInto(Operations<T>.Pow, this, right, result);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the elements of the specified matrix and stores 
        /// them in a specified matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the <paramref name="left"/> matrix raised to 
        /// the power of the corresponding elements of the
		/// current matrix.
        /// </returns>
        protected virtual Matrix<T> ElementwisePowAsRightCore(Matrix<T> left, Matrix<T> result)
        {
            return MapInto(Operations<T>.Pow, left, this, result);
        }

        /// <summary>
        /// Returns a matrix whose elements are the result of computing
        /// raising each element of the left matrix to the power of 
        /// the corresponding number of the right matrix.
        /// </summary>
        /// <param name="left">The matrix whose elements will be raised
		/// to a power.</param>
        /// <param name="right">The matrix whose elements will be used as 
        /// exponents.</param>
        /// <returns>
        /// A new matrix object with the elements of the left matrix 
        /// raised to the power of the corresponding elements of
		/// the right matrix.
        /// </returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[SpecialName]
        public static Matrix<T> op_DotMultiplyMultiply(Matrix<T> left, T right)
        {
            return ElementwisePow(left, right);
        }

        /// <summary>
        /// Returns a matrix whose elements are the result of computing
        /// raising each element of the left matrix to the power of 
        /// the corresponding number of the right matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="exponent">The exponent.</param>
        /// <returns>
        /// A new matrix object with the elements of the left matrix 
        /// raised to the power of the corresponding elements of
        /// the right matrix.
        /// </returns>
        public static Matrix<T> ElementwisePow(Matrix<T> matrix, T exponent)
        {
            return ElementwisePowInto(matrix, exponent, null);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the specified number and stores them in a 
		/// specified matrix.
        /// </summary>
        /// <param name="matrix">The matrix.</param>
        /// <param name="exponent">The exponent.</param>
		/// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the specified exponent.
        /// </returns>
		public static Matrix<T> ElementwisePowInto(Matrix<T> matrix, T exponent, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			return matrix.ElementwisePowCore(exponent, result).FinishResult(mm);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the specified number and stores them in 
        /// the current matrix.
        /// </summary>
        /// <param name="exponent">Elements exponent.</param>
        /// <returns>A reference to the current instance.</returns>
        public Matrix<T> ElementwisePowInPlace(T exponent)
        {
            return ElementwisePowCore(exponent, this);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the specified number and stores them in a 
        /// specified matrix.
        /// </summary>
        /// <param name="exponent">A number that will be used as the exponent.</param>
        /// <param name="result">A matrix into which to store the result.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the specified exponent.
        /// </returns>
        protected virtual Matrix<T> ElementwisePowCore(T exponent, Matrix<T> result)
        {
            // The exponent is captured once in the closure and applied to every element.
            Func<T, T, T> pow = Operations<T>.Pow;
            return MapInto(p => pow(p, exponent), this, result);
        }

        /// <summary>
        /// Returns a matrix whose elements are the result of computing
        /// raising each element of the left matrix to the power of 
        /// the corresponding number of the right matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
        /// <returns>
        /// The elements of the current instance raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[SpecialName]
        public static Matrix<T> op_DotMultiplyMultiply(Matrix<T> left, Matrix<int> right)
        {
            return ElementwisePow(left, right);
        }

        /// <summary>
        /// Returns a matrix whose elements are the result of computing
        /// raising each element of the left matrix to the power of 
        /// the corresponding number of the right matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
        /// <returns>
        /// The elements of the current instance raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
        public static Matrix<T> ElementwisePow(Matrix<T> left, Matrix<int> right)
        {
            return ElementwisePowInto(left, right, null);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the elements of the specified matrix and stores 
        /// them in a specified matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
		/// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
		public static Matrix<T> ElementwisePowInto(Matrix<T> left, Matrix<int> right, Matrix<T> result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            if (ReferenceEquals(right, null))
                throw new ArgumentNullException("right");

            // No precedence dispatch is done for integer exponents; the left operand always
            // performs the work.
            return left.ElementwisePowAsLeftCore(right, result);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the elements of the specified matrix and retains 
		/// the results in the current matrix.
        /// </summary>
        /// <param name="exponent">A matrix.</param>
		/// <returns>A reference to the current instance.</returns>
        public virtual Matrix<T> ElementwisePowInPlace(Matrix<int> exponent)
        {
			if (ReferenceEquals(exponent, null))
                throw new ArgumentNullException("matrix");

			return ElementwisePowAsLeftCore(exponent, this);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the elements of the specified matrix and stores 
        /// them in a specified matrix.
        /// </summary>
        /// <param name="right">A matrix.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
		protected virtual Matrix<T> ElementwisePowAsLeftCore(Matrix<int> right, Matrix<T> result)
        {
            return MapInto(Operations<T>.Pow, this, right, result);
        }

        /// <summary>
        /// Returns a matrix whose elements are the result of computing
        /// raising each element of the left matrix to the power of 
        /// the corresponding number of the right matrix.
        /// </summary>
        /// <param name="left">A matrix.</param>
        /// <param name="right">A matrix.</param>
        /// <returns>
        /// The elements of the current instance raised to 
        /// the power of the corresponding elements of the <paramref name="right"/> matrix.
        /// </returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[SpecialName]
        public static Matrix<T> op_DotMultiplyMultiply(Matrix<T> left, int right)
        {
            return ElementwisePow(left, right);
        }

        /// <summary>
        /// Returns a matrix whose elements are the result of computing
        /// raising each element of the left matrix to the power of 
        /// the corresponding number of the right matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="exponent">The exponent.</param>
        /// <returns>
        /// The elements of the current instance raised to 
        /// the power of the corresponding elements of the
		/// <paramref name="exponent"/>.
        /// </returns>
        public static Matrix<T> ElementwisePow(Matrix<T> matrix, int exponent)
        {
            return ElementwisePowInto(matrix, exponent, null);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the specified number and stores them in a 
		/// specified matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="exponent">The exponent.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the specified <paramref name="exponent"/>.
        /// </returns>
		public static Matrix<T> ElementwisePowInto(Matrix<T> matrix, int exponent, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			return matrix.ElementwisePowCore(exponent, result).FinishResult(mm);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the specified number and stores them in 
        /// the current matrix.
        /// </summary>
        /// <param name="exponent">Elements exponent.</param>
        /// <returns>A reference to the current instance.</returns>
        public Matrix<T> ElementwisePowInPlace(int exponent)
        {
            return ElementwisePowCore(exponent, this);
        }

        /// <summary>
        /// Computes the elements of the current matrix raised to 
        /// the power of the specified number and stores them in a 
        /// specified matrix.
        /// </summary>
        /// <param name="exponent">A number that will be used as the exponent.</param>
		/// <param name="result">A result matrix.</param>
        /// <returns>
        /// A matrix with the elements of the current instance raised to 
        /// the power of the specified exponent.
        /// </returns>
		protected virtual Matrix<T> ElementwisePowCore(int exponent, Matrix<T> result)
        {
            // Chooses the integer-exponent overload of Pow, which is a separate operation from the
            // overload that takes a T exponent.
            Func<T, int, T> pow = Operations<T>.Pow;

            return MapInto(p => pow(p, exponent), this, result);
        }

        /// <summary>
        /// Computes the element-by-element square root of the current matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// The square root of <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> Sqrt(Matrix<T> matrix)
        {
            return SqrtInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-by-element square root of the current matrix
        /// in-place.
        /// </summary>
        /// <returns>
        /// A reference to the current matrix containg the square root of
        /// its original elements.
        /// </returns>
        /// <remarks>
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </remarks>
        public Matrix<T> SqrtInPlace()
        {
            return SqrtCore(this);
        }

        /// <summary>
        /// Computes the element-by-element square root of the specified matrix and
        /// stores the results in a specified result matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// The square root of <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> SqrtInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			// Unlike the Exp and Log wrappers, the result here is not passed through FinishResult(mm).
			return matrix.SqrtCore(result);
        }

		/// <summary>
		/// Computes the element-by-element square root of the current matrix.
		/// </summary>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
		/// The square root.
		/// </returns>
		protected virtual Matrix<T> SqrtCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Sqrt, result);
        }

        // ===========================================================================
        //   Hypot
        // ===========================================================================

        /// <summary>
        /// Computes the Hypot function for two matrices.
        /// </summary>
        /// <param name="first">A matrix.</param>
        /// <param name="second">A matrix.</param>
        /// <returns>
        /// The element-by-element Hypot of <paramref name="first"/> and <paramref name="second"/>. 
        /// </returns>
        public static Matrix<T> Hypot(Matrix<T> first, Matrix<T> second)
        {
            return HypotInto(first, second, null);
        }

        /// <summary>
        /// Computes the Hypot function for two matrices and stores them
        /// in a result matrix.
        /// </summary>
        /// <param name="first">A matrix.</param>
        /// <param name="second">A matrix.</param>
        /// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// The element-by-element Hypot of <paramref name="first"/> and <paramref name="second"/>. 
        /// </returns>
        public static Matrix<T> HypotInto(Matrix<T> first, Matrix<T> second, Matrix<T> result)
        {
            if (ReferenceEquals(first, null))
                throw new ArgumentNullException("first");
            if (ReferenceEquals(second, null))
                throw new ArgumentNullException("second");
            // Checks that first and second have compatible dimensions, and also result when one is
            // given, before any work is done.
            first.CheckSameDimensions("first", second, "second");
            if (!ReferenceEquals(result, null))
                first.CheckSameDimensions("first", result, "result");

            // The operation is symmetric, so the higher-precedence operand can do the work without
            // changing the result.
            if (first.Precedence >= second.Precedence)
                return first.HypotCore(second, result);
            else
                return second.HypotCore(first, result);
        }

        /// <summary>
        /// Computes the Hypot function for the two matrices.
        /// </summary>
        /// <param name="other">A matrix.</param>
        /// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// The element-by-element Hypot of <paramref name="other"/> and the current matrix. 
        /// </returns>
        protected virtual Matrix<T> HypotCore(Matrix<T> other, Matrix<T> result)
        {
            Func<T, T, T> hypot = Operations<T>.Hypot;
            return MapInto(hypot, this, other, result);
        }

        /// <summary>
        /// Computes the sine of a matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// A matrix that contains the sines of the elements of 
        /// <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> Sin(Matrix<T> matrix)
        {
            return SinInto(matrix, null);
        }

        /// <summary>
        /// Computes the sine of all elements in-place.
        /// </summary>
        /// <returns>
        /// A reference to the current instance.
        /// <para>This method actually modifies the elements of the current
        /// instance.</para>
        /// </returns>
        public Matrix<T> SinInPlace()
        {
            return SinCore(this);
        }

        /// <summary>
        /// Computes the sine of a matrix and stores them in a result matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix that contains the sines of the elements of 
        /// <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> SinInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			// The core result is returned directly, without the FinishResult(mm) step used by Exp and Log.
			return matrix.SinCore(result);
        }

        /// <summary>
        /// Computes the sine of all elements.
        /// </summary>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
        /// A matrix that contains the sines of the elements.
        /// </returns>
        protected virtual Matrix<T> SinCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Sin, result);
        }

        /// <summary>
        /// Computes the cosine of a matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// A matrix that contains the cosines of the elements of 
        /// <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> Cos(Matrix<T> matrix)
        {
            return CosInto(matrix, null);
        }

        /// <summary>
        /// Computes the cosine of all elements of the current matrix.
        /// </summary>
        /// <returns>
        /// A reference to the current instance.
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
		/// </returns>
        public Matrix<T> CosInPlace()
        {
            return CosCore(this);
        }

        /// <summary>
        /// Computes the cosine of a matrix and stores it in a result matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix that contains the cosines of the elements of 
        /// <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> CosInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			// As with Sin, the value returned by PrepareResult is not applied to the result.
			return matrix.CosCore(result);
        }

        /// <summary>
        /// Computes the cosine of all elements.
        /// </summary>
		/// <param name="result">An optional result matrix.</param>
		/// <returns>
        /// A matrix that contains the cosines of the elements.
        /// </returns>
        protected virtual Matrix<T> CosCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Cos, result);
        }

        /// <summary>
        /// Computes the tangents of the elements of a matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <returns>
        /// A matrix in which each element holds the tangent of the corresponding 
        /// element of <paramref name="matrix"/>.
        /// </returns>
        public static Matrix<T> Tan(Matrix<T> matrix)
        {
            return TanInto(matrix, null);
        }

        /// <summary>
        /// Computes the tangent of all elements of the current matrix.
        /// </summary>
        /// <returns>
        /// A reference to the current instance.
		/// <para>This method actually modifies the elements of the current
		/// instance.</para>
        /// </returns>
        public Matrix<T> TanInPlace()
        {
            return TanCore(this);
        }

        /// <summary>
        /// Computes the tangents of the elements of a matrix.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
		/// <param name="result">An optional result matrix.</param>
        /// <returns>
        /// A matrix in which each element holds the tangent of the corresponding 
        /// element of <paramref name="matrix"/>.
        /// </returns>
		public static Matrix<T> TanInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

			var mm = PrepareResult(ref matrix, ref result);
			// As with Sin and Cos, the core result is returned without a FinishResult(mm) step.
			return matrix.TanCore(result);
        }
    }
}
