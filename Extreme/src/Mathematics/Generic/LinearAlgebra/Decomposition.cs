using System;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Optimization;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a factorization of a matrix.
    /// </summary>
    /// <typeparam name="T">The type of arithmetic elements in the matrix.</typeparam>
    /// <remarks>
    /// <para>
    /// This is the base class for all matrix factorizations. To get an instance,
    /// you must call the <see cref="Matrix&lt;T>.GetDecomposition"/> method
    /// on the product of the factorization.
    /// </para>
    /// </remarks>
    public abstract class Decomposition<T> : LinearOperator<T>
    {
        #region Static methods

        /// <summary>
        /// A negative tolerance means a default is requested: epsilon * max(rows, columns) *
        /// column0Norm. For example, with double, a 100x50 matrix and a column norm of 2, that is
        /// about 4.4e-14. A non-negative value is left unchanged.
        /// </summary>
        internal static void SetZeroTolerance<A>(ref A zeroTolerance, HasDimensions matrix, A column0Norm)
        {
            if (Operations<A>.Sign(zeroTolerance) < 0)
                zeroTolerance = Operations<A>.Multiply(Operations<A>.Multiply(Operations<A>.Epsilon, Operations<A>.FromInt32(Math.Max(matrix.RowCount, matrix.ColumnCount))), column0Norm);
        }
        #endregion

        #region Constructors

        Matrix<T> matrix;

        /// <summary>
        /// Initializes a new instance of the <see cref="Mathematics.LinearAlgebra.Decomposition"/> class.
        /// </summary>
        /// <param name="matrix">The matrix to decompose.</param>
        /// <param name="overwrite">If <b>true</b>, the decomposition may change elements of the input matrix.</param>
        protected Decomposition(Matrix<T> matrix, bool overwrite)
            : base(matrix.RowCount, matrix.ColumnCount)
        {
            this.overwrite = overwrite;
            // The matrix reference is kept, not copied. With overwrite set, the decomposition may
            // change the caller's matrix.
            this.matrix = matrix;
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Performs the matrix decompostion.
        /// </summary>
        public abstract void Decompose();

        /// <summary>
        /// Returns the factors of the decomposition.
        /// </summary>
        /// <returns>Return a sequence of the matrix factors of the decomposition.</returns>
        /// <remarks>
        /// The property returns a sequence of matrices that are the factors in the matrix decomposition.
        /// </remarks>
        public abstract ReadOnlyCollection<Matrix<T>> Factors { get; }
        #endregion

        #region Protected properties

        /// <summary>
        /// Informs the decomposition that the decomposition is singular.
        /// </summary>
        /// <seealso cref="Done"/>
        protected void SetSingular()
        {
            isSingular = true;
        }

        bool isDone;
        /// <summary>
        /// Called to indicate that required calculations are completed. Prevents changes.
        /// </summary>
        protected bool Done
        {
            get { return isDone; }
            set { isDone = value; }
        }
        #endregion

        #region Inherited methods

        /// <summary>
        /// Gets the matrix the decomposition has been calculated for.
        /// </summary>
        /// <remarks>
        /// This property gets the matrix that this decomposition has been calculated for.
        /// It is the same matrix as the one used to obtain the decomposition.
        /// </remarks>
        public Matrix<T> BaseMatrix
        {
            get { return matrix; }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Multiplies a vector with the factored matrix, premultiplying with the operator.
        /// </summary>
        /// <param name="transpose">A member of the <see cref="TransposeOperation"/> enumeration
        /// specifying what to do with the left (matrix) factor.</param>
        /// <param name="right">The right (vector) factor.</param>
        /// <param name="result">An optional <see cref="Vector&lt;T>"/> instance to store
        /// the result. It may be <b>null</b>.</param>
        /// <returns>A vector holding the product of the operator multiplied into the right factor.</returns>
        protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result)
        {
            // A transposed product reverses the factor order, so the first factor is applied first.
            if ((transpose & TransposeOperation.Transpose) != 0)
            {
                ReadOnlyCollection<Matrix<T>> transposedFactors = Factors;
                for (int i = 0; i < transposedFactors.Count; i++)
                {
                    result = MultiplyInto(transposedFactors[i], transpose, right, result);
                    right = result;
                }
            }
            else
            {
                ReadOnlyCollection<Matrix<T>> factors = Factors;
                // A product of factors acts on a vector starting with the last factor, so the loop
                // runs from the end.
                for (int i = factors.Count - 1; i >= 0; i--)
                {
                    result = MultiplyInto(factors[i], transpose, right, result);
                    right = result;
                }
            }
            return result;
        }

        /// <summary>
        /// Computes a vector for the for the product of this operator premultiplied by
        /// another operator multiplied by a scalar and optionally scaled and added to a third vector.
        /// </summary>
        /// <param name="leftFactor">The scaling factor for the product.</param>
        /// <param name="left">The operator premultiplied into the product. May be <b>null</b>.</param>
        /// <param name="productFactor">The scaling factor for the product.</param>
        /// <param name="transpose">A member of the TransposeOperation enumeration indicating
        /// what to do with the matrix.</param>
        /// <param name="rightFactor">The vector following the matrix.</param>
        /// <param name="result">The result vector.</param>
        /// <returns>
        /// A reference to <paramref name="result"/> if not <b>null</b>;
        /// otherwise, a reference to a new vector containing the result.
        /// </returns>
        /// <remarks>
        /// This method attempts to optimize the operation by avoiding temporary vector creation.
        /// Note that the operation will not necessarily be carried out in-place.
        /// </remarks>
        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor, Vector<T> left, T productFactor,
            TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result)
        {
            // With a zero leftFactor, left is ignored and only the scaled product is returned.
            if (Operations<T>.IsZero(leftFactor))
            {
                Vector<T> product = MultiplyAsLeftCore(transpose, rightFactor, result);
                return Vector<T>.MultiplyInto(productFactor, product, product);
            }
            else
            {
                // The left term is formed first in result. The product then goes into a new
                // vector, because it must not overwrite v1.
                Vector<T> v1 = Vector<T>.MultiplyInto(leftFactor, left, result);
                Vector<T> v2 = MultiplyAsLeftCore(transpose, rightFactor, null);
                // Result is leftFactor * left + productFactor * (operator * rightFactor).
                return v1.AddScaledInPlace(productFactor, v2);
            }
        }

        /// <summary>
        /// Computes and preallocates a matrix for the product of the linear
        /// operator with another linear operator.
        /// </summary>
        /// <param name="transpose">A member of the <see cref="TransposeOperation"/> enumeration
        /// specifying what to do with the left (matrix) factor.</param>
        /// <param name="right">The right (matrix) factor.</param>
        /// <param name="result">An optional <see cref="Matrix&lt;T>"/> instance to store
        /// the result of the operation.</param>
        /// <returns>A matrix holding the product of the operator multiplied into the right factor.</returns>
        protected override Matrix<T> MultiplyAsLeftCore(TransposeOperation transpose, Matrix<T> right, Matrix<T> result)
        {
            ReadOnlyCollection<Matrix<T>> factors = Factors;
            if ((transpose & TransposeOperation.Transpose) == 0)
            {
                // Each step feeds its product into the next factor, starting from the last factor
                // so that F1 * ... * Fn * right comes out.
                for (int i = factors.Count - 1; i >= 0; i--)
                {
                    result = MultiplyInto(factors[i], transpose, right, result);
                    // After the first step, right and result may refer to the same matrix in the
                    // next MultiplyInto call.
                    right = result;
                }
            }
            else
            {
                // A transposed product reverses the factor order: (F1 ... Fn)^T = Fn^T ... F1^T.
                // So the first factor is applied first.
                for (int i = 0; i < factors.Count; i++)
                {
                    result = MultiplyInto(factors[i], transpose, right, result);
                    right = result;
                }
            }
            return result;
        }
        #endregion

        #region Public properties

        bool overwrite;

        /// <summary>
        /// Gets or sets a value indicating whether the decomposition may change elements
        /// of the input matrix.
        /// </summary>
        /// <value>
        /// <b>True</b> if elements of the input matrix may be changed;
        /// otherwise, <b>false</b>.
        /// </value>
        /// <remarks>
        /// Some decomposition algorithms can be implemented more efficiently if the
        /// input matrix is overwritten. If this property is set to <b>true</b>, the
        /// decomposition may change elements of the input matrix.
        /// </remarks>
        public bool Overwrite
        {
            get { return overwrite; }
            set
            {
                // Overwrite is frozen once Done is set, since the input matrix may already have
                // been modified.
                if (isDone)
                    ThrowHelper.ThrowInvalidOperation();
                overwrite = value;
            }
        }
        #endregion

        /// <summary>
        /// Indicates whether the decomposition represents a singular matrix.
        /// </summary>
        /// <value>
        /// <b>True</b> if the decomposition represents a matrix that is rank-deficiennt;
        /// otherwise, <b>false</b>.
        /// </value>
        public override bool IsSingular()
        {
            // The decomposition is carried out here, because isSingular is only set through
            // SetSingular, which is called during it.
            Decompose();
            return isSingular;
        }

        /// <summary>
        /// Holds a value indicating whether the current matrix is singular
        /// </summary>
        bool isSingular;
    }
}
