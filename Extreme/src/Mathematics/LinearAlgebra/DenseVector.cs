using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// A vector of real numbers that stores all its elements in an array: element i is
    /// StorageArray[StorageOffset + i * StorageIncrement].
    /// </summary>
    [Serializable]
    public class DenseVector : Vector, IDoubleStorage, ISerializable
    {
        private ArraySlice<double> storage;

        /// <summary>
        /// A vector that uses the elements values[offset + i * stride]; changes to the array are
        /// seen by the vector and the other way round.
        /// </summary>
        public DenseVector(int length, double[] values, int offset, int stride)
            : base(length)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (length > 0)
            {
                if (offset < 0 || offset >= values.Length)
                    throw new ArgumentOutOfRangeException("offset");
                int last = offset + (length - 1) * stride;
                if (last < 0 || last >= values.Length)
                    throw new ArgumentOutOfRangeException("length");
            }
            storage = new ArraySlice<double>(values, offset, stride);
        }

        internal DenseVector(int length, ArraySlice<double> values)
            : this(length, values.Values, values.Offset, values.Stride)
        {
        }

        /// <summary>
        /// A vector of zeros.
        /// </summary>
        public DenseVector(int length)
            : this(length, new double[length], 0, 1)
        {
        }

        /// <summary>
        /// A vector with a copy of the values.
        /// </summary>
        public DenseVector(params double[] values)
            : this(GetLength(values), (double[])values.Clone(), 0, 1)
        {
        }

        private DenseVector(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            var values = (double[])info.GetValue("values", typeof(double[]));
            if (values.Length < Length)
                throw new SerializationException();
            storage = new ArraySlice<double>(values);
        }

        /// <summary>
        /// A vector over the array itself (the array is not copied).
        /// </summary>
        public static implicit operator DenseVector(double[] values)
        {
            return Vector.Create(values, true);
        }

        /// <summary>
        /// The elements as a slice of the storage array.
        /// </summary>
        public ArraySlice<double> Storage
        {
            get { return storage; }
            internal set { storage = value; }
        }

        /// <summary>
        /// The elements as contiguous storage, for a routine that works on it in place (a strided
        /// vector is copied first); hand it back with <see cref="SetContiguousStorage(Array1D{double})"/>.
        /// </summary>
        internal Array1D<double> GetContiguousStorage()
        {
            if (storage.Stride != 1)
                storage = new ArraySlice<double>(storage.ToArray(length));
            return new Array1D<double>(storage.Values, storage.Offset);
        }

        /// <summary>
        /// Makes <paramref name="values"/> the contiguous storage of the vector.
        /// </summary>
        internal void SetContiguousStorage(Array1D<double> values)
        {
            storage = new ArraySlice<double>(values.Values, values.Offset, 1);
        }

        public double[] StorageArray
        {
            get { return storage.Values; }
        }

        public int StorageOffset
        {
            get { return storage.Offset; }
        }

        public int StorageIncrement
        {
            get { return storage.Stride; }
        }

        public override double GetValue(int index)
        {
            return storage.Values[storage.Offset + index * storage.Stride];
        }

        public override void SetValue(double value, int index)
        {
            storage.Values[storage.Offset + index * storage.Stride] = value;
        }

        public override bool IsElementWritable(int index)
        {
            return !Attributes.IsReadOnly;
        }

        /// <summary>
        /// Copies the elements to a new array of its own, with offset 0 and stride 1.
        /// </summary>
        public override void CloneData()
        {
            storage = new ArraySlice<double>(ToArray());
            Attributes = Attributes | ArrayAttributes.Default;
        }

        public override double[] ToArray()
        {
            var result = new double[Length];
            if (storage.Stride == 1)
                Array.Copy(storage.Values, storage.Offset, result, 0, Length);
            else
                for (int i = 0; i < Length; i++)
                    result[i] = storage.Values[storage.Offset + i * storage.Stride];
            return result;
        }

        public override Vector Clone(CloningMethod method)
        {
            return new DenseVector(Length, method == CloningMethod.ShapeOnly ? new double[Length] : ToArray(), 0, 1);
        }

        public sealed override DenseVector AsDenseVector()
        {
            return this;
        }

        public override DenseVector ToDenseVector()
        {
            return (DenseVector)Clone(CloningMethod.Exact);
        }

        /// <summary>
        /// A view of the elements from <paramref name="startIndex"/> to
        /// <paramref name="endIndex"/> (inclusive), every <paramref name="stride"/>th one, that
        /// shares the storage unless the intent asks for a copy.
        /// </summary>
        public override Vector GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
        {
            if (startIndex < 0 || startIndex > Length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < -1 || endIndex >= Length)
                throw new ArgumentOutOfRangeException("endIndex");
            if (stride == 0)
                throw new ArgumentOutOfRangeException("stride");
            var view = new DenseVector(1 + (endIndex - startIndex) / stride, storage.Values,
                storage.Offset + startIndex * storage.Stride, storage.Stride * stride);
            return intent == Intent.Copy ? view.ToDenseVector() : view;
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("values", ToArray());
        }
    }

    /// <summary>
    /// An element of a vector that may be nonzero, with its index.
    /// </summary>
    public struct IndexValuePair
    {
        public readonly int Index;

        public readonly double Value;

        public IndexValuePair(int index, double value)
        {
            Index = index;
            Value = value;
        }
    }

    /// <summary>
    /// A vector of real numbers whose elements all have the same value, which cannot be changed.
    /// </summary>
    [Serializable]
    public class ConstantVector : Vector
    {
        private readonly double value;

        public ConstantVector(int length, double value)
            : base(length)
        {
            this.value = value;
            Attributes = ArrayAttributes.None.WithIntent(Intent.ReadOnly);
        }

        public override double GetValue(int index)
        {
            return value;
        }

        public override void SetValue(double value, int index)
        {
            throw new ComponentReadOnlyException();
        }

        public override bool IsElementWritable(int index)
        {
            return false;
        }

        public override double Sum()
        {
            return Length * value;
        }
    }
}
