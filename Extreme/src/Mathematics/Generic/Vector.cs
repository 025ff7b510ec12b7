using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Extreme.Collections;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Represents a vector: a one-dimensional array of elements of type <typeparamref name="T"/>.
    /// </summary>
    /// <remarks>
    /// This is the base of the dense, sparse, band, constant and view vectors. The base
    /// implementations here work element by element through <see cref="GetValue(int)"/> and
    /// <see cref="SetValue(T, int)"/>; derived classes override them where their storage allows
    /// something faster.
    /// </remarks>
    [Serializable]
    public abstract partial class Vector<T> : IEnumerable<T>, IPermutable, IEquatable<Vector<T>>, IFormattable, IVector
    {
        private int length;
        private ArrayAttributes attributes = ArrayAttributes.Default;

        /// <summary>
        /// The labels of the elements, if any; copies of the vector share them.
        /// </summary>
        internal Extreme.Collections.IIndex vectorIndex;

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
        public static DenseVector<T> Create(int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            return new DenseVector<T>(length, new ArraySlice<T>(length));
        }

        /// <summary>
        /// Creates a dense vector with a copy of the given values.
        /// </summary>
        public static DenseVector<T> Create(params T[] values)
        {
            return Create(values, false);
        }

        /// <summary>
        /// Creates a dense vector from the values; with <paramref name="reuseValues"/> the array
        /// itself is the storage of the vector.
        /// </summary>
        public static DenseVector<T> Create(T[] values, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            return Create(values.Length, values, reuseValues);
        }

        public static DenseVector<T> Create(int length, T[] values, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (length < 0 || length > values.Length)
                throw new ArgumentOutOfRangeException("length");
            if (!reuseValues)
            {
                var copy = new T[length];
                Array.Copy(values, copy, length);
                values = copy;
            }
            return new DenseVector<T>(length, values, 0, 1);
        }

        /// <summary>
        /// Creates a dense vector that uses the elements values[offset + i * stride].
        /// </summary>
        public static DenseVector<T> Create(int length, T[] values, int offset, int stride)
        {
            return new DenseVector<T>(length, values, offset, stride);
        }

        public static DenseVector<T> Create(int length, ArraySlice<T> values)
        {
            return new DenseVector<T>(length, values);
        }

        /// <summary>
        /// Creates a dense vector whose element i is <paramref name="initializer"/>(i).
        /// </summary>
        public static DenseVector<T> Create(int length, Func<int, T> initializer)
        {
            if (initializer == null)
                throw new ArgumentNullException("initializer");
            var values = new T[length];
            for (int i = 0; i < length; i++)
                values[i] = initializer(i);
            return new DenseVector<T>(length, values, 0, 1);
        }

        /// <summary>
        /// Creates a dense vector with the values of a sequence.
        /// </summary>
        public static DenseVector<T> Create(IEnumerable<T> values)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            var array = new List<T>(values).ToArray();
            return new DenseVector<T>(array.Length, array, 0, 1);
        }

        /// <summary>
        /// Creates a vector of the given length whose elements all have the same value and
        /// cannot be changed.
        /// </summary>
        public static ConstantVector<T> CreateConstant(int length, T value)
        {
            return new ConstantVector<T>(length, value);
        }

        /// <summary>
        /// Creates a sparse vector of the given length with no nonzero elements.
        /// </summary>
        public static SparseVector<T> CreateSparse(int length)
        {
            return new SparseVector<T>(length);
        }

        /// <summary>
        /// Creates a sparse vector with the given nonzero elements.
        /// </summary>
        public static SparseVector<T> CreateSparse(int length, int[] indexes, T[] values)
        {
            return new SparseVector<T>(length, indexes, values);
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
        internal static int GetLength(Vector<T> vector)
        {
            return ReferenceEquals(vector, null) ? 0 : vector.Length;
        }

        /// <summary>
        /// The array as a vector that uses it for storage; <c>null</c> gives <c>null</c>.
        /// </summary>
        public static explicit operator Vector<T>(T[] values)
        {
            if (values == null)
                return null;
            return Create(values, true);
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

        /// <summary>
        /// The labels of the elements, or <c>null</c>.
        /// </summary>
        public Extreme.Collections.IIndex Index
        {
            get { return vectorIndex; }
            set { vectorIndex = value; }
        }

        public int Length
        {
            get { return length; }
            internal set { length = value; }
        }

        /// <summary>
        /// The name of the vector, or <c>null</c>.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// The format string for the elements, or <c>null</c>.
        /// </summary>
        public string FormatString { get; set; }

        /// <summary>
        /// The vector with elements of type <typeparamref name="U"/>: the vector itself when its
        /// elements have that type, otherwise a copy with each element converted.
        /// </summary>
        public Vector<U> As<U>()
        {
            var same = this as Vector<U>;
            if (!ReferenceEquals(same, null))
                return same;
            var result = Vector<U>.Create(length);
            for (int i = 0; i < length; i++)
                result.SetValue((U)Convert.ChangeType(GetValue(i), typeof(U), System.Globalization.CultureInfo.InvariantCulture), i);
            result.Name = Name;
            result.vectorIndex = vectorIndex;
            return result;
        }

        object IVector.GetValue(int index)
        {
            return GetValue(index);
        }

        IVector IVector.GetValues(int startIndex, int endIndex, int stride)
        {
            return GetSubvector(startIndex, endIndex, stride, Intent.ReadOnly);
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
            get { return typeof(T); }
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
        public virtual IEnumerable<IndexValuePair<T>> NonzeroComponents
        {
            get
            {
                for (int i = 0; i < length; i++)
                {
                    T value = GetValue(i);
                    if (!Operations<T>.IsZero(value))
                        yield return new IndexValuePair<T>(i, value);
                }
            }
        }

        #endregion

        #region Element access

        public abstract T GetValue(int index);

        public abstract void SetValue(T value, int index);

        public T this[int index]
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
        public virtual Vector<T> SetValue(T value)
        {
            for (int i = 0; i < length; i++)
                SetValue(value, i);
            return this;
        }

        /// <summary>
        /// Sets all elements to zero.
        /// </summary>
        public Vector<T> SetToZero()
        {
            return SetValue(Operations<T>.Zero);
        }

        /// <summary>
        /// Gets whether the element at the index is missing (NaN for floating-point types; for
        /// element types without arithmetic, such as text or dates, the type's missing value).
        /// </summary>
        public bool IsMissing(int index)
        {
            if (hasArithmetic)
                return Operations<T>.IsNaN(GetValue(index));
            return ElementType<T>.HasMissingValueRepresentation
                && ElementType<T>.EqualityComparer.Equals(GetValue(index), ElementType<T>.MissingValue);
        }

        private static readonly bool hasArithmetic = HasArithmetic();

        private static bool HasArithmetic()
        {
            try
            {
                return TypeAssociationRegistry.GetInstance(typeof(T), "Arithmetic") != null;
            }
            catch (NotSupportedException)
            {
                return false;
            }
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

        public Vector<T> Clone()
        {
            return Clone(CloningMethod.Exact);
        }

        /// <summary>
        /// Returns a copy of the vector. The base implementation makes a dense copy.
        /// </summary>
        public virtual Vector<T> Clone(CloningMethod method)
        {
            DenseVector<T> result = Create(length);
            if (method != CloningMethod.ShapeOnly)
                for (int i = 0; i < length; i++)
                    result.SetValue(GetValue(i), i);
            result.vectorIndex = vectorIndex;
            return result;
        }

        /// <summary>
        /// Copies the elements to <paramref name="destination"/>, or to a new vector when it is
        /// <c>null</c>, and returns it.
        /// </summary>
        public Vector<T> CopyTo(Vector<T> destination)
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
        public virtual Vector<T> CopyTo(Vector<T> destination, int index)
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

        public void CopyTo(T[] array)
        {
            CopyTo(array, 0);
        }

        public virtual void CopyTo(T[] array, int index)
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
        public Vector<T> CopyToOrClone(Vector<T> destination, CloningMethod method)
        {
            if (ReferenceEquals(destination, null))
                return Clone(method);
            return CopyTo(destination);
        }

        public virtual T[] ToArray()
        {
            var result = new T[length];
            CopyTo(result, 0);
            return result;
        }

        /// <summary>
        /// Returns the vector as a <see cref="DenseVector{T}"/>: the vector itself when it is
        /// one, otherwise a dense copy.
        /// </summary>
        public virtual DenseVector<T> AsDenseVector()
        {
            return ToDenseVector();
        }

        /// <summary>
        /// Returns a dense copy of the vector.
        /// </summary>
        public virtual DenseVector<T> ToDenseVector()
        {
            var result = Create(length);
            for (int i = 0; i < length; i++)
                result.SetValue(GetValue(i), i);
            return result;
        }

        /// <summary>
        /// Returns a sparse copy of the vector that stores its nonzero elements.
        /// </summary>
        public virtual SparseVector<T> ToSparseVector()
        {
            var result = CreateSparse(length);
            foreach (var pair in NonzeroComponents)
                result.SetValue(pair.Value, pair.Index);
            return result;
        }

        /// <summary>
        /// Gets whether the vector can be viewed as a matrix without copying.
        /// </summary>
        public virtual bool CanReshape
        {
            get { return false; }
        }

        /// <summary>
        /// Returns a matrix that shares the elements of the vector, in column-major order.
        /// </summary>
        public virtual Matrix<T> Reshape(int rowCount, int columnCount)
        {
            throw new InvalidOperationException();
        }

        /// <summary>
        /// Returns a view of the elements from <paramref name="startIndex"/> to
        /// <paramref name="endIndex"/> (inclusive), every <paramref name="stride"/>th one.
        /// </summary>
        public virtual Vector<T> GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
        {
            if (startIndex < 0 || startIndex > length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < -1 || endIndex >= length)
                throw new ArgumentOutOfRangeException("endIndex");
            if (stride == 0)
                throw new ArgumentOutOfRangeException("stride");
            var view = new StridedVectorView<T>(this, startIndex, endIndex, stride, intent);
            if (intent == Intent.Copy)
                return view.ToDenseVector();
            return view;
        }

        public Vector<T> GetSubvector(int startIndex, int endIndex)
        {
            return GetSubvector(startIndex, endIndex, 1, Intent.ReadOnly);
        }

        public Vector<T> GetSubvector(int startIndex, int endIndex, int stride)
        {
            return GetSubvector(startIndex, endIndex, stride, Intent.ReadOnly);
        }

        public virtual IEnumerator<T> GetEnumerator()
        {
            for (int i = 0; i < length; i++)
                yield return GetValue(i);
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        #endregion

        #region Reordering

        /// <summary>
        /// Reorders the elements: element k moves to index permutation[k], or with
        /// <paramref name="inverse"/> back from there.
        /// </summary>
        public virtual void Permute(Permutation permutation, bool inverse = false)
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
            T value = GetValue(index1);
            SetValue(GetValue(index2), index1);
            SetValue(value, index2);
        }

        /// <summary>
        /// Sorts the elements in place.
        /// </summary>
        public virtual Vector<T> SortInPlace(SortOrder sortOrder)
        {
            var values = ToArray();
            Array.Sort(values, Compare);
            if (sortOrder == SortOrder.Descending)
                Array.Reverse(values);
            for (int i = 0; i < length; i++)
                SetValue(values[i], i);
            return this;
        }

        private static int Compare(T x, T y)
        {
            return Operations<T>.Compare(x, y);
        }

        #endregion

        #region Reductions

        public virtual T Sum()
        {
            T result = Operations<T>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<T>.Add(result, GetValue(i));
            return result;
        }

        public virtual T DotProduct(Vector<T> vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            T result = Operations<T>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<T>.Add(result, Operations<T>.Multiply(GetValue(i), vector.GetValue(i)));
            return result;
        }

        /// <summary>
        /// The dot product with the elements of this vector conjugated.
        /// </summary>
        public virtual T ConjugateDotProduct(Vector<T> vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            T result = Operations<T>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<T>.Add(result, Operations<T>.ConjugateMultiply(GetValue(i), vector.GetValue(i)));
            return result;
        }

        /// <summary>
        /// The sum of the squared moduli of the elements.
        /// </summary>
        public T NormSquared()
        {
            T sum = Operations<T>.Zero;
            for (int i = 0; i < length; i++)
            {
                T value = GetValue(i);
                sum = Operations<T>.Add(sum, Operations<T>.ConjugateMultiply(value, value));
            }
            return sum;
        }

        /// <summary>
        /// The product of the elements.
        /// </summary>
        public T Product()
        {
            T product = Operations<T>.One;
            for (int i = 0; i < length; i++)
                product = Operations<T>.Multiply(product, GetValue(i));
            return product;
        }

        public T Norm()
        {
            return NormInternal(2);
        }

        public T Norm(int order)
        {
            return NormInternal(order);
        }

        public T Norm(T order)
        {
            return NormInternal(order);
        }

        /// <summary>
        /// The p-norm (sum |x|^p)^(1/p) for a whole order.
        /// </summary>
        protected virtual T NormInternal(int order)
        {
            if (order <= 0)
                throw new ArgumentOutOfRangeException("order");
            if (order == 2)
            {
                // Scaled by the largest absolute value, so the squares do not overflow.
                T scale = Operations<T>.Zero;
                for (int i = 0; i < length; i++)
                    scale = Operations<T>.Max(scale, Operations<T>.Abs(GetValue(i)));
                if (Operations<T>.IsZero(scale))
                    return scale;
                T sum = Operations<T>.Zero;
                for (int i = 0; i < length; i++)
                {
                    T q = Operations<T>.Divide(Operations<T>.Abs(GetValue(i)), scale);
                    sum = Operations<T>.Add(sum, Operations<T>.Multiply(q, q));
                }
                return Operations<T>.Multiply(scale, Operations<T>.Sqrt(sum));
            }
            T result = Operations<T>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<T>.Add(result, Operations<T>.Pow(Operations<T>.Abs(GetValue(i)), order));
            return order == 1 ? result : Operations<T>.Pow(result, Operations<T>.Reciprocal(Operations<T>.FromInt32(order)));
        }

        protected virtual T NormInternal(T order)
        {
            T result = Operations<T>.Zero;
            for (int i = 0; i < length; i++)
                result = Operations<T>.Add(result, Operations<T>.Pow(Operations<T>.Abs(GetValue(i)), order));
            return Operations<T>.Pow(result, Operations<T>.Reciprocal(order));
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
            T best = absolute ? Operations<T>.Abs(GetValue(0)) : GetValue(0);
            for (int i = 1; i < length; i++)
            {
                T value = absolute ? Operations<T>.Abs(GetValue(i)) : GetValue(i);
                if (smallest ? Operations<T>.LessThan(value, best) : Operations<T>.GreaterThan(value, best))
                {
                    best = value;
                    index = i;
                }
            }
            return index;
        }

        public T Max()
        {
            return GetValue(MaxIndex());
        }

        public T Min()
        {
            return GetValue(MinIndex());
        }

        public T AbsoluteMax()
        {
            return Operations<T>.Abs(GetValue(AbsoluteMaxIndex()));
        }

        public T AbsoluteMin()
        {
            return Operations<T>.Abs(GetValue(AbsoluteMinIndex()));
        }

        #endregion

        #region In-place arithmetic

        public virtual Vector<T> MultiplyInPlace(T factor)
        {
            for (int i = 0; i < length; i++)
                SetValue(Operations<T>.Multiply(factor, GetValue(i)), i);
            return this;
        }

        public Vector<T> DivideInPlace(T divisor)
        {
            return MultiplyInPlace(Operations<T>.Reciprocal(divisor));
        }

        public virtual Vector<T> AddInPlace(T value)
        {
            return AddCore(value, this);
        }

        public Vector<T> AddInPlace(Vector<T> vector)
        {
            return AddScaledInPlace(Operations<T>.One, vector);
        }

        public Vector<T> SubtractInPlace(Vector<T> vector)
        {
            return AddScaledInPlace(Operations<T>.MinusOne, vector);
        }

        /// <summary>
        /// Adds <paramref name="factor"/> times <paramref name="vector"/> to this vector.
        /// </summary>
        public virtual Vector<T> AddScaledInPlace(T factor, Vector<T> vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            if (vector.IsSparse)
            {
                foreach (var pair in vector.NonzeroComponents)
                    SetValue(Operations<T>.Add(GetValue(pair.Index), Operations<T>.Multiply(factor, pair.Value)), pair.Index);
            }
            else
            {
                for (int i = 0; i < length; i++)
                    SetValue(Operations<T>.Add(GetValue(i), Operations<T>.Multiply(factor, vector.GetValue(i))), i);
            }
            return this;
        }

        /// <summary>
        /// Adds <paramref name="factor"/> times the product of <paramref name="matrix"/> and
        /// <paramref name="vector"/> to this vector.
        /// </summary>
        public virtual Vector<T> AddScaledProductInPlace(T factor, LinearOperator<T> matrix, Vector<T> vector)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return matrix.MultiplyAndAddAsLeftFactorCore(Operations<T>.One, this, factor, TransposeOperation.None, vector, this);
        }

        public virtual Vector<T> ElementwiseMultiplyInPlace(Vector<T> vector)
        {
            return ElementwiseMultiplyCore(vector, this);
        }

        public virtual Vector<T> ElementwiseDivideInPlace(Vector<T> vector)
        {
            return ElementwiseDivideAsLeftCore(vector, this);
        }

        /// <summary>
        /// Replaces each element with its conjugate.
        /// </summary>
        public virtual Vector<T> ConjugateInPlace()
        {
            if (!Operations<T>.IsReal)
                for (int i = 0; i < length; i++)
                    SetValue(Operations<T>.Conjugate(GetValue(i)), i);
            return this;
        }

        /// <summary>
        /// A new vector with the conjugates of the elements.
        /// </summary>
        public Vector<T> Conjugate()
        {
            return Clone(CloningMethod.AllElementsWritable).ConjugateInPlace();
        }

        /// <summary>
        /// Replaces each element x with <paramref name="function"/>(x).
        /// </summary>
        public virtual Vector<T> MapInPlace(Func<T, T> function)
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
        private Vector<T> PrepareResult(Vector<T> result)
        {
            if (ReferenceEquals(result, null))
                return Create(length);
            if (result.Length != length)
                ThrowHelper.ThrowDimensionMismatch("result");
            return result;
        }

        private static void CheckLength(Vector<T> vector, Vector<T> other, string name)
        {
            if (ReferenceEquals(other, null))
                throw new ArgumentNullException(name);
            if (vector.Length != other.Length)
                ThrowHelper.ThrowDimensionMismatch(name);
        }

        /// <summary>
        /// result[i] = function(this[i]).
        /// </summary>
        private Vector<T> MapInto(Func<T, T> function, Vector<T> result)
        {
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(function(GetValue(i)), i);
            return result;
        }

        protected virtual Vector<U> MapCore<U>(Func<T, U> function, Vector<U> result)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            if (ReferenceEquals(result, null))
                result = Vector<U>.Create(length);
            else if (result.Length != length)
                ThrowHelper.ThrowDimensionMismatch("result");
            for (int i = 0; i < length; i++)
                result.SetValue(function(GetValue(i)), i);
            return result;
        }

        /// <summary>result = this + value.</summary>
        protected virtual Vector<T> AddCore(T value, Vector<T> result)
        {
            return MapInto(x => Operations<T>.Add(x, value), result);
        }

        /// <summary>result = this - value.</summary>
        protected virtual Vector<T> SubtractAsLeftCore(T value, Vector<T> result)
        {
            return MapInto(x => Operations<T>.Subtract(x, value), result);
        }

        /// <summary>result = left - this.</summary>
        protected virtual Vector<T> SubtractAsRightCore(T left, Vector<T> result)
        {
            return MapInto(x => Operations<T>.Subtract(left, x), result);
        }

        /// <summary>result = this + factor * right.</summary>
        protected virtual Vector<T> AddScaledAsLeftCore(T factor, Vector<T> right, Vector<T> result)
        {
            CheckLength(this, right, "right");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<T>.Add(GetValue(i), Operations<T>.Multiply(factor, right.GetValue(i))), i);
            return result;
        }

        /// <summary>result = this .* other.</summary>
        protected virtual Vector<T> ElementwiseMultiplyCore(Vector<T> other, Vector<T> result)
        {
            CheckLength(this, other, "other");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<T>.Multiply(GetValue(i), other.GetValue(i)), i);
            return result;
        }

        /// <summary>result = this ./ right.</summary>
        protected virtual Vector<T> ElementwiseDivideAsLeftCore(Vector<T> right, Vector<T> result)
        {
            CheckLength(this, right, "right");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<T>.Divide(GetValue(i), right.GetValue(i)), i);
            return result;
        }

        /// <summary>result = left ./ this.</summary>
        protected virtual Vector<T> ElementwiseDivideAsRightCore(Vector<T> left, Vector<T> result)
        {
            CheckLength(this, left, "left");
            result = PrepareResult(result);
            for (int i = 0; i < length; i++)
                result.SetValue(Operations<T>.Divide(left.GetValue(i), GetValue(i)), i);
            return result;
        }

        protected virtual Vector<T> AbsCore(Vector<T> result) { return MapInto(Operations<T>.Abs, result); }
        protected virtual Vector<T> ExpCore(Vector<T> result) { return MapInto(Operations<T>.Exp, result); }
        protected virtual Vector<T> LogCore(Vector<T> result) { return MapInto(Operations<T>.Log, result); }
        protected virtual Vector<T> SqrtCore(Vector<T> result) { return MapInto(Operations<T>.Sqrt, result); }
        protected virtual Vector<T> CeilingCore(Vector<T> result) { return MapInto(Operations<T>.Ceiling, result); }
        protected virtual Vector<T> FloorCore(Vector<T> result) { return MapInto(Operations<T>.Floor, result); }
        protected virtual Vector<T> SinCore(Vector<T> result) { return MapInto(Operations<T>.Sin, result); }
        protected virtual Vector<T> CosCore(Vector<T> result) { return MapInto(Operations<T>.Cos, result); }
        protected virtual Vector<T> TanCore(Vector<T> result) { return MapInto(Operations<T>.Tan, result); }
        protected virtual Vector<T> AsinCore(Vector<T> result) { return MapInto(Operations<T>.Asin, result); }
        protected virtual Vector<T> AcosCore(Vector<T> result) { return MapInto(Operations<T>.Acos, result); }
        protected virtual Vector<T> AtanCore(Vector<T> result) { return MapInto(Operations<T>.Atan, result); }
        protected virtual Vector<T> SinhCore(Vector<T> result) { return MapInto(Operations<T>.Sinh, result); }
        protected virtual Vector<T> CoshCore(Vector<T> result) { return MapInto(Operations<T>.Cosh, result); }
        protected virtual Vector<T> TanhCore(Vector<T> result) { return MapInto(Operations<T>.Tanh, result); }
        protected virtual Vector<T> AsinhCore(Vector<T> result) { return MapInto(Operations<T>.Asinh, result); }
        protected virtual Vector<T> AcoshCore(Vector<T> result) { return MapInto(Operations<T>.Acosh, result); }
        protected virtual Vector<T> AtanhCore(Vector<T> result) { return MapInto(Operations<T>.Atanh, result); }

        #endregion

        #region Static operations

        /// <summary>
        /// result = factor * vector; a new vector when <paramref name="result"/> is <c>null</c>.
        /// </summary>
        public static Vector<T> MultiplyInto(T factor, Vector<T> vector, Vector<T> result)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            result = vector.CopyToOrClone(result, CloningMethod.AllElementsWritable);
            return result.MultiplyInPlace(factor);
        }

        public static Vector<T> ElementwiseMultiplyInto(Vector<T> left, Vector<T> right, Vector<T> result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.ElementwiseMultiplyCore(right, result);
        }

        public static Vector<T> ElementwiseDivideInto(Vector<T> left, Vector<T> right, Vector<T> result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.ElementwiseDivideAsLeftCore(right, result);
        }

        public static Vector<T> operator +(Vector<T> left, Vector<T> right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.AddScaledAsLeftCore(Operations<T>.One, right, null);
        }

        public static Vector<T> operator -(Vector<T> left, Vector<T> right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.AddScaledAsLeftCore(Operations<T>.MinusOne, right, null);
        }

        public static Vector<T> operator *(T factor, Vector<T> vector)
        {
            return MultiplyInto(factor, vector, null);
        }

        public static Vector<T> operator *(Vector<T> vector, T factor)
        {
            return MultiplyInto(factor, vector, null);
        }

        #endregion

        /// <summary>
        /// Shows the elements of a vector in the debugger.
        /// </summary>
        internal sealed class DebugView
        {
            private readonly Vector<T> vector;

            public DebugView(Vector<T> vector)
            {
                this.vector = vector;
            }

            [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.RootHidden)]
            public T[] Items
            {
                get { return vector.ToArray(); }
            }
        }

        #region Equality, formatting and serialization

        public bool Equals(Vector<T> other)
        {
            return Equals((object)other);
        }

        /// <summary>
        /// Vectors are equal when they have the same length and the same elements.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as Vector<T>;
            if (ReferenceEquals(other, null))
                return false;
            if (ReferenceEquals(other, this))
                return true;
            if (other.Length != length)
                return false;
            for (int i = 0; i < length; i++)
                if (Operations<T>.NotEqualTo(GetValue(i), other.GetValue(i)))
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
                T value = GetValue(i);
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
