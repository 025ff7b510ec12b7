namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    #region Using directives

    using System;
    using System.Collections.ObjectModel;
    using Extreme.Mathematics.LinearAlgebra;

    #endregion

    /// <summary>
    /// Singular value decomposition of a general complex matrix.
    /// </summary>
    /// <typeparam name="T">The number type of the matrix elements.</typeparam>
    /// <remarks>
    /// Computes U, Sigma, and V such that M = U*Sigma*V'.
    /// The singular value decomposition is always of the form U*W*V', regardless
    /// of whether M is square or triangularis, caller must select the type of decomposition
    /// using the <see cref="RequestedFactors"/> property.
    /// If M is (NxK), then U is (NxN), Sigma is (NxK), and V is (KxK).
    /// Like the faster and less accurate QR decomposition, the SVD can be used to 
    /// solve ill-posed equations and to test whether a matrix is near singularity.
    /// </remarks>
    public abstract class ComplexSingularValueDecomposition<T> : Decomposition<Complex<T>>
    {
        #region Private fields

        private DiagonalMatrix<Complex<T>> singularValueMatrix;
        private ComposedComplexVector<T> singularValues;
        private Matrix<Complex<T>> U;
        private Matrix<Complex<T>> V;

        /// <summary>
        /// With no explicit request, every factor is computed.
        /// </summary>
        private SingularValueDecompositionFactors requestedFactors = SingularValueDecompositionFactors.All;
        private ReadOnlyCollection<Matrix<Complex<T>>> factors;

        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="ComplexSingularValueDecomposition{T}"/>
        /// class for the specified matrix.
        /// </summary>
        /// <param name="matrix">The value of the <see cref="Decomposition{T}.BaseMatrix"/> property.</param>
        /// <param name="overwrite">The value of the <see cref="Decomposition{T}.Overwrite"/> property.</param>
        public ComplexSingularValueDecomposition(DenseMatrix<Complex<T>> matrix, bool overwrite)
            : this(matrix, SingularValueDecompositionFactors.All, overwrite)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ComplexSingularValueDecomposition{T}"/>
        /// class for the specified matrix and the specified requested factors.
        /// </summary>
        /// <param name="matrix">The value of the <see cref="Decomposition{T}.BaseMatrix"/> property.</param>
        /// <param name="requestedFactors">The value of the <see cref="RequestedFactors"/> property.</param>
        /// <param name="overwrite">The value of the <see cref="Decomposition{T}.Overwrite"/> property.</param>
        public ComplexSingularValueDecomposition(DenseMatrix<Complex<T>> matrix,
            SingularValueDecompositionFactors requestedFactors, bool overwrite)
            : base(matrix, overwrite)
        {
            this.requestedFactors = requestedFactors;
        }
        #endregion

        #region Public properties

        /// <summary>
        /// Gets or sets the factors of the matrix that are requested to be caluclated when the 
        /// <see cref="Decompose"/> method is called.
        /// </summary>
        public SingularValueDecompositionFactors RequestedFactors
        {
            get { return requestedFactors; }
            set
            {
                // Factors are fixed once computed, so changing the request afterwards throws.
                if (Done)
                    ThrowHelper.ThrowInvalidOperation();

                requestedFactors = value;
            }
        }

        /// <summary>
        /// Gets the singular values in their natural order as a vector.
        /// </summary>
        public Vector<T> SingularValues
        {
            get
            {
                Decompose();
                return singularValues.GetRealPart();
            }
            protected set
            {
                // Only a ComposedComplexVector is accepted; any other vector type fails the cast.
                // The cached diagonal matrix is cleared so it gets rebuilt from the new values.
                this.singularValues = (ComposedComplexVector<T>)value;
                this.singularValueMatrix = null;
            }
        }

        /// <summary>
        /// Gets the singular values as a diagonal matrix of size (N x K).
        /// </summary>
        public DiagonalMatrix<Complex<T>> SingularValueMatrix
        {
            get
            {
                Decompose();

                // Built on first use as an N x K diagonal matrix and then reused.
                if (ReferenceEquals(singularValueMatrix, null))
                    singularValueMatrix = new DiagonalMatrix<Complex<T>>(BaseMatrix.RowCount, BaseMatrix.ColumnCount, singularValues);

                return singularValueMatrix;
            }
        }

        /// <summary>
        /// Gets that matrix of left singular vectors as columns in a matrix of size (N x N).
        /// </summary>
        public Matrix<Complex<T>> LeftSingularVectors
        {
            get
            {
                // The flag is added only before decomposing. After Done, this returns whatever was
                // computed, which can be null if that factor was never requested.
                if (!Done)
                {
                    requestedFactors |= SingularValueDecompositionFactors.LeftSingularVectors;
                    Decompose();
                }
                return U;
            }
            protected set { U = value; }
        }

        /// <summary>
        /// Gets that matrix of right singular vectors as columns in a matrix of size (K x K).
        /// </summary>
        public Matrix<Complex<T>> RightSingularVectors
        {
            get
            {
                if (!Done)
                {
                    requestedFactors |= SingularValueDecompositionFactors.RightSingularVectors;
                    Decompose();
                }
                return V;
            }
            protected set { V = value; }
        }

        #endregion
        #region Public methods

        /// <summary>
        /// Computes the determinant of the factored matrix, if the original matrix is square.
        /// </summary>
        /// <returns>The determinant of the factored matrix.</returns>
        public override Complex<T> GetDeterminant()
        {
            Decompose();

            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new DimensionMismatchException();

            // The real product of the singular values is converted to a complex number.
            return (Complex<T>)(singularValues.GetRealPart().Product());
        }

        /// <summary>
        /// Computes the inverse or pseudo-inverse of the factored matrix.
        /// </summary>
        /// <param name="overwrite">If <c>true</c>, the inverse is computed in place, overwriting the original matrix.</param>
        /// <returns>
        /// The inverse or pseudo-inverse of the factored matrix. 
        /// </returns>
        public override Matrix<Complex<T>> GetInverse(bool overwrite)
        {
            Decompose();
            // The thin factors are enough to form the inverse.
            requestedFactors = SingularValueDecompositionFactors.Thin;
            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            DenseMatrix<Complex<T>> result = Matrix<Complex<T>>.Create(BaseMatrix.ColumnCount, BaseMatrix.RowCount);

            // Sums the outer products of the columns of V and U, each weighted by the reciprocal
            // of its singular value, giving V * inverse(Sigma) * U'.
            for (int i = result.RowCount - 1; i >= 0; i--)
                result.AddOuterProduct(Operations<Complex<T>>.Reciprocal(singularValues[i]),
                  V.GetColumn(i), U.GetColumn(i));
            
            return result;
        }

        /// <summary>
        /// Solves the matrix equation A*X = B, A'*X = B, A*X = B', or A'*X = B'.
        /// where A is the factored Matrix.
        /// </summary>
        /// <param name="operation">A value that indicates whether to solve for X or X'.</param>
        /// <param name="rightHandSide">A matrix that represents the right hand side of the system of equations.</param>
        /// <param name="result">A matrix into which the result will be copied.</param>
        /// <returns>
        /// A matrix that holds the solution of the system of equations, overwriting the contents
        /// of <paramref name="result"/> if provided by the caller.
        /// </returns>
        /// <exception cref="MatrixSingularException">The factored matrix is singular.</exception>
        public override Matrix<Complex<T>> SolveInto(TransposeOperation operation,
            Matrix<Complex<T>> rightHandSide, Matrix<Complex<T>> result)
        {
            Decompose();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            CheckSameRowCount(rightHandSide, "rightHandSide");
            requestedFactors = SingularValueDecompositionFactors.All;

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            // The solution is x = V * inverse(Sigma) * U' * b. The three steps must run in this
            // order, dividing between the two multiplications.
            result = LinearOperator<Complex<T>>.MultiplyInto(U, TransposeOperation.ConjugateTranspose, rightHandSide, result);
            result.UnscaleRowsInPlace(singularValues);
            return LinearOperator<Complex<T>>.MultiplyInto(V, TransposeOperation.None, result, result);
        }

        /// <summary>
        /// Overrides the <see cref="ILinearEquationsSolver{T}.SolveInto(TransposeOperation,Vector{T},Vector{T})"/> method
        /// to solve the linear system into a result vector.
        /// </summary>
        /// <param name="operation">A value that indicates whether to solve for X or X'.</param>
        /// <param name="rightHandSide">A vector that represents the right hand side of the system of equations.</param>
        /// <param name="result">A vector into which the result will be copied.</param>
        /// <returns>
        /// A vector that holds the solution of the system of equations, overwriting the contents
        /// of <paramref name="result"/> if provided by the caller.
        /// </returns>
        public override Vector<Complex<T>> SolveInto(TransposeOperation operation,
            Vector<Complex<T>> rightHandSide, Vector<Complex<T>> result)
        {
            Decompose();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (BaseMatrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            requestedFactors = SingularValueDecompositionFactors.All;

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            result = LinearOperator<Complex<T>>.MultiplyInto(U, TransposeOperation.ConjugateTranspose, rightHandSide, result);
            result.ElementwiseDivideInPlace(singularValues);
            return LinearOperator<Complex<T>>.MultiplyInto(V, TransposeOperation.None, result, result);
        }

        #region IPseudoInvertible<T> Members

        /// <summary>
        /// Computes the Moore-Penrose pseudo-inverse based on a threshold 
        /// close to the machine precision.
        /// </summary>
        public DenseMatrix<Complex<T>> GetPseudoInverse()
        {
            return GetPseudoInverse(Operations<T>.Epsilon);
        }

        /// <summary>
        /// Computes the Moore-Penrose pseudo-inverse.
        /// </summary>
        /// <param name="tolerance">
        /// A non-negative tolerance number. Singular values with lower absolute values
        /// will be regarded as zero and do not participate in the solution.
        /// </param>
        public DenseMatrix<Complex<T>> GetPseudoInverse(T tolerance)
        {
            // Needs both U and V, so the full set of factors is requested before decomposing.
            requestedFactors = SingularValueDecompositionFactors.All;
            Decompose();

            DenseMatrix<Complex<T>> result = Matrix<Complex<T>>.Create(BaseMatrix.ColumnCount, BaseMatrix.RowCount);

            int i = 0;
            Vector<T> singularValues = this.singularValues.GetRealPart();

            // Stops at the first singular value below the tolerance, so that value and every later
            // one are left out of the sum.
            while (i < singularValues.Length &&
              Operations<T>.GreaterThanOrEqual(singularValues[i], tolerance))
            {
                result.AddOuterProduct((Complex<T>)Operations<T>.Reciprocal(singularValues[i]),
                  V.GetColumn(i), U.GetColumn(i));
                i++;
            }

            return result;
        }

        #endregion
        #endregion

        #region ILinearAnalyzer<Complex<T>> Members

        /// <summary>
        /// Gets a collection of matrices that represent the factors of the decomposition.
        /// </summary>
        /// <value>A collection of factor matrices whose product is the original matrix.</value>
        /// <remarks>
        /// The returned matrices are submatrices of the original factor matrices, without cloning.
        /// It is therefore discouraged to modify their content, although operations that modify
        /// the physical layout will cause a cloning of the original data, and therefore temper
        /// the original data through the factor.
        /// </remarks>
        public override ReadOnlyCollection<Matrix<Complex<T>>> Factors
        {
            get
            {
                // When fewer factors were requested, asking before decomposition requests them all.
                // Asking afterwards throws, since the missing factors were never computed.
                if (requestedFactors != SingularValueDecompositionFactors.All)
                {
                    if (!Done)
                        this.requestedFactors = SingularValueDecompositionFactors.All;
                    else
                        throw new InvalidOperationException();
                }
                Decompose();

                if (ReferenceEquals(factors, null))
                {
                    Matrix<Complex<T>>[] factorArray =
                    {
              LeftSingularVectors,
              SingularValueMatrix,
              RightSingularVectors .ConjugateTranspose(),
            };
                    factors = new ReadOnlyCollection<Matrix<Complex<T>>>(factorArray);
                }

                return factors;
            }
        }
        #endregion
    }
}
