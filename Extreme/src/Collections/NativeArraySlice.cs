/*
 * Describes a strided run of elements in unmanaged memory as a pointer, a starting element offset
 * and a stride, where element i sits at offset + i * stride. From, Increment and Decrement return
 * new slices over the same pointer. BlasOffset and AsBlasStorage adjust the start for negative
 * strides. AsNativeArray1D and AsNativeArray2D reinterpret the same start as other views. Equality
 * compares all three fields, not the memory contents.
 */
namespace Extreme.Collections
{
    using System;
    using System.Runtime.InteropServices;
    using Extreme.Mathematics;

    [System.Diagnostics.DebuggerDisplay("{offset}:{stride} of {values.Length}")]
    public struct NativeArraySlice<T>
    {
        public static readonly NativeArraySlice<T> Empty = new NativeArraySlice<T>(values: IntPtr.Zero, offset: 0, stride: 1);

        /// <summary>
        /// Size in bytes of one T as laid out by the marshaler.
        /// </summary>
        private static int elementSize = Marshal.SizeOf(typeof(T));

        private readonly IntPtr values;
        private readonly int offset;
        private readonly int stride;

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice(IntPtr values, int offset, int stride)
        {
            this.values = values;
            this.offset = offset;
            this.stride = stride;
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice(IntPtr values, int offset)
            : this(values, offset, 1)
        {
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice(IntPtr values)
            : this(values, 0, 1)
        {
        }

        public IntPtr Values { get { return this.values; } }
        public int Offset { get { return this.offset; } }
        public int Stride { get { return this.stride; } }

        /// <summary>
        /// With a negative stride, this returns the lowest-addressed element, which is where BLAS
        /// expects a vector with a negative increment to begin. For example, offset 10, stride -2
        /// and length 4 give 10 + 3 * -2 = 4.
        /// </summary>
        public int BlasOffset(int length)
        {
            if (this.stride >= 0)
                return this.Offset;
            else
                return this.GetIndex(length - 1);
        }

        /// <summary>
        /// Does the same start adjustment as BlasOffset but returns a slice that keeps the original
        /// stride.
        /// </summary>
        public NativeArraySlice<T> AsBlasStorage(int length)
        {
            if (this.stride >= 0)
                return this;
            else
                return this.From(length - 1);
        }

        public int GetIndex(int index)
        {
            // Index can be negative, and the stride can be 0 or negative.
            return this.offset + index * this.stride;
        }

        public static bool operator==(NativeArraySlice<T> left, NativeArraySlice<T> right)
        {
            return left.values == right.values && 
                left.offset == right.offset && left.stride == right.stride;
        }

        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            if (!(obj is NativeArraySlice<T>))
                return false;
            return this == (NativeArraySlice<T>)obj;
        }

        public override int GetHashCode()
        {
            // Addition binds tighter than XOR, so this computes (hash + offset) ^ stride.
            return this.values.GetHashCode() + this.offset ^ this.stride;
        }

        public static bool operator !=(NativeArraySlice<T> left, NativeArraySlice<T> right)
        {
            return (left.values != right.values) ||
                (left.offset != right.offset) || (left.stride != right.stride);
        }

        public T[] ToArray(int length)
        {
            // Every call throws, whatever the length.
            throw new NotSupportedException();
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> From(int index)
        {
            return new NativeArraySlice<T>(this.values, this.GetIndex(index), this.stride);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> From(int index, int stride)
        {
            // The new start is found with the old stride, and the new stride applies from there.
            return new NativeArraySlice<T>(this.values, this.GetIndex(index), stride);
        }

        public NativeArraySlice<T> Increment()
        {
            // Moves the start one element along the slice; for example, offset 5 with stride 3
            // becomes offset 8.
            return new NativeArraySlice<T>(values, this.offset + this.stride, this.stride);
        }

        public NativeArraySlice<T> Increment(int count)
        {
            // Moves the start by count raw elements, not count strides, so offset 5 with stride 3
            // and count 2 gives offset 7.
            return new NativeArraySlice<T>(values, this.offset + count, this.stride);
        }

        public NativeArraySlice<T> Decrement()
        {
            return new NativeArraySlice<T>(values, this.offset - this.stride, this.stride);
        }

        public NativeArray1D<T> AsNativeArray1D()
        {
            // Keeps only the pointer and the offset, so a stride other than 1 is dropped.
            return new NativeArray1D<T>(this.values, this.Offset);
        }

        public NativeArray2D<T> AsNativeArray2D(int leadingDimension)
        {
            // A 2-D view needs adjacent elements down each column, so only stride 1 is accepted.
            if (this.Stride != 1)
                throw new System.InvalidOperationException();
            return new NativeArray2D<T>(this.values, this.offset, leadingDimension);
        }
    }
}
