#region Using directives

using System;
using Extreme.Mathematics.LinearAlgebra;
using Enumerable = System.Linq.Enumerable;

#endregion

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a vector whose elements all have the same value.
    /// </summary>
    public sealed class ConstantVector<T>
        : Vector<T>
    {
        #region Instance fields

        /// <summary>
        /// The single value returned for every element.
        /// </summary>
        T value;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructs a new instance whose elements all have the specified value.
        /// </summary>
        /// <param name="length">
        /// The number of elements in the created instance.
        /// </param>
        /// <param name="value">
        /// The value that all elements in the created instance will have.
        /// </param>
        public ConstantVector(int length, T value)
            : base(length)
        {
            // No per-element storage is allocated.
            this.value = value;
        }
        #endregion

        #region ToArray

        /// <summary>
        /// Returns the elements of this instance in an array.
        /// </summary>
        /// <returns>
        /// A new T[] array containing the elements of this vector.
        /// </returns>
        public override T[] ToArray()
        {
            // A new array of Length elements, each filled with the value.
            T[] array = new T[Length];
            // Each slot receives the value.
            for (int i = 0; i < array.Length; i++)
                array[i] = value;

            // Returns the filled array.
            return array;
        }
        #endregion

        #region IsElementWritable
        /// <summary>
        /// Returns a value indicating whether the element at the specified
        /// index is writable.
        /// </summary>
        /// <param name="index">
        /// The index of the element to check for writability.
        /// </param>
        /// <returns>
        /// true if the element at the specified <paramref name="index"/> can
        /// be set; otherwise, <c>false</c>.
        /// </returns>
        public override bool IsElementWritable(int index)
        {
            // Every element is read-only, to match SetValue, which always throws.
            return false;
        }
        #endregion

        #region NormInternal

        /// <summary>
        /// Norms of a constant vector follow from its length n and |value|. For example, n = 4 and
        /// value = -3 give a 1-norm of 12 and a 2-norm of 3 × 2 = 6.
        /// </summary>
        protected override T NormInternal(int order)
        {
            // A zero vector has norm zero for every order, including the order-0 count of nonzero
            // elements.
            if (Operations<T>.IsZero(value))
                return Operations<T>.Zero;

            // The length is converted to T once and used in every case below.
            T length = Operations<T>.FromInt32(Length);
            // The formula depends on the order of the norm.
            switch (order)
            {
                // Order 0 counts the nonzero elements, and all n of them are nonzero here.
                case 0:
                    // Returns n, the number of elements.
                    return length;

                // The 1-norm is the sum of |value| over n elements, |value| × n.
                case 1:
                    // Returns |value| × n.
                    return Operations<T>.Multiply(Operations<T>.Abs(value), length);

                // The 2-norm is sqrt(n × value²), which equals |value| × sqrt(n).
                case 2:
                    // Returns |value| × sqrt(n).
                    return Operations<T>.Multiply(Operations<T>.Abs(value), Operations<T>.Sqrt(length));

                // For other orders, (n × |value|^p)^(1/p) reduces to |value| × n^(1/p).
                default:
                    // Returns |value| × n^(1/order).
                    return Operations<T>.Multiply(Operations<T>.Abs(value), Operations<T>.Pow(length, Operations<T>.Divide(Operations<T>.One, Operations<T>.FromInt32(order))));
            }
        }
        #endregion

        #region TryEnsureWritable

        /// <summary>
        /// Returns false for every call, since every element is read-only, to match SetValue.
        /// </summary>
        public override Boolean TryEnsureWritable(int index)
        {
            // Every element is read-only, because SetValue always throws.
            return false;
        }
        #endregion


        #region GetValue method

        /// <summary>
        /// Returns the value of the element at the specified index.
        /// </summary>
        /// <param name="index">
        /// The index of the element to return.
        /// </param>
        /// <returns>
        /// The value of the element at the specified <paramref name="index"/>.
        /// </returns>
        /// <remarks>
        /// This method is called indirectly by the indexer for element access.
        /// </remarks>
        public override T GetValue(int index)
        {
            // The index is not checked; every position returns the same value.
            return value;
        }

        #endregion

        #region SetValue method

        /// <summary>
        /// Sets the element at the specified index to the specified value.
        /// </summary>
        /// <param name="value">
        /// The desired value of the element at the specified <paramref name="index"/>.
        /// </param>
        /// <param name="index">
        /// The index of the value to set.
        /// </param>
        /// <remarks>
        /// This method is called indirectly by the indexer for element assignment.
        /// </remarks>
        public override void SetValue(T value, int index)
        {
            // Every element is read-only, because changing one would break the constant-value
            // rule.
            throw new ComponentReadOnlyException();
        }

        #endregion

        #region Clone method

        /// <summary>
        /// Returns a copy of this vector, using the specified cloning method.
        /// </summary>
        /// <param name="method">
        /// A member of the <see cref="CloningMethod"/> enumeration that specifies how the
        /// clone operation is performed.
        /// </param>
        /// <returns>
        /// A instance whose elements have the same values as this instance.
        /// </returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="method"/> is not a valid value of the <see cref="CloningMethod"/> enumeration.
        /// </exception>
        /// <remarks>
        /// The <paramref name="method"/> argument specifies how the cloning of a vector
        /// will be done. The clone operation is a trade-off between various aspects, such
        /// as performance, use of memory and the properties of the created vector.
        /// If you don't know how a vector was created, use the
        /// <see cref="CloningMethod"/><b>.Exact</b> cloning method. If you know how the vector was
        /// created, using another member of the <see cref="CloningMethod"/> enumeration may
        /// boost performance. However, you must make sure the resulting vector can be used
        /// for the operations you want to perform.
        /// </remarks>
        public override Vector<T> Clone(CloningMethod method)
        {
            // The result depends on the cloning method.
            switch (method)
            {
                // Exact keeps the constant representation.
                case CloningMethod.Exact:
                    // A new constant vector with the same length and value.
                    return new ConstantVector<T>(Length, value);

                // A zero constant has no nonzero elements to make writable, so it stays constant.
                // Any other value needs dense storage.
                case CloningMethod.NonzeroElementsWritable:
                    // A zero value stays constant; otherwise a dense vector is returned.
                    if (Operations<T>.IsZero(value))
                        return new ConstantVector<T>(Length, Operations<T>.Zero);
                    else
                        return ToDenseVector();

                // Dense storage is needed so that every element can be written.
                case CloningMethod.AllElementsWritable:
                    // Returns a dense copy.
                    return ToDenseVector();

                // Any other value of the enumeration is out of range.
                default:
                    // Throws for an unknown cloning method.
                    throw new ArgumentOutOfRangeException("method");
            }
        }

        #endregion

        #region CanReshape

        /// <summary>
        /// Gets a value indicating if the
        /// <see cref="Vector&lt;T&gt;.Reshape(Int32,Int32)"/> method
        /// is possible for this instance.
        /// </summary>
        public override Boolean CanReshape
        {
            // Reshaping only changes dimensions, since every element keeps the same value.
            get { return true; }
        }
        #endregion

        #region Reshape

        /// <summary>
        /// Only the element count has to match. For example, length 12 can be reshaped to 3×4.
        /// </summary>
        public override Matrix<T> Reshape(Int32 rowCount, Int32 columnCount)
        {
            // The Int32 product rowCount × columnCount must equal Length.
            if (Length != rowCount * columnCount)
                throw new DimensionMismatchException();

            // This goes through Matrix<T>.Create, not CreateConstant.
            return Matrix<T>.Create(rowCount, columnCount, value);
        }
        #endregion

        #region MapCore
        /// <summary>
        /// function is called exactly once, on the single value, not once per element.
        /// </summary>
        protected override Vector<U> MapCore<U>(Func<T, U> function, Vector<U> result)
        {
            // The mapped value that every output element will hold.
            U newValue = function(this.value);

            // With no result given, the output stays constant. Otherwise every element of result
            // is set to the mapped value.
            if (result == null)
                return Vector<U>.CreateConstant(Length, newValue);
            else
                return result.SetValue(newValue);
        }

        #endregion

        #region DotProduct

        /// <summary>
        /// The dot product is value × (sum of the other vector). For example, 2 · [1, 3, 5] = 2 × 9
        /// = 18.
        /// </summary>
        public override T DotProduct(Vector<T> vector)
        {
            // A null vector is rejected.
            if (vector == null)
                throw new ArgumentNullException("vector");

            // The lengths must be equal.
            if (Length != vector.Length)
                throw new DimensionMismatchException(DimensionType.Length, "vector");

            // Handle the special case of the value being zero
            if (Operations<T>.IsZero(value))
                return Operations<T>.Zero;

            // The sum starts at zero.
            T sum = Operations<T>.Zero;
            // Sums the elements of the other vector.
            for (int i = 0; i < vector.Length; i++)
            {
                // Adds one element to the running sum.
                sum = Operations<T>.Add(sum, vector.GetValue(i));
            }

            // The value is factored out, so there is one multiplication instead of n.
            return Operations<T>.Multiply(value, sum);
        }
        #endregion

        #region CloneData method

        /// <summary>
        /// There is no element storage to copy; only the single value field exists.
        /// </summary>
        public override void CloneData()
        {
            // Does not need to do anything because all elements are read-only
        }
        #endregion
    }
}
