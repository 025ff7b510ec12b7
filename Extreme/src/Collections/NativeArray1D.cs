/*
 * Gives typed access to unmanaged memory as a raw pointer plus a starting element offset, with no
 * length and no stride. Offsets count elements of T, not bytes; ToArray turns them into a byte
 * address when it copies out. From, the slice conversion and AsArray2DFrom each build a new view
 * over the same pointer with a shifted start. Nothing here allocates or frees the native memory.
 */
namespace Extreme.Collections
{
    using System;
    using System.Runtime.InteropServices;

    using Extreme.Mathematics;

    public struct NativeArray1D<T>
    {
        /// <summary>
        /// The default value, with a zero pointer and offset 0.
        /// </summary>
        public static readonly NativeArray1D<T> Empty = new NativeArray1D<T>();

        private readonly IntPtr values;
        private readonly int offset;

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray1D(IntPtr values, int offset)
        {
            this.values = values;
            this.offset = offset;
        }

        public IntPtr Values { get { return this.values; } }
        public int Offset { get { return this.offset; } }

        public int GetIndex(int index)
        {
            // Both From(int) and AsArray2DFrom use this sum, so an index is always counted from
            // Offset.
            return this.Offset + index;
        }

        /// <summary>
        /// Copies length elements beginning at element Offset from the pointer.
        /// </summary>
        public T[] ToArray(int length)
        {
            // A length of 0 passes this check and returns an empty array.
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");

            var array = new T[length];
            // The switch picks the Marshal.Copy overload by the width of T. Unsigned and signed
            // types of the same width share a branch, so their bits are copied unchanged into the
            // array of T. Any other T, such as decimal or bool, throws NotSupportedException.
            switch (Type.GetTypeCode(typeof(T)))
            {
                case TypeCode.Double:
                    // The element offset is scaled to bytes here; for example, Offset 3 for double
                    // starts the copy 24 bytes past Values.
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(double)), (double[])(object)array, 0, length);
                    break;
                case TypeCode.Single:
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(float)), (float[])(object)array, 0, length);
                    break;
                case TypeCode.Int32:
                case TypeCode.UInt32:
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(int)), (int[])(object)array, 0, length);
                    break;
                case TypeCode.Int16:
                case TypeCode.UInt16:
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(short)), (short[])(object)array, 0, length);
                    break;
                case TypeCode.Int64:
                case TypeCode.UInt64:
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(long)), (long[])(object)array, 0, length);
                    break;
                case TypeCode.Char:
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(char)), (char[])(object)array, 0, length);
                    break;
                case TypeCode.SByte:
                case TypeCode.Byte:
                    Marshal.Copy(IntPtr.Add(this.Values, this.Offset * sizeof(byte)), (byte[])(object)array, 0, length);
                    break;
                default:
                    throw new NotSupportedException();
            }

            return array;
        }

        /// <summary>
        /// Becomes a slice with stride 1, so consecutive elements stay adjacent.
        /// </summary>
        public static implicit operator NativeArraySlice<T>(NativeArray1D<T> array)
        {
            return new NativeArraySlice<T>(array.Values, array.Offset, 1);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray1D<T> From(int index)
        {
            return new NativeArray1D<T>(this.Values, this.Offset + index);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArraySlice<T> From(int index, int stride)
        {
            return new NativeArraySlice<T>(this.Values, this.Offset + index, stride);
        }

        [System.Diagnostics.DebuggerStepThrough]
        public NativeArray2D<T> AsArray2DFrom(int index, int leadingDimension)
        {
            return new NativeArray2D<T>(this.Values, this.GetIndex(index), leadingDimension);
        }
    }
}
