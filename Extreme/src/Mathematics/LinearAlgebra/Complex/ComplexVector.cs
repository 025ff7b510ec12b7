using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Text;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// Represents a vector of complex numbers: the base of the dense, band and composed complex
    /// vectors.
    /// </summary>
    /// <remarks>
    /// The base implementations work element by element through <see cref="GetValue(int)"/> and
    /// <see cref="SetValue(DoubleComplex, int)"/>; derived classes override them where their
    /// storage allows something faster.
    /// </remarks>
    [Serializable]
    public abstract class ComplexVector : IEnumerable<DoubleComplex>, IPermutable, IFormattable
    {
        protected internal int length;
        private ArrayAttributes attributes = ArrayAttributes.Default;

        protected ComplexVector(int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            this.length = length;
        }

        protected ComplexVector(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");
            this.length = info.GetInt32("length");
        }

        #region Creation

        /// <summary>
        /// Creates a dense vector of zeros.
        /// </summary>
        public static ComplexDenseVector Create(int length)
        {
            return new ComplexDenseVector(length);
        }

        /// <summary>
        /// Creates a dense vector with a copy of the values.
        /// </summary>
        public static ComplexDenseVector Create(params DoubleComplex[] values)
        {
            return Create(values, false);
        }

        /// <summary>
        /// Creates a dense vector from the values; with <paramref name="reuseValues"/> the array
        /// itself is the storage of the vector.
        /// </summary>
        public static ComplexDenseVector Create(DoubleComplex[] values, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            return new ComplexDenseVector(values.Length, values, reuseValues);
        }

        /// <summary>
        /// Creates a dense vector that uses the elements values[offset + i * stride].
        /// </summary>
        public static ComplexDenseVector Create(int length, DoubleComplex[] values, int offset, int stride)
        {
            return new ComplexDenseVector(length, values, offset, stride);
        }

        /// <summary>
        /// Creates a dense vector whose elements all have the same value.
        /// </summary>
        public static ComplexDenseVector CreateConstant(int length, DoubleComplex value)
        {
            return new ComplexDenseVector(length, i => value);
        }

        /// <summary>
        /// The product of the elements of the vector.
        /// </summary>
        public static DoubleComplex Product(ComplexVector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            DoubleComplex product = DoubleComplex.One;
            for (int i = 0; i < vector.length; i++)
                product = product * vector.GetValue(i);
            return product;
        }

        /// <summary>
        /// The length of a vector that may be <c>null</c>, for constructors that check the vector
        /// in their body.
        /// </summary>
        internal static int GetLength(ComplexVector vector)
        {
            return ReferenceEquals(vector, null) ? 0 : vector.length;
        }

        #endregion

        #region Size and element access

        public int Length
        {
            get { return length; }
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

        public abstract DoubleComplex GetValue(int index);

        public abstract void SetValue(DoubleComplex value, int index);

        public DoubleComplex this[int index]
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
        public virtual ComplexVector SetValue(DoubleComplex value)
        {
            for (int i = 0; i < length; i++)
                SetValue(value, i);
            return this;
        }

        public virtual bool IsElementWritable(int index)
        {
            return !attributes.IsReadOnly;
        }

        /// <summary>
        /// Gives the vector storage of its own. A vector that keeps no storage (a view) reads
        /// through to its source.
        /// </summary>
        public virtual void CloneData()
        {
        }

        #endregion

        #region Copies and parts

        public ComplexVector Clone()
        {
            return Clone(CloningMethod.Exact);
        }

        /// <summary>
        /// Returns a copy of the vector; the base implementation makes a dense copy.
        /// </summary>
        public virtual ComplexVector Clone(CloningMethod method)
        {
            var result = Create(length);
            if (method != CloningMethod.ShapeOnly)
                for (int i = 0; i < length; i++)
                    result.SetValue(GetValue(i), i);
            return result;
        }

        public ComplexVector CopyTo(ComplexVector vector)
        {
            return CopyTo(vector, 0);
        }

        /// <summary>
        /// Copies the elements to <paramref name="vector"/> starting at <paramref name="index"/>.
        /// </summary>
        public virtual ComplexVector CopyTo(ComplexVector vector, int index)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (index < 0)
                throw new ArgumentOutOfRangeException("index");
            if (index + length > vector.Length)
                throw Vector.CreateTooShortException("vector");
            if (!ReferenceEquals(vector, this))
                for (int i = 0; i < length; i++)
                    vector.SetValue(GetValue(i), index + i);
            return vector;
        }

        public virtual void CopyTo(DoubleComplex[] array)
        {
            if (array == null)
                throw new ArgumentNullException("array");
            if (array.Length < length)
                throw Vector.CreateTooShortException("array");
            for (int i = 0; i < length; i++)
                array[i] = GetValue(i);
        }

        public virtual DoubleComplex[] ToArray()
        {
            var result = new DoubleComplex[length];
            CopyTo(result);
            return result;
        }

        /// <summary>
        /// The vector as a <see cref="ComplexDenseVector"/>: the vector itself when it is one,
        /// otherwise a dense copy.
        /// </summary>
        public virtual ComplexDenseVector AsDenseVector()
        {
            return ToDenseVector();
        }

        /// <summary>
        /// A dense copy of the vector.
        /// </summary>
        public virtual ComplexDenseVector ToDenseVector()
        {
            return Create(ToArray(), true);
        }

        /// <summary>
        /// The elements from <paramref name="startIndex"/> to <paramref name="endIndex"/> (inclusive).
        /// </summary>
        public ComplexVector GetSubvector(int startIndex, int endIndex)
        {
            return GetSubvector(startIndex, endIndex, 1);
        }

        /// <summary>
        /// The sum of the squared moduli of the elements, the square of the two-norm.
        /// </summary>
        public double NormSquared()
        {
            double sum = 0;
            for (int i = 0; i < length; i++)
            {
                DoubleComplex value = GetValue(i);
                sum += value.Re * value.Re + value.Im * value.Im;
            }
            return sum;
        }

        /// <summary>
        /// The difference of two vectors in a new vector.
        /// </summary>
        public static ComplexVector operator -(ComplexVector left, ComplexVector right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            ComplexDenseVector result = left.ToDenseVector();
            result.Add(-DoubleComplex.One, right);
            return result;
        }

        /// <summary>
        /// The elements from <paramref name="startIndex"/> to <paramref name="endIndex"/>
        /// (inclusive), every <paramref name="stride"/>th one; the base implementation copies
        /// them.
        /// </summary>
        public virtual ComplexVector GetSubvector(int startIndex, int endIndex, int stride)
        {
            if (startIndex < 0 || startIndex > length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < -1 || endIndex >= length)
                throw new ArgumentOutOfRangeException("endIndex");
            if (stride == 0)
                throw new ArgumentOutOfRangeException("stride");
            var result = Create(1 + (endIndex - startIndex) / stride);
            for (int i = 0; i < result.Length; i++)
                result.SetValue(GetValue(startIndex + i * stride), i);
            return result;
        }

        /// <summary>
        /// The real parts of the elements in a new vector.
        /// </summary>
        public virtual Vector GetRealPart()
        {
            var result = Vector.Create(length);
            for (int i = 0; i < length; i++)
                result.SetValue(GetValue(i).Re, i);
            return result;
        }

        /// <summary>
        /// The imaginary parts of the elements in a new vector.
        /// </summary>
        public virtual Vector GetImaginaryPart()
        {
            var result = Vector.Create(length);
            for (int i = 0; i < length; i++)
                result.SetValue(GetValue(i).Im, i);
            return result;
        }

        public virtual IEnumerator<DoubleComplex> GetEnumerator()
        {
            for (int i = 0; i < length; i++)
                yield return GetValue(i);
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        void IPermutable.Permute(Permutation permutation)
        {
            permutation.Apply((IPermutable)this);
        }

        void IPermutable.Swap(int index1, int index2)
        {
            DoubleComplex value = GetValue(index1);
            SetValue(GetValue(index2), index1);
            SetValue(value, index2);
        }

        #endregion

        #region Arithmetic in place

        /// <summary>
        /// Multiplies the vector by <paramref name="factor"/> in place.
        /// </summary>
        public virtual ComplexVector Multiply(DoubleComplex factor)
        {
            for (int i = 0; i < length; i++)
                SetValue(factor * GetValue(i), i);
            return this;
        }

        /// <summary>
        /// Adds <paramref name="factor"/> times <paramref name="vector"/> to this vector.
        /// </summary>
        public virtual ComplexVector Add(DoubleComplex factor, ComplexVector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            for (int i = 0; i < length; i++)
                SetValue(GetValue(i) + factor * vector.GetValue(i), i);
            return this;
        }

        /// <summary>
        /// Adds <paramref name="factor"/> times the product of <paramref name="matrix"/> and
        /// <paramref name="vector"/> to this vector.
        /// </summary>
        public virtual ComplexVector Add(DoubleComplex factor, ComplexMatrix matrix, ComplexVector vector)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return Add(factor, matrix.Multiply(vector));
        }

        /// <summary>
        /// Adds <paramref name="value"/> to each element.
        /// </summary>
        public ComplexVector Add(DoubleComplex value)
        {
            for (int i = 0; i < length; i++)
                SetValue(GetValue(i) + value, i);
            return this;
        }

        /// <summary>
        /// Multiplies each element by the corresponding element of <paramref name="vector"/>.
        /// </summary>
        public virtual ComplexVector ElementwiseMultiplyInPlace(ComplexVector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            for (int i = 0; i < length; i++)
                SetValue(GetValue(i) * vector.GetValue(i), i);
            return this;
        }

        /// <summary>
        /// Divides each element by the corresponding element of <paramref name="vector"/>.
        /// </summary>
        public ComplexVector ElementwiseDivideInPlace(ComplexVector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                ThrowHelper.ThrowDimensionMismatch("vector");
            for (int i = 0; i < length; i++)
                SetValue(GetValue(i) / vector.GetValue(i), i);
            return this;
        }

        /// <summary>
        /// A new vector with the conjugates of the elements.
        /// </summary>
        public ComplexVector Conjugate()
        {
            return Clone(CloningMethod.AllElementsWritable).ToConjugate();
        }

        /// <summary>
        /// Replaces each element with its conjugate.
        /// </summary>
        public virtual ComplexVector ToConjugate()
        {
            for (int i = 0; i < length; i++)
                SetValue(GetValue(i).Conjugate(), i);
            return this;
        }

        /// <summary>
        /// Replaces each element x with <paramref name="function"/>(x).
        /// </summary>
        public virtual ComplexVector ApplyInPlace(Func<DoubleComplex, DoubleComplex> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            for (int i = 0; i < length; i++)
                SetValue(function(GetValue(i)), i);
            return this;
        }

        #endregion

        #region Reductions

        public virtual DoubleComplex GetSum()
        {
            DoubleComplex sum = DoubleComplex.Zero;
            for (int i = 0; i < length; i++)
                sum = sum + GetValue(i);
            return sum;
        }

        /// <summary>
        /// The product of the elements.
        /// </summary>
        public DoubleComplex GetProduct()
        {
            return Product(this);
        }

        /// <summary>
        /// The dot product with the elements of <paramref name="vector"/> conjugated.
        /// </summary>
        public virtual DoubleComplex DotProduct(ComplexVector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != length)
                throw Vector.CreateTooShortException("vector");
            DoubleComplex sum = DoubleComplex.Zero;
            for (int i = 0; i < length; i++)
                sum = sum + GetValue(i) * vector.GetValue(i).Conjugate();
            return sum;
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
        /// The sum of the moduli of the elements.
        /// </summary>
        public virtual double OneNorm()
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
                // Scaled by the largest modulus, so the squares do not overflow.
                double scale = AbsoluteMax();
                if (scale == 0)
                    return 0;
                double sum = 0;
                for (int i = 0; i < length; i++)
                {
                    double q = DoubleComplex.Abs(GetValue(i)) / scale;
                    sum += q * q;
                }
                return scale * Math.Sqrt(sum);
            }
            return NormInternal((double)order);
        }

        protected virtual double NormInternal(double order)
        {
            double sum = 0;
            for (int i = 0; i < length; i++)
                sum += Math.Pow(DoubleComplex.Abs(GetValue(i)), order);
            return order == 1 ? sum : Math.Pow(sum, 1 / order);
        }

        /// <summary>
        /// The index of the element with the largest modulus; -1 for an empty vector.
        /// </summary>
        public virtual int AbsoluteMaxIndex()
        {
            return AbsoluteExtremum(false);
        }

        public virtual int AbsoluteMinIndex()
        {
            return AbsoluteExtremum(true);
        }

        private int AbsoluteExtremum(bool smallest)
        {
            if (length == 0)
                return -1;
            int index = 0;
            double best = DoubleComplex.Abs(GetValue(0));
            for (int i = 1; i < length; i++)
            {
                double value = DoubleComplex.Abs(GetValue(i));
                if (smallest ? value < best : value > best)
                {
                    best = value;
                    index = i;
                }
            }
            return index;
        }

        /// <summary>
        /// The largest modulus of an element; 0 for an empty vector.
        /// </summary>
        public virtual double AbsoluteMax()
        {
            int index = AbsoluteMaxIndex();
            return index < 0 ? 0 : DoubleComplex.Abs(GetValue(index));
        }

        public virtual double AbsoluteMin()
        {
            int index = AbsoluteMinIndex();
            return index < 0 ? 0 : DoubleComplex.Abs(GetValue(index));
        }

        #endregion

        #region Equality, formatting and serialization

        /// <summary>
        /// Vectors are equal when they have the same length and the same elements.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as ComplexVector;
            if (ReferenceEquals(other, null))
                return false;
            if (ReferenceEquals(other, this))
                return true;
            if (other.Length != length)
                return false;
            for (int i = 0; i < length; i++)
                if (GetValue(i) != other.GetValue(i))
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

        public string ToString(string format, IFormatProvider formatProvider)
        {
            var text = new StringBuilder();
            ToStringInternal(text, format, formatProvider);
            return text.ToString();
        }

        /// <summary>
        /// Appends the elements in brackets, separated by commas, to <paramref name="sb"/>.
        /// </summary>
        protected internal virtual void ToStringInternal(StringBuilder sb, string format, IFormatProvider provider)
        {
            sb.Append('[');
            for (int i = 0; i < length; i++)
            {
                if (i > 0)
                    sb.Append(',');
                sb.Append(GetValue(i).ToString(format, provider));
            }
            sb.Append(']');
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
