/*
 * Stores a generic sparse matrix column by column: each column's entries fill one run of the
 * shared values and rows arrays, bounded by pointerB and pointerE, with rows ascending and free
 * slack allowed before the next column's run. Lookups binary-search a run; InsertEntry makes room
 * by borrowing a neighbour's slack or growing the arrays through Reserve, and RemoveEntry leaves
 * slack behind. Bulk builders append in column order through InitializeWriting and WriteValue
 * instead. Arithmetic, norms, products and solves walk the runs or hand the raw arrays to sparse
 * BLAS kernels, and the nested SparseColumn and SparseRow views read and write those arrays
 * directly.
 */
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;


namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a matrix in Compressed Column Storage format.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    /// <devdoc>
    /// Other sparse matrix types map entries to triplets: row, column, value. In a DOK
    /// format, the triplets are stored in dictionaries; in a linked list format, they
    /// are fields of linked list node.
    /// 
    /// The triplet arrays approach uses an array for each element: one for the row 
    /// index, one for the column index, and one for the value.
    /// 
    /// The CCS format stores these three arrays, but it compresses the column array.
    /// Imagine a sorted one-dimensional array of columns. Each column index is repeated 
    /// several times, because each column has as many entries as there are non-zero 
    /// entries in that column. Rather than store a copy of each column index for each entry
    /// it is therefore sufficient to store the column index once, and store the indexes
    /// of the entries that belong to this column.
    /// 
    /// In other words, instead of storing, for example, the columns array
    /// 0, 0, 1, 1, 1, 2, 2, 2 ...
    /// we store
    /// C0  C1  C2
    /// 0   2   5
    /// 
    /// Indicating that the column 0 contains elements 0 and 1, column 1 consists of 
    /// values 2, 3, and 4, and so forth.
    /// 
    /// Thus the average storage space wasted per column is only b-2 integers, where
    /// b is the average number of elements per column (it is assumed that b is 
    /// much smaller than the array size).
    /// 
    /// Because of this, the CCS storage format also lends itself well for accessing
    /// single columns and (quickly) alters the value of any entry. It is also 
    /// significantly faster than other storage formats when products are calculated.
    /// </devdoc>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")]
    [Serializable]
    public sealed partial class SparseCompressedColumnMatrix<T> : SparseMatrix<T>, IResizableMatrix<T>, ISerializable
    {
        #region Private fields

        /// <summary>
        /// Stored entry values. Slots between one column's end and the next column's start are
        /// unused slack, and the array length is the capacity that Reserve grows.
        /// </summary>
        private T[] values;
        /// <summary>
        /// Row index of each stored entry, parallel to values. Inside each column's run the row
        /// indexes are ascending, which TryFindIndex's binary search and the merge loops rely on.
        /// </summary>
        private int[] rows;
        /// <summary>
        /// Start of each column's run. It has ColumnCount + 1 entries, and the last one marks the
        /// end of the free space after the final column. Reserve, Compact, Resize and the drop
        /// methods set it to the array capacity, so InsertEntry can treat it like the start of one
        /// more column.
        /// </summary>
        private int[] pointerB;
        /// <summary>
        /// Exclusive end of each column's run: column c holds pointerE[c] - pointerB[c] entries,
        /// and pointerB[c + 1] - pointerE[c] slots of slack follow it.
        /// </summary>
        private int[] pointerE;
        /// <summary>
        /// Work array for SymbolicCholesky. It is allocated on first use with the length of the
        /// wedge passed in, then reused, and receives the reach list from FindNodesReachable.
        /// </summary>
        private int[] localReach;
        private bool[] marked;
        /// <summary>
        /// Saved scan positions within a parent's column for the iterative depth-first search, so
        /// the walk resumes after the child just visited. It is reallocated together with the next
        /// two arrays when a larger node count is needed.
        /// </summary>
        private int[] localIndexStack;
        /// <summary>
        /// Parent node for each level of the depth-first search stack, paired by level with
        /// localIndexStack.
        /// </summary>
        private int[] localRowStack;
        /// <summary>
        /// Visit marks for the depth-first search. FindNodesReachable unmarks every node it marked
        /// before returning, so the next call starts clean.
        /// </summary>
        private bool[] localMarked;

        #endregion // Private fields

        #region Constructors
        /// <summary>
        /// Initializes a matrix in CCS format with the specified number of rows and columns.
        /// </summary>
        /// <param name="rowCount"></param>
        /// <param name="columnCount"></param>
        [Obsolete("Use the corresponding Matrix<T>.CreateSparse() method instead.")]
        public SparseCompressedColumnMatrix(int rowCount, int columnCount)
            : this(rowCount, columnCount, Math.Min(rowCount, columnCount))
        {
        }

        /// <summary>
        /// Last column written by WriteValue or SetValues. Columns between it and the next written
        /// column are given empty runs, so those methods need columns in nondecreasing order after
        /// InitializeWriting.
        /// </summary>
        int lastColumn = 0;

        /// <summary>
        /// Initialises a matrix in CCS format with the specified numbers of rows, columns,
        /// and nonzero components.
        /// </summary>
        /// <param name="rowCount"></param>
        /// <param name="columnCount"></param>
        /// <param name="nonzeroCount">The number of non-zero components to fit into 
        /// this matrix.</param>
        [Obsolete("Use the corresponding Matrix<T>.CreateSparse() method instead.")]
        public SparseCompressedColumnMatrix(int rowCount, int columnCount, int nonzeroCount)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Full)
        {
            // The count only sizes storage. Zero is allowed and leaves arrays with no slots; the
            // first insertion then makes Reserve grow them to max(3 * 1, 1) = 3 slots.
            if (nonzeroCount < 0)
                throw new ArgumentOutOfRangeException("nonzeroCount");
            // The request is capped at RowCount * ColumnCount, and the slots are spread evenly as
            // empty runs, leaving slack in front of every column.
            AllocateArraysUpTo(nonzeroCount);
        }

        /// <summary>
        /// Builds an exact-fit layout from per-column entry counts. Every column's run ends where
        /// the next begins, so there is no slack, and the slots (default values, row indexes zero)
        /// are left for the caller to fill.
        /// </summary>
        internal SparseCompressedColumnMatrix(int rowCount, int columnCount, MatrixStructure structure, MatrixTriangle triangle, MatrixDiagonal diagonal, int[] columnCounts)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.From(structure) | ArrayAttributes.From(triangle, diagonal))
        {
            if (columnCounts is null)
                throw new ArgumentNullException(nameof(columnCounts));
            if (columnCounts.Length != columnCount)
                throw new ArgumentException();

            pointerB = new int[ColumnCount + 1];
            pointerE = new int[ColumnCount];
            // Prefix sums give each run's bounds. For counts 2, 0, 3 the loop yields pointerB 0,
            // 2, 2, 5 and pointerE 2, 2, 5, and the final sum 5 sizes both arrays.
            int sum = 0;
            for (int c = 0; c < ColumnCount; c++)
            {
                sum += columnCounts[c];
                pointerB[c + 1] = pointerE[c] = sum;
            }
            values = new T[sum];
            rows = new int[sum];
            // The count includes every allocated slot even before values are written, since the
            // runs are already full.
            nonzeroCount = sum;
        }

        /// <summary>
        /// Initializes a matrix in CCS format with the specified number of rows
        /// and columns, and an estimate for the fraction of nonzero components.
        /// </summary>
        /// <param name="rowCount">The number of rows of the matrix.</param>
        /// <param name="columnCount">The number of columns of the matrix.</param>
        /// <param name="fillFactor">An estimate for the fraction of nonzero
        /// components of this matrix.</param>
        [Obsolete("Use the corresponding Matrix<T>.CreateSparse() method instead.")]
        public SparseCompressedColumnMatrix(int rowCount, int columnCount, double fillFactor)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Full)
        {
            // The fraction must lie in (0, 1]; zero or negative fractions and values above one are
            // rejected.
            if ((fillFactor <= 0) || (fillFactor > 1))
                throw new ArgumentOutOfRangeException("fillFactor");
            AllocateArrays(fillFactor);
        }

        /// <summary>
        /// Allocates no storage. Callers must assign pointerB, pointerE, rows and values, or call
        /// AllocateArrays, before any other member is used, as ExtractTriangle and
        /// AddScaledAsLeftCore do.
        /// </summary>
        internal SparseCompressedColumnMatrix(int rowCount, int columnCount, MatrixStructure structure, MatrixTriangle triangle, MatrixDiagonal diagonal)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.From(structure) | ArrayAttributes.From(triangle, diagonal))
        {
        }
        /// <summary>
        /// Constructs a new matrix from the supplied index and value arrays.
        /// </summary>
        [Obsolete("Use the corresponding Matrix<T>.CreateSparse() method instead.")]
        public SparseCompressedColumnMatrix(int rowCount, int columnCount, int[] rowIndexes, int[] columnIndexes, T[] values)
            : this(rowCount, columnCount, Vector<T>.GetLength(rowIndexes))
        {
            if (rowIndexes is null)
                throw new ArgumentNullException("rowIndexes");
            if (columnIndexes is null)
                throw new ArgumentNullException("columnIndexes");
            if (values is null)
                throw new ArgumentNullException("values");
            if (values.Length != rowIndexes.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "rowIndexes");
            if (values.Length != columnIndexes.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "columnIndexes");

            // The arrays were checked above for null and equal length, and the chained constructor
            // sized storage to the number of triplets.
            InsertEntries(values, rowIndexes, columnIndexes);
        }
        /// <summary>
        /// Reuses a precomputed sparsity pattern: its pointer and row-index arrays become this
        /// matrix's, and a fresh value array of the same length starts with default values to be
        /// filled in afterwards.
        /// </summary>
        internal SparseCompressedColumnMatrix(int rowCount, int columnCount, CompressedColumnPattern pattern,
            MatrixStructure structure, MatrixTriangle triangle, MatrixDiagonal diagonal)
            : base(rowCount, columnCount,
                  ArrayAttributes.Default | ArrayAttributes.From(structure) | ArrayAttributes.From(triangle, diagonal))
        {
            pointerB = pattern.PointerB;
            pointerE = pattern.PointerE;
            rows = pattern.RowIndexes;
            values = new T[pattern.RowIndexes.Length];
            // The count comes from the pattern's per-column runs rather than from the array
            // length, because the pattern may carry slack.
            nonzeroCount = pattern.GetNonzeroCount(columnCount);
        }
        #endregion // Constructors

        /// <summary>
        /// Restores the four arrays written by GetObjectData under the same keys. The nonzero count
        /// is not serialized, so it is rebuilt from the run lengths.
        /// </summary>
        private SparseCompressedColumnMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            if (info == null)
                throw new ArgumentNullException("info");

            values = (T[])info.GetValue("values", typeof(T[]));
            pointerB = (int[])info.GetValue("pointerB", typeof(int[]));
            pointerE = (int[])info.GetValue("pointerE", typeof(int[]));
            rows = (int[])info.GetValue("rowIndexes", typeof(int[]));

            // Each column adds pointerE - pointerB, so slack slots are not counted.
            for (int column = 0; column < ColumnCount; column++)
            {
                IncrementNonzeroCount(pointerE[column] - pointerB[column]);
            }
        }

        /// <summary>
        /// Exposes the current pointer and row-index arrays as a pattern object. A new pattern
        /// object is built on each read.
        /// </summary>
        internal CompressedColumnPattern SparsityPattern
        {
            get
            {
                return new CompressedColumnPattern(pointerB, pointerE, rows);
            }
        }

        /// <summary>
        /// Binary-searches the column's run for the row. Callers use the index of a true result as
        /// the entry's position, and the index of a false result as the place where that row would
        /// be inserted to keep the run ascending, as SparseSetValue, InsertRow and DeleteRows do.
        /// </summary>
        private bool TryFindIndex(int rowIndex, int column, out int index)
        {
            return ArrayHelpers.BinarySearch(
                rows,
                pointerB[column],
                pointerE[column] - pointerB[column],
                rowIndex, out index);
        }

        /// <summary>
        /// Ensures that the memory allocated for the internal arrays is at least sufficient
        /// to hold the predefined number of entries.
        /// </summary>
        /// <param name="capacity"></param>
        public void Reserve(int capacity)
        {
            // Returns without change when the arrays already have room, so calling it before every
            // insertion costs only a comparison.
            if (capacity <= values.Length)
                return;

            // Grows by at least half again of the current length: with 10 slots, a request for 11
            // yields max(3 * 6, 11) = 18 slots. This keeps repeated single insertions from copying
            // the arrays each time.
            capacity = Math.Max(
                3 * (1 + values.Length / 2),
                capacity);

            T[] resizedValues = new T[capacity];
            Array.Copy(values, resizedValues, values.Length);
            this.values = resizedValues;

            var resizedRows = new int[capacity];
            Array.Copy(rows, resizedRows, rows.Length);
            this.rows = resizedRows;

            // All new slots lie after the last column, so the end sentinel moves to the new
            // capacity and the last column gains that slack.
            pointerB[ColumnCount] = capacity;
        }

        /// <summary>
        /// Sets the component identified by the specified row and column index
        /// to the specified value.
        /// </summary>
        /// <param name="value">The value to set.</param>
        /// <param name="row">The row index of the component to set.</param>
        /// <param name="column">The column index of the component to set.</param>
        /// <param name="searchStart">The position in the arrays to begin the search.</param>
        /// <devdoc>
        /// This method assumes that the component indexed by the specified row and column
        /// is zero.
        /// </devdoc>
        [System.Diagnostics.CodeAnalysis.SuppressMessage(
            "Microsoft.Design", 
            "CA1031:DoNotCatchGeneralExceptionTypes")]
        private void InsertEntry(T value, int row, int column, int searchStart)
        {
            // Zero values are never stored, so setting an absent entry to zero does nothing.
            if (Operations<T>.IsZero(value))
                return;

            // Locate the location to add the value and copy that to the pointer list.

            // Search for an empty slot close to the end of the current column.
            int columnStart = pointerB[column];
            // The insertion point is kept relative to the column's start, because making room
            // below may shift the whole run. It is turned back into an absolute position after the
            // moves.
            searchStart -= columnStart;

            int columnEnd = pointerE[column];
            // Guarantees that at least one free slot exists somewhere in the arrays before the
            // neighbour search. When growth happens, the new slots lie after the last column.
            Reserve(NonzeroCount + 1);

            int c = column;
            // Walks right past columns with no slack behind them. c stops at the first column
            // followed by a gap, or at ColumnCount when there is none. If c equals column, the gap
            // is right behind this column and nothing has to move.
            while (c < ColumnCount && pointerB[c + 1] == pointerE[c])
                c++;
            if (c != column)
            {
                // Search for a free position
                if (c < ColumnCount)
                {
                    // The next element has free space in front.
                    // Make some space available by moving everything
                    // after the current element forward.
                    // Use a heuristic to make space for more elements that
                    // might be added later.

                    int space = (1 + pointerB[c + 1] - pointerE[c]) / 2;
                    // Takes about half of the found gap, rounded up, but no more than the rows
                    // this column can still gain. Example: a gap of 3 slots gives (1 + 3) / 2 = 2
                    // slots of space.
                    space = Math.Min(
                        RowCount - (columnEnd - columnStart),
                        space);

                    // The block from the next column's start through column c's end is shifted
                    // right by space, which moves the gap to just behind this column.
                    int start = pointerB[column + 1];
                    int moveLength = pointerE[c] - start;

                    if (moveLength > 0)
                    {
                        Array.Copy(values, start, values, start + space, moveLength);
                        Array.Copy(rows, start, rows, start + space, moveLength);
                    }

                    // Every column whose run moved, from column + 1 through c, has both bounds
                    // raised by the same space.
                    for (int i = column + 1; i <= c; i++)
                    {
                        pointerB[i] += space;
                        pointerE[i] += space;
                    }
                }
                else
                {
                    // No gap lies to the right, not even before the end sentinel, so the search
                    // turns left: c2 stops at the first column preceded by a gap.
                    int c2 = column;
                    while (c2 > 0 &&
                        pointerB[c2] == pointerE[c2 - 1])
                        c2--;
                    // A column c2 > 0 with slack in front was found. The block from c2's start
                    // through this column's end moves left by space, which opens a gap right
                    // behind this column.
                    if (c2 > 0)
                    {
                        int space = (1 + pointerB[c2] - pointerE[c2 - 1]) / 2;
                        space = Math.Min(
                            RowCount - (columnEnd - columnStart),
                            space);

                        int start = pointerB[c2];
                        int moveLength = pointerE[column] - start;
                        Array.Copy(values, start, values, start - space, moveLength);
                        Array.Copy(rows, start, rows, start - space, moveLength);

                        for (int i = c2; i <= column; i++)
                        {
                            pointerB[i] -= space;
                            pointerE[i] -= space;
                        }

                        // This column's own run moved left, so its cached end follows it.
                        columnEnd -= space;
                    }
                    else
                    {
                        // Reserve guaranteed a free slot, so this is reached only when no gap is
                        // found on either side.
                        throw new InvalidOperationException("Internal error. Unable to locate free space even though it must exist.");
                    }
                }
            }

            // Converts the relative insertion point back to an absolute position in the possibly
            // moved run.
            searchStart += pointerB[column];

            // Entries at and after the insertion point shift up one slot, into the slack just
            // secured behind the column, which keeps rows ascending.
            if (columnEnd > searchStart)
            {
                Array.Copy(values, searchStart, values, searchStart + 1,
                    columnEnd - searchStart);
                Array.Copy(this.rows, searchStart, this.rows, searchStart + 1,
                    columnEnd - searchStart);
            }

            values[searchStart] = value;
            this.rows[searchStart] = row;
            IncrementNonzeroCount(1);
            // Only this column's end moves, because the slot it took came from its own slack.
            pointerE[column]++;
        }

        /// <summary>
        /// Sets the component identified by the specified row and column index
        /// to zero.
        /// </summary>
        /// <devdoc>
        /// This method assumes that the component indexed by the specified row and column
        /// is nonzero.
        /// </devdoc>
        [System.Diagnostics.CodeAnalysis.SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes")]
        private void RemoveEntry(int column, int index)
        {
            // Shrinking the end first makes copyLength the number of entries after the removed
            // one. They slide down one slot, and the freed slot becomes slack behind the column.
            pointerE[column]--;
            int copyLength = pointerE[column] - index;

            Array.Copy(values, index + 1, values, index, copyLength);
            Array.Copy(rows, index + 1, rows, index, copyLength);
            IncrementNonzeroCount(-1);
        }

        /// <summary>
        /// Reserves the memory to accommodate the specified number of entries.
        /// </summary>
        /// <param name="count">The number of entries for which memory is to be 
        /// reserved.</param>
        private void AllocateArrays(int count)
        {
            // Discards any existing entries and lays out count slots as ColumnCount empty runs
            // with nearly equal slack.
            values = new T[count];
            rows = new int[count];
            pointerB = new int[ColumnCount + 1];
            pointerE = new int[ColumnCount];

            // Calculate pointer distribution.
            double step = count * (1.0 / ColumnCount);

            // Each column starts at floor(i * count / ColumnCount). For count 10 and 4 columns the
            // starts are 0, 2, 5, 7 and the sentinel is 10, so every column has 2 or 3 free slots.
            for (int i = 0; i < ColumnCount; i++)
                pointerB[i] = pointerE[i] = (int)(i * step);
            pointerB[ColumnCount] = count;
        }

        /// <summary>
        /// Reserves memory based on the specified proportion of nonzero entries.
        /// </summary>
        /// <param name="fillFactor">The proportion of nonzero entries for which
        /// memory should be reserved.</param>
        internal void AllocateArrays(double fillFactor)
        {
            AllocateArraysUpTo(Math.Min(1, (int)(ColumnCount * (RowCount * fillFactor))));
        }

        /// <summary>
        /// Reserves enough space to accommodate the specified number of entries.
        /// </summary>
        /// <param name="count">The number of entries for which memory is to be reserved.</param>
        internal void AllocateArraysUpTo(int count)
        {
            // The product is formed in 64 bits because RowCount * ColumnCount can exceed the int
            // range, for example 100000 by 100000. A request larger than the matrix size is cut to
            // that size.
            long maxCount = (long)RowCount * (long)ColumnCount;
            if (maxCount < count)
                count = (int)maxCount;

            AllocateArrays(count);
        }

        /// <summary>
        /// Packages the pointer arrays, row indexes and values as one data object for code that
        /// works on the raw compressed layout.
        /// </summary>
        internal CompressedColumnData<T> GetStorage()
        {
            return new CompressedColumnData<T>(new CompressedColumnPattern(pointerB, pointerE, rows), values);
        }

        /// <summary>
        /// Counts stored entries per row in a single pass over every run; stored zeros are counted
        /// too.
        /// </summary>
        internal int[] GetRowCounts()
        {
            int[] result = new int[RowCount];

            int column = 0;
            while (column < ColumnCount)
            {
                int start = pointerB[column];
                int end = pointerE[column];

                int index = start;
                while (index < end)
                {
                    result[rows[index]]++;
                    index++;
                }
                column++;
            }
            return result;
        }

        /// <summary>
        /// Converts any matrix to this format. A matrix already in this format is cloned instead of
        /// rebuilt.
        /// </summary>
        public static SparseCompressedColumnMatrix<T> FromMatrix(Matrix<T> matrix)
        {
            if (matrix is SparseCompressedColumnMatrix<T>)
                return (SparseCompressedColumnMatrix<T>)matrix.Clone();

            // Starts with room for 20 entries and lets InsertEntry grow the storage as needed.
            SparseCompressedColumnMatrix<T> result = Matrix<T>.CreateSparse(
                matrix.RowCount,
                matrix.ColumnCount,
                20);

            // Each entry is inserted at its column's end, so rows stay ascending only if the
            // source lists each column's nonzeros in increasing row order.
            foreach (var t in matrix.NonzeroComponents)
                result.InsertEntry(t.Value, t.Row, t.Column, result.pointerE[t.Column]);

            return result;
        }

        /// <summary>
        /// Builds the identity directly in a packed layout instead of through insertion: entry i
        /// sits at slot i, with row i and value one.
        /// </summary>
        public static SparseCompressedColumnMatrix<T> CreateIdentity(int dimension)
        {
            var result = Matrix<T>.CreateSparse(dimension, dimension, dimension);

            // Set directly because the runs below are written by hand rather than through
            // InsertEntry.
            result.nonzeroCount = dimension;

            for (int i = 0; i < dimension; i++)
            {
                result.pointerB[i] = i;
                result.pointerE[i] = i + 1;
                result.rows[i] = i; result.values[i] = Operations<T>.One;
            }
            // For dimension 3 the result has pointerB 0, 1, 2, 3 and pointerE 1, 2, 3, so no
            // column has slack.
            result.pointerB[dimension] = dimension;
            return result;
        }
        #region Triangular, Symmetrical and Definite Properties
        /// <summary>
        /// Gets a value indicating whether the matrix is upper triangular.
        /// </summary>
        /// <value></value>
        public override bool IsUpperTriangular
        {
            get
            {
                if (Structure == MatrixStructure.UpperTriangular)
                    return true;

                // Looks for any stored nonzero strictly below the diagonal (row greater than
                // column); stored zeros there are ignored. A declared upper-triangular structure
                // skips the scan.
                for (int column = 0; column < ColumnCount; column++)
                {
                    int start = pointerB[column];
                    int end = pointerE[column];

                    int index = end;
                    while (--index >= start)
                    {
                        if (rows[index] > column && !Operations<T>.IsZero(values[index]))
                            return false;
                    }
                }
                return true;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the matrix is lower triangular.
        /// </summary>
        /// <value></value>
        public override bool IsLowerTriangular
        {
            get
            {
                if (Structure == MatrixStructure.LowerTriangular)
                    return true;

                // Mirror of IsUpperTriangular: any stored nonzero above the diagonal (row less
                // than column) makes the result false.
                for (int column = 0; column < ColumnCount; column++)
                {
                    int start = pointerB[column];
                    int end = pointerE[column];

                    int index = start;
                    while (index < end)
                    {
                        if (rows[index] < column && !Operations<T>.IsZero(values[index]))
                            return false;
                        index++;
                    }
                }
                return true;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the matrix is symmetrical.
        /// </summary>
        /// <value></value>
        public override bool IsSymmetrical
        {
            get
            {
                if (Structure == MatrixStructure.Symmetric)
                    return true;

                // A non-square matrix cannot be symmetric.
                if (RowCount != ColumnCount)
                    return false;

                // Only a general structure is checked entry by entry. Any other declared structure
                // that is not Symmetric yields false.
                if (Structure == MatrixStructure.General)
                {
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            // Compares each stored (row, column) value with the value at the
                            // mirrored position. An entry missing on one side is caught when the
                            // stored entry on the other side is compared against zero.
                            if (!Operations<T>.EqualTo(values[index], SparseGetValue(column, rows[index])))
                                return false;
                            index++;
                        }
                    }
                    return true;
                }

                return false;
            }
        }
        #endregion // Triangular, Symmetrical and Definite Properties

        #region Component getting
        /// <summary>
        /// Gets the value associated with the specified indexes.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <returns></returns>
        protected override T SparseGetValue(int row, int column)
        {
            // Absent entries read as zero.
            int entryIndex;
            if (TryFindIndex(row, column, out entryIndex))
                return values[entryIndex];
            else
                return Operations<T>.Zero;
        }
        #endregion // Component getting

        #region Component setting
        /// <summary>
        /// Sets the value located at the specified indexes.
        /// </summary>
        /// <param name="value">The value to set.</param>
        /// <param name="row">The row index of the element to set.</param>
        /// <param name="column">The column index of the element to set.</param>
        protected override void SparseSetValue(T value, int row, int column)
        {
            // Try to locate the component in the existing component list.
            int index;

            // There are three outcomes. A stored entry set to zero is removed, so zeros stay
            // unstored. A stored entry set to a nonzero is overwritten in place. An absent entry
            // goes to InsertEntry together with the search's insertion point.
            if (TryFindIndex(row, column, out index))
            {
                // The element exists.
                // Is the new element non-zero?

                if (Operations<T>.IsZero(value))
                {
                    // Remove the value from the list. Adjust column pointers.
                    RemoveEntry(column, index);
                }
                else
                {
                    values[index] = value;
                }
            }
            else
            {
                // The element is new. Are we trying to set it to zero?
                InsertEntry(value, row, column, index);
            }
        }
        #endregion // Component setting

        #region Miscellaneous
        /// <summary>
        /// Compacts the memory allocation for this matrix, which can be used to
        /// reduce the memory used after some non-zero entries have been set to zero,
        /// or after the matrix has shrunk by other means.
        /// </summary>
        public void Compact()
        {
            Compact(false);
        }

        /// <summary>
        /// Repacks the runs into arrays of exactly NonzeroCount slots. insertPointers forces the
        /// repack even without slack; CloneData and SwapColumns use it to get fresh arrays.
        /// </summary>
        private void Compact(bool insertPointers)
        {
            // We can't just shorten the array, because we need to preserve the extra
            // space left for each column.

            if (NonzeroCount == values.Length && !insertPointers)
                return;

            T[] newValues = new T[NonzeroCount];
            int[] newRows = new int[NonzeroCount];

            // But maybe there is no extra space anyway? This happens e.g. after multiplication of
            // two matrices. In that case we can just copy the arrays.
            bool emptyColumns = true;

            // Checks whether every column starts exactly where the previous one ends, that is,
            // whether the runs are already back to back.
            for (int column = 1; column < ColumnCount; column++)
            {
                if (pointerB[column] != pointerE[column - 1])
                {
                    emptyColumns = false;
                    break;
                }
            }
            // With back-to-back runs a single block copy is enough, and the pointers are left as
            // they are.
            if (emptyColumns)
            {
                // Copy
                Array.Copy(values, pointerB[0], newValues, 0, NonzeroCount);
                Array.Copy(rows, pointerB[0], newRows, 0, NonzeroCount);
            }
            else
            {
                // Otherwise each column is copied to the next free position c and its bounds are
                // rewritten, in column order, so the result holds the columns in index order with
                // no slack.
                int c = 0;
                for (int column = 0; column < ColumnCount; column++)
                {
                    int length = pointerE[column] - pointerB[column];
                    Array.Copy(values, pointerB[column], newValues, c, length);
                    Array.Copy(rows, pointerB[column], newRows, c, length);
                    pointerB[column] = c;
                    pointerE[column] = c + length;
                    c += length;
                }
            }

            values = newValues;
            rows = newRows;
            // The arrays are now full, so the end sentinel equals their length and the next
            // insertion goes through Reserve.
            pointerB[ColumnCount] = newValues.Length;
        }
        #endregion // Miscellaneous

        #region Row, Column and diagonal getting and setting

        /// <summary>
        /// Gets all elements of the specified part of the matrix in a vector.
        /// </summary>
        /// <param name="column"></param>
        /// <param name="startRow"></param>
        /// <param name="endRow"></param>
        /// <param name="rowStride"></param>
        /// <param name="intent"></param>
        /// <returns></returns>
        public override Vector<T> GetColumn(int column,
            int startRow, int endRow, int rowStride,
            Intent intent)
        {
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");
            // The pair startRow 0, endRow -1 passes the range checks. For a matrix with no rows
            // this describes the whole, empty column.
            if (startRow < 0 || startRow >= RowCount)
            {
                if (!(startRow == 0 && endRow == -1))
                    throw new ArgumentOutOfRangeException("startRow");
            }
            if (endRow < 0 || endRow >= RowCount)
            {
                if (!(startRow == 0 && endRow == -1))
                    throw new ArgumentOutOfRangeException("endRow");
            }

            // Only a full, unstrided column of a general matrix gets the live SparseColumn view.
            // Structured matrices and partial or strided ranges go through the base
            // implementation.
            if (startRow == 0 && endRow == RowCount - 1 && rowStride == 1 &&
                Structure == MatrixStructure.General)
            {
                return new SparseColumn(this, column);
            }
            else
            {
                return base.GetColumn(column, startRow, endRow, rowStride, intent);
            }
        }

        /// <summary>
        /// Returns the live column view without GetColumn's range and structure conditions; only
        /// the column index is checked.
        /// </summary>
        internal ISparseVector<T> GetColumnJoint(int column)
        {
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");
            return new SparseColumn(this, column);
        }

        /// <summary>
        /// Gets all elements of the specified part of the matrix in a vector.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="startColumn"></param>
        /// <param name="endColumn"></param>
        /// <param name="columnStride"></param>
        /// <param name="intent"></param>
        /// <returns></returns>
        public override Vector<T> GetRow(int row,
            int startColumn, int endColumn, int columnStride,
            Intent intent)
        {
            if (row < 0 || row >= RowCount)
                throw new ArgumentOutOfRangeException("row");
            if (startColumn < 0 || startColumn >= ColumnCount)
            {
                if (!(startColumn == 0 && endColumn == -1))
                    throw new ArgumentOutOfRangeException("startColumn");
            }
            if (endColumn < 0 || endColumn >= ColumnCount)
            {
                if (!(startColumn == 0 && endColumn == -1))
                    throw new ArgumentOutOfRangeException("endColumn");
            }

            // Same rule as GetColumn: only a full, unstrided row of a general matrix becomes a
            // SparseRow view.
            if (startColumn == 0 && endColumn == ColumnCount - 1 && columnStride == 1 &&
                Structure == MatrixStructure.General)
            {
                return new SparseRow(this, row);
            }
            else
            {
                return base.GetRow(row, startColumn, endColumn, columnStride, intent);
            }
        }

        /// <summary>
        /// Gets a diagonal of the matrix.
        /// </summary>
        /// <param name="index"></param>
        /// <param name="intent"></param>
        /// <returns></returns>
        public override Vector<T> GetDiagonal(int index, Intent intent)
        {
            // Valid diagonal indexes run from -(RowCount - 1) to ColumnCount - 1.
            if (index <= -RowCount)
                throw new ArgumentOutOfRangeException("index");
            if (index >= ColumnCount)
                throw new ArgumentOutOfRangeException("index");

            // For the main diagonal, when writing is not requested, collects the slot of each
            // diagonal entry. If any diagonal entry is absent, the base implementation is used
            // instead.
            if (index == 0 && intent != Intent.Writable)
            {
                int[] indexes = new int[Math.Min(RowCount, ColumnCount)];
                for (int i = 0; i < indexes.Length; i++)
                {
                    int position;
                    if (TryFindIndex(i, i, out position))
                        indexes[i] = position;
                    else
                        return base.GetDiagonal(index, intent);
                }
                // The IndexedVector receives the values array and the slots found above, so it
                // reflects the layout at the moment of the call.
                return new IndexedVector<T>(indexes.Length, values, indexes, 0, 1);
            }

            return base.GetDiagonal(index, intent);
        }
        #endregion // Row, Column, and Diagonal Getting and Setting

        #region Decompositions
        /// <summary>
        /// Provides the LU decomposition of this matrix.
        /// </summary>
        /// <returns></returns>
        public override LUDecomposition<T> GetLUDecomposition(bool overwriteMatrix)
        {
            // Both decompositions are delegated to a factory's sparse implementations, with
            // overwriteMatrix passed through unchanged.
            return DecompositionFactory<T>.Instance.CreateSparseLU(this, overwriteMatrix);
        }

        /// <summary>
        /// Provides the Cholesky decomposition of this matrix.
        /// </summary>
        /// <returns></returns>
        public override CholeskyDecomposition<T> GetCholeskyDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateSparseCholesky(this, overwriteMatrix);
        }
        #endregion // Decompositions

        #region Addition and subtraction of scalar multiples
        /// <summary>
        /// Computes a result of the form op_1(A) * a + b * op_2(B), where A, B, and the
        /// result are matrices, a and b are scalars, and op_1 and op_2 are optional
        /// unary operations.
        /// </summary>
        /// <param name="leftOperation"></param>
        /// <param name="factor"></param>
        /// <param name="matrix"></param>
        /// <param name="rightOperation"></param>
        /// <param name="result"></param>
        /// <returns></returns>
        [System.Diagnostics.CodeAnalysis.SuppressMessage(
            "Microsoft.Reliability",
            "CA2000:DisposeObjectsBeforeLosingScope")]
        protected override Matrix<T> AddScaledAsLeftCore(TransposeOperation leftOperation, T factor, Matrix<T> matrix, TransposeOperation rightOperation, Matrix<T> result)
        {
            // A zero factor leaves this matrix as the sum, so a copy of it is returned.
            if (Operations<T>.IsZero(factor))
                return Clone();

            var sparseRight = matrix as SparseCompressedColumnMatrix<T>;
            if (sparseRight is null)
                return base.AddScaledAsLeftCore(leftOperation, factor, matrix, rightOperation, result);

            // The fast path needs both operands in this format with the same transposition; other
            // combinations fall back to the base class.
            if (leftOperation != rightOperation)
                return base.AddScaledAsLeftCore(leftOperation, factor, matrix, rightOperation, result);

            ThrowHelper.CheckDimensionsAdd(this, leftOperation, rightOperation, matrix);

            // The sum is built on the stored, untransposed matrices, with slots for both operands'
            // entries combined.
            SparseCompressedColumnMatrix<T> resultMatrix =
                new SparseCompressedColumnMatrix<T>(
                    RowCount, ColumnCount,
                    MatrixStructure.General,
                    MatrixTriangle.Both,
                    MatrixDiagonal.NonUnitDiagonal);
            resultMatrix.AllocateArrays(NonzeroCount + sparseRight.NonzeroCount);

            for (int column = 0; column < ColumnCount; column++)
            {
                int index1 = pointerB[column];
                int end1 = pointerE[column];

                int index2 = sparseRight.pointerB[column];
                int end2 = sparseRight.pointerE[column];

                // Merges the two ascending row lists of one column. Example: rows 1, 4 on the left
                // and 0, 4, 6 on the right write row 0 from the right, row 1 from the left, row 4
                // as their sum, and row 6 from the right in the tail loop.
                while (index1 < end1 && index2 < end2)
                {
                    int row1 = rows[index1];
                    int row2 = sparseRight.rows[index2];

                    // Copies left entries whose row comes before the current right row.
                    while (index1 < end1 && row1 < row2)
                    {
                        resultMatrix.SetValue(values[index1++], row1, column);
                        if (index1 < end1)
                            row1 = rows[index1];
                    }
                    // Copies scaled right entries whose row comes before the current left row, or
                    // all of them once the left run is used up.
                    while (index2 < end2 && (row2 < row1 || index1 == end1))
                    {
                        resultMatrix.SetValue(Operations<T>.Multiply.Invoke(factor, sparseRight.values[index2++]), row2, column);
                        if (index2 < end2)
                            row2 = sparseRight.rows[index2];
                    }

                    // Equal rows are combined. index1 < end1 is needed because the previous loop
                    // can stop with the left run exhausted.
                    if (index1 < end1 && row1 == row2)
                    {
                        resultMatrix.SetValue(
                            Operations<T>.Add.Invoke(values[index1],
                                Operations<T>.Multiply.Invoke(factor, sparseRight.values[index2])),
                            row1, column);
                        index1++;
                        if (index1 < end1)
                            row1 = rows[index1];

                        index2++;
                        if (index2 < end2)
                            row2 = sparseRight.rows[index2];
                    }
                }

                // Whatever remains in one run after the other ends is copied, scaled for the right
                // operand.
                while (index1 < end1)
                {
                    resultMatrix.SetValue(values[index1], rows[index1], column);
                    index1++;
                }
                while (index2 < end2)
                {
                    resultMatrix.SetValue(Operations<T>.Multiply.Invoke(factor, sparseRight.values[index2]), sparseRight.rows[index2], column);
                    index2++;
                }
            }
            // The sum was formed on the stored matrices, so a transposed operation is applied
            // once, to the whole result.
            if (leftOperation == TransposeOperation.Transpose || leftOperation == TransposeOperation.ConjugateTranspose)
                return resultMatrix.Transpose();
            else
                return resultMatrix;
        }
        #endregion // Addition and subtraction of scalar multiples

        #region Multiplication
        /// <summary>
        /// Forwards unchanged to the base implementation.
        /// </summary>
        protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result)
        {
            return base.MultiplyAsLeftCore(transpose, right, result);
        }
        /// <summary>
        /// Multiplies a vector with a scaled, transformed matrix, and adds another
        /// vector.
        /// </summary>
        /// <param name="leftFactor"></param>
        /// <param name="left"></param>
        /// <param name="productFactor"></param>
        /// <param name="transpose"></param>
        /// <param name="rightFactor"></param>
        /// <param name="result"></param>
        /// <returns></returns>
        /// <devdoc>
        /// Note that this matrix is multiplied as the left factor in this method.
        /// </devdoc>
        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor,
            Vector<T> left,
            T productFactor,
            TransposeOperation transpose,
            Vector<T> rightFactor,
            Vector<T> result)
        {
            // Checks that this matrix, as transformed, together with rightFactor and result, has
            // compatible lengths before any work.
            ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);

            // A dense result doubles as the work vector after left is copied into it; otherwise a
            // dense form of left is used.
            DenseVector<T> denseLeft = result as DenseVector<T>;
            if (denseLeft is null)
                denseLeft = left.AsDenseVector();
            else
            {
                Vector<T> unused = left.CopyTo(denseLeft);
            }

            // The kernel reads the right factor's dense storage directly.
            var denseRight = rightFactor.AsDenseVector();

            // The kernel combines the product of this matrix and the right factor, scaled by
            // productFactor, with the work vector scaled by leftFactor, writing in place into the
            // work vector's storage.
            CoreImplementations<T>.SparseBlas.MultiplyAndAddInPlace(
                transpose,
                RowCount, ColumnCount,
                productFactor,
                Structure,
                MatrixTriangle, MatrixDiagonal,
                values, rows, pointerB, pointerE,
                denseRight.Storage,
                leftFactor,
                denseLeft.Storage);

            // Copies the work vector into result and returns it.
            return denseLeft.CopyTo(result);
        }
        /// <summary>
        /// Multiplies this matrix with a scaled, transformed matrix.
        /// </summary>
        /// <param name="side"></param>
        /// <param name="leftOperation"></param>
        /// <param name="matrix"></param>
        /// <param name="rightOperation"></param>
        /// <param name="result"></param>
        /// <returns></returns>
        protected internal override Matrix<T> MultiplyCore(MatrixOperationSide side,
            TransposeOperation leftOperation, Matrix<T> matrix, TransposeOperation rightOperation,
            Matrix<T> result)
        {
            // Validates the operands and computes the product's shape first, so both branches know
            // rowCount and columnCount.
            if (matrix is null)
                throw new ArgumentNullException("matrix");

            int rowCount, columnCount;
            ThrowHelper.CheckProductDimensions(side, this, leftOperation, matrix, rightOperation, out rowCount, out columnCount);

            if (matrix.IsSparse)
            {
                // With this matrix as the right factor, the call is redirected to the other
                // operand with the sides swapped, so only the left-factor case is handled below.
                if (side == MatrixOperationSide.Left)
                    return matrix.MultiplyCore(MatrixOperationSide.Right, rightOperation, this, leftOperation, result);

                var sparse = matrix as SparseCompressedColumnMatrix<T>;

                SparseCompressedColumnMatrix<T> resultMatrix = null;

                // Unless both operands are transposed, the product is built one right-hand column
                // at a time. A transposed right operand is transposed explicitly first so that its
                // columns can be read as runs.
                if ((leftOperation & TransposeOperation.Transpose) == 0 || (rightOperation & TransposeOperation.Transpose) == 0)
                {
                    if ((rightOperation & TransposeOperation.Transpose) != 0)
                        sparse = (SparseCompressedColumnMatrix<T>)sparse.Transpose();

                    // The scatter vector spans the inner dimension of op(this), which is RowCount
                    // when this matrix is transposed.
                    int vectorLength = ColumnCount;
                    if ((leftOperation & TransposeOperation.Transpose) != 0)
                        vectorLength = RowCount;

                    var vector = new T[vectorLength];
                    var resultVector = new T[rowCount];

                    int[] matRows = sparse.rows;
                    T[] matValues = sparse.values;

                    // The result is filled with WriteValue, which appends in column order;
                    // InitializeWriting prepares it for that.
                    resultMatrix = Matrix<T>.CreateSparse(rowCount, columnCount);
                    resultMatrix.InitializeWriting();
                    // Do column by column
                    for (int column = 0; column < sparse.ColumnCount; column++)
                    {
                        // Each right-hand column is scattered into the dense vector, multiplied,
                        // and then cleared entry by entry, so the vector is all zero again for the
                        // next column without a full clear. Empty columns give an all-zero result
                        // column and are skipped.
                        int from = sparse.pointerB[column];
                        int length = sparse.pointerE[column] - from;
                        if (length == 0)
                            continue;

                        // Set up input vector
                        for (int j = 0; j < length; j++)
                            vector[matRows[from + j]] = matValues[from + j];

                        // Do multiplication
                        CoreImplementations<T>.SparseBlas.MultiplyAndAddInPlace(
                            leftOperation, RowCount, ColumnCount, Operations<T>.One,
                            Structure, MatrixTriangle, MatrixDiagonal,
                            values, rows, pointerB, pointerE,
                            new ArraySlice<T>(vector), Operations<T>.Zero, new ArraySlice<T>(resultVector));

                        // Reset input vector
                        for (int j = 0; j < length; j++)
                            vector[matRows[from + j]] = Operations<T>.Zero;

                        // Copy to result matrix
                        for(int i=0; i<resultVector.Length; i++)
                        {
                            // Only nonzeros are written, in ascending row order within this
                            // column, which is the order WriteValue needs.
                            if (!Operations<T>.IsZero(resultVector[i]))
                                resultMatrix.WriteValue(resultVector[i], i, column);
                        }
                    }
                }
                else
                {
                    // With both operands transposed, the product is the transpose of the other
                    // operand times this matrix. So each column of this matrix is multiplied by
                    // the other operand, and the output becomes a row of the result.
                    resultMatrix = Matrix<T>.CreateSparse(ColumnCount, sparse.RowCount);

                    var input = new T[RowCount];
                    var output = new T[sparse.RowCount];
                    // Same scatter, multiply and clear pattern as above; empty columns leave an
                    // all-zero result row.
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int from = pointerB[column];
                        int length = pointerE[column] - from;
                        if (length == 0)
                            continue;

                        // Set up input vector
                        for (int i = 0; i < length; i++)
                            input[rows[from + i]] = values[from + i];

                        // Do multiplication
                        CoreImplementations<T>.SparseBlas.MultiplyAndAddInPlace(
                            TransposeOperation.None,
                            sparse.RowCount, sparse.ColumnCount, Operations<T>.One,
                            sparse.Structure, sparse.MatrixTriangle, sparse.MatrixDiagonal,
                            sparse.values, sparse.rows, sparse.pointerB, sparse.pointerE,
                            new ArraySlice<T>(input), Operations<T>.Zero, new ArraySlice<T>(output));

                        // Reset input vector
                        for (int i = 0; i < length; i++)
                            input[rows[from + i]] = Operations<T>.Zero;

                        // Copy to result matrix
                        // Speed could be improved here by using the knowledge of the
                        // result matrix's internal layout.
                        for (int i = 0; i < output.Length; i++)
                        {
                            // Each nonzero goes through the public InsertEntry, which calls
                            // SetValue rather than the sequential writer.
                            if (!Operations<T>.IsZero(output[i]))
                                resultMatrix.InsertEntry(output[i], column, i);
                        }
                    }
                }
                // The sparse product is passed to CopyTo with the caller's result argument.
                return resultMatrix.CopyTo(result);
            }
            else
            {
                // With a dense other operand, the product is dense.
                result = CreateDenseProductMatrix(result, rowCount, columnCount);
                var denseResult = result.AsDenseMatrix();

                // Right side means that this matrix is the left factor of the product.
                if (side == MatrixOperationSide.Right)
                {
                    if ((rightOperation == TransposeOperation.None
                        || rightOperation == TransposeOperation.Conjugate)) // not transposed
                    {
                        // A non-dense operand, or a row-major dense one, is converted with
                        // ToDenseMatrix before its storage is passed to the kernel.
                        var denseRight = matrix as DenseMatrix<T>;
                        if (denseRight is null)
                            denseRight = matrix.ToDenseMatrix();
                        else
                        {
                            if (denseRight.ElementOrder == MatrixElementOrder.RowMajor)
                                denseRight = matrix.ToDenseMatrix();
                        }

                        // Call computational routine

                        CoreImplementations<T>.SparseBlas.MultiplyAndAddInPlace(
                            leftOperation,
                            RowCount,
                            denseResult.ColumnCount,
                            ColumnCount,
                            Operations<T>.One,
                            Structure,
                            MatrixTriangle, MatrixDiagonal,
                            values, rows, pointerB, pointerE,
                            denseRight.Storage,
                            Operations<T>.Zero,
                            denseResult.Storage);
                    }
                    else
                    {
                        // For a transposed right operand, a row-major dense matrix is passed as
                        // is, since its row-by-row storage is the column-by-column layout of its
                        // transpose. Anything else is transposed and converted first.
                        var denseRight = matrix as DenseMatrix<T>;
                        if (ReferenceEquals(denseRight, null)
                            || denseRight.ElementOrder == MatrixElementOrder.ColumnMajor)
                            denseRight = matrix.Transpose().ToDenseMatrix();

                        // Call computational routine
                        CoreImplementations<T>.SparseBlas.MultiplyAndAddInPlace(
                            leftOperation,
                            RowCount,
                            matrix.RowCount,
                            ColumnCount,
                            Operations<T>.One,
                            Structure,
                            MatrixTriangle, MatrixDiagonal,
                            values, rows, pointerB, pointerE,
                            denseRight.Storage,
                            Operations<T>.Zero,
                            denseResult.Storage);
                    }

                }
                else // MatrixOperationSide.Left
                {
                    // Left side: the other operand is the left factor. When this matrix is not
                    // transposed, each result column is the other operand, possibly transposed,
                    // applied to the matching column of this matrix.
                    if ((leftOperation & TransposeOperation.Transpose) == 0)
                    {
                        if ((rightOperation & TransposeOperation.Transpose) == 0)
                        {
                            int i = 0;
                            foreach (DenseVector<T> dv in denseResult.Columns)
                            {
                                var column = GetColumn(i++);
                                matrix.MultiplyInto(column, dv);
                            }
                        }
                        else
                        {
                            int i = 0;
                            foreach (DenseVector<T> dv in denseResult.Columns)
                            {
                                var column = GetColumn(i++);
                                matrix.MultiplyInto(TransposeOperation.Transpose, column, dv);
                            }
                        }
                    }
                    else
                    {
                        // When this matrix is transposed, each result row is computed as this
                        // matrix times a row of the other operand, or times a column of it when
                        // that operand is transposed.
                        if ((rightOperation & TransposeOperation.Transpose) == 0)
                        {
                            int i = 0;
                            foreach (DenseVector<T> dv in denseResult.Rows)
                            {
                                var row = matrix.GetRow(i++);
                                MultiplyInto(row, dv);
                            }
                        }
                        else
                        {
                            int i = 0;
                            foreach (DenseVector<T> dv in denseResult.Rows)
                            {
                                var row = matrix.GetColumn(i++);
                                MultiplyInto(row, dv);
                            }
                        }
                    }
                }

                return denseResult.CopyTo(result);
            }
        }
        #endregion //Multiplication

        #region Element Arithmetic
        /// <summary>
        /// Only stored entries are multiplied. Unstored positions stay zero without reading the
        /// other matrix there, and a product that comes out zero stays stored.
        /// </summary>
        public override Matrix<T> ElementwiseMultiplyInPlace(Matrix<T> matrix)
        {
            if (matrix is null)
                throw new ArgumentNullException("matrix");

            if (RowCount != matrix.RowCount)
                throw ThrowHelper.RowCountMismatch("matrix");

            if (ColumnCount != matrix.ColumnCount)
                throw ThrowHelper.ColumnCountMismatch("matrix");

            for (int column = 0; column < ColumnCount; column++)
            {
                // Iterate over all elements
                int position = pointerB[column];
                int end = pointerE[column];

                for (; position < end; position++)
                {
                    values[position] = Operations<T>.Multiply.Invoke(values[position],
                        matrix.GetValue(rows[position], column));
                }
            }

            return this;
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Reviewed")]
        public override Matrix<T> ElementwiseDivideInPlace(Matrix<T> matrix)
        {
            if (matrix is null)
                throw new ArgumentNullException("matrix");

            if (RowCount != matrix.RowCount)
                throw ThrowHelper.RowCountMismatch("matrix");

            if (ColumnCount != matrix.ColumnCount)
                throw ThrowHelper.ColumnCountMismatch("matrix");

            // For a divisor in another format, every position of each column is visited, because
            // dividing an unstored zero by zero or NaN does not give zero.
            var sparse = matrix as SparseCompressedColumnMatrix<T>;
            if (sparse is null)
            {
                // For each column, merge values and other tgether
                for (int column = 0; column < ColumnCount; column++)
                {
                    // Iterate over all elements
                    int position = pointerB[column];
                    int end = pointerE[column];

                    // This is a range where we look at both nonzero and zero entries.

                    int rightColumnK = 0;
                    // nextRightIndex is the row of this matrix's next stored entry in the column,
                    // or RowCount when the run is empty; neither can equal a row index below
                    // RowCount by accident.
                    int nextRightIndex =
                        (position == end) ? RowCount : rows[position];
                    while (rightColumnK < RowCount)
                    {
                        T rightValue = matrix.GetValue(rightColumnK, column);
                        // The current row is stored here, so the stored value is divided and the
                        // cursor moves on. -1 after the last entry never matches again.
                        if (rightColumnK == nextRightIndex)
                        {
                            values[position] = Operations<T>.Divide.Invoke(values[position],
                                rightValue);

                            position++;
                            if (position < end)
                                nextRightIndex = rows[position];
                            else
                                nextRightIndex = -1;
                        }
                        else
                        {
                            // For an unstored row, only a zero or NaN divisor changes the result,
                            // and InsertEntry is then called with default(T) for that row.
                            if (Operations<T>.IsZero(rightValue) || Operations<T>.IsNaN(rightValue))
                            {
                                // The position is saved as an offset from the column start because
                                // InsertEntry may move the whole run. If the run grew, the
                                // position is advanced past the new slot.
                                int last = position - pointerB[column];
                                int remaining = end - position;
                                InsertEntry(default(T), rightColumnK, column);
                                position = pointerB[column] + last;
                                end = pointerE[column];
                                if (end - position > remaining)
                                    position++;
                            }
                        }
                        rightColumnK++;
                    }
                }
            }
            else
            {
                // For each column, merge values and other tgether
                for (int column = 0; column < ColumnCount; column++)
                {
                    // Iterate over all elements
                    int position = pointerB[column];
                    int end = pointerE[column];

                    // This is a range where we look at both nonzero and zero entries.

                    int rightPosition = sparse.pointerB[column];
                    int rightEnd = sparse.pointerE[column];

                    // Walks row k through the column with two cursors: nextRightIndex for this
                    // matrix's next stored row, and nextRightRightIndex for the divisor's, each
                    // RowCount once exhausted.
                    int rightColumnK = 0;
                    int nextRightIndex =
                        (position == end) ? RowCount : rows[position];
                    int nextRightRightIndex =
                        (rightPosition == rightEnd) ? RowCount : sparse.rows[rightPosition];
                    while (rightColumnK < RowCount)
                    {
                        // Row k is not stored in this matrix.
                        if (rightColumnK < nextRightIndex)
                        {
                            // Neither side stores row k, so the quotient is zero divided by zero.
                            // InsertEntry is called with default(T), and the position is found
                            // again as in the branch above.
                            if (rightColumnK < nextRightRightIndex)
                            {
                                int last = position - pointerB[column];
                                int remaining = end - position;
                                InsertEntry(default(T), rightColumnK, column);
                                position = pointerB[column] + last;
                                end = pointerE[column];
                                if (end - position > remaining)
                                    position++;
                            }
                            else
                            {
                                // Only the divisor stores row k. A zero or NaN divisor value again
                                // leads to an InsertEntry call, and the divisor cursor moves on
                                // either way.
                                T rightValue = sparse.values[rightPosition];
                                if (Operations<T>.IsZero(rightValue) || Operations<T>.IsNaN(rightValue))
                                {
                                    int last = position - pointerB[column];
                                    InsertEntry(default(T), rightColumnK, column);
                                    position = pointerB[column] + last;
                                    end = pointerE[column];
                                }
                                rightPosition++;
                                if (rightPosition < rightEnd)
                                    nextRightRightIndex = sparse.rows[rightPosition];
                                else
                                    nextRightRightIndex = RowCount;
                            }
                        }
                        else
                        {
                            // Row k is stored in this matrix, and here rightValue holds this
                            // matrix's own value.
                            T rightValue = values[position];

                            // The divisor has no entry at row k, so the value is divided by zero.
                            // Positive values become One / Zero, negative ones MinusOne / Zero,
                            // and zero becomes default(T).
                            if (rightColumnK < nextRightRightIndex)
                            {
                                // Divide by zero
                                int last = position - pointerB[column];
                                if (Operations<T>.Sign(rightValue) > 0)
                                    values[position] = Operations<T>.Divide.Invoke(
                                        Operations<T>.One,
                                        Operations<T>.Zero);
                                else if (Operations<T>.Sign(rightValue) < 0)
                                    values[position] = Operations<T>.Divide.Invoke(
                                        Operations<T>.MinusOne,
                                        Operations<T>.Zero);
                                else
                                    values[position] = default;
                            }
                            else
                            {
                                // Merge
                                values[position] = Operations<T>.Divide.Invoke(
                                    values[position],
                                    sparse.values[rightPosition]);

                                // Both sides store row k: an ordinary division, after which the
                                // divisor cursor advances.
                                rightPosition++;
                                if (rightPosition < rightEnd)
                                    nextRightRightIndex = sparse.rows[rightPosition];
                                else
                                    nextRightRightIndex = RowCount;
                            }
                            // The stored entry is done, so this matrix's cursor advances, reaching
                            // RowCount after the last entry.
                            position++;
                            if (position < end)
                                nextRightIndex = rows[position];
                            else
                                nextRightIndex = RowCount;
                        }
                        rightColumnK++;
                    }
                }
            }
            return this;
        }
        #endregion // Element Arithmetic

        #region Array Getting
        /// <summary>
        /// Entries are grouped by column, so the matrix reports column-major order.
        /// </summary>
        public override MatrixElementOrder ElementOrder
        {
            get { return MatrixElementOrder.ColumnMajor; }
        }

        /// <summary>
        /// Packs the stored entries into new triplet arrays in column order, with rows ascending
        /// inside each column; stored zeros are included. The out parameter rows hides the field,
        /// which is reached through this.rows.
        /// </summary>
        public override T[] GetNonzeroComponents(out int[] rows, out int[] columns)
        {
            int size = NonzeroCount;
            T[] newValues = new T[size];
            rows = new int[size];
            columns = new int[size];

            // Copy
            int c = 0;
            for (int j = 0; j < ColumnCount; j++)
            {
                int start = pointerB[j];
                int end = pointerE[j];

                for (int i = start; i < end; i++)
                {
                    newValues[c] = values[i];
                    rows[c] = this.rows[i];
                    columns[c] = j;
                    c++;
                }
            }
            return newValues;
        }
        /// <summary>
        /// Scatters stored entries into a new dense array of RowCount * ColumnCount elements;
        /// structures not handled here fall back to the base class.
        /// </summary>
        public override T[] ToArray(MatrixElementOrder elementOrder)
        {
            T[] result = new T[ColumnCount * RowCount];
            switch (Structure)
            {
                case MatrixStructure.General:
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            int row = rows[index];
                            // The row-major index is column + ColumnCount * row and the
                            // column-major index is row + RowCount * column. In a 2 by 3 matrix,
                            // entry (1, 0) lands at 3 or 1 respectively.
                            if (elementOrder == MatrixElementOrder.RowMajor)
                                result[column + ColumnCount * row] = values[index];
                            else
                                result[row + RowCount * column] = values[index];
                            index++;
                        }
                    }
                    break;

                case MatrixStructure.Diagonal:
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            int row = rows[index];
                            // For a diagonal structure, stored off-diagonal entries are ignored.
                            if (row == column)
                            {
                                if (elementOrder == MatrixElementOrder.RowMajor)
                                    result[column + ColumnCount * row] = values[index];
                                else
                                    result[row + RowCount * column] = values[index];
                            }
                            index++;
                        }
                    }
                    break;

                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            int row = rows[index];
                            bool include;
                            // A diagonal entry is copied unless the diagonal is implied to be one.
                            // An off-diagonal entry is copied when row < column agrees with the
                            // declared upper triangle, so entries in the other triangle are
                            // ignored.
                            if (row == column)
                                include = MatrixDiagonal != MatrixDiagonal.UnitDiagonal;
                            else
                                include = !((row < column)
                                    ^ (MatrixTriangle == MatrixTriangle.Upper));
                            if (include)
                            {
                                if (elementOrder == MatrixElementOrder.RowMajor)
                                    result[column + ColumnCount * row] = values[index];
                                else
                                    result[row + RowCount * column] = values[index];
                            }
                            index++;
                        }

                        // Unit diagonal can't be included in the CCS format, so we have
                        // to add the nonzero entries here
                        if (MatrixDiagonal == MatrixDiagonal.UnitDiagonal)
                        {
                            // With a unit diagonal, ones are written on the diagonal for every
                            // column, whatever is stored there.
                            if (elementOrder == MatrixElementOrder.RowMajor)
                                result[column + ColumnCount * column] = Operations<T>.One;
                            else
                                result[column + RowCount * column] = Operations<T>.One;
                        }
                    }
                    break;

                default:
                    return base.ToArray(elementOrder);
            }
            return result;
        }

        #endregion // Array Getting

        #region Element Sign
        /// <summary>
        /// Any position can receive a stored entry, so every element is writable.
        /// </summary>
        public override bool IsElementWritable(int row, int column)
        {
            return true;
        }
        #endregion // Element Sign

        #region Matrix scalar arithmetic
        /// <summary>
        /// Scales stored values only. Unstored zeros stay zero, and no entry is removed, even when
        /// the factor is zero.
        /// </summary>
        public override Matrix<T> MultiplyInPlace(T factor)
        {
            for (int column = 0; column < ColumnCount; column++)
            {
                int start = pointerB[column];
                int end = pointerE[column];

                int index = start;
                while (index < end)
                {
                    values[index] = Operations<T>.Multiply.Invoke(values[index], factor);
                    index++;
                }
            }
            return this;
        }
        /// <summary>
        /// Multiplies this matrix by diagonal matrix from the right.
        /// </summary>
        protected override Matrix<T> ScaleRowsCore(Vector<T> factors, Matrix<T> result)
        {
            // The fast path runs when result is this matrix or null and the factors are a dense
            // vector; a null result makes it work on a clone, leaving this matrix unchanged.
            bool inPlace = ReferenceEquals(this, result) || ReferenceEquals(result, null);
            var v = factors as DenseVector<T>;
            SparseCompressedColumnMatrix<T> scaled;
            if (inPlace && !ReferenceEquals(v, null))
            {
                if (factors.Length != RowCount)
                    throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Row);

                // We work on this
                scaled = this;
                if (ReferenceEquals(result, null)) // Not in-place
                    scaled = (SparseCompressedColumnMatrix<T>)Clone();

                // Each stored entry is multiplied by the factor of its row. A strided or offset
                // vector is read through its storage indexer, and a contiguous one is read from
                // its raw array in the branch below.
                if (v.Storage.Offset != 0 || v.Storage.Stride != 1)
                {
                    var vstore = v.Storage;
                    for (int column = 0; column < scaled.ColumnCount; column++)
                    {
                        int start = scaled.pointerB[column];
                        int end = scaled.pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            scaled.values[index] = Operations<T>.Multiply.Invoke(scaled.values[index],
                                vstore[scaled.rows[index]]);
                            index++;
                        }
                    }
                }
                else
                {
                    // Dense vector fast path
                    var store = v.Storage.Values;
                    for (int column = 0; column < scaled.ColumnCount; column++)
                    {
                        int start = scaled.pointerB[column];
                        int end = scaled.pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            scaled.values[index] = Operations<T>.Multiply.Invoke(scaled.values[index],
                                store[scaled.rows[index]]);
                            index++;
                        }
                    }
                }

                return scaled;
            }

            // Other combinations, such as a separate result matrix or non-dense factors, use the
            // base implementation.
            return base.ScaleRowsCore(factors, result);
        }
        /// <summary>
        /// Multiplies this matrix by diagonal matrix from the left.
        /// </summary>
        protected override Matrix<T> ScaleColumnsCore(Vector<T> factors, Matrix<T> result)
        {
            // Each stored run is multiplied by its column's factor in one kernel call over the
            // contiguous slots. The in-place or clone rule is the same as in ScaleRowsCore, but
            // any factor vector is accepted.
            bool inPlace = ReferenceEquals(this, result) || ReferenceEquals(result, null);
            SparseCompressedColumnMatrix<T> scaled;
            if (inPlace)
            {
                if (factors.Length != ColumnCount)
                    throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Column);

                // We work on this
                scaled = this;
                if (ReferenceEquals(result, null)) // Not in-place
                    scaled = (SparseCompressedColumnMatrix<T>)Clone();

                var linOps = CoreImplementations<T>.LinearAlgebra;
                for (int column = 0; column < ColumnCount; column++)
                {
                    int start = scaled.pointerB[column];
                    int end = scaled.pointerE[column];

                    var factor = factors.GetValue(column);
                    linOps.MultiplyInPlace(
                        end - start,
                        factor,
                        new Array1D<T>(scaled.values, start));
                }

                return scaled;
            }

            return base.ScaleColumnsCore(factors, result);
        }

        /// <summary>
        /// Divides this matrix by diagonal matrix from the right.
        /// </summary>
        protected override Matrix<T> UnscaleRowsCore(Vector<T> factors, Matrix<T> result)
        {
            // Same structure as ScaleRowsCore, dividing each stored entry by the factor of its
            // row.
            bool inPlace = ReferenceEquals(this, result) || ReferenceEquals(result, null);
            var v = factors as DenseVector<T>;
            SparseCompressedColumnMatrix<T> scaled;
            if (inPlace && !ReferenceEquals(v, null))
            {
                if (factors.Length != RowCount)
                    throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Row);

                // We work on this
                scaled = this;
                if (ReferenceEquals(result, null)) // Not in-place
                    scaled = (SparseCompressedColumnMatrix<T>)Clone();

                if (v.Storage.Offset != 0 || v.Storage.Stride != 1)
                {
                    var vstore = v.Storage;
                    for (int column = 0; column < scaled.ColumnCount; column++)
                    {
                        int start = scaled.pointerB[column];
                        int end = scaled.pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            scaled.values[index] = Operations<T>.Divide.Invoke(scaled.values[index],
                                vstore[scaled.rows[index]]);
                            index++;
                        }
                    }
                }
                else
                {
                    // Dense vector fast path
                    var store = v.Storage.Values;
                    for (int column = 0; column < scaled.ColumnCount; column++)
                    {
                        int start = scaled.pointerB[column];
                        int end = scaled.pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            scaled.values[index] = Operations<T>.Divide.Invoke(scaled.values[index],
                                store[scaled.rows[index]]);
                            index++;
                        }
                    }
                }

                return scaled;
            }

            return base.UnscaleRowsCore(factors, result);
        }

        /// <summary>
        /// Divides this matrix by diagonal matrix from the left.
        /// </summary>
        protected override Matrix<T> UnscaleColumnsCore(Vector<T> factors, Matrix<T> result)
        {
            // Same as ScaleColumnsCore, multiplying each run by the reciprocal of its column's
            // factor.
            bool inPlace = ReferenceEquals(this, result) || ReferenceEquals(result, null);
            SparseCompressedColumnMatrix<T> scaled;
            if (inPlace)
            {
                if (factors.Length != ColumnCount)
                    throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Column);

                // We work on this
                scaled = this;
                if (ReferenceEquals(result, null)) // Not in-place
                    scaled = (SparseCompressedColumnMatrix<T>)Clone();

                var linOps = CoreImplementations<T>.LinearAlgebra;
                for (int column = 0; column < ColumnCount; column++)
                {
                    int start = scaled.pointerB[column];
                    int end = scaled.pointerE[column];

                    var factor = factors.GetValue(column);
                    linOps.MultiplyInPlace(
                        end - start,
                        Operations<T>.Reciprocal(factor),
                        new Array1D<T>(scaled.values, start));
                }

                return scaled;
            }

            return base.UnscaleColumnsCore(factors, result);
        }

        /// <summary>
        /// Removes entries whose magnitude is below threshold by sliding later survivors left
        /// within their column; the freed slots become slack after the column. Example: rows 0, 3,
        /// 5 with values 0.5, 1e-9, 2 and threshold 1e-6 leave rows 0 and 5 in the first two slots.
        /// </summary>
        internal void DropSmallEntries(T threshold)
        {
            for (int column = 0; column < ColumnCount; column++)
            {
                int start = pointerB[column];
                int end = pointerE[column];

                int offset = 0;
                for (int index = start; index < end; index++)
                {
                    T value = values[index];
                    if (Operations<T>.LessThan(Operations<T>.Abs(value), threshold))
                    {
                        offset++;
                    }
                    else
                    {
                        // offset counts the entries dropped so far in this column, which is how
                        // far each survivor moves left.
                        if (offset > 0)
                        {
                            values[index - offset] = value;
                            rows[index - offset] = rows[index];
                        }
                    }
                }
                // Both the column end and the matrix count fall by the number dropped; the
                // sentinel is reset to the capacity afterwards.
                pointerE[column] -= offset;
                nonzeroCount -= offset;
            }
            pointerB[ColumnCount] = values.Length;
        }

        /// <summary>
        /// Same compaction as DropSmallEntries, but a caller-supplied predicate decides which
        /// stored values to drop. It is called once per stored entry, in column order.
        /// </summary>
        public void DropEntries(Func<T, bool> condition)
        {
            if (condition is null)
                throw new ArgumentNullException(nameof(condition));

            for (int column = 0; column < ColumnCount; column++)
            {
                int start = pointerB[column];
                int end = pointerE[column];

                int offset = 0;
                for (int index = start; index < end; index++)
                {
                    T value = values[index];
                    if (condition(value))
                    {
                        offset++;
                    }
                    else
                    {
                        if (offset > 0)
                        {
                            values[index - offset] = value;
                            rows[index - offset] = rows[index];
                        }
                    }
                }
                pointerE[column] -= offset;
                nonzeroCount -= offset;
            }
            pointerB[ColumnCount] = values.Length;
        }
        #endregion

        #region Transposition
        /// <summary>
        /// Transposes this matrix.
        /// </summary>
        public override Matrix<T> Transpose()
        {
            // Builds the transpose with a counting sort: count entries per row, turn the counts
            // into run starts, then place every entry.
            var TM = Matrix<T>.CreateSparse(ColumnCount, RowCount, NonzeroCount);

            TM.Attributes = Attributes.Transpose();

            // rowLengths[r] ends up as the number of stored entries in row r, which is the length
            // of column r in the transpose.
            int[] rowLengths = new int[RowCount];
            // Compute column lengths
            for (int column = 0; column < ColumnCount; column++)
            {
                int start = this.pointerB[column];
                int end = this.pointerE[column];

                int index = start;
                while (index < end)
                {
                    rowLengths[rows[index]]++;
                    index++;
                }
            }

            TM.nonzeroCount = NonzeroCount;
            TM.values = new T[NonzeroCount];
            TM.rows = new int[NonzeroCount];
            TM.pointerB = new int[RowCount + 1];
            TM.pointerE = new int[RowCount];
            TM.pointerB[0] = 0;
            // pointerB holds prefix sums of the row counts, and pointerE starts equal to pointerB
            // and serves as each new column's write cursor. For counts 2, 0, 1 the starts are 0,
            // 2, 2 and the sentinel is 3.
            for (int i = 0; i < RowCount; i++)
            {
                TM.pointerE[i] = TM.pointerB[i];
                TM.pointerB[i + 1] = TM.pointerB[i] + rowLengths[i];
            }
            // Columns are visited in increasing order, so each transposed column receives its row
            // indexes already ascending, with no sorting.
            for (int column = 0; column < ColumnCount; column++)
            {
                int start = this.pointerB[column];
                int end = this.pointerE[column];

                int index = start;
                while (index < end)
                {
                    int row = rows[index];
                    int i = TM.pointerE[row];
                    TM.values[i] = values[index];
                    TM.rows[i] = column;
                    TM.pointerE[row]++;
                    index++;
                }
            }

            // FinishResult receives the metadata with row and column indexes swapped.
            return TM.FinishResult(metaData.WithIndexes(ColumnIndex, RowIndex));
        }
        #endregion // Transposition

        #region Norms
        protected override T NormInternal(MatrixNorm norm)
        {
            T norm1;
            switch (norm)
            {
                // Frobenius norm: square root of the sum of squares of the stored values.
                case MatrixNorm.Frobenius:
                    norm1 = Operations<T>.Zero;
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            T value = values[index];
                            norm1 = Operations<T>.Add.Invoke(norm1,
                                Operations<T>.Multiply.Invoke(value, value));
                            index++;
                        }
                    }
                    return Operations<T>.Sqrt(norm1);

                // One norm: the largest column sum of absolute values, each computed by the kernel
                // over the column's contiguous run.
                case MatrixNorm.OneNorm:
                    T norm2 = Operations<T>.Zero;
                    var linOps = CoreImplementations<T>.LinearAlgebra;
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        var columnNorm = linOps.OneNorm(end - start,
                            new ArraySlice<T>(values, start, 1));

                        norm2 = Operations<T>.Max(norm2, columnNorm);
                    }
                    return norm2;

                // Infinity norm: absolute values are accumulated per row in sum, then the largest
                // row sum is returned.
                case MatrixNorm.InfinityNorm:
                    T norm3 = Operations<T>.Zero;
                    T[] sum = new T[RowCount];
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            int row = rows[index];
                            sum[row] = Operations<T>.Add.Invoke(sum[row],
                                Operations<T>.Abs(values[index]));
                            index++;
                        }
                    }
                    for (int i = 0; i < RowCount; i++)
                    {
                        norm3 = Operations<T>.Max(sum[i], norm3);
                    }
                    return norm3;

                // Maximum norm: the largest absolute stored value, or zero for a matrix with no
                // entries.
                case MatrixNorm.Maximum:
                    T norm4 = Operations<T>.Zero;
                    for (int column = 0; column < ColumnCount; column++)
                    {
                        int start = pointerB[column];
                        int end = pointerE[column];

                        int index = start;
                        while (index < end)
                        {
                            norm4 = Operations<T>.Max(norm4, Operations<T>.Abs(values[index]));
                            index++;
                        }
                    }
                    return norm4;

                default:
                    return base.NormInternal(norm);
            }
        }
        #endregion // Norms
        #region Summation
        /// <summary>
        /// Returns the sums of all columns of this matrix in a new vector.
        /// </summary>
        /// <returns></returns>
        public override DenseVector<T> GetColumnSums()
        {
            // Adds up each column's stored values; empty columns give zero.
            DenseVector<T> resultVector = Vector<T>.Create(ColumnCount);
            for (int column = 0; column < ColumnCount; column++)
            {
                // Iterate over all elements
                T sum = Operations<T>.Zero;
                int position = pointerB[column];
                int end = pointerE[column];

                for (; position < end; position++)
                {
                    sum = Operations<T>.Add.Invoke(sum, values[position]);
                }

                resultVector.SetValue(sum, column);
            }
            return resultVector;
        }
        /// <summary>
        /// Returns the sums of all rows of this matrix in a new vector.
        /// </summary>
        /// <returns></returns>
        public override DenseVector<T> GetRowSums()
        {
            // Adds each stored value to its row's slot of the new vector's storage, in a single
            // pass over all columns.
            var resultVector = Vector<T>.Create(RowCount);
            var resultArray = resultVector.Storage.Values;
            for (int column = 0; column < ColumnCount; column++)
            {
                // Iterate over all elements
                int position = pointerB[column];
                int end = pointerE[column];

                for (; position < end; position++)
                {
                    int rowIndex = rows[position];
                    resultArray[rowIndex] = Operations<T>.Add.Invoke(resultArray[rowIndex], values[position]);
                }
            }
            return resultVector;
        }
        #endregion // Summation
        #region Copying and Cloning

        /// <summary>
        /// Copies column by column through the vector views, pairing each source column with the
        /// next destination column, or with the next destination row when transposing.
        /// </summary>
        public override Matrix<T> CopyTo(Matrix<T> destination, TransposeOperation operation)
        {
            ThrowHelper.CheckDimensionsAdd(this, operation, TransposeOperation.None, destination);

            if ((operation & TransposeOperation.Transpose) == 0)
            {
                IEnumerator<Vector<T>> destinationEnumerator =
                    destination.Columns.GetEnumerator();

                foreach (Vector<T> column in Columns)
                {
                    destinationEnumerator.MoveNext();
                    Vector<T> columnCopy = column.CopyTo(
                        destinationEnumerator.Current);
                }
            }
            else
            {
                IEnumerator<Vector<T>> destinationEnumerator =
                    destination.Rows.GetEnumerator();

                foreach (Vector<T> column in Columns)
                {
                    destinationEnumerator.MoveNext();
                    Vector<T> columnCopy = column.CopyTo(
                        destinationEnumerator.Current);
                }
            }
            return destination;
        }
        #endregion // Copying and Cloning

        /// <summary>
        /// Every supported cloning method gives the same result: a shallow copy whose data is then
        /// duplicated by CloneData.
        /// </summary>
        public override Matrix<T> Clone(CloningMethod method)
        {
            switch (method)
            {
                case CloningMethod.Exact:
                case CloningMethod.NonzeroElementsWritable:
                case CloningMethod.AllElementsWritable:
                    var result = ShallowCopy();
                    result.CloneData();
                    return result;
                default:
                    throw new ArgumentOutOfRangeException("method");
            }
        }

        public override void CloneData()
        {
            // Value and row indexes are immutable
            pointerB = (int[])pointerB.Clone();
            pointerE = (int[])pointerE.Clone();
            // Compact(true) always allocates fresh packed value and row arrays. Together with the
            // cloned pointer arrays, the copy then holds its own storage arrays.
            Compact(true);
        }

        /// <summary>
        /// Delegates to SetValue, so insertion takes the same path as an ordinary element write.
        /// </summary>
        public override void InsertEntry(T value, int row, int column)
        {
            SetValue(value, row, column);
        }
        #region Private methods

        #region Initialization
        /// <summary>
        /// Removes stored information regarding components, that is, prepares the 
        /// matrix for re-writing it.
        /// </summary>
        internal void InitializeWriting()
        {
            // Only an empty matrix can be prepared, so previously stored entries are never
            // discarded here.
            if (NonzeroCount > 0)
                throw new System.InvalidOperationException();

            // Every column except the first is parked at the end of the arrays with an empty run;
            // WriteValue sets their real starts as it reaches them.
            int end = rows.Length;
            for (int column = 1; column < ColumnCount; column++)
            {
                pointerB[column] = pointerE[column] = end;
            }
            // Column 0 starts at slot 0, which matches the first append slot, nonzeroCount = 0.
            pointerB[0] = 0;
            if (pointerE.Length > 0)
                pointerE[0] = 0;
        }

        /// <summary>
        /// Sets the component of this matrix identified by the specified row and column
        /// indexes to the specified value. This method assumes that the component
        /// thus identified is zero in the currently stored data, hence the name
        /// WriteValue. Storing a new value in other components sets
        /// them to zero by implication.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        internal void WriteValue(T value, int row, int column)
        {
            // When every slot is used, the arrays grow to 1 + 1.5 times the count (for example
            // from 4 to 7), and the columns not yet written are parked at the new end.
            if (nonzeroCount == rows.Length)
            {
                int newSize = 1 + (int)(1.5 * nonzeroCount);
                Array.Resize(ref rows, newSize);
                Array.Resize(ref values, newSize);

                for (int i = column + 1; i < ColumnCount; i++)
                {
                    pointerB[i] = pointerE[i] = newSize;
                }
                pointerB[ColumnCount] = newSize;
            }

            // For a symmetric matrix only one triangle is stored. The XOR swaps row and column
            // when the entry falls in the other triangle, so upper storage keeps row <= column and
            // lower storage keeps row >= column.
            if (Structure == MatrixStructure.Symmetric)
            {
                // Assume triangularity
                if ((MatrixTriangle == MatrixTriangle.Upper) ^ (row < column))
                {
                    // We do this by swapping the elements
                    int tmp = row;
                    row = column;
                    column = tmp;
                }
            }

            // Columns skipped since the last write get empty runs that start where the previous
            // column ended.
            for (int j = lastColumn + 1; j <= column; j++)
            {
                pointerB[j] = pointerE[j - 1];
                pointerE[j] = pointerB[j];
            }

            // Appends at slot nonzeroCount and closes the column's run there. Rows must arrive in
            // ascending order within a column, and columns in nondecreasing order.
            rows[nonzeroCount] = row;
            values[nonzeroCount] = value;
            nonzeroCount++;
            pointerE[column] = nonzeroCount;
            lastColumn = column;
        }

        /// <summary>
        /// Appends a whole column from a sparse vector's stored entries, following the same
        /// sequential rules as WriteValue. Nothing grows here, so the arrays must already have room
        /// for the vector's entries.
        /// </summary>
        internal void SetValues(int column, ISparseVector<T> vector)
        {
            int j = lastColumn + 1;
            for (; j <= column; j++)
            {
                pointerB[j] = pointerE[j - 1];
                pointerE[j] = pointerB[j];
            }

            var data = vector.GetStoredEntries();

            int n = data.Size;
            // Row indexes and values are copied from the vector's stored range, starting at
            // data.Beg.
            Array.Copy(data.Indexes, data.Beg, rows, pointerB[column], n);
            Array.Copy(data.Values, data.Beg, values, pointerB[column], n);
            nonzeroCount += n;
            pointerE[column] = nonzeroCount;
            lastColumn = column;
        }

        /// <summary>
        /// The enumeration is produced by EnumerateNonzeroComponents.
        /// </summary>
        public override IEnumerable<RowColumnValueTriplet<T>> NonzeroComponents
        {
            get
            {
                return EnumerateNonzeroComponents();
            }
        }

        #endregion // Initialization

        /// <summary>
        /// Copies all the arrays, then shortens each column's run to the chosen triangle; the cut
        /// entries stay in the arrays as slack.
        /// </summary>
        public override SparseMatrix<T> ExtractTriangle(
            MatrixTriangle triangleMode,
            MatrixDiagonal diagonalMode)
        {
            var result = new SparseCompressedColumnMatrix<T>(
                RowCount,
                ColumnCount,
                structure: triangleMode == MatrixTriangle.Upper
                    ? MatrixStructure.UpperTriangular
                    : MatrixStructure.LowerTriangular,
                triangle: triangleMode,
                diagonal: diagonalMode);

            result.nonzeroCount = nonzeroCount;
            result.pointerB = (int[])pointerB.Clone();
            result.pointerE = (int[])pointerE.Clone();
            result.rows = (int[])rows.Clone();
            result.values = (T[])values.Clone();

            // diagonalStart 1 keeps the diagonal. 0, used for a unit diagonal, drops stored
            // diagonal entries because the diagonal is implied.
            int diagonalStart =
                (diagonalMode == MatrixDiagonal.UnitDiagonal)
                ? 0 : 1;

            for (int column = 0; column < ColumnCount; column++)
            {
                int start = result.pointerB[column];
                int end = result.pointerE[column];

                if (triangleMode == MatrixTriangle.Upper)
                {
                    // The run is sorted, so trimming from the end removes exactly the rows at or
                    // beyond column + diagonalStart. Example: column 2 with rows 0, 2, 4 keeps 0
                    // and 2 for a non-unit upper triangle, and only 0 for a unit one.
                    while (--end >= start && rows[end] >= column + diagonalStart)
                    {
                        result.nonzeroCount--;
                    }
                    result.pointerE[column] = end + 1;
                }
                else
                {
                    // For the lower triangle, rows at or before column - diagonalStart are skipped
                    // from the front by moving the run's start.
                    while (start < end && rows[start] <= column - diagonalStart)
                    {
                        start++;
                        result.nonzeroCount--;
                    }
                    result.pointerB[column] = start;
                }
            }

            return result;
        }

        /// <summary>
        /// Adds the specified value to the component identified by the specified
        /// row and column indexes.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="value"></param>
        public override void AddAt(int row, int column, T value)
        {
            int index;
            // An existing entry is updated in place; a missing one becomes an insertion of value.
            if (TryFindIndex(row, column, out index))
                values[index] = Operations<T>.Add.Invoke(values[index], value);
            else
                InsertEntry(value, row, column);
        }

        /// <summary>
        /// Multiplies the component identified by the specified
        /// row and column indexes by the specified value.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="value"></param>
        public override void MultiplyAt(int row, int column, T value)
        {
            // An absent entry is zero, and zero times value stays zero, so only stored entries
            // change.
            int index;
            if (TryFindIndex(row, column, out index))
                values[index] = Operations<T>.Multiply.Invoke(values[index], value);
        }

        /// <summary>
        /// Divides the component identified by the specified
        /// row and column indexes by the specified value.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="value"></param>
        public override void DivideAt(int row, int column, T value)
        {
            // Only stored entries are divided; an absent entry is left unstored.
            int index;
            if (TryFindIndex(row, column, out index))
                values[index] = Operations<T>.Divide.Invoke(values[index], value);
        }

        /// <summary>
        /// Subtracts the specified value from the component identified by the specified
        /// row and column indexes.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="value"></param>
        public override void SubtractAt(int row, int column, T value)
        {
            // A missing entry becomes 0 - value, so the negated value is inserted.
            int index;
            if (TryFindIndex(row, column, out index))
                values[index] = Operations<T>.Subtract.Invoke(values[index], value);
            else
                InsertEntry(Operations<T>.Negate.Invoke(value), row, column);
        }

        /// <summary>
        /// Relabels each stored row through the permutation and re-sorts the run, moving the values
        /// along, so the order the binary search needs is restored. The pointers are not touched.
        /// </summary>
        public override Matrix<T> PermuteRows(Permutation permutation)
        {
            if (permutation is null || permutation.IsIdentity)
                return this;

            // Change rows and sort each column
            int[] rows = this.rows;
            for (int column = 0; column < ColumnCount; column++)
            {
                int start = pointerB[column];
                int end = pointerE[column];

                for (int i = start; i < end; i++)
                {
                    rows[i] = permutation[rows[i]];
                }

                ArrayHelpers.SortByKeys<T>(rows, values, start, end - start);
            }

            return this;
        }

        /// <summary>
        /// Switches two rows.
        /// </summary>
        /// <param name="row1"></param>
        /// <param name="row2"></param>
        /// <returns></returns>
        /// <devdoc>
        /// This row operation can be implemented much faster than general row operations.
        /// </devdoc>
        public override Matrix<T> SwapRows(int row1, int row2)
        {
            if (row1 < 0 || row1 >= RowCount)
                throw new ArgumentOutOfRangeException("row1");
            if (row2 < 0 || row2 >= RowCount)
                throw new ArgumentOutOfRangeException("row1");
            if (row1 == row2)
                return this;

            // Orders the pair so that row1 < row2, which the shifting below depends on.
            if (row1 > row2)
            {
                row1 = row1 + row2;
                row2 = row1 - row2;
                row1 = row1 - row2;
            }

            for (int column = 0; column < ColumnCount; column++)
            {
                int index1;
                bool val1 = TryFindIndex(row1, column, out index1);
                int index2;
                bool val2 = TryFindIndex(row2, column, out index2);

                // With both rows stored, only the values are exchanged; with neither stored, the
                // column is unchanged.
                if (val1)
                {
                    T tmp = values[index1];

                    if (val2)
                    {
                        values[index1] = values[index2];
                        values[index2] = tmp;
                    }
                    else
                    {
                        // Find free space
                        index1++;
                        // Only row1 is stored: entries with rows between row1 and row2 slide down
                        // one slot, and the value is placed after them, labelled row2. Example:
                        // rows 1, 3, 5, 8 with a swap of 1 and 6 become 3, 5, 6, 8.
                        while (index1 < pointerE[column] && (rows[index1] < row2))
                        {
                            values[index1 - 1] = values[index1];
                            rows[index1 - 1] = rows[index1];
                            index1++;
                        }
                        values[index1 - 1] = tmp;
                        rows[index1 - 1] = row2;
                    }
                }
                else
                {
                    // Val1 is 0
                    if (val2)
                    {
                        // Only row2 is stored: entries with rows between row1 and row2 slide up
                        // one slot, and the value is placed before them, labelled row1.
                        T tmp = values[index2];
                        index2--;
                        while (index2 >= pointerB[column] && (rows[index2] > row1))
                        {
                            values[index2 + 1] = values[index2];
                            rows[index2 + 1] = rows[index2];
                            index2--;
                        }

                        values[index2 + 1] = tmp;
                        rows[index2 + 1] = row1;
                    }
                }
            }

            return this;
        }

        public override Matrix<T> SwapColumns(int column1, int column2)
        {
            if (column1 < 0 || column1 >= ColumnCount)
                throw new ArgumentOutOfRangeException("column1");
            if (column2 < 0 || column2 >= ColumnCount)
                throw new ArgumentOutOfRangeException("column2");

            // Columns are swapped by exchanging their ranges in the pointer arrays. The storage
            // is then repacked so that its order matches the column order again.
            var tmp = pointerB[column1];
            var tmp2 = pointerE[column1];

            pointerB[column1] = pointerB[column2];
            pointerE[column1] = pointerE[column2];
            pointerB[column2] = tmp;
            pointerE[column2] = tmp2;
            // The repack runs even when there is no slack, because after the swap the runs are out
            // of storage order, not short of space.
            Compact(true);

            return this;
        }

        /// <summary>
        /// Reorders columns by permuting the run pointers only; no entries move.
        /// </summary>
        public override Matrix<T> PermuteColumns(Permutation permutation)
        {
            if (permutation is null || permutation.IsIdentity)
                return this;

            // A permutation longer than the column count is rejected.
            if (permutation.Length > ColumnCount)
                throw new ArgumentException();

            permutation.Apply(pointerB);
            permutation.Apply(pointerE);

            return this;
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage(
            "Microsoft.Design", 
            "CA1062:ValidateArgumentsOfPublicMethods")]
        [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");

            // Writes the four arrays under the keys the serialization constructor reads; the
            // nonzero count is recomputed on load.
            base.GetObjectData(info, context);

            info.AddValue("values", values, values.GetType());
            info.AddValue("pointerB", pointerB, pointerB.GetType());
            info.AddValue("pointerE", pointerE, pointerE.GetType());
            info.AddValue("rowIndexes", rows, rows.GetType());
        }

        /// <summary>
        /// Computes the nodes reachable from the k start nodes in Pinv and stores that list back
        /// into Pinv. It then solves the triangular system on wedge, restricted to those nodes, and
        /// returns the number of nodes reached.
        /// </summary>
        internal int SymbolicCholesky(
            int k,
            int[] Pinv,
            T[] wedge)
        {
            // Allocate space for localReach if not already done
            if (localReach is null)
                localReach = new int[wedge.Length];
            var wmark = localReach;

            // The reach list is written into localReach in depth-first postorder, and k becomes
            // its length.
            k = FindNodesReachable(wedge.Length, k, Pinv, wmark);
            Array.Copy(wmark, Pinv, k);
            // DiagTriangularSolve walks the list from its end, which visits each node before the
            // nodes it reaches.
            DiagTriangularSolve(k, wmark, wedge);
            return k;
        }

        public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            base.CheckSquare();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);

            // The solver follows the declared structure: general uses LU, triangular structures
            // solve directly against the stored runs, symmetric and Hermitian use Cholesky, and
            // any other structure throws.
            switch (Structure)
            {
                case MatrixStructure.General:
                    return GetLUDecomposition(false).SolveInto(operation, rightHandSide, result);

                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    {
                        // The right-hand side is copied into a writable result and solved in place
                        // in its dense storage.
                        result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
                        DenseVector<T> denseResult = result.AsDenseVector();
                        CoreImplementations<T>.SparseBlas.TriangularSolve(
                            operation, RowCount, Operations<T>.One,
                            Structure, MatrixTriangle, MatrixDiagonal,
                            values, rows, pointerB, pointerE,
                            denseResult.Storage, denseResult.Storage);
                        return denseResult.CopyTo(result);
                    }

                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    return GetCholeskyDecomposition(false).SolveInto(operation, rightHandSide, result);

                default:
                    throw new NotSupportedException();
            }
        }

        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            base.CheckSquare();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (RowCount != rightHandSide.RowCount)
                throw ThrowHelper.RowCountMismatch("rightHandSide");

            switch (Structure)
            {
                case MatrixStructure.General:
                    return GetLUDecomposition(false).SolveInto(operation, rightHandSide, result);

                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    {
                        result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
                        DenseMatrix<T> denseResult = result.AsDenseMatrix();
                        // Each right-hand column is solved in place in its own column of the dense
                        // result.
                        for (int column = 0; column < rightHandSide.ColumnCount; column++)
                        {
                            Array1D<T> columnStorage = denseResult.Storage.Column(column);
                            CoreImplementations<T>.SparseBlas.TriangularSolve(
                                operation, RowCount, Operations<T>.One,
                                Structure, MatrixTriangle, MatrixDiagonal,
                                values, rows, pointerB, pointerE,
                                columnStorage, columnStorage);
                        }
                        return denseResult.CopyTo(result);
                    }

                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    return GetCholeskyDecomposition(false).SolveInto(operation, rightHandSide, result);

                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Nonrecursive depth-first search.
        /// </summary>
        private int FindNodesReachable(int n,
            int startCount,
            int[] startNodes,
            int[] stackTop)
        {
            // Allocate for localIndexStack, localRowStack, localMarked if not already done
            if (localIndexStack is null || localIndexStack.Length < n)
            {
                // The three work arrays are allocated together and reused while they are large
                // enough.
                localIndexStack = new int[n];
                localRowStack = new int[n];
                localMarked = new bool[n];
            }

            int[] iStack = localIndexStack;
            int[] nodeStack = localRowStack;
            bool[] marked = localMarked;

            int[] rows = this.rows;
            int[] pointerB = this.pointerB;
            int[] pointerE = this.pointerE;

            // top counts the nodes written to the output list, and nextFree is the depth of the
            // explicit stack.
            int top = 0;
            int nextFree = 0;
            for (int l = 0; l < startCount; l++)
            {
                int k = startNodes[l];
                // Start nodes already visited are skipped, so each node enters the output at most
                // once.
                if (marked[k])
                    continue;

                marked[k] = true;
                int index = pointerB[k];
                int maxIndex = pointerE[k];

                while (true)
                {
                    // Scans the current node's column for an unmarked row. When one is found, the
                    // scan position and current node are pushed and the search descends into that
                    // row's column.
                    while (index < maxIndex)
                    {
                        int i = rows[index];
                        if (marked[i])
                        {
                            index++;
                        }
                        else
                        {
                            marked[i] = true;

                            iStack[nextFree] = index;
                            index = pointerB[i];

                            nodeStack[nextFree] = k;
                            nextFree++;
                            k = i;
                            maxIndex = pointerE[i];
                        }
                    }

                    // The current node's column is exhausted, so the node is emitted. The list is
                    // therefore in postorder, with every node placed after the nodes it reaches.
                    stackTop[top++] = k;
                    // An empty stack ends the search from this start node. Otherwise the parent is
                    // popped and its scan resumes one past the entry that was followed.
                    if (nextFree == 0)
                        break;
                    nextFree--;
                    k = nodeStack[nextFree];
                    // Continue where we left off
                    index = iStack[nextFree] + 1;
                    maxIndex = pointerE[k];
                }
            }

            // Unmark the visited nodes one by one if only few were visited
            if (8 * top < n)
            {
                // When few nodes were visited (8 * top < n, for example 10 of 100), their marks
                // are cleared one by one; otherwise the whole array is cleared. Either way every
                // mark ends up false.
                for (int i = 0; i < top; i++)
                {
                    marked[stackTop[i]] = false;
                }
            }
            else
            {
                Array.Clear(marked, 0, marked.Length);
            }

            return top;
        }

        /// <summary>
        /// Unit-diagonal solve over the given nodes in reverse list order. Each node's current
        /// right-hand value, times its column's entries, is subtracted from the rows those entries
        /// name; zero values are skipped.
        /// </summary>
        private int TriangularSolve(int indexCount,
            int[] indexes, T[] rhs)
        {
            int[] rows = this.rows;
            T[] values = this.values;

            for (int i = indexCount - 1; i >= 0; i--)
            {
                int column = indexes[i];
                T factor = rhs[column];
                if (Operations<T>.IsZero(factor))
                    continue;

                int start = pointerB[column];
                int end = pointerE[column];

                for (int j = start; j < end; j++)
                {
                    rhs[rows[j]] = Operations<T>.Subtract.Invoke(rhs[rows[j]],
                        Operations<T>.Multiply.Invoke(values[j],
                        factor));
                }
            }

            return indexCount;
        }

        private int LowerTriangularSolve(int indexCount,
            int[] indexes, T[] rhs)
        {
            int[] rows = this.rows;
            T[] values = this.values;

            for (int i = indexCount - 1; i >= 0; i--)
            {
                int column = indexes[i];

                int start = pointerB[column];
                int end = pointerE[column];

                // Lower triangle with an explicit diagonal: the run's first entry, which has the
                // smallest row, is taken as the diagonal, and the node's value is divided by it
                // before elimination.
                rhs[column] = Operations<T>.Divide.Invoke(rhs[column],
                    values[start++]);
                T factor = rhs[column];
                for (int j = start; j < end; j++)
                {
                    rhs[rows[j]] = Operations<T>.Subtract.Invoke(rhs[rows[j]],
                        Operations<T>.Multiply.Invoke(values[j],
                        factor));
                }
            }

            return indexCount;
        }
        private int UpperTriangularSolve(int indexCount,
            int[] indexes, T[] rhs)
        {
            int[] rows = this.rows;
            T[] values = this.values;

            for (int i = indexCount - 1; i >= 0; i--)
            {
                int column = indexes[i];
                int start = pointerB[column];
                int end = pointerE[column];

                // Upper triangle: the diagonal is the run's last entry, which has the largest row,
                // and the loop then covers the entries above it.
                rhs[column] = Operations<T>.Divide.Invoke(rhs[column],
                    values[--end]);
                T factor = rhs[column];
                for (int j = start; j < end; j++)
                {
                    rhs[rows[j]] = Operations<T>.Subtract.Invoke(rhs[rows[j]],
                        Operations<T>.Multiply.Invoke(values[j],
                        factor));
                }
            }

            return indexCount;
        }

        /// <summary>
        /// Chooses among the three solvers from the declared diagonal and triangle; all of them
        /// return the node count unchanged.
        /// </summary>
        private int DiagTriangularSolve(int indexCount,
            int[] indexes, T[] rhs)
        {
            if (MatrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                if (MatrixTriangle == MatrixTriangle.Lower)
                {
                    return LowerTriangularSolve(indexCount, indexes, rhs);
                }
                else
                {
                    return UpperTriangularSolve(indexCount, indexes, rhs);
                }
            }
            else
                return TriangularSolve(indexCount, indexes, rhs);
        }
        #endregion // Private Methods

        #region IResizableMatrix<T> Members

        /// <summary>
        /// Changes the dimensions in place. New columns get empty runs at the end of the storage,
        /// and when rows shrink, entries at or past the new row count are cut from the end of each
        /// run.
        /// </summary>
        void IResizableMatrix<T>.Resize(int rowCount, int columnCount)
        {
            if (rowCount < 0)
                throw new ArgumentOutOfRangeException("rowCount");
            if (columnCount < 0)
                throw new ArgumentOutOfRangeException("columnCount");

            // The pointer arrays grow to at least columnCount + 1 slots, or to about 20% more than
            // the current column count. Example: 10 columns growing to 11 gives 12 pointerB slots
            // and 11 pointerE slots.
            if (pointerE.Length < columnCount)
            {
                // Enlarge column arrays
                var newPointerB = new int[Math.Max(columnCount + 1, (int)(1.2 * ColumnCount))];
                Array.Copy(pointerB, newPointerB, ColumnCount + 1);
                pointerB = newPointerB;
                var newPointerE = new int[newPointerB.Length - 1];
                Array.Copy(pointerE, newPointerE, ColumnCount);
                pointerE = newPointerE;
            }

            // With no columns, the first new column starts at slot 0.
            if (ColumnCount == 0)
                pointerB[0] = 0;

            // Each new column's run is empty and starts where the previous pointerB slot points,
            // so the new columns sit after the last existing one with no slack.
            for (int i = ColumnCount; i < columnCount; i++)
            {
                pointerB[i + 1] = pointerE[i] = pointerB[i];
            }

            if (rowCount < RowCount)
            {
                int end = Math.Min(ColumnCount, columnCount);
                for (int col = 0; col < end; col++)
                {
                    // Remove all off-bounds elements.
                    int index = pointerB[col];
                    int colEnd = pointerE[col];
                    // Rows are ascending, so the entries to cut form the tail of each run.
                    while (--colEnd >= index && (rows[colEnd] >= rowCount))
                    {
                        nonzeroCount--;
                    }
                    pointerE[col] = colEnd + 1;
                }
            }

            this.RowCount = rowCount;
            this.ColumnCount = columnCount;
            // Resets the end sentinel to the capacity for the new column count.
            pointerB[ColumnCount] = values.Length;
        }

        /// <summary>
        /// Removes one row: its entry in each column, if stored, is removed, and every later row
        /// index in the column is lowered by one.
        /// </summary>
        void IResizableMatrix<T>.DeleteRow(int row)
        {
            if (row < 0 || row >= RowCount)
                throw new ArgumentOutOfRangeException("row");

            for (int column = 0; column < ColumnCount; column++)
            {
                int index;
                bool found = TryFindIndex(row, column, out index);

                if (found)
                {
                    // Adjust pointers
                    pointerE[column]--;
                    nonzeroCount--;

                    // Copy one element
                    while (index < pointerE[column])
                    {
                        values[index] = values[index + 1];
                        // Entries after the removed one slide down one slot and are relabelled in
                        // the same pass.
                        rows[index] = rows[index + 1] - 1;
                        index++;
                    }
                }
                else
                {
                    // Without a stored entry, the insertion point marks where the rows past the
                    // deleted one begin, and only their labels change.
                    while (index < pointerE[column])
                    {
                        rows[index]--;
                        index++;
                    }
                }
            }

            RowCount--;
        }

        void IResizableMatrix<T>.DeleteColumn(int column)
        {
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");

            // The column's entries are discarded by dropping its pointers; its slots stay in the
            // arrays as slack.
            nonzeroCount -= pointerE[column] - pointerB[column];
            // pointerB shifts ColumnCount - column entries, including the end sentinel; pointerE
            // shifts one fewer.
            Array.Copy(pointerB, column + 1, pointerB, column, ColumnCount - column);
            Array.Copy(pointerE, column + 1, pointerE, column, ColumnCount - column - 1);
            ColumnCount--;
        }

        /// <summary>
        /// Removes rows row through row + count - 1 from every column and lowers later row indexes
        /// by count.
        /// </summary>
        void IResizableMatrix<T>.DeleteRows(int row, int count)
        {
            if (row < 0 || row >= RowCount)
                throw new ArgumentOutOfRangeException("row");
            if (count < 0 || row + count > RowCount)
                throw new ArgumentOutOfRangeException("count");

            if (count == 0)
                return;

            for (int col = 0; col < ColumnCount; col++)
            {
                int index;
                // The search position is the first entry at or after row, whether or not row
                // itself is stored; length then counts the entries whose rows fall inside the
                // deleted range.
                bool found = TryFindIndex(row, col, out index);

                int length = 0;
                while (index + length < pointerE[col] && rows[index + length] < row + count)
                {
                    length++;
                }

                // Copy
                int remaining = pointerE[col] - (index + length);
                // Later entries slide down by length, and their row indexes drop by count.
                Array.Copy(values, index + length, values, index, remaining);
                for (int i = 0; i < remaining; i++)
                    rows[index + i] = rows[index + i + length] - count;

                // Adjust pointers
                pointerE[col] -= length;
                nonzeroCount -= length;
            }
            RowCount = RowCount - count;
        }

        void IResizableMatrix<T>.DeleteColumns(int column, int count)
        {
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");
            if (count < 0 || column + count > ColumnCount)
                throw new ArgumentOutOfRangeException("count");

            // Adjust pointers for later columns and NonzeroCount
            for (int i = 0; i < count; i++)
            {
                nonzeroCount -= pointerE[column + i] - pointerB[column + i];
            }
            // Removes count column pointers at once, carrying the end sentinel along; entries of
            // the removed columns stay as slack.
            Array.Copy(pointerB, column + count, pointerB, column, ColumnCount + 1 - column - count);
            Array.Copy(pointerE, column + count, pointerE, column, ColumnCount - column - count);
            ColumnCount -= count;
        }

        /// <summary>
        /// Appends one row below the current ones. Resize adds an empty row, then each nonzero goes
        /// to the end of its column, which is the right sorted place because the new row has the
        /// largest index.
        /// </summary>
        void IResizableMatrix<T>.AppendRow(Vector<T> values)
        {
            if (values is null)
                throw new ArgumentNullException("values");
            if (values.Length != ColumnCount)
                throw new DimensionMismatchException(DimensionType.Length, "values", DimensionType.Column);

            int oldRowCount = RowCount;
            ((IResizableMatrix<T>)this).Resize(RowCount + 1, ColumnCount);
            // When initialized with full storage we do the following:
            foreach (var dv in values.NonzeroComponents)
            {
                InsertEntry(dv.Value, oldRowCount, dv.Index, pointerE[dv.Index]);
            }
        }

        void IResizableMatrix<T>.AppendRow()
        {
            ((IResizableMatrix<T>)this).Resize(RowCount + 1, ColumnCount);
        }

        /// <summary>
        /// Appends a column through Resize and inserts the vector's nonzeros at the new column's
        /// end, so they must come in ascending index order.
        /// </summary>
        void IResizableMatrix<T>.AppendColumn(Vector<T> values)
        {
            if (values is null)
                throw new ArgumentNullException("values");
            if (values.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "values", DimensionType.Row);

            int oldColumnCount = ColumnCount;
            ((IResizableMatrix<T>)this).Resize(RowCount, ColumnCount + 1);
            // When initialized with full storage we do the following:
            foreach (var dv in values.NonzeroComponents)
            {
                InsertEntry(dv.Value, dv.Index, oldColumnCount, pointerE[oldColumnCount]);
            }
        }

        void IResizableMatrix<T>.AppendColumn()
        {
            ((IResizableMatrix<T>)this).Resize(RowCount, ColumnCount + 1);
        }

        /// <summary>
        /// Rows are appended with indexes offset by the old row count, each inserted at its
        /// column's end. Within each column the source must list entries in ascending row order.
        /// </summary>
        void IResizableMatrix<T>.AppendRows(Matrix<T> values)
        {
            if (values is null)
                throw new ArgumentNullException("values");
            if (values.ColumnCount != ColumnCount)
                throw ThrowHelper.ColumnCountMismatch("values");

            int oldRowCount = RowCount;
            ((IResizableMatrix<T>)this).Resize(RowCount + values.RowCount, ColumnCount);
            // When initialized with full storage we do the following:
            foreach (var dv in values.NonzeroComponents)
            {
                InsertEntry(dv.Value, oldRowCount + dv.Row, dv.Column, pointerE[dv.Column]);
            }
        }

        void IResizableMatrix<T>.AppendColumns(Matrix<T> values)
        {
            if (values is null)
                throw new ArgumentNullException("values");
            if (values.RowCount != RowCount)
                throw ThrowHelper.RowCountMismatch("values");

            int oldColumnCount = ColumnCount;
            int newColumnCount = ColumnCount + values.ColumnCount;
            // A symmetric matrix is kept square by growing its rows together with its columns.
            if (Structure == MatrixStructure.Symmetric)
                ((IResizableMatrix<T>)this).Resize(newColumnCount, newColumnCount);
            else
                ((IResizableMatrix<T>)this).Resize(RowCount, newColumnCount);
            // When initialized with full storage we do the following:
            foreach (var dv in values.NonzeroComponents)
            {
                InsertEntry(dv.Value, dv.Row, oldColumnCount + dv.Column, pointerE[oldColumnCount + dv.Column]);
            }
        }

        /// <summary>
        /// Inserts a row at index: row indexes at or after it are raised by one in every column,
        /// and the vector's value is then inserted in the gap.
        /// </summary>
        void IResizableMatrix<T>.InsertRow(int index, Vector<T> vector)
        {
            if (index < 0 || index > RowCount)
                throw new ArgumentOutOfRangeException("index");
            if (vector is null)
                throw new ArgumentNullException("values");
            if (vector.Length != ColumnCount)
                throw new DimensionMismatchException(DimensionType.Length, "values", DimensionType.Column);

            ((IResizableMatrix<T>)this).Resize(RowCount + 1, ColumnCount);

            for (int column = 0; column < ColumnCount; column++)
            {
                // The search's out position is the first entry with a row at or after index,
                // whether or not it was found, and from there on labels are raised. Example: rows
                // 0, 2, 5 with index 2 become 0, 3, 6, and the new entry goes to slot 1.
                TryFindIndex(index, column, out int off);
                int indexBeforeOff = off;

                // Move indexes of all elements in this column after off one down
                while (off < pointerE[column])
                {
                    rows[off]++;
                    off++;
                }

                // Set element at index, column in this vector
                var tmp = vector.GetValue(column);
                // Zero values are skipped. Nonzeros go to the remembered position, which
                // InsertEntry keeps relative to the column's start.
                if (!Operations<T>.IsZero(tmp))
                    InsertEntry(tmp, index, column, indexBeforeOff);
            }
        }

        /// <summary>
        /// Inserts an empty column at index by shifting pointer entries, then fills it through
        /// InsertEntry.
        /// </summary>
        void IResizableMatrix<T>.InsertColumn(int index, Vector<T> vector)
        {
            if (index < 0 || index > ColumnCount)
                throw new ArgumentOutOfRangeException("index");
            if (vector is null)
                throw new ArgumentNullException("values");
            if (vector.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "values", DimensionType.Row);

            ((IResizableMatrix<T>)this).Resize(RowCount, ColumnCount + 1);
            // Copy pointers to keep column array pristine
            Array.Copy(pointerB, index, pointerB, index + 1, ColumnCount - index - 1);
            // Resize already added one column at the end. The copy moves the pointers of the old
            // columns from index onwards up one slot and leaves the end sentinel in place.
            Array.Copy(pointerE, index, pointerE, index + 1, ColumnCount - index - 1);
            // The new column gets an empty run with no slack, starting at the old column's start,
            // so insertions into it borrow space from neighbours.
            pointerE[index] = pointerB[index]; // Otherwise it's an insertion

            // When initialized with full storage we do the following:
            foreach (var dv in vector.NonzeroComponents)
            {
                InsertEntry(dv.Value, dv.Index, index, pointerE[index]);
            }
        }

        void IResizableMatrix<T>.InsertRows(int index, Matrix<T> matrix)
        {
            if (index < 0 || index > RowCount)
                throw new ArgumentOutOfRangeException("index");
            if (matrix is null)
                throw new ArgumentNullException("values");
            if (matrix.ColumnCount != ColumnCount)
                throw ThrowHelper.RowCountMismatch("values");

            if (matrix.RowCount == 0)
                return;

            // Inserting at the bottom is the same as appending.
            if (index == RowCount)
            {
                ((IResizableMatrix<T>)this).AppendRows(matrix);
                return;
            }

            ((IResizableMatrix<T>)this).Resize(RowCount + matrix.RowCount, ColumnCount);

            // Labels of existing rows at or after index rise by the number of inserted rows, and
            // the new values are then written with SetValue.
            for (int column = 0; column < ColumnCount; column++)
            {
                TryFindIndex(index, column, out int off);

                // Move indexes of all elements in this column after off down
                while (off < pointerE[column])
                {
                    rows[off] += matrix.RowCount;
                    off++;
                }
            }

            // Insert elements from specified matrix
            foreach (var dv in matrix.NonzeroComponents)
            {
                SetValue(dv.Value, index + dv.Row, dv.Column);
            }
        }

        /// <summary>
        /// Same scheme as InsertColumn for several columns: shift the pointers by
        /// values.ColumnCount, make every inserted column an empty run at the same start, then
        /// insert the entries.
        /// </summary>
        void IResizableMatrix<T>.InsertColumns(int index, Matrix<T> values)
        {
            if (index < 0 || index > ColumnCount)
                throw new ArgumentOutOfRangeException("index");
            if (values is null)
                throw new ArgumentNullException("values");
            if (values.RowCount != RowCount)
                throw ThrowHelper.RowCountMismatch("values");

            if (values.ColumnCount == 0)
                return;

            if (index == ColumnCount)
            {
                ((IResizableMatrix<T>)this).AppendColumns(values);
                return;
            }

            ((IResizableMatrix<T>)this).Resize(RowCount, ColumnCount + values.ColumnCount);
            // Copy pointers to keep column array pristine
            Array.Copy(pointerB, index, pointerB, index + values.ColumnCount,
                ColumnCount - index - values.ColumnCount);
            Array.Copy(pointerE, index, pointerE, index + values.ColumnCount,
                ColumnCount - index - values.ColumnCount);
            pointerE[index] = pointerB[index]; // Otherwise it's an insertion

            // The columns after the first inserted one also start at its start, with empty runs.
            for (int newColumn = 1; newColumn < values.ColumnCount; newColumn++)
            {
                pointerE[index + newColumn] = pointerB[index + newColumn] = pointerB[index];
            }

            // When initialized with full storage we do the following:
            foreach (var dv in values.NonzeroComponents)
            {
                InsertEntry(dv.Value, dv.Row, index + dv.Column, pointerE[index + dv.Column]);
            }
        }
        /// <summary>
        /// Replaces count rows at index: a null matrix only deletes, a zero count only inserts, and
        /// otherwise the rows are deleted and then inserted.
        /// </summary>
        void IResizableMatrix<T>.ReplaceRows(int index, int count, Matrix<T> values)
        {
            if (index < 0 || index > RowCount)
                throw new ArgumentOutOfRangeException("index");
            if (count < 0 || index + count > RowCount)
                throw new ArgumentOutOfRangeException("count");

            if (values is null)
                ((IResizableMatrix<T>)this).DeleteRows(index, count);
            else
            {
                if (values.ColumnCount != ColumnCount)
                    throw ThrowHelper.RowCountMismatch("values");

                if (count == 0)
                {
                    ((IResizableMatrix<T>)this).InsertRows(index, values);
                }
                else
                {
                    ((IResizableMatrix<T>)this).DeleteRows(index, count);
                    ((IResizableMatrix<T>)this).InsertRows(index, values);
                }
            }
        }
        /// <summary>
        /// Column counterpart of ReplaceRows, with the same three cases.
        /// </summary>
        void IResizableMatrix<T>.ReplaceColumns(int index, int count, Matrix<T> values)
        {
            if (index < 0 || index > ColumnCount)
                throw new ArgumentOutOfRangeException("index");
            if (count < 0 || index + count > ColumnCount)
                throw new ArgumentOutOfRangeException("count");

            if (values is null)
                ((IResizableMatrix<T>)this).DeleteColumns(index, count);
            else
            {
                if (values.RowCount != RowCount)
                    throw ThrowHelper.ColumnCountMismatch("values");

                if (count == 0)
                {
                    ((IResizableMatrix<T>)this).InsertColumns(index, values);
                }
                else
                {
                    ((IResizableMatrix<T>)this).DeleteColumns(index, count);
                    ((IResizableMatrix<T>)this).InsertColumns(index, values);
                }
            }
        }
        #endregion

        /// <summary>
        /// Copies the row indexes into a packed array csc with column offsets in pattern (runs of 2
        /// and 3 entries give offsets 0, 2, 5) and runs a minimum degree ordering over it. The
        /// permutation is built from the first ColumnCount entries of pattern after the ordering
        /// routine returns.
        /// </summary>
        public Permutation GetColumnOrdering()
        {
            // csc gets 2 * NonzeroCount + NonzeroCount / 5 + ColumnCount slots, more than the
            // copied indexes use, and the routine receives this full length.
            var csc = new int[2 * this.NonzeroCount + this.NonzeroCount / 5 + ColumnCount];
            var pattern = new int[ColumnCount + 1];
            int n = 0;
            for (int column = 0; column < ColumnCount; column++)
            {
                int j0 = pointerB[column];
                int j1 = pointerE[column] - j0;
                Array.Copy(this.rows, j0, csc, n, j1);
                n += j1;
                pattern[column + 1] = n;
            }

            // Compute the ordering
            var info = new int[20];
            var ordering = new MinimumDegreeOrdering();
            bool succeeded = ordering.ComputeOrdering(RowCount, ColumnCount, csc.Length, csc, pattern, null, info);

            var fullOrdering = new int[ColumnCount];
            Array.Copy(pattern, fullOrdering, fullOrdering.Length);
            return new Permutation(fullOrdering);
        }

        /// <summary>
        /// Same packing as GetColumnOrdering, but the ordering routine fills permutation, and an
        /// identity result is returned as the identity permutation of ColumnCount.
        /// </summary>
        internal Permutation GetSymmetricOrdering()
        {
            var csc = new int[2 * this.NonzeroCount + this.NonzeroCount / 5 + ColumnCount];
            var pattern = new int[ColumnCount + 1];
            int n = 0;
            for (int column = 0; column < ColumnCount; column++)
            {
                int j0 = pointerB[column];
                int j1 = pointerE[column] - j0;
                Array.Copy(this.rows, j0, csc, n, j1);
                n += j1;
                pattern[column + 1] = n;
            }

            // Compute the ordering
            var info = new int[20];
            var permutation = new int[ColumnCount + 1];
            var ordering = new MinimumDegreeOrdering();
            bool succeeded = ordering.ComputeOrdering(RowCount, csc, pattern, permutation, null, info);

            bool isIdentity = true;
            for (int i = 0; i < permutation.Length - 1; i++)
            {
                if (permutation[i] != i)
                {
                    isIdentity = false;
                    break;
                }
            }
            if (isIdentity)
                return new Permutation(ColumnCount);

            // The array was allocated with one extra slot, which is trimmed before the permutation
            // is built.
            Array.Resize(ref permutation, ColumnCount);
            return new Permutation(permutation);
        }

        /// <summary>
        /// Sorts each run by row index, carrying the values along, so binary searches work again
        /// after rows were written out of order.
        /// </summary>
        internal void SortColumns()
        {
            for (int column = 0; column < ColumnCount; column++)
                ArrayHelpers.SortByKeys<T>(rows, values, pointerB[column], pointerE[column] - pointerB[column]);
        }

        /// <summary>
        /// Live view of one column. Every member reads pointerB, pointerE, rows and values from the
        /// matrix at call time, so the view follows inserts and moves in that column, and writes go
        /// back into the matrix.
        /// </summary>
        [System.Diagnostics.DebuggerTypeProxy(typeof(Vector<>.DebugView))]
        private sealed class SparseColumn : Vector<T>, ISparseVector<T>, IDenseArrayOperations<T>
        {
            private SparseCompressedColumnMatrix<T> matrix;
            private int column;
            /// <summary>
            /// Stored entry count taken at construction and refreshed whenever NonzeroCount is
            /// read.
            /// </summary>
            private int cachedNonzeroCount;

            public SparseColumn(SparseCompressedColumnMatrix<T> matrix, int column)
                : base(matrix.RowCount)
            {
                this.matrix = matrix;
                this.column = column;
                this.cachedNonzeroCount = this.matrix.pointerE[column] - this.matrix.pointerB[column];
            }

            /// <summary>
            /// Slice of the values array starting at the column's run with stride one, used by the
            /// norm kernels together with the run length.
            /// </summary>
            private ArraySlice<T> ValueSlice
            {
                get
                {
                    return new ArraySlice<T>(matrix.values, matrix.pointerB[column], 1);
                }
            }

            /// <summary>
            /// Writability checks go to the matrix, restricted to this column.
            /// </summary>
            public override bool TryEnsureWritable(int startIndex, int endIndex)
            {
                return matrix.TryEnsureWritable(startIndex, endIndex, column, column + 1);
            }

            public override bool TryEnsureWritable(int index)
            {
                return matrix.TryEnsureWritable(index, column);
            }

            public override T GetValue(int index)
            {
                int position;
                if (ArrayHelpers.BinarySearch(matrix.rows, matrix.pointerB[column], matrix.pointerE[column] - matrix.pointerB[column], index, out position))
                    return matrix.values[position];
                else
                    return Operations<T>.Zero;
            }

            public override void SetValue(T value, int index)
            {
                matrix.SparseSetValue(value, index, column);
            }

            /// <summary>
            /// Divides a stored entry in place. For an absent row, InsertEntry is reached only when
            /// the divisor is zero, with default(T) at the search's insertion point.
            /// </summary>
            internal void DivideValue(int index, T divisor)
            {
                int position;
                if (ArrayHelpers.BinarySearch(matrix.rows, matrix.pointerB[column], matrix.pointerE[column] - matrix.pointerB[column], index, out position))
                    matrix.values[position] = Operations<T>.Divide.Invoke(matrix.values[position], divisor);
                else if (Operations<T>.IsZero(divisor))
                    matrix.InsertEntry(default(T), index, column, position);
            }

            /// <summary>
            /// Filling with zero drops every stored entry by collapsing the run, which leaves its
            /// slots as slack. Any other value is set element by element, which inserts every row.
            /// </summary>
            public override Vector<T> SetValue(T value)
            {
                if (Operations<T>.IsZero(value))
                {
                    cachedNonzeroCount -= matrix.pointerE[column] - matrix.pointerB[column];
                    matrix.nonzeroCount -= matrix.pointerE[column] - matrix.pointerB[column];
                    matrix.pointerE[column] = matrix.pointerB[column];
                }
                else
                {
                    for (int i = 0; i < Length; i++)
                        SetValue(value, i);
                }
                return this;
            }

            /// <summary>
            /// Scatters the stored entries into a new array of the column's length.
            /// </summary>
            public override T[] ToArray()
            {
                T[] result = new T[matrix.RowCount];
                int start = matrix.pointerB[column];
                for (int end = matrix.pointerE[column], i = start; i < end; i++)
                    result[matrix.rows[i]] = matrix.values[i];
                return result;
            }

            public override bool IsSparse
            {
                get { return true; }
            }

            /// <summary>
            /// Recomputes the run length on each read and caches it.
            /// </summary>
            public override int NonzeroCount
            {
                get
                {
                    return cachedNonzeroCount = matrix.pointerE[column] - matrix.pointerB[column];
                }
            }

            /// <summary>
            /// Zeroes the destination range first, then writes each stored entry at its row plus
            /// index.
            /// </summary>
            public override Vector<T> CopyTo(Vector<T> vector, int index)
            {
                if (vector is null)
                    throw new ArgumentNullException("vector");
                if (index < 0)
                    throw new ArgumentOutOfRangeException("index");
                if (index + Length > vector.Length)
                    throw Vector<T>.CreateTooShortException("vector");

                if (index == 0 && vector.Length == Length)
                    vector.SetToZero();
                else
                    vector.GetSubvector(index, index + Length - 1).SetToZero();

                int end = matrix.pointerE[column];
                for (int i = matrix.pointerB[column]; i < end; i++)
                    vector.SetValue(matrix.values[i], matrix.rows[i] + index);
                return vector;
            }

            /// <summary>
            /// Copies the run's row indexes and values into a new sparse vector of the same length.
            /// </summary>
            public override SparseVector<T> ToSparseVector()
            {
                int[] indexes = new int[NonzeroCount];
                for (int i = 0; i < indexes.Length; i++)
                    indexes[i] = matrix.rows[matrix.pointerB[column] + i];
                T[] componentValues = new T[NonzeroCount];
                Array.Copy(matrix.values, matrix.pointerB[column], componentValues, 0, componentValues.Length);
                return Vector<T>.CreateSparse(Length, indexes, componentValues);
            }

            /// <summary>
            /// Relabels the stored rows through the permutation or its inverse, then re-sorts the
            /// run to keep the rows ascending.
            /// </summary>
            public override void Permute(Permutation permutation, bool inverse)
            {
                if (permutation is null)
                    return;

                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                if (end == start)
                    return;

                int[] rows = matrix.rows;
                if (inverse)
                {
                    for (int i = start; i < end; i++)
                        rows[i] = permutation.Inverse(rows[i]);
                }
                else
                {
                    for (int i = start; i < end; i++)
                        rows[i] = permutation[rows[i]];
                }
                ArrayHelpers.SortByKeys<T>(rows, matrix.values, start, end - start);
            }

            /// <summary>
            /// Scales the stored run in place; unstored zeros stay zero.
            /// </summary>
            public override Vector<T> MultiplyInPlace(T factor)
            {
                int start = matrix.pointerB[column];
                int length = matrix.pointerE[column] - start;
                if (Length > 0)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(length, factor, new ArraySlice<T>(matrix.values, start));
                return this;
            }

            /// <summary>
            /// Chooses a method by the other vector's type: direct cases for 0 or 1 stored entries,
            /// a shared sparse routine for ISparseVector, direct indexing into contiguous dense
            /// storage, a merge for other sparse vectors, and element reads otherwise.
            /// </summary>
            public override T DotProduct(Vector<T> vector)
            {
                if (vector is null)
                    throw new ArgumentNullException("vector");
                if (Length != vector.Length)
                    ThrowHelper.ThrowDimensionMismatch("vector");

                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                int[] rows = matrix.rows;
                T[] values = matrix.values;

                switch (end - start)
                {
                    case 0:
                        return Operations<T>.Zero;
                    case 1:
                        return Operations<T>.Multiply.Invoke(values[start], vector.GetValue(rows[start]));
                    default:
                        var sparse = vector as ISparseVector<T>;
                        if (!ReferenceEquals(sparse, null))
                            return SparseVectorDotProduct<T>.DotProduct(this, sparse);

                        var dense = vector as DenseVector<T>;
                        if (!ReferenceEquals(dense, null) && dense.Storage.Offset == 0 && dense.Storage.Stride == 1)
                        {
                            T sum = Operations<T>.Zero;
                            T[] denseValues = dense.Storage.Values;
                            for (int i = start; i < end; i++)
                                sum = Operations<T>.Add.Invoke(sum, Operations<T>.Multiply.Invoke(values[i], denseValues[rows[i]]));
                            return sum;
                        }

                        if (vector.IsSparse)
                        {
                            if (vector.NonzeroCount == 0)
                                return Operations<T>.Zero;
                            return SparseDotProduct(vector);
                        }
                        else
                        {
                            T sum = Operations<T>.Zero;
                            for (int i = start; i < end; i++)
                                sum = Operations<T>.Add.Invoke(sum, Operations<T>.Multiply.Invoke(values[i], vector.GetValue(rows[i])));
                            return sum;
                        }
                }
            }

            /// <summary>
            /// Merges the column's ascending rows with the vector's nonzero components, which must
            /// come in ascending index order. It is only called with at least two stored entries,
            /// so reading the first row is valid.
            /// </summary>
            private T SparseDotProduct(Vector<T> vector)
            {
                int[] rows = matrix.rows;
                T[] values = matrix.values;
                int position = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                int row = rows[position];
                T sum = Operations<T>.Zero;

                foreach (var component in vector.NonzeroComponents)
                {
                    int index = component.Index;
                    // Components before the current stored row add nothing.
                    if (index < row)
                        continue;

                    // Advances through stored rows below the component's index; running out of
                    // rows ends the sum.
                    while (row < index)
                    {
                        position++;
                        if (position == end)
                            return sum;
                        row = rows[position];
                    }
                    // A matching row adds one product, and both sides then move on.
                    if (row == index)
                    {
                        sum = Operations<T>.Add.Invoke(sum, Operations<T>.Multiply.Invoke(values[position++], component.Value));
                        if (position == end)
                            return sum;
                        row = rows[position];
                    }
                }
                return sum;
            }

            /// <summary>
            /// Order 0 returns the number of stored entries, orders 1 and 2 go to the kernels, and
            /// other orders sum |v|^order over the stored values and take the order-th root.
            /// </summary>
            protected override T NormInternal(int order)
            {
                int start = matrix.pointerB[column];
                int length = matrix.pointerE[column] - start;
                switch (order)
                {
                    case 0:
                        return Operations<T>.FromInt32.Invoke(length);
                    case 1:
                        return CoreImplementations<T>.LinearAlgebra.OneNorm(length, ValueSlice);
                    case 2:
                        return CoreImplementations<T>.LinearAlgebra.TwoNorm(length, ValueSlice);
                }
                T sum = Operations<T>.Zero;
                for (int i = 0; i < length; i++)
                    sum = Operations<T>.Add.Invoke(sum, Operations<T>.Pow(Operations<T>.Abs(matrix.values[start + i]), order));
                return Operations<T>.Pow(sum, Operations<T>.Reciprocal(Operations<T>.FromInt32.Invoke(order)));
            }

            protected override T NormInternal(T order)
            {
                int start = matrix.pointerB[column];
                int length = matrix.pointerE[column] - start;
                T sum = Operations<T>.Zero;
                for (int i = 0; i < length; i++)
                    sum = Operations<T>.Add.Invoke(sum, Operations<T>.Pow(Operations<T>.Abs(matrix.values[start + i]), order));
                return Operations<T>.Pow(sum, Operations<T>.Reciprocal(order));
            }

            /// <summary>
            /// Only stored entries are divided; unstored rows are not visited.
            /// </summary>
            public override Vector<T> ElementwiseDivideInPlace(Vector<T> vector)
            {
                if (vector is null)
                    throw new ArgumentNullException("vector");
                if (Length != vector.Length)
                    ThrowHelper.ThrowDimensionMismatch("vector");

                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                int[] rows = matrix.rows;
                T[] values = matrix.values;
                for (int i = start; i < end; i++)
                    values[i] = Operations<T>.Divide.Invoke(values[i], vector.GetValue(rows[i]));
                return this;
            }

            /// <summary>
            /// Multiplies stored entries and compacts the run in the same pass: entries whose
            /// factor is zero are dropped, and survivors slide left by the number removed so far.
            /// </summary>
            public override Vector<T> ElementwiseMultiplyInPlace(Vector<T> vector)
            {
                if (vector is null)
                    throw new ArgumentNullException("vector");
                if (Length != vector.Length)
                    ThrowHelper.ThrowDimensionMismatch("vector");

                int removed = 0;
                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                int[] rows = matrix.rows;
                T[] values = matrix.values;
                for (int i = start; i < end; i++)
                {
                    T factor = vector.GetValue(rows[i]);
                    if (Operations<T>.IsZero(factor))
                        removed++;
                    else
                    {
                        values[i - removed] = Operations<T>.Multiply.Invoke(values[i], factor);
                        rows[i - removed] = rows[i];
                    }
                }
                // The freed slots become slack after the column, and the matrix count falls by the
                // same number.
                matrix.pointerE[column] -= removed;
                matrix.nonzeroCount -= removed;
                return this;
            }

            /// <summary>
            /// Lazily yields stored entries in row order, skipping stored zeros.
            /// </summary>
            public override IEnumerable<IndexValuePair<T>> NonzeroComponents
            {
                get
                {
                    int start = matrix.pointerB[column];
                    int end = matrix.pointerE[column];
                    T[] values = matrix.values;
                    int[] rows = matrix.rows;
                    for (int i = start; i < end; i++)
                    {
                        T value = values[i];
                        if (!Operations<T>.IsZero(value))
                            yield return new IndexValuePair<T>(rows[i], value);
                    }
                }
            }

            /// <summary>
            /// Describes the stored run for sparse routines: its length, the row indexes starting
            /// at the run, and the matrix's values array.
            /// </summary>
            SparseArray<T> ISparseVector<T>.GetStoredEntries()
            {
                return new SparseArray<T>(
                    matrix.pointerE[column] - matrix.pointerB[column],
                    new Array1D<int>(matrix.rows, matrix.pointerB[column]),
                    matrix.values);
            }

            /// <summary>
            /// Adds factor times this column into the dense target, touching only rows with stored
            /// entries. A factor of one skips the multiplication, and a strided target is addressed
            /// as offset + stride * row.
            /// </summary>
            internal DenseVector<T> AddScaledTo(DenseVector<T> target, T factor)
            {
                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                T[] values = matrix.values;
                T[] targetValues = target.Storage.Values;
                int[] rows = matrix.rows;

                if (target.Storage.Offset == 0 && target.Storage.Stride == 1)
                {
                    if (Operations<T>.IsOne(factor))
                    {
                        for (int i = start; i < end; i++)
                            targetValues[rows[i]] = Operations<T>.Add.Invoke(targetValues[rows[i]], values[i]);
                    }
                    else
                    {
                        for (int i = start; i < end; i++)
                            targetValues[rows[i]] = Operations<T>.Add.Invoke(targetValues[rows[i]], Operations<T>.Multiply.Invoke(factor, values[i]));
                    }
                }
                else
                {
                    int offset = target.Storage.Offset;
                    int stride = target.Storage.Stride;
                    for (int i = start; i < end; i++)
                    {
                        int position = offset + stride * rows[i];
                        targetValues[position] = Operations<T>.Add.Invoke(targetValues[position], Operations<T>.Multiply.Invoke(factor, values[i]));
                    }
                }
                return target;
            }

            /// <summary>
            /// Same update as AddScaledTo, for a plain array indexed by row.
            /// </summary>
            void IDenseArrayOperations<T>.AddScaledToArray(T[] target, T factor)
            {
                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                T[] values = matrix.values;
                int[] rows = matrix.rows;
                for (int i = start; i < end; i++)
                    target[rows[i]] = Operations<T>.Add.Invoke(target[rows[i]], Operations<T>.Multiply.Invoke(factor, values[i]));
            }

            /// <summary>
            /// Dot product with a plain array indexed by row, over stored entries only.
            /// </summary>
            T IDenseArrayOperations<T>.DotWithArray(T[] array)
            {
                int start = matrix.pointerB[column];
                int end = matrix.pointerE[column];
                T[] values = matrix.values;
                int[] rows = matrix.rows;
                T sum = Operations<T>.Zero;
                for (int i = start; i < end; i++)
                    sum = Operations<T>.Add.Invoke(sum, Operations<T>.Multiply.Invoke(array[rows[i]], values[i]));
                return sum;
            }
        }

        /// <summary>
        /// Live view of one row. Each operation searches every column for the row, so its cost
        /// grows with the column count.
        /// </summary>
        private class SparseRow : Vector<T>
        {
            private SparseCompressedColumnMatrix<T> matrix;
            private int row;

            public SparseRow(SparseCompressedColumnMatrix<T> matrix, int row)
                : base(matrix.ColumnCount)
            {
                this.matrix = matrix;
                this.row = row;
            }

            public override bool TryEnsureWritable(int index)
            {
                return matrix.TryEnsureWritable(row, index);
            }

            public override bool TryEnsureWritable(int startIndex, int endIndex)
            {
                return matrix.TryEnsureWritable(row, row + 1, startIndex, endIndex);
            }

            public override T GetValue(int index)
            {
                // Array.BinarySearch returns a negative number when the row is not stored in that
                // column.
                int position = Array.BinarySearch<int>(matrix.rows, matrix.pointerB[index], matrix.pointerE[index] - matrix.pointerB[index], row);
                if (position < 0)
                    return Operations<T>.Zero;
                else
                    return matrix.values[position];
            }

            public override void SetValue(T value, int index)
            {
                matrix.SparseSetValue(value, row, index);
            }

            /// <summary>
            /// Builds the dense row by looking the row up in each column.
            /// </summary>
            public override T[] ToArray()
            {
                T[] result = new T[matrix.ColumnCount];
                for (int column = 0; column < result.Length; column++)
                {
                    int position;
                    if (matrix.TryFindIndex(row, column, out position))
                        result[column] = matrix.values[position];
                }
                return result;
            }

            public override bool IsSparse
            {
                get { return true; }
            }

            /// <summary>
            /// Counts the columns that store an entry for this row, including stored zeros.
            /// </summary>
            public override int NonzeroCount
            {
                get
                {
                    int count = 0;
                    for (int column = 0; column < matrix.ColumnCount; column++)
                    {
                        int position;
                        if (matrix.TryFindIndex(row, column, out position))
                            count++;
                    }
                    return count;
                }
            }

            /// <summary>
            /// Zeroes the destination range, then writes each stored entry at its column plus
            /// index.
            /// </summary>
            public override Vector<T> CopyTo(Vector<T> vector, int index)
            {
                if (vector is null)
                    throw new ArgumentNullException("vector");
                if (index < 0)
                    throw new ArgumentOutOfRangeException("index");
                if (index + Length > vector.Length)
                    throw Vector<T>.CreateTooShortException("vector");

                if (index == 0 && vector.Length == Length)
                    vector.SetToZero();
                else
                    vector.GetSubvector(index, index + Length - 1).SetToZero();

                for (int column = 0; column < matrix.ColumnCount; column++)
                {
                    int position;
                    if (matrix.TryFindIndex(row, column, out position))
                        vector.SetValue(matrix.values[position], index + column);
                }
                return vector;
            }

            /// <summary>
            /// Gathers column indexes and values in increasing column order into a new sparse
            /// vector.
            /// </summary>
            public override SparseVector<T> ToSparseVector()
            {
                List<int> indexes = new List<int>();
                List<T> componentValues = new List<T>();
                for (int column = 0; column < matrix.ColumnCount; column++)
                {
                    int position;
                    if (matrix.TryFindIndex(row, column, out position))
                    {
                        indexes.Add(column);
                        componentValues.Add(matrix.values[position]);
                    }
                }
                return Vector<T>.CreateSparse(matrix.ColumnCount, indexes.ToArray(), componentValues.ToArray());
            }

            /// <summary>
            /// A factor of one skips the work; otherwise each stored entry of the row is scaled.
            /// </summary>
            public override Vector<T> MultiplyInPlace(T factor)
            {
                if (!Operations<T>.IsOne(factor))
                {
                    for (int column = 0; column < matrix.ColumnCount; column++)
                    {
                        int position;
                        if (matrix.TryFindIndex(row, column, out position))
                            matrix.values[position] = Operations<T>.Multiply.Invoke(matrix.values[position], factor);
                    }
                }
                return this;
            }

            /// <summary>
            /// Sums the products of the row's stored entries with the vector's values at the same
            /// columns.
            /// </summary>
            public override T DotProduct(Vector<T> vector)
            {
                if (vector is null)
                    throw new ArgumentNullException("vector");
                if (Length != vector.Length)
                    ThrowHelper.ThrowDimensionMismatch("vector");

                T sum = Operations<T>.Zero;
                for (int column = 0; column < matrix.ColumnCount; column++)
                {
                    int position;
                    if (matrix.TryFindIndex(row, column, out position))
                        sum = Operations<T>.Add.Invoke(sum, Operations<T>.Multiply.Invoke(matrix.values[position], vector.GetValue(column)));
                }
                return sum;
            }

            /// <summary>
            /// Order 0 returns Length. Orders 1 and 2, and general orders, are computed from the
            /// stored entries found column by column.
            /// </summary>
            protected override T NormInternal(int order)
            {
                T sum;
                int position;
                switch (order)
                {
                    case 0:
                        return Operations<T>.FromInt32.Invoke(Length);
                    case 1:
                        sum = Operations<T>.Zero;
                        for (int column = 0; column < matrix.ColumnCount; column++)
                        {
                            if (matrix.TryFindIndex(row, column, out position))
                                sum = Operations<T>.Add.Invoke(sum, Operations<T>.Abs(matrix.values[position]));
                        }
                        return sum;
                    case 2:
                        sum = Operations<T>.Zero;
                        for (int column = 0; column < matrix.ColumnCount; column++)
                        {
                            if (matrix.TryFindIndex(row, column, out position))
                            {
                                T value = matrix.values[position];
                                sum = Operations<T>.Add.Invoke(sum, Operations<T>.Multiply.Invoke(value, value));
                            }
                        }
                        return Operations<T>.Sqrt(sum);
                }
                sum = Operations<T>.Zero;
                for (int column = 0; column < matrix.ColumnCount; column++)
                {
                    if (matrix.TryFindIndex(row, column, out position))
                        sum = Operations<T>.Add.Invoke(sum, Operations<T>.Pow(Operations<T>.Abs(matrix.values[position]), order));
                }
                return Operations<T>.Pow(sum, Operations<T>.Reciprocal(Operations<T>.FromInt32.Invoke(order)));
            }

            protected override T NormInternal(T order)
            {
                T sum = Operations<T>.Zero;
                for (int column = 0; column < matrix.ColumnCount; column++)
                {
                    int position;
                    if (matrix.TryFindIndex(row, column, out position))
                        sum = Operations<T>.Add.Invoke(sum, Operations<T>.Pow(Operations<T>.Abs(matrix.values[position]), order));
                }
                return Operations<T>.Pow(sum, Operations<T>.Reciprocal(order));
            }

            /// <summary>
            /// Yields the row's stored nonzero entries in increasing column order; each step is a
            /// binary search in one column.
            /// </summary>
            public override IEnumerable<IndexValuePair<T>> NonzeroComponents
            {
                get
                {
                    int columnCount = matrix.ColumnCount;
                    int rowIndex = row;
                    for (int column = 0; column < columnCount; column++)
                    {
                        int position;
                        if (!matrix.TryFindIndex(rowIndex, column, out position))
                            continue;
                        T value = matrix.values[position];
                        if (!Operations<T>.IsZero(value))
                            yield return new IndexValuePair<T>(column, value);
                    }
                }
            }

            /// <summary>
            /// Same enumeration, limited to columns from startColumn up to but not including
            /// endColumn.
            /// </summary>
            internal IEnumerable<IndexValuePair<T>> GetNonzeroComponents(int startColumn, int endColumn)
            {
                int rowIndex = row;
                for (int column = startColumn; column < endColumn; column++)
                {
                    int position;
                    if (!matrix.TryFindIndex(rowIndex, column, out position))
                        continue;
                    T value = matrix.values[position];
                    if (!Operations<T>.IsZero(value))
                        yield return new IndexValuePair<T>(column, value);
                }
            }
        }
    }
}
