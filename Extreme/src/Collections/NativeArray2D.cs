namespace Extreme.Collections
{
    using System;

    /// <summary>
    /// Represents a reference to a two-dimensional array or submatrix.
    /// </summary>
    [System.Diagnostics.DebuggerDisplay("{offset}:{leadingDimension} of {values.Length}")]
    public struct NativeArray2D<T>
    {
        /// <summary>
        /// Represents an empty array/submatrix.
        /// </summary>
        /// <remarks>A reference to a zero length array. This field is read-only.</remarks>
        public static readonly NativeArray2D<T> Empty = new NativeArray2D<T>(IntPtr.Zero, 0, 1);

        private readonly IntPtr values;
        private readonly int offset;
        private readonly int leadingDimension;

        /// <summary>
        /// Initializes a new instance of the <see cref="NativeArray2D{T}"/> class.
        /// </summary>
        /// <param name="values">An array, or an array that is part of a larger data structure.</param>
        /// <param name="offset">The index of the starting position of a subarray.</param>
        /// <param name="leadingDimension">The leading dimension of the array.</param>
        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray2D(IntPtr values, int offset, int leadingDimension)
        {
            this.values = values;
            this.offset = offset;
            this.leadingDimension = leadingDimension;
        }

        /// <summary>
        /// Indicates whether the array is empty.
        /// </summary>
        /// <value>true if the array is empty; otherwise, false.</value>
        internal bool IsEmpty { get { return this.values == IntPtr.Zero; } }

        /// <summary>
        /// Returns the values.
        /// </summary>
        /// <value>An array that contains the values.</value>
        public IntPtr Values
        {
            get { return this.values; }
        }

        /// <summary>
        /// Returns the starting offset in the values.
        /// </summary>
        /// <value>The starting position in the values.</value>
        public int Offset
        {
            get { return this.offset; }
        }

        /// <summary>
        /// Returns the distance between elements in the same column.
        /// </summary>
        /// <value>The leading dimension.</value>
        public int LeadingDimension
        {
            get { return this.leadingDimension; }
        }

        /// <summary>
        /// Returns a value indicating whether this instance is equal to a specified object.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if <paramref name="obj"/> is an instance of <see cref="NativeArray2D{T}"/> and equals this instance; otherwise, <c>false</c>.
        /// </returns>
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            if (!(obj is NativeArray2D<T>))
                return false;
            return this == (NativeArray2D<T>)obj;
        }

        /// <summary>
        /// Serves as a hash function for a particular type.
        /// </summary>
        /// <returns>
        /// A hash code for the current <see cref="NativeArray2D{T}"/>.
        /// </returns>
        public override int GetHashCode()
        {
            // Precedence makes this (hash + offset) ^ leadingDimension. Equal values give equal
            // codes because the same three fields are compared in ==.
            return this.values.GetHashCode() + offset ^ leadingDimension;
        }

        /// <summary>
        /// Compares two specified arrays for equality.
        /// </summary>
        /// <param name="left">The first array.</param>
        /// <param name="right">The second array.</param>
        /// <returns>true if <paramref name="left"/> and <paramref name="right"/> are equivalent; otherwise false.</returns>
        public static bool operator ==(NativeArray2D<T> left, NativeArray2D<T> right)
        {
            return
                left.values == right.values &&
                left.offset == right.offset &&
                left.leadingDimension == right.leadingDimension;
        }

        /// <summary>
        /// Compares two specified instances for inequality.
        /// </summary>
        /// <param name="left">The first instance.</param>
        /// <param name="right">The second instance.</param>
        /// <returns>true if <paramref name="left"/> and <paramref name="right"/> are different; otherwise, false.</returns>
        public static bool operator !=(NativeArray2D<T> left, NativeArray2D<T> right)
        {
            return
                (left.values != right.values) ||
                (left.offset != right.offset) ||
                (left.leadingDimension != right.leadingDimension);
        }

        /// <summary>
        /// Converts submatrix indices <c>row, column</c> to an index into the
        ///   underlying array.
        /// </summary>
        /// <returns>An index</returns>
        public int GetIndex(int row, int column)
        {
            // The layout is column-major. With offset 0 and leading dimension 10, element (2, 3)
            // is at 32.
            return this.offset + row + this.leadingDimension * column;
        }

        /// <summary>
        /// Returns an array regardless of the leading dimension that can be used
        ///   as either a vector or array slice.
        /// </summary>
        public NativeArraySlice<T> AsArraySlice()
        {
            // The stride is 1 whatever the leading dimension is, so the slice runs down a column
            // and then on into the following storage.
            return new NativeArraySlice<T>(this.values, this.offset, 1);
        }

        /// <summary>
        /// Converts a submatrix to a vector slice if leading dimension is 1.
        /// </summary>
        /// <returns>An array slice</returns>
        public NativeArray1D<T> AsArray1D()
        {
            // This gives the intended vector only when the data is contiguous from the offset.
            return new NativeArray1D<T>(this.values, this.offset);
        }

        /// <summary>
        /// Returns a sub-matrix or sub-vector of the underlying array.
        /// </summary>
        /// <param name="row">Row.</param>
        /// <param name="column">Column.</param>
        /// <returns>A <see cref="NativeArray2D&lt;T&gt;"/>.</returns>
        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray2D<T> From(int row, int column)
        {
            return new NativeArray2D<T>(this.values, this.GetIndex(row, column), this.leadingDimension);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray2D<T> From(int row, int column, int leadingDimension)
        {
            return new NativeArray2D<T>(this.values, this.GetIndex(row, column), leadingDimension);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray2D<T> From(int index)
        {
            // Moves down the diagonal, so From(k) is the submatrix starting at (k, k).
            return new NativeArray2D<T>(this.values, this.GetIndex(index, index), this.leadingDimension);
        }

        /// <summary>
        /// Returns a row vector of this array.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> RowFrom(int row, int column)
        {
            // Elements of a row are one leading dimension apart.
            return new NativeArraySlice<T>(this.values, this.GetIndex(row, column), this.leadingDimension);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> Row(int row)
        {
            return new NativeArraySlice<T>(this.values, this.GetIndex(row, 0), this.leadingDimension);
        }

        /// <summary>
        /// Returns a column vector of this array.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray1D<T> ColumnFrom(int row, int column)
        {
            return new NativeArray1D<T>(this.values, this.offset + row + this.leadingDimension * column);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray1D<T> Column(int column)
        {
            return new NativeArray1D<T>(this.values, this.offset + this.leadingDimension * column);
        }

        /// <summary>
        /// Returns a diagonal of the underlying array.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> Diagonal(int index)
        {
            // Positive index means a superdiagonal starting at (0, index), and negative means a
            // subdiagonal starting at (-index, 0). The step is leadingDimension + 1; with leading
            // dimension 10 and index 0, the positions are 0, 11, 22.
            int baseIndex = index > 0 ? this.GetIndex(0, index) : this.GetIndex(-index, 0);
            return new NativeArraySlice<T>(this.Values, baseIndex, this.leadingDimension + 1);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> VectorFrom(int row, int column, int stride)
        {
            return new NativeArraySlice<T>(this.values, this.GetIndex(row, column), stride);
        }

        /// <summary>
        /// The pointer is null, so IsEmpty is true, while the requested leading dimension is kept.
        /// </summary>
        public static NativeArray2D<T> CreateEmpty(int leadingDimension)
        {
            return new NativeArray2D<T>(IntPtr.Zero, 0, leadingDimension);
        }
    }
}
