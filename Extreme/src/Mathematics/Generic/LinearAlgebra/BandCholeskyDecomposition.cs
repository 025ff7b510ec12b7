#region Using directives

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Collections;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

#endregion

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents the Cholesky decomposition of a symmetric positive definite
    /// band matrix.
    /// </summary>
    internal sealed class BandCholeskyDecomposition<T> : global::Extreme.Mathematics.Generic.LinearAlgebra.CholeskyDecomposition<T>
    {
        #region Private fields

        /// <summary>
        /// Set when the factorization runs and used by EstimateConditionNumber and Rank. It must be
        /// computed before the decomposition can overwrite the base matrix storage.
        /// </summary>
        T baseMatrixOneNorm;
        /// <summary>
        /// Built lazily on the first read of Factors and then cached.
        /// </summary>
        ReadOnlyCollection<global::Extreme.Mathematics.Generic.Matrix<T>> factors;
        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BandCholeskyDecomposition&lt;T&gt;"/> class.
        /// </summary>
        /// <param name="matrix">
        /// The band matrix for which to construct the decomposition.
        /// </param>
        /// <param name="overwrite">
        /// <b>true</b> to overwrite the underlying storage of <paramref name="matrix"/> with
        /// the decomposition; <b>false</b> to calculate and store the decomposition in a
        /// different storage.
        /// </param>
        public BandCholeskyDecomposition(BandMatrix<T> matrix, Boolean overwrite)
            : base(matrix, overwrite)
        {
            // This check runs after the base constructor has already received matrix.
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }
        #endregion

        #region TryDecompose method

        /// <summary>
        /// Attempts to calculate the decomposition of the base matrix, returning
        /// a value that indicates whether the matrix is factorizable.
        /// </summary>
        /// <returns>
        /// <b>true</b> if the calculation of the decomposition succeeded; otherwise,
        /// <b>false</b>.
        /// </returns>
        /// <remarks>
        /// Matrix decompositions are calculated lazily by
        /// default; that is, the factorization is not calculated until it gets used (for
        /// example, to solve an equation involving the matrix) or until the
        /// <see cref="TryDecompose"/> or <see cref="Decompose"/> method is explicitly called.
        /// </remarks>
        public override Boolean TryDecompose()
        {
            // If already done, return immediately
            if (Done)
                return true;

            // The base matrix must be a BandMatrix, since the banded storage routines need it.
            BandMatrix<T> baseMatrix = BaseMatrix as BandMatrix<T>;
            // A base matrix that is not banded throws.
            if (Object.ReferenceEquals(baseMatrix, null))
                throw new InvalidOperationException(
                    "The base matrix of a band decomposition must be a band matrix.");

            // The norm is taken first, because an overwriting factorization destroys the original
            // entries.
            baseMatrixOneNorm = baseMatrix.OneNorm();

            // Check if caller wants to overwrite the base matrix
            Array2D<T> storage = baseMatrix.Storage;

            // When not overwriting, the factorization works on a copy so the base matrix keeps its
            // values.
            if (!Overwrite)
                storage = storage.Clone();

            // Perform the Cholesky decomposition
            Int32 info;
            // info reports the outcome; a positive value means the factorization could not be
            // completed.
            CoreImplementations<T>.Decompositions.BandCholeskyDecompose(
                baseMatrix.Attributes.Triangle, baseMatrix.RowCount,
                baseMatrix.UpperBandwidth, storage, out info);

            // A positive info means the matrix is not positive definite. The method returns false,
            // Done stays false, and no factors are set.
            if (info > 0)
                return false;

            // The factor shares the factorized storage, with lower bandwidth 0 and the same upper
            // bandwidth. It is the upper triangular factor.
            BandMatrix<T> result = new BandMatrix<T>(
                baseMatrix.RowCount, baseMatrix.ColumnCount, 0, baseMatrix.UpperBandwidth,
                storage.Values, storage.Offset, storage.LeadingDimension);

            // The upper factor U, where A = Uᵀ U.
            UpperTriangularFactor = result;
            // The lower factor is the transpose of the upper factor.
            LowerTriangularFactor = result.Transpose();
            // Done is set only after both factors have been assigned.
            Done = true;

            // The decomposition succeeded.
            return true;
        }

        #endregion

        #region SolveInto

        /// <summary>
        /// Solves a linear system &#160;<b>A</b><b>X</b> = <b>B</b>,
        /// where <b>A</b> is the base matrix of this instance.
        /// </summary>
        /// <param name="operation">
        /// A value indicating the operation to perform on the base matrix prior to
        /// solving the equation.
        /// </param>
        /// <param name="rightHandSide">
        /// The right-hand side of the equation.
        /// </param>
        /// <param name="result">
        /// The solution vector, that is, the vector &#160;<b>X</b> such that
        /// <b>A</b><b>X</b> = <b>B</b>.
        /// </param>
        /// <returns>
        /// The argument specified for <paramref name="result"/>.
        /// </returns>
        /// <exception cref="DimensionMismatchException">
        /// The column count of the base matrix is not equal to the length of
        /// <paramref name="rightHandSide"/>.
        /// </exception>
        /// <exception cref="MatrixSingularException">
        /// The base matrix is singular.
        /// </exception>
        /// <remarks>
        /// This method can be used to solve multiple equations with the same
        /// base matrix &#160;<b>A</b>, simply calling the method once for
        /// each right-hand side.
        /// </remarks>
        public override Vector<T> SolveInto(
            TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            // rightHandSide is checked before the base matrix is read.
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

            // The length of the right-hand side must equal the column count.
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide",
                    DimensionType.Column);

            // Decompose runs before the factors are used.
            Decompose();

            // A singular base matrix throws here.
            if (IsSingular())
                throw new MatrixSingularException();

            // Handle the result parameter (must not overwrite rightHandSide!)
            if (result == null)
                result = Vector<T>.Create(rightHandSide.Length);
            else
            {
                // result must have the same length as rightHandSide.
                if (result.Length != rightHandSide.Length)
                    throw new DimensionMismatchException(DimensionType.Length, "rightHandSide",
                        "result");
            }

            // Construct a dense vector for B
            DenseVector<T> b = result.AsDenseVector();

            // Copy rightHandSide into the dense vector
            rightHandSide.CopyTo(b);

            // The cast relies on TryDecompose having stored a BandMatrix.
            BandMatrix<T> upper = UpperTriangularFactor as BandMatrix<T>;
            // The storage of b is passed to the routine, which solves in place.
            Array1D<T> bStorage = b.GetRawStorage();
            // Storage of the upper factor.
            Array2D<T> upperStorage = upper.Storage;

            // Status output of the solve routine; it is not read afterwards.
            Int32 info;

            // One right-hand-side column. The solve overwrites b with the solution, using A = Uᵀ
            // U.
            CoreImplementations<T>.Decompositions.BandCholeskySolve(
                upper.MatrixTriangle, upper.RowCount, upper.UpperBandwidth, 1,
                upperStorage, bStorage.AsArray2DFrom(0, b.Length),
                out info);

            // The solved storage is written back into b.
            b.SetRawStorage(bStorage);

            // If b shares storage with result, this copy has no further effect.
            return b.CopyTo(result);
        }

        #endregion

        #region SolveInto

        /// <summary>
        /// Solves a linear system &#160;<b>A</b><b>X</b> = <b>B</b>,
        /// where <b>A</b> is the base matrix of this factorization.
        /// </summary>
        /// <param name="operation">
        /// A value indicating the operation to perform on the base matrix prior to
        /// solving the equation.
        /// </param>
        /// <param name="rightHandSide">
        /// The right-hand side of the equation.
        /// </param>
        /// <param name="result">
        /// The solution vector, that is, the vector &#160;<b>X</b> such that
        /// <b>A</b><b>X</b> = <b>B</b>.
        /// </param>
        /// <returns>
        /// The argument specified for <paramref name="result"/>.
        /// </returns>
        /// <exception cref="DimensionMismatchException">
        /// The column count of the base matrix is not equal to the row count of
        /// <paramref name="rightHandSide"/>.
        /// </exception>
        /// <exception cref="MatrixSingularException">
        /// The base matrix is singular.
        /// </exception>
        /// <remarks>
        /// This method can be used to solve multiple equations with the same
        /// base matrix &#160;<b>A</b>, simply calling the method once for
        /// each right-hand side.
        /// </remarks>
        public override Matrix<T> SolveInto(
            TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            // rightHandSide is checked before the base matrix is read.
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

            // The row count of the right-hand side must equal the column count.
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide",
                    DimensionType.Column);

            // Decompose runs before the factors are used.
            Decompose();

            // A singular base matrix throws here.
            if (IsSingular())
                throw new MatrixSingularException();

            // Handle the result parameter (must not overwrite rightHandSide!)
            if (result == null)
                result = Matrix<T>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
            else
                rightHandSide.CheckSameDimensions("rightHandSide", result, "result");

            // Construct a dense matrix for B
            DenseMatrix<T> b = result.AsDenseMatrix();

            // Copy rightHandSide into the dense matrix
            rightHandSide.CopyTo(b);

            // The cast relies on TryDecompose having stored a BandMatrix.
            BandMatrix<T> upper = UpperTriangularFactor as BandMatrix<T>;
            // The storage of b is passed to the routine, which solves in place.
            Array2D<T> bStorage = b.GetRawStorage();
            // Storage of the upper factor.
            Array2D<T> upperStorage = upper.Storage;

            // Status output of the solve routine; it is not read afterwards.
            Int32 info;

            // Every column of the right-hand side is solved in one call.
            CoreImplementations<T>.Decompositions.BandCholeskySolve(
                upper.MatrixTriangle, upper.RowCount, upper.UpperBandwidth,
                result.ColumnCount, upperStorage, bStorage, out info);

            // The solved storage is written back into b.
            b.SetRawStorage(bStorage);

            // If b shares storage with result, this copy has no further effect.
            return b.CopyTo(result);
        }

        #endregion

        #region GetDeterminant

        /// <summary>
        /// Gets the determinant of the base matrix.
        /// </summary>
        /// <returns>
        /// The determinant of the base matrix.
        /// </returns>
        /// <remarks>
        /// The base matrix is the product of the transpose of the upper triangular
        /// factor and the factor itself, so its determinant is the square of the
        /// determinant of the upper triangular factor.
        /// </remarks>
        public override T GetDeterminant()
        {
            // For a triangular factor the determinant is the product of its diagonal. For example,
            // a diagonal of 2 and 3 gives 6, so det(A) is 36.
            T upperDeterminant = UpperTriangularFactor.GetDeterminant();

            // det(A) = det(Uᵀ) × det(U) = det(U)².
            return Operations<T>.Multiply(upperDeterminant, upperDeterminant);
        }

        #endregion

        #region GetInverse

        /// <summary>
        /// Gets the inverse of the base matrix.
        /// </summary>
        /// <param name="overwrite">
        /// <b>true</b> to overwrite the base matrix of the factorization with
        /// its inverse; <b>false</b> to keep the factorization intact and create
        /// a separate matrix for the inverse.
        /// </param>
        /// <returns>
        /// The inverse matrix.
        /// </returns>
        public override Matrix<T> GetInverse(Boolean overwrite)
        {
            DenseMatrix<T> id = DenseMatrix<T>.GetIdentity(BaseMatrix.RowCount);

            // The right-hand side and result are the same matrix.
            SolveInto(TransposeOperation.None, id, id);

            // The inverse of a symmetric matrix is symmetric, so only the upper triangle is kept.
            return SymmetricMatrix<T>.Extract(
                id, id.RowCount, 0, 0, MatrixTriangle.Upper);
        }

        #endregion

        #region EstimateConditionNumber

        /// <summary>
        /// Estimates the condition number of the factorized matrix.
        /// </summary>
        /// <returns>
        /// An estimate for the condition number of the factorized matrix.
        /// </returns>
        /// <exception cref="MatrixSingularException">
        /// The base matrix of this decomposition is singular; the condition
        /// number cannot be calculated.
        /// </exception>
        /// <remarks>
        /// <para>
        /// This method estimates the condition number &#954; from the Cholesky
        /// factorization. The exact condition number of the matrix requires
        /// calculating the inverse of the matrix explicitly, which is an expensive
        /// operation, especially for large matrices. The estimate is calculated
        /// without calculating the inverse explicitly.
        /// </para>
        /// <para>
        /// The condition number is a helpful indictor for the accuracy of a solution
        /// to an equation of the form &#160;<b>A</b> <b>x</b> = <b>b</b>.
        /// If the base matrix has a condition number of 10<sup>5</sup>, then
        /// only the first 11 digits of the solution are 'safe'; the remaining 5 digits
        /// are just numerical noise. In general, you should beware of using matrices
        /// whose condition number is close or larger than 1/<b>&#949;</b>, where
        /// <b>&#949;</b> is the smallest real number such that, for the available
        /// floating-point type, 1 + <b>&#949;</b> is different from 1.
        /// </para>
        /// </remarks>
        public override T EstimateConditionNumber()
        {
            // The factorization is needed before the routine can run.
            Decompose();

            // Status output of the estimator; it is not read afterwards.
            Int32 result;
            // The estimator returns its result through inverseNorm.
            T inverseNorm;

            // The cast relies on TryDecompose having stored a BandMatrix.
            BandMatrix<T> cholesky = UpperTriangularFactor as BandMatrix<T>;

            // Storage of the factor, read by the estimator.
            Array2D<T> choleskyStorage = cholesky.Storage;

            // The estimator uses the one-norm of the original matrix that was saved before
            // factorization.
            CoreImplementations<T>.Decompositions.BandCholeskyEstimateCondition(
                cholesky.MatrixTriangle, cholesky.RowCount, cholesky.UpperBandwidth,
                choleskyStorage, baseMatrixOneNorm, out inverseNorm, out result);

            // The value returned is 1 / inverseNorm.
            return Operations<T>.Reciprocal(inverseNorm);
        }

        #endregion

        #region Rank method

        /// <summary>
        /// Calculates the rank of the base matrix.
        /// </summary>
        /// <param name="tolerance">
        /// The tolerance by which a diagonal element of this matrix may deviate from 0.
        /// </param>
        /// <returns>
        /// The rank of the base matrix.
        /// </returns>
        /// <remarks>
        /// Every base matrix has a rank value, which expresses how many of
        /// the rows or columns of the matrix are linearly independent. This
        /// value is not necessarily the same as the size dimensions of the
        /// matrix.
        /// </remarks>
        public override Int32 Rank(T tolerance)
        {
            // The diagonal of U is only available after the decomposition.
            Decompose();

            // Make sure there are no linearly dependent rows
            if (Operations<T>.Sign(tolerance) < 0)
                tolerance = Operations<T>.Multiply(
                    Operations<T>.Multiply(Operations<T>.Epsilon, Operations<T>.FromInt32(Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))),
                    baseMatrixOneNorm);

            // All the diagonal elements of the U factor must be larger
            // than the tolerance to be considered linearly independent rows
            Vector<T> upperDiagonal = UpperTriangularFactor.GetDiagonal(0);

            // Counts the diagonal entries whose magnitude is at or above the tolerance.
            Int32 rank = 0;

            // Each diagonal element of U is tested.
            for (int i = 0; i < upperDiagonal.Length; i++)
            {
                // A magnitude equal to the tolerance still counts toward the rank.
                if (Operations<T>.GreaterThanOrEqual(Operations<T>.Abs(upperDiagonal[i]), tolerance))
                    rank++;
            }

            // The rank is between 0 and the number of rows.
            return rank;
        }
        #endregion

        #region Factors

        /// <summary>
        /// Gets a collection containing the two factor matrices obtained by the
        /// Cholesky factorization.
        /// </summary>
        /// <remarks>
        /// The first factor is the lower triangular matrix, and the second the
        /// upper triangular matrix.
        /// </remarks>
        public override ReadOnlyCollection<Matrix<T>> Factors
        {
            // Decompose runs before the factors are read.
            get
            {

                // Decompose runs on every read of this property.
                Decompose();

                // The collection is built on the first read and the same instance is returned
                // afterwards.
                if (Object.ReferenceEquals(factors, null))
                {
                    // The lower factor Uᵀ comes first, then U, so that A equals the first factor
                    // times the second.
                    Matrix<T>[] factorArray =
                        {
                            UpperTriangularFactor.Transpose(),
                            UpperTriangularFactor
                        };

                    // The read-only collection is cached.
                    factors = new ReadOnlyCollection<Matrix<T>>(factorArray);
                }

                // Returns the cached collection.
                return factors;
            }
        }
        #endregion
    }
}
