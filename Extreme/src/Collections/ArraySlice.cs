namespace Extreme.Collections
{
    using System;
    using Extreme.Mathematics;

    [System.Diagnostics.DebuggerDisplay("{offset}:{stride} of {values.Length}")]
    public struct ArraySlice<T>
    {
        public static readonly ArraySlice<T> Empty = new ArraySlice<T>(values: null, offset: 0, stride: 1);

        private readonly T[] values;
        private readonly int offset;
        private readonly int stride;

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice(T[] values, int offset, int stride)
        {
            this.values = values;
            this.offset = offset;
            this.stride = stride;
        }

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice(T[] values, int offset)
            : this(values, offset, 1)
        {
        }

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice(T[] values)
            : this(values, 0, 1)
        {
        }

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice(int length)
            : this(new T[length], 0, 1)
        {
        }

        public T[] Values { get { return this.values; } }
        public int Offset { get { return this.offset; } }
        public int Stride { get { return this.stride; } }

        /// <summary>
        /// When the stride is negative, the offset returned is that of the last logical element,
        /// which is the lowest address. With offset 9, stride -2 and length 5, it is 1.
        /// </summary>
        public int BlasOffset(int length)
        {
            if (this.stride >= 0)
                return this.Offset;
            else
                return this.GetIndex(length - 1);
        }

        /// <summary>
        /// The same adjustment as BlasOffset. The stride is kept, so the result begins at the
        /// lowest address.
        /// </summary>
        public ArraySlice<T> AsBlasStorage(int length)
        {
            if (this.stride >= 0)
                return this;
            else
                return this.From(length - 1);
        }

        public T this[int index]
        {
            get { return this.values[this.offset + index * this.stride]; }
            set { this.values[this.offset + index * this.stride] = value; }
        }

        public int GetIndex(int index)
        {
            return this.offset + index * this.stride;
        }

        public static bool operator==(ArraySlice<T> left, ArraySlice<T> right)
        {
            return left.values == right.values && 
                left.offset == right.offset && left.stride == right.stride;
        }

        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            if (!(obj is ArraySlice<T>))
                return false;
            return this == (ArraySlice<T>)obj;
        }

        public override int GetHashCode()
        {
            // Precedence makes this (hash + offset) ^ stride, which is consistent with ==.
            return (this.values == null ? 0 : this.values.GetHashCode()) + this.offset ^ this.stride;
        }

        public static bool operator !=(ArraySlice<T> left, ArraySlice<T> right)
        {
            return (left.values != right.values) ||
                (left.offset != right.offset) || (left.stride != right.stride);
        }

        public T[] ToArray(int length)
        {
            var array = new T[length];
            for (int i = 0; i < length; i++)
                array[i] = this.values[this.offset + i * this.stride];
            return array;
        }

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice<T> From(int index)
        {
            return new ArraySlice<T>(this.values, this.GetIndex(index), this.stride);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public ArraySlice<T> From(int index, int stride)
        {
            return new ArraySlice<T>(this.values, this.GetIndex(index), stride);
        }

        public ArraySlice<T> Increment()
        {
            return new ArraySlice<T>(values, this.offset + this.stride, this.stride);
        }

        /// <summary>
        /// Moves by count raw elements, not by count strides. Increment() moves by one stride.
        /// </summary>
        public ArraySlice<T> Increment(int count)
        {
            return new ArraySlice<T>(values, this.offset + count, this.stride);
        }

        public ArraySlice<T> Decrement()
        {
            return new ArraySlice<T>(values, this.offset - this.stride, this.stride);
        }

        public Array1D<T> AsArray1D()
        {
            return new Array1D<T>(this.values, this.Offset);
        }

        /// <summary>
        /// The columns of the result are leadingDimension elements apart. Callers pass the stride
        /// to view a strided slice as a matrix with one row.
        /// </summary>
        public Array2D<T> AsArray2D(int leadingDimension)
        {
            return new Array2D<T>(this.values, this.offset, leadingDimension);
        }
    }
}
