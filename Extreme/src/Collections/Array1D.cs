namespace Extreme.Collections
{
    using System;

    using Extreme.Mathematics;

    /// <summary>
    /// Refers to a managed array plus an element offset: a vector of contiguous elements.
    /// </summary>
    public struct Array1D<T>
    {
        /// <summary>
        /// The default value has no array and a zero offset.
        /// </summary>
        public static readonly Array1D<T> Empty = new Array1D<T>();

        private readonly T[] values;
        private readonly int offset;

        [System.Diagnostics.DebuggerStepThrough]
        public Array1D(T[] values, int offset)
        {
            this.values = values;
            this.offset = offset;
        }

        [System.Diagnostics.DebuggerStepThrough]
        public Array1D(int length)
            : this(new T[length], 0)
        {
        }

        [System.Diagnostics.DebuggerStepThrough]
        public Array1D(T[] values)
            : this(values, 0)
        {
        }

        public T[] Values { get { return this.values; } }
        public int Offset { get { return this.offset; } }

        /// <summary>
        /// Gives the position in Values. With Offset 4, GetIndex(2) is 6.
        /// </summary>
        public T this[int index]
        {
            get { return this.values[this.offset + index]; }
            set { this.values[this.offset + index] = value; }
        }

        public int GetIndex(int index)
        {
            return this.Offset + index;
        }

        /// <summary>
        /// Copies length elements beginning at Offset.
        /// </summary>
        public T[] ToArray(int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");

            var array = new T[length];
            Array.Copy(this.values, this.offset, array, 0, length);
            return array;
        }

        /// <summary>
        /// The whole array from its first element; a null array gives a view of no array.
        /// </summary>
        public static implicit operator Array1D<T>(T[] values)
        {
            return new Array1D<T>(values, 0);
        }

        /// <summary>
        /// The conversion keeps the offset and uses a stride of 1.
        /// </summary>
        public static implicit operator ArraySlice<T>(Array1D<T> array)
        {
            return new ArraySlice<T>(array.Values, array.Offset, 1);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public Array1D<T> From(int index)
        {
            return new Array1D<T>(this.Values, this.Offset + index);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice<T> From(int index, int stride)
        {
            return new ArraySlice<T>(this.Values, this.Offset + index, stride);
        }

        /// <summary>
        /// The 2D view starts at element index of this array, and its columns are leadingDimension
        /// elements apart.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        public Array2D<T> AsArray2DFrom(int index, int leadingDimension)
        {
            return new Array2D<T>(this.Values, this.GetIndex(index), leadingDimension);
        }
    }
}
