using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Represents a vector: a one-dimensional array of real numbers.
    /// </summary>
    /// <remarks>
    /// This is the base of the dense, sparse, band, constant and view vectors of real numbers. The base
    /// implementations here work element by element through <see cref="GetValue(int)"/> and
    /// <see cref="SetValue(double, int)"/>; derived classes override them where their storage allows
    /// something faster.
    /// </remarks>
    [Serializable]
    public abstract partial class Vector : IList<double>, IPermutable, IEquatable<Vector>, IFormattable
    {
        protected internal int length;
        private ArrayAttributes attributes = ArrayAttributes.Default;

        /// <summary>
        /// A vector whose length is set later by the class that derives from it.
        /// </summary>
        protected Vector()
        {
        }

        protected Vector(int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            this.length = length;
        }

        protected Vector(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");
            this.length = info.GetInt32("length");
        }

        #region Creation

        /// <summary>
        /// Creates a dense vector of the given length with all elements zero.
        /// </summary>
        public static DenseVector Create(int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            return new DenseVector(length, new ArraySlice<double>(length));
        }

        /// <summary>
        /// Creates a dense vector with a copy of the given values.
        /// </summary>
        public static DenseVector Create(params double[] values)
        {
            return Create(values, false);
        }

        /// <summary>
        /// Creates a dense vector from the values; with <paramref name="reuseValues"/> the array
        /// itself is the storage of the vector.
        /// </summary>
        public static DenseVector Create(double[] values, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            return Create(values.Length, values, reuseValues);
        }

        public static DenseVector Create(int length, double[] values, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (length < 0 || length > values.Length)
                throw new ArgumentOutOfRangeException("length");
            if (!reuseValues)
            {
                var copy = new double[length];
                Array.Copy(values, copy, length);
                values = copy;
            }
            return new DenseVector(length, values, 0, 1);
        }

        /// <summary>
        /// Creates a dense vector that uses the elements values[offset + i * stride].
        /// </summary>
        public static DenseVector Create(int length, double[] values, int offset, int stride)
        {
            return new DenseVector(length, values, offset, stride);
        }

        public static DenseVector Create(int length, ArraySlice<double> values)
        {
            return new DenseVector(length, values);
        }

        /// <summary>
        /// Creates a dense vector whose element i is <paramref name="initializer"/>(i).
        /// </summary>
        public static DenseVector Create(int length, Func<int, double> initializer)
        {
            if (initializer == null)
                throw new ArgumentNullException("initializer");
            var values = new double[length];
            for (int i = 0; i < length; i++)
                values[i] = initializer(i);
            return new DenseVector(length, values, 0, 1);
        }

        /// <summary>
        /// Creates a dense vector with the values of a sequence.
        /// </summary>
        public static DenseVector Create(IEnumerable<double> values)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            var array = new List<double>(values).ToArray();
            return new DenseVector(array.Length, array, 0, 1);
        }

        /// <summary>
        /// Creates a vector of the given length whose elements all have the same value and
        /// cannot be changed.
        /// </summary>
        public static ConstantVector CreateConstant(int length, double value)
        {
            return new ConstantVector(length, value);
        }

        /// <summary>
        /// Creates a sparse vector of the given length with no nonzero elements.
        /// </summary>
        public static SparseVector CreateSparse(int length)
        {
            return new SparseVector(length);
        }

        /// <summary>
        /// Creates a sparse vector with the given nonzero elements.
        /// </summary>
        public static SparseVector CreateSparse(int length, int[] indexes, double[] values)
        {
            return new SparseVector(length, indexes, values);
        }

        /// <summary>
        /// Creates a sparse vector whose only nonzero element is a one at <paramref name="index"/>.
        /// </summary>
        public static SparseVector CreateSparseUnitVector(int length, int index)
        {
            return new SparseVector(length, new[] { index }, new[] { 1.0 });
        }

        /// <summary>
        /// The length of an array that may be <c>null</c>, for constructors that check the array
        /// in their body.
        /// </summary>
        internal static int GetLength(Array values)
        {
            return values == null ? 0 : values.Length;
        }

        /// <summary>
        /// The length of a vector that may be <c>null</c>, for constructors that check the vector
        /// in their body.
        /// </summary>
        internal static int GetLength(Vector vector)
        {
            return ReferenceEquals(vector, null) ? 0 : vector.Length;
        }

        /// <summary>
        /// The same as <see cref="GetLength(Vector)"/>.
        /// </summary>
        internal static int CheckLength(Vector vector)
        {
            return GetLength(vector);
        }

        /// <summary>
        /// The array as a vector that uses it for storage; <c>null</c> gives <c>null</c>.
        /// </summary>
        public static explicit operator Vector(double[] values)
        {
            if (values == null)
                return null;
            return Create(values, true);
        }

        /// <summary>
        /// Sets the first <paramref name="count"/> elements of the slice to zero, without checking
        /// the bounds first.
        /// </summary>
        internal static void ZeroNoCheck<TElement>(int count, ArraySlice<TElement> slice)
        {
            for (int i = 0; i < count; i++)
                slice.Values[slice.Offset + i * slice.Stride] = default(TElement);
        }

        /// <summary>
        /// A new vector with <paramref name="function"/> applied to each element.
        /// </summary>
        public static Vector Apply(Func<double, double> function, Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return vector.Clone(CloningMethod.AllElementsWritable).MapInPlace(function);
        }

        /// <summary>
        /// The exception for a destination vector or array that is too short for the elements.
        /// </summary>
        internal static Exception CreateTooShortException(string name)
        {
            return new DimensionMismatchException(DimensionType.Length, name, DimensionType.Length);
        }

        #endregion

        #region Size and attributes

        public int Length
        {
            get { return length; }
            internal set { length = value; }
        }

        /// <summary>
        /// The number of elements: the same as <see cref="Length"/>.
        /// </summary>
        public int Dimension
        {
            get { return length; }
        }

        /// <summary>
        /// The storage and access attributes of the vector.
        /// </summary>
        public ArrayAttributes Attributes
        {
            get { return attributes; }
            internal set { attributes = value; }
        }

        public Type ElementType
        {
            get { return typeof(double); }
        }

        /// <summary>
        /// Gets whether the vector stores only some of its elements.
        /// </summary>
        public virtual bool IsSparse
        {
            get { return false; }
        }

        /// <summary>
        /// Gets the number of elements that are stored, which for a dense vector is its length.
        /// </summary>
        public virtual int NonzeroCount
        {
            get { return length; }
        }

        /// <summary>
        /// Gets the elements that may be nonzero with their indexes.
        /// </summary>
        public virtual IEnumerable<IndexValuePair> NonzeroComponents
        {
            get
            {
                for (int i = 0; i < length; i++)
                {
                    double value = GetValue(i);
                    if (!Operations<double>.IsZero(value))
                        yield return new IndexValuePair(i, value);
                }
            }
        }

        #endregion

        #region Element access

        public abstract double GetValue(int index);

        public abstract void SetValue(double value, int index);

        public double this[int index]
        {
            get
            {
                if (index < 0 || index >= length)
                    throw new ArgumentOutOfRangeException("index");
                return GetValue(index);
            }
            set
            {
                if (index < 0 || index >= length)
                    throw new ArgumentOutOfRangeException("index");
                SetValue(value, index);
            }
        }

        /// <summary>
        /// Sets all elements to the same value.
        /// </summary>
        public virtual Vector SetValue(double value)
        {
            for (int i = 0; i < length; i++)
                SetValue(value, i);
            return this;
        }

        /// <summary>
        /// Sets all elements to zero.
        /// </summary>
        public Vector SetToZero()
        {
            return SetValue(Operations<double>.Zero);
        }

        /// <summary>
        /// Gets whether the element at the index is missing (NaN for floating-point types).
        /// </summary>
        public bool IsMissing(int index)
        {
            return Operations<double>.IsNaN(GetValue(index));
        }

        public virtual bool IsElementWritable(int index)
        {
            return !attributes.IsReadOnly;
        }

        /// <summary>
        /// Tries to make all elements writable without changing others that share the storage.
        /// </summary>
        public virtual bool TryEnsureWritable()
        {
            return TryEnsureWritable(0, length);
        }

        public virtual bool TryEnsureWritable(int index)
        {
            return IsElementWritable(index);
        }

        /// <summary>
        /// Tries to make the elements from <paramref name="startIndex"/> up to but not including
        /// <paramref name="endIndex"/> writable.
        /// </summary>
        public virtual bool TryEnsureWritable(int startIndex, int endIndex)
        {
            for (int i = startIndex; i < endIndex; i++)
                if (!TryEnsureWritable(i))
                    return false;
            return true;
        }

        /// <summary>
        /// Throws when the elements cannot be made writable.
        /// </summary>
        public void EnsureWritable()
        {
            if (!TryEnsureWritable())
                throw new ComponentReadOnlyException();
        }

        /// <summary>
        /// Gives the vector storage of its own. A vector that holds no storage of its own (a view
        /// onto a matrix or another vector) keeps reading through to its source.
        /// </summary>
        public virtual void CloneData()
        {
        }

        #endregion

        #region Copying and conversion

        public Vector Clone()
        {
            return Clone(CloningMethod.Exact);
        }

        /// <summary>
        /// Returns a copy of the vector. The base implementation makes a dense copy.
        /// </summary>
        public virtual Vector Clone(CloningMethod method)
        {
            DenseVector result = Create(length);
            if (method != CloningMethod.ShapeOnly)
                for (int i = 0; i < length; i++)
                    result.SetValue(GetValue(i), i);
            return result;
        }

        /// <summary>
        /// Copies the elements to <paramref name="destination"/>, or to a new vector when it is
        /// <c>null</c>, and returns it.
        /// </summary>
        public Vector CopyTo(Vector destination)
        {
            if (ReferenceEquals(destination, null))
                return Clone(CloningMethod.AllElementsWritable);
            if (destination.Length != length)
                ThrowHelper.ThrowDimensionMismatch("destination");
            return CopyTo(destination, 0);
        }

        /// <summary>
        /// Copies the elements to <paramref name="destination"/> starting at
        /// <paramref name="index"/>.
        /// </summary>
        public virtual Vector CopyTo(Vector destination, int index)
        {
            if (ReferenceEquals(destination, null))
                throw new ArgumentNullException("destination");
            if (index < 0)
                throw new ArgumentOutOfRangeException("index");
            if (index + length > destination.Length)
                throw CreateTooShortException("destination");
            if (ReferenceEquals(destination, this))
                return destination;
            for (int i = 0; i < length; i++)
                destination.SetValue(GetValue(i), index + i);
            return destination;
        }

        public void CopyTo(double[] array)
        {
            CopyTo(array, 0);
        }

        public virtual void CopyTo(double[] array, int index)
        {
            if (array == null)
                throw new ArgumentNullException("array");
            if (index < 0)
                throw new ArgumentOutOfRangeException("index");
            if (index + length > array.Length)
                throw CreateTooShortException("array");
            for (int i = 0; i < length; i++)
                array[index + i] = GetValue(i);
        }

        /// <summary>
        /// Copies the elements to <paramref name="destination"/> or, when it is <c>null</c>, to a
        /// new vector made with the cloning method.
        /// </summary>
        public Vector CopyToOrClone(Vector destination, CloningMethod method)
        {
            if (ReferenceEquals(destination, null))
                return Clone(method);
            return CopyTo(destination);
        }

        public virtual double[] ToArray()
        {
            var result = new double[length];
            CopyTo(result, 0);
            return result;
        }

        /// <summary>
        /// Returns the vector as a <see cref="DenseVector"/>: the vector itself when it is
        /// one, otherwise a dense copy.
        /// </summary>
        public virtual DenseVector AsDenseVector()
        {
            return ToDenseVector();
        }

        /// <summary>
        /// Returns a dense copy of the vector.
        /// </summary>
        public virtual DenseVector ToDenseVector()
        {
            var result = Create(length);
            for (int i = 0; i < length; i++)
                result.SetValue(GetValue(i), i);
            return result;
        }

        /// <summary>
        /// Returns a sparse copy of the vector that stores its nonzero elements.
        /// </summary>
        public virtual SparseVector ToSparseVector()
        {
            var result = CreateSparse(length);
            foreach (var pair in NonzeroComponents)
                result.SetValue(pair.Value, pair.Index);
            return result;
        }

        /// <summary>
        /// Returns a view of the elements from <paramref name="startIndex"/> to
        /// <paramref name="endIndex"/> (inclusive), every <paramref name="stride"/>th one.
        /// </summary>
        public virtual Vector GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
        {
            if (startIndex < 0 || startIndex > length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < -1 || endIndex >= length)
                throw new ArgumentOutOfRangeException("endIndex");
            if (stride == 0)
                throw new ArgumentOutOfRangeException("stride");
            var view = new StridedSubvector(this, startIndex, endIndex, stride, intent);
            if (intent == Intent.Copy)
                return view.ToDenseVector();
            return view;
        }

        public Vector GetSubvector(int startIndex, int endIndex)
        {
            return GetSubvector(startIndex, endIndex, 1, Intent.ReadOnly);
        }

        public Vector GetSubvector(int startIndex, int endIndex, int stride)
        {
            return GetSubvector(startIndex, endIndex, stride, Intent.ReadOnly);
        }

        public virtual IEnumerator<double> GetEnumerator()
        {
            for (int i = 0; i < length; i++)
                yield return GetValue(i);
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        #region IList<double>

        /// <summary>The number of elements: the same as <see cref="Length"/>.</summary>
        public int Count
        {
            get { return length; }
        }

        bool ICollection<double>.IsReadOnly
        {
            get { return attributes.IsReadOnly; }
        }

        /// <summary>
        /// The index of the first element equal to <paramref name="item"/>, or -1.
        /// </summary>
        public int IndexOf(double item)
        {
            for (int i = 0; i < length; i++)
                if (GetValue(i) == item)
                    return i;
            return -1;
        }

        public bool Contains(double item)
        {
            return IndexOf(item) >= 0;
        }

        // A vector has a fixed length: elements can be changed but not added or removed.
        void ICollection<double>.Add(double item)
        {
            throw new NotSupportedException();
        }

        void ICollection<double>.Clear()
        {
            throw new NotSupportedException();
        }

        bool ICollection<double>.Remove(double item)
        {
            throw new NotSupportedException();
        }

        void IList<double>.Insert(int index, double item)
        {
            throw new NotSupportedException();
        }

        void IList<double>.RemoveAt(int index)
        {
            throw new NotSupportedException();
        }

        #endregion

        #endregion

        #region Reordering

        /// <summary>
        /// Reorders the elements: element k moves to index permutation[k], or with
        /// <paramref name="inverse"/> back from there.
        /// </summary>
        public virtual void Permute(Permutation permutation, bool inverse)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            if (inverse)
                permutation.ApplyInverse((IPermutable)this);
            else
                permutation.Apply((IPermutable)this);
        }

        void IPermutable.Permute(Permutation permutation)
        {
            Permute(permutation, false);
        }

        void IPermutable.Swap(int index1, int index2)
        {
            double value = GetValue(index1);
            SetValue(GetValue(index2), index1);
            SetValue(value, index2);
        }

        /// <summary>
        /// Sorts the elements in place.
        /// </summary>
        public virtual Vector SortInPlace(SortOrder sortOrder)
        {
            var values = ToArray();
            Array.Sort(values, Compare);
            if (sortOrder == SortOrder.Descending)
                Array.Reverse(values);
            for (int i = 0; i < length; i++)
                SetValue(values[i], i);
            return this;
        }

        private static int Compare(double x, double y)
        {
            return Operations<double>.Compare(x, y);
        }

        #endregion

        #region Reductions

        public virtual double Sum()
        {
            double result = Operations<double>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<double>.Add(result, GetValue(i));
            return result;
        }

        public virtual double DotProduct(Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            double result = Operations<double>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<double>.Add(result, Operations<double>.Multiply(GetValue(i), vector.GetValue(i)));
            return result;
        }

        /// <summary>
        /// The dot product with a dense vector; derived classes use the dense storage.
        /// </summary>
        public virtual double DotProduct(DenseVector vector)
        {
            return DotProduct((Vector)vector);
        }

        /// <summary>
        /// The dot product with the elements of this vector conjugated.
        /// </summary>
        public virtual double ConjugateDotProduct(Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            double result = Operations<double>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<double>.Add(result, Operations<double>.ConjugateMultiply(GetValue(i), vector.GetValue(i)));
            return result;
        }

        public double Norm()
        {
            return NormInternal(2);
        }

        public double Norm(int order)
        {
            return NormInternal(order);
        }

        public double Norm(double order)
        {
            return NormInternal(order);
        }

        /// <summary>
        /// The sum of the squares of the elements.
        /// </summary>
        public double NormSquared()
        {
            double sum = 0;
            for (int i = 0; i < length; i++)
            {
                double value = GetValue(i);
                sum += value * value;
            }
            return sum;
        }

        /// <summary>
        /// The product of the elements.
        /// </summary>
        public double Product()
        {
            double product = 1;
            for (int i = 0; i < length; i++)
                product *= GetValue(i);
            return product;
        }

        /// <summary>
        /// The sum of the absolute values of the elements.
        /// </summary>
        public double OneNorm()
        {
            return NormInternal(1);
        }

        /// <summary>
        /// The p-norm (sum |x|^p)^(1/p) for a whole order.
        /// </summary>
        protected virtual double NormInternal(int order)
        {
            if (order <= 0)
                throw new ArgumentOutOfRangeException("order");
            if (order == 2)
            {
                // Scaled by the largest absolute value, so the squares do not overflow.
                double scale = Operations<double>.Zero;
                for (int i = 0; i < length; i++)
                    scale = Operations<double>.Max(scale, Operations<double>.Abs(GetValue(i)));
                if (Operations<double>.IsZero(scale))
                    return scale;
                double sum = Operations<double>.Zero;
                for (int i = 0; i < length; i++)
                {
                    double q = Operations<double>.Divide(Operations<double>.Abs(GetValue(i)), scale);
                    sum = Operations<double>.Add(sum, Operations<double>.Multiply(q, q));
                }
                return Operations<double>.Multiply(scale, Operations<double>.Sqrt(sum));
            }
            double result = Operations<double>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<double>.Add(result, Operations<double>.Pow(Operations<double>.Abs(GetValue(i)), order));
            return order == 1 ? result : Operations<double>.Pow(result, Operations<double>.Reciprocal(Operations<double>.FromInt32(order)));
        }

        protected virtual double NormInternal(double order)
        {
            double result = Operations<double>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<double>.Add(result, Operations<double>.Pow(Operations<double>.Abs(GetValue(i)), order));
            return Operations<double>.Pow(result, Operations<double>.Reciprocal(order));
        }

        /// <summary>
        /// The index of the largest element; -1 for an empty vector. Among equal values the first
        /// one counts.
        /// </summary>
        public virtual int MaxIndex()
        {
            return Extremum(false, false);
        }

        public virtual int MinIndex()
        {
            return Extremum(true, false);
        }

        public virtual int AbsoluteMaxIndex()
        {
            return Extremum(false, true);
        }

        public virtual int AbsoluteMinIndex()
        {
            return Extremum(true, true);
        }

        private int Extremum(bool smallest, bool absolute)
        {
            if (length == 0)
                return -1;
            int index = 0;
            double best = absolute ? Operations<double>.Abs(GetValue(0)) : GetValue(0);
            for (int i = 1; i < length; i++)
            {
                double value = absolute ? Operations<double>.Abs(GetValue(i)) : GetValue(i);
                if (smallest ? Operations<double>.LessThan(value, best) : Operations<double>.GreaterThan(value, best))
                {
                    best = value;
                    index = i;
                }
            }
            return index;
        }

        public double Max()
        {
            return GetValue(MaxIndex());
        }

        public double Min()
        {
            return GetValue(MinIndex());
        }

        public double AbsoluteMax()
        {
            return Operations<double>.Abs(GetValue(AbsoluteMaxIndex()));
        }

        public double AbsoluteMin()
        {
            return Operations<double>.Abs(GetValue(AbsoluteMinIndex()));
        }

        #endregion

        #region In-place arithmetic

        public virtual Vector MultiplyInPlace(double factor)
        {
            for (int i = 0; i < length; i++)
                SetValue(Operations<double>.Multiply(factor, GetValue(i)), i);
            return this;
        }

        public Vector DivideInPlace(double divisor)
        {
            return MultiplyInPlace(Operations<double>.Reciprocal(divisor));
        }

        public virtual Vector AddInPlace(double value)
        {
            return AddCore(value, this);
        }

        public Vector AddInPlace(Vector vector)
        {
            return AddScaledInPlace(Operations<double>.One, vector);
        }

        public Vector SubtractInPlace(Vector vector)
        {
            return AddScaledInPlace(Operations<double>.MinusOne, vector);
        }

        /// <summary>
        /// Adds <paramref name="factor"/> times <paramref name="vector"/> to this vector.
        /// </summary>
        public virtual Vector AddScaledInPlace(double factor, Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            if (vector.IsSparse)
            {
                foreach (var pair in vector.NonzeroComponents)
                    SetValue(Operations<double>.Add(GetValue(pair.Index), Operations<double>.Multiply(factor, pair.Value)), pair.Index);
            }
            else
            {
                for (int i = 0; i < length; i++)
                    SetValue(Operations<double>.Add(GetValue(i), Operations<double>.Multiply(factor, vector.GetValue(i))), i);
            }
            return this;
        }

        public virtual Vector ElementwiseMultiplyInPlace(Vector vector)
        {
            return ElementwiseMultiplyCore(vector, this);
        }

        public virtual Vector ElementwiseDivideInPlace(Vector vector)
        {
            return ElementwiseDivideAsLeftCore(vector, this);
        }

        /// <summary>
        /// Replaces each element with its conjugate.
        /// </summary>
        public virtual Vector ConjugateInPlace()
        {
            if (!Operations<double>.IsReal)
                for (int i = 0; i < length; i++)
                    SetValue(Operations<double>.Conjugate(GetValue(i)), i);
            return this;
        }

        /// <summary>
        /// A new vector with the conjugates of the elements.
        /// </summary>
        public Vector Conjugate()
        {
            return Clone(CloningMethod.AllElementsWritable).ConjugateInPlace();
        }

        /// <summary>
        /// Replaces each element x with <paramref name="function"/>(x).
        /// </summary>
        public virtual Vector MapInPlace(Func<double, double> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            for (int i = 0; i < length; i++)
                SetValue(function(GetValue(i)), i);
            return this;
        }

        #endregion

        #region Core operations with a result vector

        /// <summary>
        /// Gives the vector that receives a result of this length: <paramref name="result"/>
        /// after a length check, or a new dense vector when it is <c>null</c>.
        /// </summary>
        private Vector PrepareResult(Vector result)
        {
            if (ReferenceEquals(result, null))
                return Create(length);
            if (result.Length != length)
                ThrowHelper.ThrowDimensionMismatch("result");
            return result;
        }

        private static void CheckLength(Vector vector, Vector other, string name)
        {
            if (ReferenceEquals(other, null))
                throw new ArgumentNullException(name);
            if (vector.Length != other.Length)
                ThrowHelper.ThrowDimensionMismatch(name);
        }

        /// <summary>
        /// result[i] = function(this[i]).
        /// </summary>
        private Vector MapInto(Func<double, double> function, Vector result)
        {
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(function(GetValue(i)), i);
            return result;
        }

        /// <summary>result = this + value.</summary>
        protected virtual Vector AddCore(double value, Vector result)
        {
            return MapInto(x => Operations<double>.Add(x, value), result);
        }

        /// <summary>result = this - value.</summary>
        protected virtual Vector SubtractAsLeftCore(double value, Vector result)
        {
            return MapInto(x => Operations<double>.Subtract(x, value), result);
        }

        /// <summary>result = left - this.</summary>
        protected virtual Vector SubtractAsRightCore(double left, Vector result)
        {
            return MapInto(x => Operations<double>.Subtract(left, x), result);
        }

        /// <summary>result = this + factor * right.</summary>
        protected virtual Vector AddScaledAsLeftCore(double factor, Vector right, Vector result)
        {
            CheckLength(this, right, "right");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<double>.Add(GetValue(i), Operations<double>.Multiply(factor, right.GetValue(i))), i);
            return result;
        }

        /// <summary>result = this .* other.</summary>
        protected virtual Vector ElementwiseMultiplyCore(Vector other, Vector result)
        {
            CheckLength(this, other, "other");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<double>.Multiply(GetValue(i), other.GetValue(i)), i);
            return result;
        }

        /// <summary>result = this ./ right.</summary>
        protected virtual Vector ElementwiseDivideAsLeftCore(Vector right, Vector result)
        {
            CheckLength(this, right, "right");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<double>.Divide(GetValue(i), right.GetValue(i)), i);
            return result;
        }

        /// <summary>result = left ./ this.</summary>
        protected virtual Vector ElementwiseDivideAsRightCore(Vector left, Vector result)
        {
            CheckLength(this, left, "left");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<double>.Divide(left.GetValue(i), GetValue(i)), i);
            return result;
        }

        protected virtual Vector AbsCore(Vector result) { return MapInto(Operations<double>.Abs, result); }
        protected virtual Vector ExpCore(Vector result) { return MapInto(Operations<double>.Exp, result); }
        protected virtual Vector LogCore(Vector result) { return MapInto(Operations<double>.Log, result); }
        protected virtual Vector SqrtCore(Vector result) { return MapInto(Operations<double>.Sqrt, result); }
        protected virtual Vector CeilingCore(Vector result) { return MapInto(Operations<double>.Ceiling, result); }
        protected virtual Vector FloorCore(Vector result) { return MapInto(Operations<double>.Floor, result); }
        protected virtual Vector SinCore(Vector result) { return MapInto(Operations<double>.Sin, result); }
        protected virtual Vector CosCore(Vector result) { return MapInto(Operations<double>.Cos, result); }
        protected virtual Vector TanCore(Vector result) { return MapInto(Operations<double>.Tan, result); }
        protected virtual Vector AsinCore(Vector result) { return MapInto(Operations<double>.Asin, result); }
        protected virtual Vector AcosCore(Vector result) { return MapInto(Operations<double>.Acos, result); }
        protected virtual Vector AtanCore(Vector result) { return MapInto(Operations<double>.Atan, result); }
        protected virtual Vector SinhCore(Vector result) { return MapInto(Operations<double>.Sinh, result); }
        protected virtual Vector CoshCore(Vector result) { return MapInto(Operations<double>.Cosh, result); }
        protected virtual Vector TanhCore(Vector result) { return MapInto(Operations<double>.Tanh, result); }
        protected virtual Vector AsinhCore(Vector result) { return MapInto(Operations<double>.Asinh, result); }
        protected virtual Vector AcoshCore(Vector result) { return MapInto(Operations<double>.Acosh, result); }
        protected virtual Vector AtanhCore(Vector result) { return MapInto(Operations<double>.Atanh, result); }

        #endregion

        #region Static operations

        /// <summary>
        /// result = factor * vector; a new vector when <paramref name="result"/> is <c>null</c>.
        /// </summary>
        public static Vector MultiplyInto(double factor, Vector vector, Vector result)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            result = vector.CopyToOrClone(result, CloningMethod.AllElementsWritable);
            return result.MultiplyInPlace(factor);
        }

        public static Vector ElementwiseMultiplyInto(Vector left, Vector right, Vector result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.ElementwiseMultiplyCore(right, result);
        }

        public static Vector ElementwiseDivideInto(Vector left, Vector right, Vector result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.ElementwiseDivideAsLeftCore(right, result);
        }

        public static Vector operator +(Vector left, Vector right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.AddScaledAsLeftCore(Operations<double>.One, right, null);
        }

        public static Vector operator -(Vector left, Vector right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.AddScaledAsLeftCore(Operations<double>.MinusOne, right, null);
        }

        public static Vector operator *(double factor, Vector vector)
        {
            return MultiplyInto(factor, vector, null);
        }

        public static Vector operator *(Vector vector, double factor)
        {
            return MultiplyInto(factor, vector, null);
        }

        #endregion

        /// <summary>
        /// Shows the elements of a vector in the debugger.
        /// </summary>
        internal sealed class DebugView
        {
            private readonly Vector vector;

            public DebugView(Vector vector)
            {
                this.vector = vector;
            }

            [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.RootHidden)]
            public double[] Items
            {
                get { return vector.ToArray(); }
            }
        }

        #region Equality, formatting and serialization

        public bool Equals(Vector other)
        {
            return Equals((object)other);
        }

        /// <summary>
        /// Vectors are equal when they have the same length and the same elements.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as Vector;
            if (ReferenceEquals(other, null))
                return false;
            if (ReferenceEquals(other, this))
                return true;
            if (other.Length != length)
                return false;
            for (int i = 0; i < length; i++)
                if (Operations<double>.NotEqualTo(GetValue(i), other.GetValue(i)))
                    return false;
            return true;
        }

        public override int GetHashCode()
        {
            return length;
        }

        public override string ToString()
        {
            return ToString(null, null);
        }

        public string ToString(string format)
        {
            return ToString(format, null);
        }

        /// <summary>
        /// The elements in brackets, separated by commas, each formatted with the format string.
        /// </summary>
        public virtual string ToString(string format, IFormatProvider formatProvider)
        {
            var text = new System.Text.StringBuilder("[");
            for (int i = 0; i < length; i++)
            {
                if (i > 0)
                    text.Append(",");
                double value = GetValue(i);
                var formattable = value as IFormattable;
                text.Append(formattable != null ? formattable.ToString(format, formatProvider) : Convert.ToString(value, formatProvider));
            }
            return text.Append("]").ToString();
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");
            info.AddValue("length", length);
        }

        #endregion
    }
}
