using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Extreme.Mathematics;
using System.ComponentModel;
using Extreme.Mathematics.LinearAlgebra;
using System.Runtime.CompilerServices;
using Extreme.Statistics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme.Collections {
	/// <summary>
	/// Represents a collection of data arranged in named rows and columns.
	/// </summary>
	/// <typeparam name="R">The data type of the row keys. Normally <see cref="string"/>
	/// or <see cref="DateTime"/> or <see cref="int"/> or <see cref="long"/>.</typeparam>
	/// <typeparam name="C">The data type of the column keys. Normally <see cref="string"/>.</typeparam>
	public partial class DataFrame<R, C> : IList<DataFrameRow<R, C>>, IDataFrame, ISummarizable {
		private Index<R> rowIndex;
		private Index<C> columnIndex;
		private ColumnStorage currentData;

		/// <summary>
		/// Builds a frame from columns whose row indexes may differ. If any two columns carry
		/// different index objects, the row index becomes their union and each such column is
		/// reordered onto it, so every stored column ends up sharing one row index instance.
		/// </summary>
		internal DataFrame(IEnumerable<IVector> columns, IEnumerable<C> columnIndex) {
			// The column keys are wrapped as given. The second argument is false here, while the
			// dictionary constructor passes true.
			this.columnIndex = Index.Create<C>(columnIndex, false);
			// Materialized once so that columns can be replaced by position after the union is
			// computed. The loop below still enumerates the original sequence.
			var columnArray = columns.ToArray();

			// Ensure that the row indexes of all columns match
			bool rowIndicesVerified = false;
			// Stays null while every indexed column shares the same index object. It is created
			// only when a second, different index turns up, and then it holds each distinct index
			// once, in order of first appearance.
			List<Index<R>> refIndices = null;
			foreach (var column in columns) {
				// A column whose index is missing or has another key type counts as unindexed. It
				// only sets the verified flag that is passed to the union.
				var columnIdx = column.Index as Index<R>;
				if (columnIdx == null) {
					// The column doesn't have an index
					rowIndicesVerified = true;
				} else if (rowIndex == null) {
					// First valid column index encountered
					rowIndex = columnIdx;
				} else if (!ReferenceEquals(rowIndex, columnIdx)) {
					// This column has a different index than the previously discovered indexes
					if (refIndices == null) {
						// Add the recent two indices, because none has been added before but the first doesn't match
						refIndices = new List<Index<R>>();
						// The first index was never recorded, so it is added together with the
						// mismatching one. After this, the list holds every distinct index seen so
						// far.
						refIndices.Add(rowIndex);
						refIndices.Add(columnIdx);
					} else {
						// The reference indexes exist, but some aren't added yet
						if (!refIndices.Contains(columnIdx)) refIndices.Add(columnIdx);
					}
				}
			}

			// No column had a usable index. A default index can only be made up when R is long; it
			// counts the rows of the first column.
			if (rowIndex == null) {
				// None of the columns specified a valid row index. So make up one if R=long.
				if (typeof(R) != typeof(long))
					throw new InvalidOperationException
						("If no row index is specified, at least one column must have a valid index.");

				// Sized from the first column only; the other columns are not checked here. An
				// empty column sequence makes this indexing fail.
				this.rowIndex = (Index<R>)(object)new IndexInt64(columnArray[0].Length);
			} else {
				List<int[]> headers;

				// When every column shares one index object, no union or reordering is needed.
				if (refIndices != null) {
					// Not all indices are the same. Need to find the union.
					// In the process, we also find reorderings of indexes that are not in sync.
					this.rowIndex = Index<R>.Union(refIndices, rowIndicesVerified, out headers);

					// Union returns one entry per index in refIndices, so each column takes the
					// entry of its own index. A null entry means that column already matches the
					// union and is kept unchanged, as is a column without an index.
					for (int i = 0; i < columnArray.Length; ++i) {
						var columnIdx = columnArray[i].Index as Index<R>;
						if (columnIdx == null) continue;
						var header = headers[refIndices.IndexOf(columnIdx)];
						if (header == null) continue;

						columnArray[i] = columnArray[i].GetValues(header);
					}
				}
			}

			// currentData is reassigned from Add here, unlike the constructor below, which drops
			// Add's return value.
			currentData = new ColumnListStorage();

			foreach (var column in columnArray) {
				// Every column is pointed at the single shared row index, so later reference
				// comparisons against rowIndex succeed.
				column.Index = rowIndex;
				currentData = currentData.Add(column);
			}
		}

		/// <summary>
		/// Takes columns that already line up with rowIndex. Nothing is reordered or
		/// length-checked; each column is given the shared row index and named after columnIndex in
		/// order.
		/// </summary>
		internal DataFrame(IEnumerable<IVector> values, Index<R> rowIndex, Index<C> columnIndex) {
			ArgumentCheck.NotNull(values, "values");
			ArgumentCheck.NotNull(rowIndex, "rowIndex");
			ArgumentCheck.NotNull(columnIndex, "columnIndex");

			this.columnIndex = columnIndex;
			this.rowIndex = rowIndex;

			currentData = new ColumnListStorage();
			int columnIndexer = 0;
			foreach (var column in values) {
				column.Index = rowIndex;
				// Names are assigned by position. If there are more values than keys, the column
				// index lookup runs past its end.
				column.Name = new ObjectAsName<C>(columnIndex[columnIndexer++]);
				currentData.Add(column);
			}
		}

		/// <summary>
		/// Builds a frame from a key-to-column map. Columns follow columnIndex order, or the map's
		/// key order when no index is given. A key with no entry in the map becomes a column of NaN
		/// doubles of the row count.
		/// </summary>
		internal DataFrame(IDictionary<C, object> values, Index<R> rowIndex, Index<C> columnIndex) {
			this.rowIndex = rowIndex;

			if (columnIndex == null) {
				// The second argument is true here, while the column-list constructor passes
				// false.
				columnIndex = Index.Create<C>(values.Keys, true);
			}
			this.columnIndex = columnIndex;

			currentData = new ColumnListStorage();

			foreach (var key in columnIndex) {
				object columnObject;
				IVector columnVector;
				if (!values.TryGetValue(key, out columnObject)) {
					// A key that is missing from the map becomes an all-NaN double column, so the
					// frame always has one column per key in columnIndex.
					columnVector = Vector<double>.CreateConstant(rowIndex.Length, double.NaN);
				} else {
					if (columnObject is IVector) {
						columnVector = columnObject as IVector;
					} else {
						// A value that is not already a vector is turned into one, using its
						// IEnumerable<T> element type. Values that implement no generic
						// IEnumerable fall back to object.
						var ty = DataFrame<R, C>.GetVectorTypeFromObject(columnObject);
						var creator = VectorFactory.ForElementType(ty);
						columnVector = creator.FromArray(columnObject, rowIndex);
					}
				}
				// Checks the length and aligns the column to this frame's row index. columnIndex
				// has already been set, so for an empty key set the check is skipped.
				columnVector = CreateColumnVectorFrom(columnVector);
				columnVector.Name = new ObjectAsName<C>(key);
				currentData.Add(columnVector);
			}
		}

		/// <summary>
		/// Returns T from the first closed IEnumerable&lt;T&gt; among the type's interfaces. For
		/// example, int[] gives int and List&lt;string&gt; gives string. A type with several such
		/// interfaces gets whichever reflection lists first.
		/// </summary>
		private static Type GetVectorTypeFromObject(object columnObject) {
			var interfaces = columnObject.GetType().GetInterfaces();
			var closedEnumerableType = interfaces.FirstOrDefault((ty) =>
				ty.IsGenericType && ty.GetGenericTypeDefinition() == typeof(IEnumerable<>));
			if (closedEnumerableType == null) return typeof(object);
			return closedEnumerableType.GetGenericArguments()[0];
		}

		/// <summary>
		/// Prepares a vector for storage as a column of this frame. Its length must equal RowCount,
		/// and a vector carrying a different row index is reordered to match this frame's index
		/// before the index is replaced.
		/// </summary>
		private IVector CreateColumnVectorFrom(IVector values) {
			// With no columns yet, the frame has no row count to enforce, so the first column is
			// accepted as it is. Its Index is not reset either.
			if (columnIndex.Length == 0) return values;
			// The length check runs before alignment, so an indexed vector must already have
			// exactly RowCount elements even if its keys come in a different order.
			if (values.Length != RowCount)
				throw new DimensionMismatchException();

			var valuesIndex = values.Index as Index<R>;
			if (valuesIndex != null && !ReferenceEquals(valuesIndex, rowIndex)) {
				// Align the values with the row index of this frame.
				int[] headerLeft, headerRight;
				// A left join keeps this frame's rows. headerRight maps each of those rows to its
				// position in the incoming vector; the unified index itself is not used.
				var unifiedIndex = rowIndex.Union(valuesIndex, JoinType.Left, out headerLeft, out headerRight);
				values = values.GetValues(headerRight);
			}
			values.Index = rowIndex;
			return values;
		}

		/// <summary>
		/// The result has ColumnCount + 1 variables. Slot 0 holds the row keys, and each column i
		/// goes into slot i + 1.
		/// </summary>
		public VariableCollection ToVariableCollection() {
			Variable[] variables = new Variable[1 + ColumnCount];
			KeyVariable<R> rowVariable = new KeyVariable<R>("Index", RowIndex);
			variables[0] = rowVariable;

			for (int i = 0; i < this.ColumnCount; ++i) {
				var column = this[i];
				var name = this.columnIndex[i].ToString();
				// Categorical vectors are excluded first, so a categorical column with double or
				// DateTime elements still becomes a CategoricalVariable.
				if (column.ElementType == typeof(double) && !(column is ICategoricalVector)) {
					variables[1 + i] = new NumericalVariable(name, column.As<double>().ToArray());
				} else if (column.ElementType == typeof(DateTime) && !(column is ICategoricalVector)) {
					variables[1 + i] = new DateTimeVariable(name, column.As<DateTime>().ToArray());
				} else {
					// Any other element type is treated as categorical, with its levels stored as
					// level indexes on a scale built from the category index.
					var catVector = column.AsCategorical();
					var scale = new CategoricalScale(catVector.CategoryIndex);
					variables[1 + i] = new CategoricalVariable(scale, catVector.LevelIndexes.ToArray());
				}
			}

			return new VariableCollection(variables);
		}

		/// <summary>
		/// Returns a deep copy of this <see cref="DataFrame{R, C}"/>.
		/// </summary>
		/// <remarks>This method copies the data as well as the R and C indices.
		/// Thus, the returned object is completely independent of this instance.
		/// </remarks>
		public DataFrame<R, C> Clone() {
			// MemberwiseClone shares rowIndex and columnIndex with the original. Only the column
			// storage is cloned, so the column index is safe from later edits only because
			// AddColumn and RemoveColumnAt replace the index rather than change it.
			DataFrame<R, C> frame = (DataFrame<R, C>)this.MemberwiseClone();
			frame.currentData = currentData.Clone();
			return frame;
		}

		/// <summary>
		/// Gets the number of rows.
		/// </summary>
		public int RowCount {
			get { return rowIndex.Length; }
		}

		/// <summary>
		/// Gets the number of columns.
		/// </summary>
		public int ColumnCount {
			get { return columnIndex.Length; }
		}

		IIndex IDataFrame.RowIndex => this.rowIndex;

		IIndex IDataFrame.ColumnIndex => this.columnIndex;

		/// <summary>
		/// Gets the row index.
		/// </summary>
		public Index<R> RowIndex {
			get { return rowIndex; }
		}

		/// <summary>
		/// Gets or sets the column index.
		/// </summary>
		/// <value>The column index.</value>
		/// <remarks>The specified index must have the same length as the exisiting
		/// column index.
		/// </remarks>
		public Index<C> ColumnIndex {
			get { return columnIndex; }
			// Only the keys are replaced; column data and order are left as they are. A null
			// current index skips the length check.
			set {
				ArgumentCheck.NotNull(value, "value");
				if (columnIndex != null && value.Length != columnIndex.Length)
					throw new DimensionMismatchException();
				columnIndex = value;
			}
		}

		internal Type ElementType => this.currentData.ElementType;

		/// <summary>
		/// Creates a new <see cref="DataFrame{R, C1}"/> by replacing the index of
		/// columns in this frame with the specified index.
		/// </summary>
		/// <typeparam name="C1">The data type of the keys in the new index
		/// for columns..</typeparam>
		/// <param name="newIndex">The new index for columns.</param>
		public DataFrame<R, C1> WithColumnIndex<C1>(IEnumerable<C1> newIndex) {
			// The stored columns are passed straight into the union constructor, so their existing
			// row indexes are kept and only the keys change.
			return new DataFrame<R, C1>(currentData, newIndex);
		}

		/// <summary>
		/// Gets the specified row from the data frame.
		/// </summary>
		/// <param name="key">The row of the key to get.</param>
		/// <returns>A <see cref="DataFrameRow{R, C}"/> instance that represents the specified
		/// row of this data frame.</returns>
		/// <remarks>The returned object is a view onto the data; that is, it doesn't
		/// contain any data, but rather only points at the specified row.
		/// If you need a copy, call the <see cref="DataFrameRow{R1, C1}.Clone"/> method.
		/// </remarks>
		public DataFrameRow<R, C> GetRow(R key) {
			// Lookup's result is passed on without a check, so whatever a missing key produces
			// goes straight into the row view.
			return new DataFrameRow<R, C>(this, rowIndex.Lookup(key));
		}

		/// <summary>
		/// Gets the row at or immediately adjacent to the specified key, using
		/// the specified search direction.
		/// </summary>
		/// <param name="key">The key to look up.</param>
		/// <param name="direction">The search direction.</param>
		/// <returns>A <see cref="DataFrameRow{R, C}"/> instance that represents the specified
		/// row of this data frame.</returns>
		/// <remarks>The returned object is a view onto the data; that is, it doesn't
		/// contain any data, but rather only points at the specified row.
		/// If you need a copy, call the <see cref="DataFrameRow{R1, C1}.Clone"/> method.
		/// </remarks>
		public DataFrameRow<R, C> GetNearestRow(R key, Direction direction) {
			return new DataFrameRow<R, C>(this, rowIndex.LookupNearest(key, direction));
		}

		/// <summary>
		/// Tries to the look up the row in the data frame that corresponds to the
		/// specified key.
		/// </summary>
		/// <param name="key">The row key.</param>
		/// <param name="row">The out parameter that receives the row we are looking for.
		/// This is a <see cref="DataFrameRow{R, C}"/> instance that represents the specified
		/// row of this data frame.</param>
		/// <returns>True if the row was found; false otherwise.</returns>
		/// <remarks>The returned object is a view onto the data; that is, it doesn't
		/// contain any data, but rather only points at the specified row.
		/// If you need a copy, call the <see cref="DataFrameRow{R1, C1}.Clone"/> method.
		/// </remarks>
		public bool TryGetRow(R key, out DataFrameRow<R, C> row) {
			int index;
			if (RowIndex.TryLookup(key, out index)) {
				row = new DataFrameRow<R, C>(this, index);
				return true;
			} else {
				row = null;
				return false;
			}
		}

		/// <summary>
		/// Gets the row identified by the specified key, and converts it to
		/// a vector of the specified element type.
		/// </summary>
		/// <typeparam name="T">The type to convert the data in the given
		/// row to.</typeparam>
		/// <param name="key">The row key.</param>
		/// <returns>A new vector instance of the specified type, containing the
		/// data converted from the given row.</returns>
		/// <exception cref="System.Collections.Generic.KeyNotFoundException">
		/// There is no row with the specified key.</exception>
		/// <exception cref="System.InvalidCastException">The elements of the row could
		/// not be converted to the specified type.</exception>
		public Vector<T> GetRowAs<T>(R key) {
			// The negative check turns a miss into KeyNotFoundException, for Lookup
			// implementations that return -1.
			int index = RowIndex.Lookup(key);
			if (index < 0) throw new KeyNotFoundException();
			return GetRowAs<T>(index);
		}

		/// <summary>
		/// Finds the row index closest to the specified index, in the positive or
		/// negative direction, and returns the data in that row as a vector of
		/// specified type.
		/// </summary>
		/// <typeparam name="T">The type to convert the data in the given
		/// row to.</typeparam>
		/// <param name="key">The row key.</param>
		/// <param name="direction">The direction of the search for an
		/// existing row date.</param>
		/// <returns>A new vector instance of the specified type, containing the
		/// data converted from the given row.</returns>
		/// <exception cref="System.Collections.Generic.KeyNotFoundException">
		/// There is no row with the specified key.</exception>
		/// <exception cref="System.InvalidCastException">The elements of the row could
		/// not be converted to the specified type.</exception>
		public Vector<T> GetNearestRowAs<T>(R key, Direction direction) {
			// A negative result means no row exists in the requested direction from key.
			int index = RowIndex.LookupNearest(key, direction);
			if (index < 0) throw new KeyNotFoundException();
			return GetRowAs<T>(index);
		}

		/// <summary>
		/// Gets the row at the specified index, and returns it as a vector of the
		/// specified type.
		/// </summary>
		/// <typeparam name="T">The type to convert the data in the given
		/// row to.</typeparam>
		/// <param name="index">The row index.</param>
		/// <returns>A new vector instance of the specified type, containing the
		/// data converted from the given row.</returns>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="index"/> is negative or greater
		///  than or equal to <c>RowCount</c>.</exception>
		/// <exception cref="System.InvalidCastException">The elements of the row could
		/// not be converted to the specified type.</exception>
		public virtual Vector<T> GetRowAs<T>(int index) {
			// Subclasses override this; MatrixBasedDataFrame reads straight from its backing
			// matrix.
			if (index < 0 || index >= RowCount)
				throw new ArgumentOutOfRangeException("index");

			return currentData.GetRowAs<T>(index);
		}

		/// <summary>
		/// Gets the value of the specified column, or sets the specified column to the
		/// specified value.
		/// </summary>
		/// <param name="index">The index of the column.</param>
		public IVector this[int index] {
			get {
				// ArgumentCheck.InRange is given the range 0 to column count.
				ArgumentCheck.InRange(index, 0, columnIndex.Length, "index");
				return currentData[index];
			}
			set {
				ArgumentCheck.InRange(index, 0, columnIndex.Length, "index");
				// The setter ignores the storage returned by Insert, whereas the key setter
				// reassigns currentData from it. The value also goes in without the length and
				// index alignment the key setter applies.
				var result = currentData.Insert(value, index);
			}
		}

		/// <summary>
		/// Gets the value of the column with the specified key, or sets a new column at the
		/// location of the specified key, or adds a new column to the end with the specified key.
		/// </summary>
		/// <param name="key">The key of the column.</param>
		public IVector this[C key] {
			get {
				var index = columnIndex.Lookup(key);
				if (index < 0) throw new KeyNotFoundException();
				return currentData[index];
			}
			set {
				// The value is aligned before the lookup, so both adding and replacing store a
				// vector that already uses this frame's row index.
				value = CreateColumnVectorFrom(value);
				int index = columnIndex.Lookup(key);
				// A key that is not found adds a column at the end.
				if (index < 0) {
					// Add new column
					if (ColumnCount == 0) {
						// The first column gives the frame its row index: its own, or a made-up
						// one when it has none and R is long.
						var newColumnIndex = value.Index as Index<R>;
						if (newColumnIndex == null) {
							if (typeof(R) == typeof(long))
								rowIndex = (Index<R>)(object)new IndexInt64(value.Length);
							else
								throw new InvalidOperationException
									("The first column added to a data frame must have a valid index.");
						} else
							rowIndex = newColumnIndex;
					}
					// The new column index is built before the data is added and assigned only
					// after it, so columnIndex is not changed if Add throws.
					var newColumnIndex2 = columnIndex.Append(key);
					currentData = currentData.Add(value);
					columnIndex = newColumnIndex2;
				} else
					// Replace column.
					currentData = currentData.Insert(value, index);
			}
		}

		IVector IDataFrame.GetColumn<A>(A key) {
			// The generic key is cast through object, so an A that is not C throws
			// InvalidCastException.
			return this[(C)(object)key];
		}

		/// <summary>
		/// Returns a (typed) vector that contains the values of the column with the
		/// specified key.
		/// </summary>
		/// <typeparam name="T">The type that the values should be converted to.</typeparam>
		/// <param name="key">The key of the column.</param>
		/// <returns>A (typed) vector containing the values from the specified column.</returns>
		/// <exception cref="System.Collections.Generic.KeyNotFoundException">There is no column
		/// with the specified key.</exception>
		/// <exception cref="Extreme.Mathematics.DimensionMismatchException">The length of
		/// the index may not match the length of the column.</exception>
		public Extreme.Mathematics.Generic.Vector<T> GetColumn<T>(C key) {
			return this[key].As<T>();
		}

		/// <summary>
		/// Returns a (typed) vector that contains the values of the column with the
		/// specified key.
		/// </summary>
		/// <param name="key">The key of the column.</param>
		/// <returns>A new vector of double containing the values from the specified column.</returns>
		/// <exception cref="System.Collections.Generic.KeyNotFoundException">There is no column
		/// with the specified key.</exception>
		/// <exception cref="System.InvalidCastException">The elements of the column
		/// could not be converted to double.</exception>
		public Vector<double> GetColumn(C key) {
			return this[key].As<double>();
		}

		/// <summary>
		/// Like a plain lookup, but the KeyNotFoundException names the caller's parameter, for
		/// methods that take several column keys.
		/// </summary>
		IVector GetColumnChecked(C key, string param) {
			int index;
			if (!columnIndex.TryLookup(key, out index))
				throw new KeyNotFoundException($"The key specified by parameter '{param}' could not be found in the collection.");
			return this[index];
		}

		/// <summary>
		/// Gets the column with the specified key as a (typed) vector of doubles.
		/// </summary>
		/// <param name="frame">The <see cref="DataFrame{R, C}"/> in which to look up the
		/// column.</param>
		/// <param name="key">The index of the column to retrieve.</param>
		/// <returns>The <see cref="IVector"/> instance containing the data of the column.</returns>
		/// <exception cref="KeyNotFoundException">There is no column with the specified key.</exception>
		/// <exception cref="InvalidCastException"> The elements in the underlying column cannot be converted to
		/// <see cref="System.Double"/>.</exception>
		[EditorBrowsable(EditorBrowsableState.Never), SpecialName]
		public static Vector<double> op_Dynamic(DataFrame<R, C> frame, C key) {
			return frame[key].As<double>();
		}

		/// <summary>
		/// Replaces the specified column in the <see cref="DataFrame{R, C}"/> with a new
		/// vector.
		/// </summary>
		/// <param name="frame">The <see cref="DataFrame{R, C}"/> in which to replace the
		/// column.</param>
		/// <param name="key">The key of the column to update.</param>
		/// <param name="column">The new column, in form of an <see cref="IVector"/> instance.</param>
		/// <exception cref="DimensionMismatchException">The new vector doesn't match the dimensions
		/// of this frame.</exception>
		[EditorBrowsable(EditorBrowsableState.Never), SpecialName]
		public static void op_DynamicAssignment(DataFrame<R, C> frame, C key, IVector column) {
			frame[key] = column;
		}

		/// <summary>
		/// Creates a new data frame by making deep copies of the specified columns and
		/// inserting them into the new data frame using the specified keys.
		/// </summary>
		/// <param name="keys">The keys of columns to be included in the new
		/// <see cref="DataFrame{R, C}"/>.</param>
		/// <remarks>The resulting <see cref="DataFrame{R, C}"/> is completely independent of the
		/// one from which the columns are taken, due to the deep copy operation.</remarks>
		/// <exception cref="KeyNotFoundException">There is no column with one of the specified
		/// <paramref name="keys"/>.</exception>
		public DataFrame<R, C> GetColumns(params C[] keys) {
			// Starts from an empty frame, so the first added column supplies the row index. Each
			// selected column is passed to AddColumn as stored, and AddColumn itself does not copy
			// it.
			var newFrame = new DataFrame<R, C>();
			foreach (var key in keys) {
				// Keys are looked up one at a time, so a later missing key throws after earlier
				// columns have already been added to the discarded frame.
				var index = columnIndex.Lookup(key);
				if (index < 0) throw new KeyNotFoundException();

				newFrame.AddColumn(key, currentData[index]);
			}
			return newFrame;
		}

		/// <summary>
		/// Creates a new data frame by making deep copies of the specified columns and
		/// inserting them into the new data frame using the specified
		/// keys.
		/// </summary>
		/// <returns>The new <see cref="DataFrame{R, C}"/> instance.</returns>
		/// <param name="keys">The keys of the columns to select as an <see cref="IEnumerable{C}"/> instance.</param>
		/// <remarks>The columns in the new <see cref="DataFrame{R, C}"/> will be in the same order as the keys parameter.</remarks>
		/// <exception cref="KeyNotFoundException">There is no column with the specified
		/// key.</exception>
		public DataFrame<R, C> GetColumns(IEnumerable<C> keys) {
			return GetColumns(keys.ToArray());
		}

		/// <summary>
		/// Creates a new data frame by copying the specified rows and inserting them into
		/// the new data frame using the specified row keys.
		/// </summary>
		/// <returns>The new <see cref="DataFrame{R, C}"/> instance.</returns>
		/// <param name="keys">The indexes of the rows to select as an <see cref="IEnumerable{R}"/> instance.</param>
		/// <remarks>The rows in the new <see cref="DataFrame{R, C}"/> will be in the same order as the <paramref name="keys"/> parameter.</remarks>
		/// <exception cref="KeyNotFoundException">There is no row with the specific
		/// <paramref name="keys"/></exception>
		public DataFrame<R, C> GetRows(params R[] keys) {
			// Rows come out in the order of keys, and a key given twice yields its row twice.
			var indexes = rowIndex.Lookup(keys);
			var newRowIndex = rowIndex[indexes];
			return SelectRows<R>(newRowIndex, indexes);
		}

		/// <summary>
		/// Creates a new data frame by copying the specified rows and inserting them into
		/// the new data frame using the specified row keys.
		/// </summary>
		/// <returns>The new <see cref="DataFrame{R, C}"/> instance.</returns>
		/// <param name="keys">The indexes of the rows to select as an <see cref="IEnumerable{R}"/> instance.</param>
		/// <remarks>The rows in the new <see cref="DataFrame{R, C}"/> will be in the same order as the keys parameter.</remarks>
		/// <exception cref="KeyNotFoundException">There is no row with the specific
		/// <paramref name="keys"/>.</exception>
		public DataFrame<R, C> GetRows(IEnumerable<R> keys) {
			var indexes = rowIndex.Lookup(keys);
			var newRowIndex = rowIndex[indexes];
			return SelectRows<R>(newRowIndex, indexes);
		}

		/// <summary>
		/// Creates a new data frame by copying the specified rows and inserting them into
		/// the new data frame using the specified row keys.
		/// </summary>
		/// <returns>The new <see cref="DataFrame{R, C}"/> instance.</returns>
		/// <param name="indexes">The indexes of the rows to select as an <see cref="IEnumerable{Int32}"/> instance.</param>
		/// <remarks>The rows in the new <see cref="DataFrame{R, C}"/> will be in the same order as the indexes parameter.</remarks>
		/// <exception cref="KeyNotFoundException">There is no row with the specific
		/// keys</exception>
		public DataFrame<R, C> GetNearestRows(IEnumerable<R> indexes, Direction direction) {
			// Each key resolves to the nearest existing row in the given direction, so several
			// keys can map to the same row.
			var rows = rowIndex.LookupNearest(indexes, direction);
			var newRowIndex = rowIndex[rows];
			return SelectRows<R>(newRowIndex, rows);
		}

		/// <summary>
		/// Creates a new data frame by copying the specified rows and inserting them into
		/// the new data frame using the specified row keys.
		/// </summary>
		/// <returns>The new <see cref="DataFrame{R, C}"/> instance.</returns>
		/// <param name="indexes">The indexes of the rows to select as an <see cref="IEnumerable{Int32}"/> instance.</param>
		/// <remarks>The rows in the new <see cref="DataFrame{R, C}"/> will be in the same order as the indexes parameter.</remarks>
		/// <exception cref="KeyNotFoundException">There is no row with the specific
		/// keys</exception>
		public DataFrame<R, C> GetRows(IEnumerable<int> indexes) {
			// Positions are used as given. Their range is checked only by the row index indexer
			// and SelectRows.
			int[] rows = indexes.ToArray();
			var newRowIndex = rowIndex[rows];
			return SelectRows<R>(newRowIndex, rows);
		}

		public DataFrame<R, C> GetRows(Vector<bool> mask) {
			// Keeps the rows whose mask entry is true, in their original order.
			int[] indexes = ArrayUtilities.ToIndexArray(mask);
			var newRowIndex = rowIndex[indexes];
			return SelectRows<R>(newRowIndex, indexes);
		}

		/// <summary>
		/// Creates a new data frame by copying the specified rows and inserting them into
		/// the new data frame using the specified row keys.
		/// </summary>
		/// <returns>The new <see cref="DataFrame{R, C}"/> instance.</returns>
		/// <param name="firstKey">The first key to select as an <see cref="R"/> typed value.</param>
		/// <param name="lastKey">The last key to select as an <see cref="R"/> typed value.</param>
		/// <remarks>The rows in the new <see cref="DataFrame{R, C}"/> will be in the same order as the indexes.
		/// The search using these row index keys will return rows that match exactly the start and end keys or
		/// that fall in the range between them.</remarks>
		/// <exception cref="KeyNotFoundException">There is no row with the specified
		/// keys.</exception>
		public DataFrame<R, C> GetRows(R firstKey, R lastKey) {
			// Selects the rows whose keys lie between firstKey and lastKey, inclusive, regardless
			// of whether the index is ascending or descending.
			int firstIndex, lastIndex;

			// An unsorted index has no contiguous range, so every key is tested against both
			// bounds and the rows are kept in their original order.
			if (!rowIndex.IsSorted)
				return GetRows(Vector<bool>.Create(rowIndex.Length,
					(i) => (
					   Operations<R>.LessThanOrEqual(firstKey, rowIndex[i]) && Operations<R>.LessThanOrEqual(rowIndex[i], lastKey)
				)));

			if (rowIndex.SortOrder == SortOrder.Ascending) {
				// Ascending: the first row at or after firstKey, then the last row at or before
				// lastKey. For example, with keys 1, 3, 5, 7 and bounds 2 and 6, positions 1
				// through 2 are kept (keys 3 and 5).
				firstIndex = rowIndex.LookupNearest(firstKey, Direction.Forward);
				lastIndex = rowIndex.LookupNearest(lastKey, Direction.Backward);
				return SelectRows(rowIndex.GetSlice(firstIndex, lastIndex, 1), firstIndex, lastIndex, 1);
			} else {
				// Descending: the search directions are reversed and the slice runs from lastIndex
				// up to firstIndex, so lastKey is expected to be the smaller key.
				firstIndex = rowIndex.LookupNearest(firstKey, Direction.Backward);
				lastIndex = rowIndex.LookupNearest(lastKey, Direction.Forward);
				return SelectRows(rowIndex.GetSlice(lastIndex, firstIndex, 1), lastIndex, firstIndex, 1);
			}
		}

		/// <summary>
		/// Returns a data frame containing the first <paramref name="count"/> rows
		/// of this frame.
		/// </summary>
		/// <param name="count">The number of rows to be retrieved; the default value
		/// is 5.</param>
		/// <returns>A new <see cref="DataFrame{R, C}"/> that contains
		/// the first <paramref name="count"/> rows of this frame.</returns>
		/// <remarks>If the number of rows in this frame is less than <paramref name="count"/>,
		/// all available rows are returned.</remarks>
		public DataFrame<R, C> Head(int count = 5) {
			// The exception's parameter name is capitalized, unlike the argument.
			if (count < 0) throw new ArgumentOutOfRangeException("Count");
			// Returns this frame itself, not a copy, when all rows are requested.
			if (count >= RowCount) return this;

			// Slice bounds are inclusive, so 0 to count - 1 gives count rows. A count of 0
			// produces the slice 0 to -1.
			return SelectRows(rowIndex.GetSlice(0, count - 1, 1), 0, count - 1, 1);
		}

		/// <summary>
		/// Returns a data frame containing the last <paramref name="count"/> rows
		/// of this frame.
		/// </summary>
		/// <param name="count">The number of rows to be retrieved; the default value
		/// is 5.</param>
		/// <remarks>If the number of rows in this frame is less than <paramref name="count"/>,
		/// all available rows are returned.</remarks>
		/// <returns>A new <see cref="DataFrame{R, C}"/> that contains
		/// the last <paramref name="count"/> rows of this frame.</returns>
		public DataFrame<R, C> Tail(int count = 5) {
			if (count < 0) throw new ArgumentOutOfRangeException("Count");
			// Returns this frame itself when count covers every row.
			if (count >= RowCount) return this;
			// The inclusive slice from RowCount - count to RowCount - 1 gives the last count rows.
			// For example, with 10 rows and count 3, rows 7 to 9.
			return SelectRows(rowIndex.GetSlice(RowCount - count, RowCount - 1, 1),
				RowCount - count, RowCount - 1, 1);
		}

		/// <summary>
		/// Returns a new instance of <see cref="DataFrame{R, C}"/> by removing all
		/// rows whose keys are listed in the specified collection.
		/// </summary>
		/// <param name="rowKeys">The collection of keys to be removed.</param>
		public virtual DataFrame<R, C> RemoveRows(IEnumerable<R> rowKeys) {
			// A row is kept unless its key appears in rowKeys. Keys that are not found are
			// ignored, and repeated keys have no extra effect.
			DenseVector<bool> mask = Vector<bool>.Create(RowCount);
			// The mask starts all true, so keys that are not found leave their rows in.
			var allValues = mask.SetValue(true);
			foreach (var key in rowKeys) {
				var index = rowIndex.Lookup(key);
				if (index >= 0) mask[index] = false;
			}

			var rowIndexes = ArrayUtilities.ToIndexArray(mask);
			var newRowIndex = rowIndex[rowIndexes];
			return SelectRows<R>(newRowIndex, rowIndexes);
		}

		/// <summary>
		/// Returns an ordered collection of columns in this <see cref="DataFrame{R, C}"/>.
		/// </summary>
		/// <returns>An <see cref="IEnumerable{IVector}"/> that contains the columns in this
		/// data frame in the order in which they were added.</returns>
		/// <remarks>The order in which the columns are retrieved is the order in which
		/// they were added to the <see cref="DataFrame{R, C}"/>. This order is not the same as
		/// <see cref="ColumnIndex"/>, which contains an arbitrary assortment of
		/// column keys, <i>not</i> the actual column data.</remarks>
		public IEnumerable<IVector> Columns {
			// This exposes the live storage. Callers that hold the enumerable see later column
			// changes.
			get { return currentData; }
		}

		/// <summary>
		/// Returns an ordered collection of rows in this <see cref="DataFrame{R, C}"/>.
		/// The rows are represented by <see cref="DataFrameRow{R, C}"/> instances.
		/// </summary>
		/// <returns>An <see cref="IEnumerable{DataFrameRow}"/> that contains the rows in this
		/// data frame in the order corresponding to <see cref="RowIndex"/>.</returns>
		/// <remarks>The returned <see cref="DataFrameRow{R, C}"/> instances are <i>views</i>
		/// onto this frame, so updating the returned objects updates this frame and vice versa.
		/// To avoid this, call <see cref="DataFrameRow{R1, C1}.Clone()"/>.</remarks>
		public IEnumerable<DataFrameRow<R, C>> Rows {
			get {
				// Each row object is a view created lazily, so changes made to the frame during
				// enumeration show through.
				for (int i = 0; i < RowCount; ++i)
					yield return new DataFrameRow<R, C>(this, i);
			}
		}

		/// <summary>
		/// Returns an ordered collection of columns in this <see cref="DataFrame{R, C}"/>
		/// that corresponds to <see cref="ColumnIndex"/>.
		/// </summary>
		/// <returns>An <see cref="IEnumerable{KeyValuePair{C, IVector}}"/> that contains the columns in this
		/// data frame in the order corresponding to <see cref="ColumnIndex"/>.</returns>
		public IEnumerable<KeyValuePair<C, IVector>> NamedColumns {
			// Keys and columns are paired by position, which relies on columnIndex and currentData
			// staying the same length.
			get { for (int i = 0; i < columnIndex.Length; ++i) yield return new KeyValuePair<C, IVector>(columnIndex[i], currentData[i]); }
		}

		/// <summary>
		/// Returns an ordered collection of keys and rows in this <see cref="DataFrame{R, C}"/>
		/// that corresponds to <see cref="RowIndex"/>.
		/// </summary>
		/// <returns>An <see cref="IEnumerable{T}"/> that contains the rows in this
		/// data frame in the order corresponding to <see cref="RowIndex"/>.</returns>
		public IEnumerable<KeyValuePair<R, DataFrameRow<R, C>>> NamedRows {
			get { for (int i = 0; i < RowCount; ++i) yield return new KeyValuePair<R, DataFrameRow<R, C>>(rowIndex[i], new DataFrameRow<R, C>(this, i)); }
		}

		/// <summary>
		/// The base class copies. MatrixBasedDataFrame overrides this to return its backing matrix
		/// without copying.
		/// </summary>
		public virtual Extreme.Mathematics.Generic.Matrix<T> AsMatrix<T>() {
			return ToMatrix<T>();
		}

		/// <summary>
		/// Converts the contents of this <see cref="DataFrame{R, C}"/> to a <see cref="Matrix{T}"/>
		/// of static type <typeparamref name="T"/>.
		/// </summary>
		/// <returns>A new <see cref="DenseMatrix{T}"/> instance containing the same data as this frame.</returns>
		public virtual Extreme.Mathematics.Generic.Matrix<T> ToMatrix<T>() {
			var matrix = currentData.ToMatrix<T>();
			// The row and column indexes are attached as labels, so the matrix keeps the frame's
			// keys.
			matrix.FinishResultWithLabels(rowIndex, columnIndex);
			return matrix;
		}

		/// <summary>
		/// Adds a new column at the end of the data frame.
		/// </summary>
		/// <param name="key">The key to use for identifying the column. May not be null.</param>
		/// <param name="values">The values to add to the data frame.</param>
		/// <remarks>The specified key may not already exist in <see cref="ColumnIndex"/>.
		/// If the dimensions of vector <paramref name="values"/> don't agree with the others,
		/// a system-defined rule for joining data frames is applied.</remarks>
		public void AddColumn(C key, IVector values) {
			// Keys must be unique; ContainsKey is tested before any data is changed.
			if (columnIndex.Contains(key))
				throw new InvalidOperationException("The specified key already exists.");

			// This local shadows the field. Every use of the frame's index below goes through
			// this.rowIndex.
			var rowIndex = values.Index as Index<R>;
			if (rowIndex == null) {
				// Values vector comes without an index. Just pad or truncate to current length.
				if (values.Length < RowCount)
					values = values.AppendMissingValues(RowCount - values.Length, false);
				else if (values.Length > RowCount)
					values = values.GetValues(0, RowCount - 1, 1);
			} else {
				// The first column of an empty frame sets the frame's row index.
				if (columnIndex.Length == 0) {
					this.rowIndex = rowIndex;
				} else {
					// Values Vector comes with a row index.
					int[] headerLeft, headerRight;
					// A left join keeps this frame's row set. headerRight picks each row's value
					// from the incoming vector; rows that vector lacks get whatever GetValues
					// gives for them.
					var unifiedIndex = this.rowIndex.Union(rowIndex, JoinType.Left, out headerLeft, out headerRight);
					values = values.GetValues(headerRight);
				}
			}

			// The vector's own Index and Name are overwritten; this changes the caller's vector
			// whenever no copy was made above.
			values.Index = this.rowIndex;
			values.Name = new ObjectAsName<C>(key);
			// Data is added before the key, so a failure in Add leaves columnIndex unchanged.
			currentData = currentData.Add(values);
			columnIndex = columnIndex.Append(key);
		}

		/// <summary>
		/// Adds a new column at the end of the data frame.
		/// </summary>
		/// <param name="key">The key to use for identifying the column. May not be null.</param>
		/// <param name="values">The values to add to the data frame.</param>
		/// <remarks>If the dimensions of the list <paramref name="values"/> don't agree with the others,
		/// a system-defined rule for joining data frames is applied.</remarks>
		public void AddColumn<T>(C key, Vector<T> values) {
			AddColumn(key, values as IVector);
		}

		/// <summary>
		/// Adds a new column at the end of the data frame.
		/// </summary>
		/// <param name="key">The key to use for identifying the column. May not be null.</param>
		/// <param name="values">The values to add to the data frame.</param>
		/// <remarks>If the dimensions of the list <paramref name="values"/> don't agree with the others,
		/// a system-defined rule for joining data frames is applied.</remarks>
		public void AddColumn<T>(C key, IList<T> values) {
			// The list is bound to this frame's row index by position, so it is expected to hold
			// one value per row.
			AddColumn(key, Vector<T>.Create<R>(values, this.rowIndex) as IVector);
		}

		/// <summary>
		/// Removes a column with the specified key.
		/// </summary>
		/// <param name="key">The key of the column to remove.</param>
		public void RemoveColumn(C key) {
			int index = columnIndex.Lookup(key);
			if (index < 0) throw new KeyNotFoundException();
			RemoveColumnAt(index);
		}

		/// <summary>
		/// Removes the column at the specified index.
		/// </summary>
		/// <param name="index">The index of the column to remove.</param>
		public void RemoveColumnAt(int index) {
			if (index < 0 || index >= columnIndex.Length)
				throw new ArgumentOutOfRangeException("index");

			// Both the index and the storage are replaced rather than changed in place. Clone
			// depends on this, because clones share the column index object.
			columnIndex = columnIndex.RemoveAt(index);
			currentData = currentData.RemoveAt(index);
		}

		/// <summary>
		/// Creates a new <see cref="DataFrame{R, C}"/> by combining rows from this frame
		/// with the rows from the specified frame.
		/// </summary>
		/// <remarks>The row indexes of the two frames must not have any overlap; otherwise,
		/// an <see cref="System.ArgumentException"/> is thrown.
		/// A new data frame is created that contains the rows from this
		/// data frame and the rows from the specified frame, where the new frame
		/// has its rows sorted in their natural order.</remarks>
		/// <example name="AppendRows">
		/// <code title="Example" lang="cs">
		/// var twelfthOfAugust = DateTime.Parse("2012-08-12");
		/// DataFrame&lt;DateTime, int&gt; frame1 = new DataFrame&lt;DateTime, int&gt;(
		///             new DateTime[] {
		///                 DateTime.Parse("2012-07-12"),
		///                 DateTime.Parse("2012-08-05"),
		///                 DateTime.Parse("2012-08-12"),
		///                 DateTime.Parse("2012-09-05"),
		///                 DateTime.Parse("2012-09-12")
		///             },
		///             new int[] { 13, 12, 11 });
		/// frame1[13] = Vector.Arange(begin: 1, end: 5);
		/// frame1[12] = Vector.Arange(10, step:10);
		/// frame1[11] = Vector.Arange(100, step: 5, length: 5).Reverse();
		/// DataFrame&lt;DateTime, int&gt; frame2 = new DataFrame&lt;DateTime, int&gt;(
		///             new DateTime[] {
		///                 DateTime.Parse("2012-07-05"),
		///                 DateTime.Parse("2012-08-05"),
		///                 twelfthOfAugust,
		///                 DateTime.Parse("2012-09-05"),
		///                 DateTime.Parse("2012-10-05")
		///             },
		///             new int[] { 13, 12, 11 });
		/// frame2[13] = Vector.Arange(100, step: 100, length: 2);
		/// frame2[12] = Vector.Arange(1000, step: 10, length: 2);
		/// frame2[11] = Vector.Arange(100, step: 15, length: 2).Reverse();
		/// var newFrame = frame1.Append(frame2);
		/// </code>
		/// </example>
		public DataFrame<R, C> Append(DataFrame<R, C> other, bool verify = false) {
			// Rows from this frame come first and the other frame's rows follow. Columns are the
			// union of both key sets; a column present on only one side is padded with missing
			// values for the other side's rows.
			ArgumentCheck.NotNull(other, "other");
			// The verify flag is handed to Index.Append unchanged.
			var newRowIndex = rowIndex.Append(other.RowIndex, verify);
			var newColumnIndex = Index.Union(this.columnIndex, other.columnIndex);
			var newColumns = new List<IVector>(newColumnIndex.Length);
			foreach (var key in newColumnIndex) {
				var thisIndex = columnIndex.Lookup(key);
				var otherIndex = other.columnIndex.Lookup(key);

				IVector newColumn;
				if (otherIndex < 0) {
					// A column only in this frame keeps its values and gains other.RowCount
					// missing values at the end. The second argument is false here and true in the
					// branch below.
					newColumn = currentData[thisIndex].AppendMissingValues(other.RowCount, false);
				} else if (thisIndex < 0) {
					// A column only in the other frame gets RowCount missing values, and the true
					// argument is passed for it.
					newColumn = other.currentData[otherIndex].AppendMissingValues(RowCount, true);
				} else {
					newColumn = currentData[thisIndex].Append(other.currentData[otherIndex]);
				}
				newColumns.Add(newColumn);
			}
			// The columns are built to line up with newRowIndex, so the constructor that only
			// attaches the index is enough.
			return new DataFrame<R, C>(newColumns, newRowIndex, newColumnIndex);
		}

		/// <summary>
		/// Creates a new <see cref="DataFrame{R, C}"/> by joining on the row indexes of this frame
		/// with another frame.
		/// </summary>
		public DataFrame<R, C> JoinOnIndexWith(DataFrame<R, C> other, JoinType joinType, Func<C, C> thisKeyModifier, Func<C, C> otherKeyModifier) {
			// The rows are the union of both row indexes under joinType. LeftHeader and
			// RightHeader map each result row to its position in each input.
			var join = Index.Union(this.rowIndex, other.rowIndex, joinType);
			var newRowIndex = join.Index;

			// Keys shared by both frames are renamed on each side with the matching modifier, so
			// an overlapping key such as "x" could become, say, "x_l" and "x_r". Keys found in
			// only one frame are kept as they are.
			var keys = new C[columnIndex.Length + other.columnIndex.Length];
			for (int i = 0; i < columnIndex.Length; ++i) {
				var key = columnIndex[i];
				if (other.ColumnIndex.Contains(key)) key = thisKeyModifier(key);
				keys[i] = key;
			}
			for (int i = 0; i < other.columnIndex.Length; ++i) {
				var key = other.columnIndex[i];
				if (this.ColumnIndex.Contains(key)) key = otherKeyModifier(key);
				keys[i + columnIndex.Length] = key;
			}
			// Index.Create receives every key. Whether modifiers that produce the same key twice
			// are accepted is left to Index.Create.
			var newColumnIndex = Index.Create(keys);

			var newColumnValues = new IVector[newColumnIndex.Length];
			for (int i = 0; i < columnIndex.Length; ++i) {
				// Each column is reordered through the header for its side.
				newColumnValues[i] = currentData[i].GetValues(join.LeftMap);
			}
			for (int i = 0; i < other.columnIndex.Length; ++i) {
				newColumnValues[i + columnIndex.Length] = other.currentData[i].GetValues(join.RightMap);
			}

			return new DataFrame<R, C>(newColumnValues, newRowIndex, newColumnIndex);
		}

		/// <summary>
		/// Stacks the values in the data frame.
		/// </summary>
		/// <returns>
		/// A <see cref="DataFrame{R, C}" /> with three columns called <c>Row</c>, <c>Column</c>, and <c>Values</c>.
		/// </returns>
		/// <remarks>
		/// The <c>Row</c> column is of the same static type as the row index of the receiver, and the
		/// <c>Column</c> column contains the keys of the columns in the receiver. The <c>Values</c> column
		/// contains the actual data, in dynamic type <see cref="object"/>.
		/// </remarks>
		public DataFrame<long, string> Stack() {
			// Produces one row for each non-missing cell, in row-major order. For example, a 2×3
			// frame with one missing value gives 5 rows.
			var rowCount = RowCount;
			var colCount = ColumnCount;
			// This is only a capacity hint. Missing cells are skipped, so the lists usually end up
			// shorter.
			var capacity = rowCount * colCount;
			var rows = new List<R>(capacity);
			var columns = new List<C>(capacity);
			var values = new List<object>(capacity);
			for (int i = 0; i < rowCount; ++i) {
				for (int k = 0; k < colCount; ++k) {
					if (currentData[k].IsMissing(i)) continue;
					rows.Add(rowIndex[i]);
					columns.Add(columnIndex[k]);
					values.Add(currentData[k].GetValue(i));
				}
			}

			// The result has long keys, so its first column gets a made-up row index. The true
			// argument passed to Create is not explained by this code.
			var result = new DataFrame<long, string>();
			result["Row"] = Vector<R>.Create(rows.ToArray(), true);
			result["Column"] = Vector<C>.Create(columns.ToArray(), true);
			result["Values"] = Vector<object>.Create(values.ToArray(), true);
			return result;
		}

		/// <summary>
		/// Keeps only rows that have no missing value in any column. Returns this frame itself when
		/// nothing is removed.
		/// </summary>
		public DataFrame<R, C> RemoveRowsWithMissingValues() {
			var mask = new List<int>(RowCount);

			for (int i = 0; i < RowCount; ++i) {
				var rowIsOk = true;
				for (int j = 0; j < ColumnCount; ++j) {
					if (currentData[j].IsMissing(i)) {
						rowIsOk = false;
						break;
					}
				}
				if (rowIsOk) mask.Add(i);
			}

			// Returns the same instance when nothing is dropped, so callers cannot assume they got
			// a copy.
			if (mask.Count == RowCount) return this;

			return GetRows(mask);
		}

		/// <summary>
		/// Like the overload above, but only the listed columns are checked. All keys are looked up
		/// before any row is scanned.
		/// </summary>
		public DataFrame<R, C> RemoveRowsWithMissingValues(params C[] columnKeys) {
			var indexes = columnIndex.Lookup(columnKeys);
			if (indexes.Any((i) => i < 0))
				throw new KeyNotFoundException();

			var mask = new List<int>(RowCount);

			for (int i = 0; i < RowCount; ++i) {
				var rowIsOk = true;
				for (int j = 0; j < indexes.Length; ++j) {
					var k = indexes[j];
					if (currentData[k].IsMissing(i)) {
						rowIsOk = false;
						break;
					}
				}
				if (rowIsOk) mask.Add(i);
			}

			if (mask.Count == RowCount) return this;

			return GetRows(mask);
		}

		/// <summary>
		/// The default limit is 2^30. The limit is passed to each column's FillMissingValues, which
		/// does the filling in the given direction.
		/// </summary>
		public DataFrame<R, C> FillMissingValues(Direction direction, int limit = 1073741824) {
			return MapColumns(this.rowIndex, new Func<IVector, IVector>((a)
				=> a.FillMissingValues(direction, limit)));
		}

		public virtual DataFrame<R, C> FillMissingValues<T>(T value) {
			// Only columns whose type is exactly Vector<T> are filled. Other columns pass through
			// unchanged.
			return MapColumns(this.rowIndex, new Func<IVector, IVector>((a) => {
				Vector<T> vt = a as Vector<T>;
				return vt == null ? a : vt.FillMissingValuesInto(value, null);
			}));
		}

		public virtual DataFrame<R, C> FillMissingValues<T>(Vector<T> values) {
			// The storage is cloned first, so replacing columns here does not affect this frame.
			var newCurrentData = currentData.Clone();
			for (int i = 0; i < newCurrentData.Length; ++i) {
				var lookupValue = newCurrentData[i];
				var columnVector = lookupValue as Vector<T>;
				if (columnVector == null) continue;
				T val;
				// values is keyed by column key; a column with no entry in values is left
				// unfilled.
				if (values.TryGet<C>(columnIndex[i], out val)) {
					newCurrentData = newCurrentData.Insert(
						columnVector.FillMissingValuesInto(val, null), i);
				}
			}

			// The new frame shares both index objects with this one. Only the data is new.
			var result = new DataFrame<R, C>();
			result.rowIndex = this.rowIndex;
			result.columnIndex = this.columnIndex;
			result.currentData = newCurrentData;
			return result;
		}

		private static string SummarizeValue(object value, string format, IFormatProvider provider) {
			IFormattable fmt = value as IFormattable;
			// Values that are not IFormattable use ToString, and null prints as "NA".
			return fmt == null ? (value ?? "NA").ToString() : fmt.ToString(format, provider);
		}

		/// <summary>
		/// Returns a string that represents this instance.
		/// </summary>
		/// <returns>
		/// A string that represents this instance.
		/// </returns>
		/// <filterpriority>2</filterpriority>
		/// <remarks>
		/// The method uses the <see cref="NumericsConfiguration.SummaryOptions"/>
		/// property to determine how formatting should be performed.
		/// </remarks>
		public override string ToString() {
			return Summarize();
		}

		/// <summary>
		/// Returns a string that represents this instance.
		/// </summary>
		public string Summarize() {
			return Summarize(NumericsConfiguration.SummaryOptions);
		}

		/// <summary>
		/// Builds a text grid. The column keys take Depth header rows, and the row keys take Depth
		/// leading columns. When rows are elided, the first HeadRows rows are shown, then a ".."
		/// line, then the last TailRows rows.
		/// </summary>
		public string Summarize(SummaryOptions options) {
			// The format and provider are never assigned from options, so SummarizeValue's
			// defaults apply.
			string roundingFormat = string.Empty;
			IFormatProvider numberFormatProvider = null;
			int rowHeaderLength = columnIndex.Depth;
			int numberOfHeadRows = options.HeadRows;
			// The extra 1 is the ".." line. Rows are elided only when the frame has more rows than
			// head, tail and that line together; for example, with head 5 and tail 5, rows are
			// elided from 12 rows up.
			int numberOfRows = numberOfHeadRows + options.TailRows + 1;
			bool elideLines = numberOfRows < RowCount;
			// When nothing is elided, every row counts as a head row and the tail section is
			// skipped.
			if (!elideLines) numberOfRows = numberOfHeadRows = RowCount;
			numberOfRows += rowHeaderLength;

			var rowIndexDepth = rowIndex.Depth;
			var numberOfColumns = ColumnCount + rowIndexDepth;

			var rawData = new Array2D<string>(numberOfRows, numberOfColumns);

			var columnWidths = new int[numberOfColumns];
			// Print row index
			string separator = string.Empty;
			for (int i = 0; i < rowIndexDepth; ++i) {
				var width = 0;

				// Only the innermost level of the row key gets the ":" suffix, and that level is
				// never blanked.
				if (i == rowIndexDepth - 1) separator = ":";
				for (int j = 0; j < numberOfHeadRows; ++j) {
					var s = rowIndex[j, i].ToString();
					// For outer levels, a key that repeats the one above is blanked, but only if
					// the level to its left is blank too. That way a new outer group always prints
					// again even when the inner value repeats.
					if (separator.Length == 0 && j > 0 && Object.Equals(rowIndex[j, i], rowIndex[j - 1, i])) {
						if (i == 0 || rawData[j + rowHeaderLength, i - 1].Length == 0) {
							rawData[j + rowHeaderLength, i] = string.Empty;
							continue;
						}
					}

					s = s + separator;
					rawData[j + rowHeaderLength, i] = s;
					width = Math.Max(width, s.Length);
				}
				if (elideLines) {
					// The ".." marker takes one row per index level, and the width is raised to at
					// least 2 to fit it.
					rawData[numberOfHeadRows + rowHeaderLength, i] = "..";
					width = Math.Max(width, 2);
					var offsetLine = RowCount - options.TailRows;

					for (int j = 0; j < options.TailRows; ++j) {
						// Tail rows repeat every key, with no blanking of repeated outer levels.
						var s = rowIndex[j + offsetLine, i].ToString() + separator;
						rawData[numberOfHeadRows + rowHeaderLength + 1 + j, i] = s;
						width = Math.Max(width, s.Length);
					}
				}
				columnWidths[i] = width + 1; // add one column of padding
			}

			for (int i = 0; i < ColumnCount; ++i) {
				var width = 0;

				// Print header
				for (int j = 0; j < rowHeaderLength; ++j) {
					// The column header gets the same grouping as the row keys, except that the
					// last header level always prints.
					if (j < rowHeaderLength - 1 && i > 0 && Object.Equals(columnIndex[i, j], columnIndex[i - 1, j])) {
						if (j == 0 || rawData[j - 1, i + rowIndexDepth].Length == 0) {
							rawData[j, i + rowIndexDepth] = string.Empty;
							continue;
						}
					}
					var s = columnIndex[i, j].ToString();
					rawData[j, i + rowIndexDepth] = s;
					width = Math.Max(width, s.Length);
				}

				// Format column.
				var offsetLine = RowCount - options.TailRows;
				// The head block is written starting just below the header rows. The returned
				// width counts in the column's width.
				int headWidth = VectorFormatting.FormatValues(
					currentData[i], rawData.ColumnFrom(rowHeaderLength, i + rowIndexDepth), 0, numberOfHeadRows,
					roundingFormat, numberFormatProvider);
				width = Math.Max(width, headWidth);
				if (elideLines) {
					// The tail block starts one line below the ".." line.
					headWidth = VectorFormatting.FormatValues(
						currentData[i], rawData.ColumnFrom(numberOfHeadRows + 1 + rowHeaderLength, i + rowIndexDepth), offsetLine, options.TailRows,
						roundingFormat, numberFormatProvider);
					width = Math.Max(width, headWidth);
				}

				columnWidths[i + rowIndexDepth] = width + 1; // add one column of padding
			}

			// Find buffer size.
			var bufferSize = numberOfColumns + ArrayMath.Sum(columnWidths);

			var sb = new System.Text.StringBuilder(bufferSize * numberOfRows);
			for (int i = 0; i < numberOfRows; ++i) {
				for (int j = 0; j < numberOfColumns; ++j) {
					var s = rawData[i, j] ?? string.Empty;
					sb.Append(s);
					var padding = columnWidths[j] - s.Length;
					if (padding > 0)
						sb.Append(' ', padding);
				}
				sb.Append(Environment.NewLine);
			}
			return sb.ToString();
		}

		/// <summary>
		/// Groups the values column by the distinct values of the rows and columns columns, and
		/// aggregates each cell into a matrix. The rows and columns columns are converted to R1 and
		/// C1 but those copies are not used beyond the key checks.
		/// </summary>
		public DataFrame<R1, C1> Pivot<R1, C1, T>(C rows, C columns, C values, AggregatorGroup<T> aggregator) {
			var rowColumn = GetColumnChecked(rows, nameof(rows)).As<R1>();
			var colColumn = GetColumnChecked(columns, nameof(columns)).As<C1>();
			var valColumn = GetColumnChecked(values, nameof(values));

			var png = PivotBy<R1, C1>(rows, columns);
			// One cell for each group pair. ReshapeAsVector lets the aggregator write cells in
			// flat order, so the pivot's group order has to match the matrix's storage order.
			var result = Matrix<T>.Create(png.RowIndex.Length, png.ColumnIndex.Length);
			var flattened = result.ReshapeAsVector();
			// The aggregator is specialized for the value column's element type, with the result
			// type T.
			aggregator.Specialize(valColumn.ElementType).AggregateInto(valColumn, png, flattened);

			return result.ToDataFrame<R1, C1>(png.RowIndex, png.ColumnIndex);
		}

		public IGrouping GroupBy<R1>(IList<R1> keys) {
			// keys are paired with the rows by position, so they are expected to have length
			// RowCount.
			var grouping = new IndexerTier2<R1, R>(keys, this.rowIndex);
			return Grouping.Create<R1, R>(grouping, false);
		}

		public IGrouping GroupBy<R1>(C columnKey) {
			var column = GetColumnChecked(columnKey, nameof(columnKey));
			return GroupBy<R1>(column.As<R1>());
		}

		public Pivot<R1, C1> PivotBy<R1, C1>(C rowKey, C columnKey) {
			var rowColumn = GetColumnChecked(rowKey, nameof(rowKey));
			var colColumn = GetColumnChecked(columnKey, nameof(columnKey));

			// Rows and columns of the pivot come from the distinct values of the two columns,
			// converted to R1 and C1.
			return Grouping.Pivot<R1, C1>(rowColumn.As<R1>(), colColumn.As<C1>());
		}

		public Grouping<Tuple<R1, R2>> GroupBy<R1, R2>(C column1Key, C column2Key) {
			var index1 = columnIndex.Lookup(column1Key);
			if (index1 < 0) throw new KeyNotFoundException();
			var index2 = columnIndex.Lookup(column2Key);
			if (index2 < 0) throw new KeyNotFoundException();
			var grouping = new IndexerTier3<R1, R2, R>
				(currentData[index1].As<R1>(), currentData[index2].As<R2>(), this.rowIndex);
			// Groups by the pair of values; the existing row key is the third component.
			return Grouping.Create<R1, R2, R>(grouping, false);
		}

		public DataFrame<R1, C> WithRowIndex<R1>(Index<R1> newRowIndex) {
			ArgumentCheck.NotNull(newRowIndex, nameof(newRowIndex));
			// The length check is skipped when this frame has no rows.
			if (newRowIndex.Length != this.rowIndex.Length && this.rowIndex.Length != 0)
				throw new DimensionMismatchException();
			// The identity map keeps the column data and only replaces the row index.
			return MapColumns<R1>(newRowIndex, new Func<IVector, IVector>((a) => a));
		}

		/// <summary>
		/// indexes reorders the rows to match newRowIndex.
		/// </summary>
		DataFrame<A, C> ReindexRows<A>(Index<A> newRowIndex, int[] indexes) {
			ArgumentCheck.NotNull(newRowIndex, nameof(newRowIndex));
			// The length check means indexes must keep every row. Grouped and multi-key reindexing
			// reorder rows but never drop them.
			if (newRowIndex.Length != this.rowIndex.Length && this.rowIndex.Length != 0)
				throw new DimensionMismatchException();
			return SelectRows(newRowIndex, indexes);
		}

		public DataFrame<Tuple<R1, R>, C> GroupedBy<R1>(C columnKey) {
			var index = columnIndex.Lookup(columnKey);
			if (index < 0) throw new KeyNotFoundException();
			int[] indexes;
			// The new key pairs each grouping value with the old row key, and indexes gives the
			// row order that goes with it.
			var newIndex = IndexerTier2<R1, R>.Create
				(currentData[index].As<R1>(), this.rowIndex, out indexes);
			return ReindexRows<Tuple<R1, R>>(newIndex, indexes);
		}

		public DataFrame<R1, C> WithRowIndex<R1>(C columnKey) {
			var index = columnIndex.Lookup(columnKey);
			if (index < 0) throw new KeyNotFoundException();
			// The column's values become row keys. Their uniqueness is left to Index.Create.
			var newIndex = Index.Create<R1>(currentData[index].As<R1>());
			return WithRowIndex(newIndex);
		}

		public DataFrame<Tuple<R1, R2>, C> WithRowIndex<R1, R2>(C column1Key, C column2Key) {
			var index1 = columnIndex.Lookup(column1Key);
			var index2 = columnIndex.Lookup(column2Key);
			if (index1 < 0) throw new KeyNotFoundException();
			if (index2 < 0) throw new KeyNotFoundException();
			int[] indexes;
			// Both keys are looked up before either is checked, so the error does not say which
			// key was missing.
			var newIndex = IndexerTier2<R1, R2>.Create
				(currentData[index1].As<R1>(), currentData[index2].As<R2>(), out indexes);
			return ReindexRows<Tuple<R1, R2>>(newIndex, indexes);
		}

		public DataFrame<Tuple<R1, R2, R3>, C> WithRowIndex<R1, R2, R3>(C column1Key, C column2Key, C column3Key) {
			var index1 = columnIndex.Lookup(column1Key);
			var index2 = columnIndex.Lookup(column2Key);
			var index3 = columnIndex.Lookup(column3Key);
			if (index1 < 0) throw new KeyNotFoundException();
			if (index2 < 0) throw new KeyNotFoundException();
			if (index3 < 0) throw new KeyNotFoundException();
			int[] indexes;
			var newIndex = IndexerTier3<R1, R2, R3>.Create
				(currentData[index1].As<R1>(), currentData[index2].As<R2>(), currentData[index3].As<R3>(), out indexes);
			return ReindexRows<Tuple<R1, R2, R3>>(newIndex, indexes);
		}

		public Vector<U> Aggregate<T, U>(Func<Vector<T>, U> aggregator) {
			return Aggregate<U>(new AggregatorGroup<U>.FunctionAggregatorGroup<T>(aggregator));
		}

		public DataFrame<string, C> Aggregate<T, U, V>
				(Func<Vector<T>, V> aggregator1,
				Func<Vector<U>, V> aggregator2) {
			return Aggregate(new AggregatorGroup<V>[] {
				new AggregatorGroup<V>.FunctionAggregatorGroup<T>(aggregator1),
				new AggregatorGroup<V>.FunctionAggregatorGroup<U>(aggregator2)
			});
		}

		public DataFrame<string, C> Aggregate<T, U, V, W>
				(Func<Vector<T>, W> aggregator1,
				Func<Vector<U>, W> aggregator2,
				Func<Vector<V>, W> aggregator3) {
			return Aggregate(new AggregatorGroup<W>[] {
				new AggregatorGroup<W>.FunctionAggregatorGroup<T>(aggregator1),
				new AggregatorGroup<W>.FunctionAggregatorGroup<U>(aggregator2),
				new AggregatorGroup<W>.FunctionAggregatorGroup<V>(aggregator3)
			});
		}

		/// <summary>
		/// Groups by the values of groupingColumn and aggregates every other column with one
		/// function.
		/// </summary>
		public DataFrame<R1, C> AggregateBy<R1, T, U>
				(C groupingColumn, Func<Vector<T>, U> aggregator) {
			ArgumentCheck.NotNull(aggregator, "aggregator");
			return AggregateBy<R1, U>(groupingColumn,
				new AggregatorGroup<U>.FunctionAggregatorGroup<T>(aggregator));
		}

		public DataFrame<R1, C> AggregateBy<R1, T>
				(C groupingColumnKey, AggregatorGroup<T> aggregator) {
			ArgumentCheck.NotNull(aggregator, "aggregator");
			// This local shadows the columnIndex field with a position.
			var columnIndex = this.columnIndex.Lookup(groupingColumnKey);
			if (columnIndex < 0) throw new KeyNotFoundException();

			var grouping = Grouping.Group(currentData[columnIndex].As<R1>());
			// The grouping column is removed from a clone so it is not aggregated itself; this
			// frame is not changed.
			var newFrame = Clone();
			newFrame.RemoveColumnAt(columnIndex);

			return newFrame.AggregateBy(grouping, aggregator);
		}

		public DataFrame<R1, C> AggregateBy<R1, T>
				(IList<R1> groupingVector, AggregatorGroup<T> aggregator) {
			ArgumentCheck.NotNull(groupingVector, "groupingVector");
			ArgumentCheck.NotNull(aggregator, "aggregator");
			var grouping = Grouping.Group(groupingVector);

			return AggregateBy(grouping, aggregator);
		}

		public DataFrame<R1, C> AggregateBy<R1, T>(Grouping<R1> grouping,
				AggregatorGroup<T> aggregator) {
			return AggregateBy<R1, T>((IGrouping)grouping, aggregator);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>(C groupingColumnKey,
				params Tuple<C, AggregatorGroup>[] aggregators) {
			var columnIndex = this.columnIndex.Lookup(groupingColumnKey);
			if (columnIndex < 0) throw new KeyNotFoundException();

			var grouping = Grouping.Group(currentData[columnIndex].As<R1>());

			return AggregateBy(grouping, aggregators);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>(IList<R1> groupingVector,
				params Tuple<C, AggregatorGroup>[] aggregators) {
			var grouping = Grouping.Group(groupingVector);
			return AggregateBy(grouping, aggregators);
		}

		/// <summary>
		/// Each aggregator names a column and a function. The result columns are keyed by the pair
		/// of column key and function name, so one column can appear with several functions.
		/// </summary>
		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>
				(IGrouping grouping, params Tuple<C, AggregatorGroup>[] aggregators) {
			var columns = new IVector[aggregators.Length];
			var columnKeys = new C[aggregators.Length];
			var functionKeys = new string[aggregators.Length];
			for (int i = 0; i < aggregators.Length; ++i) {
				var ag = aggregators[i];
				columnKeys[i] = ag.Item1;
				functionKeys[i] = ag.Item2.Name;
				var columnIndex = this.columnIndex.Lookup(ag.Item1);
				if (columnIndex < 0) throw new KeyNotFoundException();

				IAggregator aggregator;
				// Every aggregator must support its column's element type. The first one that does
				// not throws, and no partial result is returned.
				if (ag.Item2.TrySpecialize(currentData[columnIndex].ElementType,
						out aggregator))
					columns[i] = aggregator.AggregateInto(currentData[columnIndex], grouping, null);
				else
					throw new InvalidOperationException("The aggregator is not supported for the specified type.");
			}
			var newColumnIndex = Index.Create(columnKeys, functionKeys);
			// grouping.Index has to be an Index<R1>; otherwise the null check in the constructor
			// throws.
			return new DataFrame<R1, Tuple<C, string>>(columns, grouping.Index as Index<R1>,
				newColumnIndex);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>
				(Grouping<R1> grouping, params Tuple<C, AggregatorGroup>[] aggregators) {
			return AggregateBy<R1>((IGrouping)grouping, aggregators);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>
				(C groupingColumnKey, params AggregatorGroup[] aggregators) {
			var columnIndex = this.columnIndex.Lookup(groupingColumnKey);
			if (columnIndex < 0) throw new KeyNotFoundException();

			var grouping = Grouping.Group(currentData[columnIndex].As<R1>());
			// This overload and the one with a column key and a single aggregator both remove the
			// grouping column from a clone before aggregating.
			var newFrame = Clone();
			newFrame.RemoveColumnAt(columnIndex);

			return newFrame.AggregateBy(grouping, aggregators);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>(IList<R1> groupingVector,
				params AggregatorGroup[] aggregators) {
			return AggregateBy(Grouping.Group(groupingVector), aggregators);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>
				(IGrouping grouping, params AggregatorGroup[] aggregators) {
			// Applies every aggregator to every column.
			var columns = new Array2D<IVector>(aggregators.Length, ColumnCount);
			for (int j = 0; j < ColumnCount; ++j) {
				// Filled as [aggregator, column], and columns.Values is expected to read it in
				// column-major order to line up with Nest. With columns a and b and functions Mean
				// and Max, the result keys come in the order (a, Mean), (a, Max), (b, Mean), (b,
				// Max).
				for (int i = 0; i < aggregators.Length; ++i) {
					IAggregator aggregator;
					if (aggregators[i].TrySpecialize(currentData[j].ElementType,
							out aggregator))
						columns[i, j] = aggregator.AggregateInto(currentData[j], grouping, null);
					else
						throw new InvalidOperationException("The aggregator is not supported for the specified type.");
				}
			}
			// Nest pairs each column key with every aggregator name. The cast assumes Nest returns
			// an IndexerTier2.
			var newColumnIndex = (IndexerTier2<C, string>)this.columnIndex.Nest
				(Index.Create(ArrayUtilities.ConvertAll(aggregators, (a) => a.Name)));
			return new DataFrame<R1, Tuple<C, string>>(columns.Values,
				grouping.Index as Index<R1>, newColumnIndex);
		}

		public DataFrame<R1, Tuple<C, string>> AggregateBy<R1>
				(Grouping<R1> grouping, params AggregatorGroup[] aggregators) {
			return AggregateBy<R1>((IGrouping)grouping, aggregators);
		}

		/// <summary>
		/// Transforms the columns of this frame according to the specified transformation.
		/// </summary>
		/// <typeparam name="T">The element type of columns in this array.</typeparam>
		/// <typeparam name="U">The element type of the transformed columns.</typeparam>
		/// <param name="transformation">The transformation.</param>
		/// <returns>A new <see cref="DataFrame{R, C}"/> with the same dimensions
		/// as this one, where each column is the transformed version of a column
		/// of this frame.</returns>
		/// <exception cref="DimensionMismatchException">The transformed columns
		/// don't all have the same lengths.</exception>
		/// <example name="TransformColumns">
		/// <code title="Example" lang="cs">
		/// var rnd = new Random();
		/// var floatFrame = new DataFrame&lt;long, int&gt;();
		/// floatFrame[10] = Vector.Create&lt;float&gt;(rnd.NextDouble() * 100.0, 10);
		/// floatFrame[11] = Vector.Create&lt;float&gt;(rnd.NextDouble() * 100.0, 10);
		/// floatFrame[12] = Vector.Create&lt;float&gt;(rnd.NextDouble() * 100.0, 10);
		///
		/// var doubleFrame = floatFrame.TransformColumns((v) => v + 1).Cast&lt;double&gt;();
		/// </code>
		/// </example>
		public virtual DataFrame<R, C> TransformColumns<T, U>
				(Func<Vector<T>, Vector<U>> transformation) {
			// Every column is converted to Vector<T> before the transformation, so a column that
			// cannot be converted stops the whole operation.
			var transformedCols = Columns
				.Select((c) => transformation(c.As<T>()))
				.ToArray();
			// Only the first transformed column decides the row index, so an empty frame fails at
			// transformedCols[0].
			var rowIndex = transformedCols[0].Index as Index<R>;
			if (rowIndex == null) {
				// If the transform keeps the length but drops the index, the existing row keys are
				// reused. A different length is accepted only when R is long, in which case a
				// fresh index is created.
				if (transformedCols[0].Length == RowCount)
					rowIndex = this.rowIndex;
				else if (typeof(R) == typeof(long))
					rowIndex = (Index<R>)(object)new IndexInt64(transformedCols[0].Length);
				else
					throw new DimensionMismatchException();
			}
			// The constructor used here does not compare column lengths, so only the first
			// column's length is checked.
			return new DataFrame<R, C>(transformedCols, rowIndex, columnIndex);
		}

		/// <summary>
		/// Transforms the columns of this frame according to the specified transformation.
		/// </summary>
		/// <param name="transformation">The transformation.</param>
		/// <returns>A new <see cref="DataFrame{R, C}"/> with the same dimensions
		/// as this one, where each column is the transformed version of a column
		/// of this frame.</returns>
		/// <exception cref="DimensionMismatchException">The transformed columns
		/// don't all have the same lengths.</exception>
		/// <example name="TransformColumns">
		/// <code title="Example" lang="cs">
		/// var rnd = new Random();
		/// var floatFrame = new DataFrame&lt;long, int&gt;();
		/// floatFrame[10] = Vector.Create&lt;float&gt;(rnd.NextDouble() * 100.0, 10);
		/// floatFrame[11] = Vector.Create&lt;float&gt;(rnd.NextDouble() * 100.0, 10);
		/// floatFrame[12] = Vector.Create&lt;float&gt;(rnd.NextDouble() * 100.0, 10);
		///
		/// var doubleFrame = floatFrame.TransformColumns((v) => v + 1).Cast&lt;double&gt;();
		/// </code>
		/// </example>
		public virtual DataFrame<R, C> TransformColumns
				(Func<IVector, IVector> transformation) {
			// Same as the generic overload, but the columns are passed through without converting
			// to T.
			var transformedCols = Columns
				.Select((c) => transformation(c))
				.ToArray();
			var rowIndex = transformedCols[0].Index as Index<R>;
			if (rowIndex == null) {
				if (transformedCols[0].Length == RowCount)
					rowIndex = this.rowIndex;
				else if (typeof(R) == typeof(long))
					rowIndex = (Index<R>)(object)new IndexInt64(transformedCols[0].Length);
				else
					throw new DimensionMismatchException();
			}
			return new DataFrame<R, C>(transformedCols, rowIndex, columnIndex);
		}

		/// <summary>
		/// Transforms the columns of this frame according to the specified transformation,
		/// with a new type <typeparamref name="R1"/> for the row index.
		/// </summary>
		/// <typeparam name="T">The element type of columns in this array.</typeparam>
		/// <typeparam name="U">The element type of the transformed columns.</typeparam>
		/// <typeparam name="R1">The static type for the row index of the new frame.</typeparam>
		/// <param name="transformation">The transformation.</param>
		/// <returns>A new <see cref="DataFrame{R1, C}"/>, where each column is the transformed version of a column
		/// of this frame.</returns>
		/// <remarks>The transformation can convert a timeseries with numeric keys to a timeseries
		/// with dates or times.</remarks>
		/// <exception cref="DimensionMismatchException">The transformed columns
		/// don't all have the same lengths.</exception>
		public virtual DataFrame<R1, C> TransformColumns<T, U, R1>
				(Func<Vector<T>, Vector<U>> transformation) {
			var transformedCols = Columns
				.Select((c) => transformation(c.As<T>()))
				.ToArray();
			// With a new key type, the original row index can never be reused. The first column
			// has to carry an Index<R1>, or R1 has to be long.
			var newRowIndex = transformedCols[0].Index as Index<R1>;
			if (newRowIndex == null) {
				if (typeof(R1) == typeof(long))
					newRowIndex = (Index<R1>)(object)new IndexInt64(transformedCols[0].Length);
				else
					throw new DimensionMismatchException();
			}
			return new DataFrame<R1, C>(transformedCols, newRowIndex, columnIndex);
		}

		/// <summary>
		/// Transforms the elements of this frame using the specified transformation.
		/// </summary>
		/// <typeparam name="T">The element type of this array.</typeparam>
		/// <typeparam name="U">The element type of the transformed array.</typeparam>
		/// <param name="transformation">The transformation.</param>
		/// <returns>A new <see cref="DataFrame{R, C}"/> with the same dimensions as this one,
		/// where each element is the transformed version of an element of this frame.</returns>
		public virtual DataFrame<R, C> TransformColumns<T, U>
				(Func<T, U> transformation) {
			// Always a dense U matrix, so the result is a MatrixBasedDataFrame whatever the
			// original storage was.
			var result = Matrix<U>.Create(RowCount, ColumnCount);

			for (var i = 0; i < ColumnCount; ++i)
				this[i].As<T>().MapInto(transformation, result.Columns[i]);
			return new MatrixBasedDataFrame<U>(result, rowIndex, columnIndex);
		}

		public DataFrame<R, C> SortBy(int columnIndex) {
			return SortBy(columnIndex, SortOrder.Ascending);
		}

		public DataFrame<R, C> SortBy(int columnIndex, SortOrder sortOrder) {
			// The column's Sort is expected to return a permutation without reordering the column
			// itself. The frame is then reordered by GetRows using that permutation.
			var permutation = this[columnIndex].Sort(sortOrder);
			// Returns this frame itself when already sorted, so callers cannot rely on getting a
			// copy.
			if (permutation.IsIdentity) return this;
			return GetRows(permutation.perm);
		}

		public DataFrame<R, C> SortBy(C columnKey) {
			return SortBy(columnKey, SortOrder.Ascending);
		}

		public DataFrame<R, C> SortBy(C columnKey, SortOrder sortOrder) {
			var index = this.columnIndex.Lookup(columnKey);
			if (index < 0) throw new KeyNotFoundException();
			var permutation = this[index].Sort(sortOrder);
			if (permutation.IsIdentity) return this;
			return GetRows(permutation.perm);
		}

		public DataFrame<R, C> SortByRowIndex(SortOrder sortOrder) {
			// Sort is called through IIndex; its effect on the index is not shown here.
			var permutation = ((IIndex)rowIndex).Sort(sortOrder);
			if (permutation.IsIdentity) return this;
			return GetRows(permutation.perm);
		}

		/// <summary>
		/// Returns an enumerator that iterates through the collection.
		/// </summary>
		/// <returns>
		/// A <see cref="IEnumerator{DataFrameRow}"/> object that can be used to iterate through the collection.
		/// </returns>
		public IEnumerator<DataFrameRow<R, C>> GetEnumerator() {
			for (int i = 0; i < RowCount; ++i) {
				yield return new DataFrameRow<R, C>(this, i);
			}
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
			return GetEnumerator();
		}

		int IList<DataFrameRow<R, C>>.IndexOf(DataFrameRow<R, C> item) {
			// Matching is by row key only, so a row from another frame with the same key returns
			// this frame's position.
			return rowIndex.Lookup(item.Key);
		}

		void IList<DataFrameRow<R, C>>.Insert(int index, DataFrameRow<R, C> item) {
			throw new NotSupportedException();
		}

		void IList<DataFrameRow<R, C>>.RemoveAt(int index) {
			throw new NotSupportedException();
		}

		DataFrameRow<R, C> IList<DataFrameRow<R, C>>.this[int index] {
			get {
				// Unlike GetRowAs, the position is not range-checked here.
				return new DataFrameRow<R, C>(this, index);
			}
			set {
				throw new NotSupportedException();
			}
		}

		void ICollection<DataFrameRow<R, C>>.Add(DataFrameRow<R, C> item) {
			throw new NotSupportedException();
		}

		void ICollection<DataFrameRow<R, C>>.Clear() {
			throw new NotSupportedException();
		}

		bool ICollection<DataFrameRow<R, C>>.Contains(DataFrameRow<R, C> item) {
			throw new NotSupportedException();
		}

		void ICollection<DataFrameRow<R, C>>.CopyTo(DataFrameRow<R, C>[] array, int arrayIndex) {
			throw new NotSupportedException();
		}

		int ICollection<DataFrameRow<R, C>>.Count {
			get { return RowCount; }
		}

		bool ICollection<DataFrameRow<R, C>>.IsReadOnly {
			// Structural changes through IList always throw; changing values is done through the
			// row views instead.
			get { return true; }
		}

		bool ICollection<DataFrameRow<R, C>>.Remove(DataFrameRow<R, C> item) {
			throw new NotSupportedException();
		}

		/// <summary>
		/// Applies the specified function to the columns in this <see cref="DataFrame{R, C}"/>.
		/// </summary>
		/// <typeparam name="T">The type of column the function works on.</typeparam>
		/// <param name="function">The function delegate.</param>
		/// <remarks>Use this method to apply aggregation functions to individual columns.</remarks>
		/// <returns>A new <see cref="DataFrame{R, C}"/> containing the results.</returns>
		/// <exception cref="InvalidCastException">The column elements are not of type <typeparamref name="T"/>.</exception>
		public DataFrame<R, C> ApplyToColumns<T>(Func<Vector<T>, IVector> function) {
			// The cast throws InvalidCastException for any column that is not exactly Vector<T>;
			// As<T> conversion is not attempted.
			return MapColumns(this.rowIndex, new Func<IVector, IVector>((a) => function((Vector<T>)a)));
		}

		public DataFrame<R, C> ApplyWith<T>(Func<Matrix<T>, Matrix<T>, Matrix<T>> function,
				DataFrame<R, C> right) {
			// Both frames are read as T matrices. The result's keys come from ToDataFrame with no
			// index arguments.
			return function(AsMatrix<T>(), right.AsMatrix<T>()).ToDataFrame<R, C>();
		}

		#region Helper classes
		/// <summary>
		/// A frame whose columns are the columns of one matrix. It keeps the matrix so that
		/// same-type matrix access and row selection can work on the matrix directly.
		/// </summary>
		internal class MatrixBasedDataFrame<A> : DataFrame<R, C> {
			Matrix<A> backingMatrix;

			public MatrixBasedDataFrame(Matrix<A> matrix)
					: base(matrix.Columns.ToArray(),
					matrix.RowIndex as Index<R>, matrix.ColumnIndex as Index<C>) {
				backingMatrix = matrix;
			}

			public MatrixBasedDataFrame(Matrix<A> matrix, Index<R> rowIndex, Index<C> columnIndex)
					: base(matrix.Columns.ToArray(), rowIndex, columnIndex) {
				backingMatrix = matrix;
			}

			public override Matrix<U> AsMatrix<U>() {
				// Same type: returns the backing matrix itself without copying, so writes to it
				// change this frame.
				if (typeof(U) == typeof(A)) return (Matrix<U>)(object)backingMatrix;
				return base.AsMatrix<U>();
			}

			public override Matrix<U> ToMatrix<U>() {
				// ToMatrix always copies, which keeps it independent of the frame, in contrast to
				// AsMatrix.
				if (typeof(U) == typeof(A)) return (Matrix<U>)(object)backingMatrix.Clone();
				return base.ToMatrix<U>();
			}

			protected override DataFrame<R1, C> SelectRows<R1>
					(Index<R1> index, int startIndex, int endIndex, int stride) {
				// Only contiguous slices with stride 1 can use a submatrix; other strides fall
				// back to the column-based path.
				if (stride != 1)
					return base.SelectRows(index, startIndex, endIndex, stride);

				// endIndex is inclusive here, matching how Head and Tail call it.
				var newMatrix = backingMatrix.GetSubmatrix(startIndex, endIndex, 0, backingMatrix.ColumnCount - 1);
				return new DataFrame<R1, C>.MatrixBasedDataFrame<A>(newMatrix, index, base.columnIndex);
			}

			protected override DataFrame<R1, C> SelectRows<R1>
					(Index<R1> index, int[] rowIndexes) {
				// Rows are copied into a new dense matrix, so the result does not share storage
				// with this frame.
				var newMatrix = Matrix<A>.Create(rowIndexes.Length, ColumnCount);

				var sourceMatrix = backingMatrix as DenseMatrix<A>;
				// Other storage kinds are copied one row at a time through the generic row copy.
				if (sourceMatrix == null) {
					// Fall back on slow implementation
					for (int i = 0; i < rowIndexes.Length; ++i) {
						var elementsCopied = backingMatrix.Rows[rowIndexes[i]].CopyTo(newMatrix.Rows[i]);
					}
				} else {
					var storage = newMatrix.Storage;
					var sourceStorage = sourceMatrix.Storage;
					int ic = ColumnCount;
					var sbas = CoreImplementations<A>.SparseBlas;
					for (int j = 0; j < ic; ++j) {
						var ptr = storage.Column(j);
						var sourcePtr = sourceStorage.Column(j);
						// For dense storage, each column is gathered using rowIndexes, so output
						// row i comes from source row rowIndexes[i].
						sbas.Gather(rowIndexes.Length, sourcePtr, ptr, rowIndexes);
					}
				}
				return new DataFrame<R1, C>.MatrixBasedDataFrame<A>(newMatrix, index, base.columnIndex);
			}

			public override Vector<U> GetRowAs<U>(int index) {
				if (index < 0 || index >= RowCount)
					throw new ArgumentOutOfRangeException("index");

				// Reads the row straight from the matrix and converts it to U.
				return backingMatrix.GetRow(index).As<U>();
			}
		}
		#endregion Helper classes
	}
}
