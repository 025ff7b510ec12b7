namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    #region Using directives

    using System;
    using System.Collections.ObjectModel;
    using Extreme.Mathematics.LinearAlgebra;

    #endregion

    /// <summary>
    /// Generic base class for decomposition of symmetric or hermetian matrices.
    /// </summary>
    /// <typeparam name="T">The number type of the matrix elements.</typeparam>
    public abstract class CholeskyDecomposition<T> : Decomposition<T>
    {
        /// <summary>
        /// All four fields stay null until a successful TryDecompose. The Permutation getter treats
        /// a null permutation as "not yet decomposed".
        /// </summary>
        private Permutation permutation;
        private Matrix<T> lower;
        private Matrix<T> upper;
        private ReadOnlyCollection<Matrix<T>> factors;

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="CholeskyDecomposition{T}"/> 
        /// class based on the specified matrix.
        /// </summary>
        /// <param name="matrix">The matrix for which to compute the decomposition.</param>
        /// <param name="overwrite">Indicates whether the decomposition may overwrite the original matrix.</param>
        protected CholeskyDecomposition(Matrix<T> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Performs the Cholesky decomposition.
        /// </summary>
        /// <exception cref="MatrixNotPositiveDefiniteException">The matrix is not positive definite.</exception>
        public sealed override void Decompose()
        {
            // TryDecompose returns false only when a pivot turns out negative. This turns that
            // result into an exception, so callers of Decompose never get a partial factor.
            if (!TryDecompose())
                throw new MatrixNotPositiveDefiniteException();
        }

        /// <summary>
        /// Attempts a Cholesky decomposition of the matrix.
        /// </summary>
        /// <returns><c>true</c> if successful.</returns>
        public virtual bool TryDecompose()
        {
            // Once Done is set, repeated calls do nothing, so the getters below can call Decompose
            // freely.
            if (Done)
                return true;

            T originalNorm = BaseMatrix.OneNorm();

            // If the decomposition is not to overwrite the original matrix, 
            // create a duplicate to operate on.
            Matrix<T> tempMatrix = BaseMatrix;
            // Without Overwrite the factor is built in a clone, and BaseMatrix keeps its values
            // for later OneNorm and Rank calls.
            if (!Overwrite)
                tempMatrix = tempMatrix.Clone();

            int n = tempMatrix.RowCount;

            // Builds the factor one column at a time. Each column first has the contributions of
            // all earlier columns subtracted, then is scaled by the inverse square root of its
            // pivot. Example: [[4,2],[2,5]] gives column 0 = (4,2)/2 = (2,1), then pivot 5 - 1*1 =
            // 4, so L = [[2,0],[1,2]].
            for (int column = 0; column < n; column++)
            {
                Vector<T> sum = tempMatrix.GetColumn(column, column, n - 1);
                for (int i = 0; i < column; i++)
                    sum.AddScaledInPlace(Operations<T>.Negate(tempMatrix[column, i]), tempMatrix.GetColumn(i, column, n - 1));

                T squareSum = sum[0];
                // A negative pivot means the matrix is not positive definite. Returning here
                // leaves Done false and the factor fields unset.
                if (Operations<T>.Sign(squareSum) < 0)
                    return false;

                T diagonalElement;
                diagonalElement = Operations<T>.Sqrt(squareSum);
                // A zero pivot cannot be divided by, so the column is left unscaled and the
                // decomposition is flagged singular. The loop still finishes, so IsSingular can be
                // queried later.
                if (Operations<T>.Sign(diagonalElement) > 0)
                    sum.MultiplyInPlace(Operations<T>.Reciprocal(diagonalElement));
                else
                    SetSingular();
            }

            // Only the lower triangle of the working matrix is used; whatever sits above the
            // diagonal is ignored.
            LowerTriangularFactor = TriangularMatrix<T>.ExtractLowerTriangle(tempMatrix.AsDenseMatrix());
            UpperTriangularFactor = lower.Transpose();

            // This is always the identity of size n. The solve methods still apply it, so they
            // follow the same steps as pivoted decompositions.
            Permutation = new Permutation(BaseMatrix.RowCount);

            // Done is set last, so a failed attempt returns false before any factor or permutation
            // has been stored.
            Done = true;
            return true;
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets the upper triangular factor of the decomposition, U in the expression M = U'*U.
        /// </summary>
        public Matrix<T> UpperTriangularFactor
        {
            get
            {
                // Can throw MatrixNotPositiveDefiniteException, because Decompose is called on
                // every access.
                Decompose();
                return upper;
            }
            protected set { upper = value; }
        }

        /// <summary>
        /// Gets the lower triangular factor of the decomposition, L in the expression M = L*L'.
        /// </summary>
        public Matrix<T> LowerTriangularFactor
        {
            get
            {
                Decompose();
                return lower;
            }
            protected set { lower = value; }
        }

        /// <summary>
        /// Gets the permutation that was applied to the matrix before the Cholesky decomposition.
        /// </summary>
        public Permutation Permutation
        {
            get
            {
                if (permutation == null)
                    Decompose();
                return permutation;
            }
            protected set { permutation = value; }
        }

        #endregion

        #region ILinearOperator<T> Members

        /// <summary>
        /// Solves a system of equations.
        /// </summary>
        /// <param name="operation">A value that indicates whether to solve for X or X'.</param>
        /// <param name="rightHandSide">A matrix that represents the right hand side of the system of equations.</param>
        /// <param name="result">A vector into which the result will be copied.</param>
        /// <returns>
        /// A vector that holds the solution of the system of equations, overwriting the contents
        /// of <paramref name="result"/> if provided by the caller.
        /// </returns>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of the Matrix are not compatible with the dimensions of 
        /// the <paramref name="rightHandSide"/>, and/or of the <paramref name="results"/>.
        /// </exception>
        public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            // The right-hand side must have one entry per column of the factored matrix.
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);

            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

            // Copying into result first lets both triangular solves work in place on one buffer.
            // The forward solve must come before the conjugate-transpose solve.
            result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
            result.Permute(Permutation);

            Matrix<T> L = LowerTriangularFactor;

            // 1) L*y = b;   permuted b
            Vector<T> y = L.SolveInto(TransposeOperation.None, result, result);
            // 2) L'*x = y
            Vector<T> x = L.SolveInto(TransposeOperation.ConjugateTranspose, result, result);

            // Undoes the permutation applied before the solves, putting the solution back in the
            // original order.
            result.Permute(Permutation, true);
            return result;
        }

        /// <summary>
        /// Solves a system of equations.
        /// </summary>
        /// <param name="operation">A value that indicates whether to solve for X or X'.</param>
        /// <param name="rightHandSide">A matrix that represents the right hand side of the system of equations.</param>
        /// <param name="result">A matrix into which the result will be copied.</param>
        /// <returns>
        /// A matrix that holds the solution of the system of equations, overwriting the contents
        /// of <paramref name="result"/> if provided by the caller.
        /// </returns>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of the Matrix are not compatible with the dimensions of 
        /// the <paramref name="rightHandSide"/>, and/or of the <paramref name="results"/>.
        /// </exception>
        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Column);

            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

            // Same scheme as the vector overload, one column of the right-hand side at a time.
            result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
            result.PermuteRows(Permutation);

            Matrix<T> L = LowerTriangularFactor;

            // 1) L*y = b;   permuted b
            Matrix<T> y = L.SolveInto(TransposeOperation.None, result, result);
            // 2) L'*x = y
            Matrix<T> x = L.SolveInto(TransposeOperation.ConjugateTranspose, result, result);

            result.PermuteRows(Permutation.GetInverse());
            return result;
        }

        /// <summary>
        /// Computes the determinant of the factored matrix.
        /// </summary>
        public override T GetDeterminant()
        {
            // The factored matrix is L times L', so its determinant is det(L) squared. Example: L
            // = [[2,0],[1,2]] gives 4*4 = 16, which equals 4*5 - 2*2.
            T det = LowerTriangularFactor.GetDeterminant();
            return Operations<T>.Multiply(det, det);
        }

        /// <summary>
        /// Computes the inverse of the factored matrix.
        /// </summary>
        /// <param name="overwrite">If <c>true</c>, the inverse
        /// is computed in place, overwriting the original matrix.</param>
        public override Matrix<T> GetInverse(bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

            // The inverse of L*L' is the inverse of L' times the inverse of L. It is assembled as
            // an outer product of the inverted factor, which yields a symmetric result.
            Matrix<T> L = LowerTriangularFactor.GetInverse(overwrite);

            return SymmetricMatrix<T>.FromOuterProduct(L);
        }

        #endregion

        #region IMatrixAnalyzer<T> Members

        /// <summary>
        /// Gets an estimate of the condition number of the matrix.
        /// </summary>
        public override T EstimateConditionNumber()
        {
            Decompose();
            // The estimate for the full matrix is the factor's estimate squared. Example: 10 for L
            // gives 100.
            return Operations<T>.Pow(LowerTriangularFactor.EstimateConditionNumber(), 2);
        }

        /// <summary>
        /// Computes the rank of the matrix.
        /// </summary>
        /// <param name="tolerance">
        /// A non-negative tolerance value. Singular values whith absolute values 
        /// below this limit will be regarded as zero and do not contribute to the rank.
        /// </param>
        /// <returns>The numerical rank of the matrix.</returns>
        public override int Rank(T tolerance)
        {
            Decompose();

            // A negative tolerance is replaced by epsilon * max(rows, columns) * one-norm.
            // Example: with epsilon near 2.2e-16, a 3x3 matrix of one-norm 10 gets about 6.7e-15.
            if (Operations<T>.Sign(tolerance) < 0)
                tolerance = Operations<T>.Multiply(
                    Operations<T>.Multiply(
                        Operations<T>.Epsilon,
                        Operations<T>.FromInt32(Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))),
                    BaseMatrix.OneNorm());

            Vector<T> diagonal = LowerTriangularFactor.GetDiagonal(0);

            int result = 0;
            // Counts the diagonal entries of L whose magnitude reaches the tolerance.
            for (int i = 0; i < diagonal.Length; i++)
                if (Operations<T>.GreaterThanOrEqual(Operations<T>.Abs(diagonal[i]), tolerance))
                    result++;

            return result;
        }

        /// <summary>
        /// Gets the factors of the decomposition.
        /// </summary>
        /// <value>A collection of matrices whose product is the original matrix.</value>
        /// <remarks>The returned matrices are submatrices of the original matrix, without cloning.
        /// It is therefore discouraged to modify their content, although operations that modify
        /// the physical layout will cause a cloning of the original data, and therefore temper
        /// the original data through the factor.
        /// </remarks>
        public override ReadOnlyCollection<Matrix<T>> Factors
        {
            get
            {
                Decompose();
                // The factor collection is built once and cached for all later calls.
                if (ReferenceEquals(factors, null))
                {
                    Matrix<T>[] factorArray =
                    {
                        LowerTriangularFactor,
                        LowerTriangularFactor.Transpose(),
                    };
                    factors = new ReadOnlyCollection<Matrix<T>>(factorArray);
                }
                return factors;
            }
        }

        #endregion
    }
}
