using System;
using System.Collections.ObjectModel;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Implements a QR decomposition for generic arithmetic types.
    /// </summary>
    /// <typeparam name="T">
    ///   The underlying arithmetic element type. Must be a non-specialized type.
    /// </typeparam>
    /// <remarks>
    ///   <note type="implementers">
    ///     This is a base class for more specialized, efficient
    ///     implementations.
    ///   </note>
    /// </remarks>
    public class QRDecomposition<T> : Decomposition<T>
    {
        /// <summary>
        /// Holds Q; derived classes store it through the protected OrthogonalFactor setter, and the
        /// public getters run Decompose first so the fields are filled before they are read.
        /// </summary>
        private Matrix<T> leftFactor;
        private Matrix<T> rightFactor;
        /// <summary>
        /// For a tall R this is its leading square block, so the triangular solves always see a
        /// square system; otherwise it is the same object as the full R.
        /// </summary>
        private Matrix<T> trimmedRightFactor;
        private bool useColumnPivoting;
        /// <summary>
        /// Solve, LeastSquaresSolve and GetDeterminant read this field directly after Decompose, so
        /// a derived Decompose must always set it, even to the identity permutation.
        /// </summary>
        private Permutation columnPermutation;
        private ReadOnlyCollection<Matrix<T>> factorList;

        /// <summary>
        /// Initializes a <see cref="QRDecomposition{T}"/> object from the given
        /// matrix and an overwrite flag.
        /// </summary>
        /// <param name="matrix">
        /// The matrix to be factored.
        /// </param>
        /// <param name="overwrite">
        ///   If <c>true</c>, the decomposition will use the memory holding the
        ///   given matrix instead of creating a copy.
        /// </param>
        /// <remarks>
        /// <para>
        ///   <note type="inheritinfo">
        ///     When implementing derived classes, a protected
        ///     constructor must be provided that has at least this set of parameters.
        ///     These parameters must be passed to this protected constructor and
        ///     <b>evaluated</b>.
        ///     <para>
        ///       Although the <paramref name="overwrite"/> parameter is always
        ///       evaluated, derived classes that cannot perform a decomposition
        ///       on the given memory space must ignore this parameter.
        ///       Otherwise, the base implementations of properties and methods
        ///       may not function properly.
        ///     </para>
        ///   </note>
        /// </para>
        /// </remarks> 
        protected QRDecomposition(Matrix<T> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            // The base constructor runs before this null check, so it receives the matrix even
            // when it is null.
            useColumnPivoting = false;
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }

        /// <summary>
        /// Builds a decomposition from factors that are already known; setting Done makes the later
        /// Decompose calls return at once without refactoring.
        /// </summary>
        internal static QRDecomposition<T> Create(
            Matrix<T> decomposedMatrix,
            bool overwrite,
            Matrix<T> orthogonalFactor,
            Matrix<T> upperTriangularFactor,
            Permutation columnPermutation)
        {
            QRDecomposition<T> result = new QRDecomposition<T>(decomposedMatrix, overwrite);
            result.OrthogonalFactor = orthogonalFactor;
            result.UpperTriangularFactor = upperTriangularFactor;
            // For a 5x3 R this keeps rows 0..2 and columns 0..2, the 3x3 block above the zero
            // rows.
            if (upperTriangularFactor.RowCount > upperTriangularFactor.ColumnCount)
                result.TrimmedUpperTriangularFactor = upperTriangularFactor.GetSubmatrix(
                    0, upperTriangularFactor.ColumnCount - 1, 0, upperTriangularFactor.ColumnCount - 1);
            else
                result.TrimmedUpperTriangularFactor = upperTriangularFactor;
            result.ColumnPermutation = columnPermutation;

            // Must follow the factor assignments, because the getters call Decompose and a
            // decomposition not marked done would try to factor again.
            result.Done = true;

            return result;
        }

        /// <summary>
        /// Computes the factors. An instance of this class itself comes from Create with its
        /// factors set, so there is nothing left to compute; the algorithms override this.
        /// </summary>
        public override void Decompose()
        {
            if (Done) return;
            throw new InvalidOperationException();
        }      
     
        /// <summary>
        /// Multiplies the orthogonal factor this with the given right side vector.
        /// </summary>
        /// <param name="vector">
        /// The vector to multiply with Q.
        /// </param>
        /// <returns>
        /// The product of this and the given right side vector.
        /// </returns>
        /// <remarks>
        /// <note type="caution">
        /// This method undoes the column permutation, so the result is in the
        /// original order relative to the decomposed matrix.
        /// </note>
        /// </remarks>
        /// <seealso cref="OrthogonalFactor"/>
        [Obsolete("Use the Multiply method of the OrthogonalFactor property instead.")]
        public DenseVector<T> ApplyQ(DenseVector<T> vector)
        {
            return this.ApplyQ(TransposeOperation.None, vector);
        }

        /// <summary>
        /// Multiplies the orthogonal factor this with the given right side vector.
        /// </summary>
        /// <param name="operation">
        ///   Determines, whether the inverse or transpose operation should be
        ///   applied.
        /// </param>
        /// <param name="vector">
        /// The vector to multiply with Q.
        /// </param>
        /// <returns>
        /// The product of Q and the given right side vector.
        /// </returns>
        /// <remarks>
        /// <note type="caution">
        /// This method undoes the column permutation, so the result is in the
        /// original order relative to the decomposed matrix.
        /// </note>
        /// </remarks>
        /// <seealso cref="OrthogonalFactor"/>
        [Obsolete("Use the Multiply or Solve methods of the OrthogonalFactor property instead.")]
        public DenseVector<T> ApplyQ(TransposeOperation operation, DenseVector<T> vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");

            // Only the first min(rows, columns) entries are touched by the reflectors, so a
            // shorter vector cannot be transformed.
            if (vector.Length < Math.Min(BaseMatrix.ColumnCount, BaseMatrix.RowCount))
                throw new DimensionMismatchException(DimensionType.Length, "vector");

            Decompose();

            // The xor with ConjugateTranspose turns "solve with Q" into "multiply by Q": for a
            // unitary Q, the inverse equals the conjugate transpose. The vector is overwritten in
            // place.
            return OrthogonalFactor.SolveInto(operation ^ TransposeOperation.ConjugateTranspose, vector, vector).AsDenseVector();
        }

        /// <summary>
        /// Multiplies the orthogonal factor with the given right side matrix.
        /// </summary>
        /// <param name="matrix">
        /// The matrix to multiply with.
        /// </param>
        /// <returns>
        /// The product of Q and the given right side matrix.
        /// </returns>
        /// <remarks>
        /// <note type="caution">
        /// This method undoes the column permutation, so the result is in the
        /// original order relative to the decomposed matrix.
        /// </note>
        /// </remarks>
        /// <seealso cref="OrthogonalFactor"/>
        [Obsolete("Use the Multiply or Solve methods of the OrthogonalFactor property instead.")]
        public DenseMatrix<T> ApplyQ(DenseMatrix<T> matrix)
        {
            return this.ApplyQ(MatrixOperationSide.Left, TransposeOperation.None, matrix);
        }

        /// <summary>
        /// Multiplies the orthogonal factor this with the given right side matrix.
        /// </summary>
        /// <param name="side">
        ///   Determines, whether the given matrix should be on the left
        ///   or right side of the orthogonal factor.
        /// </param>
        /// <param name="operation">
        ///   Determines, whether the inverse or transpose operation should be
        ///   applied.
        /// </param>
        /// <param name="matrix">
        /// The matrix to multiply with.
        /// </param>
        /// <returns>
        /// The product of Q and the given right side matrix.
        /// </returns>
        /// <remarks>
        /// <note type="caution">
        /// This method undoes the column permutation, so the result is in the
        /// original order relative to the decomposed matrix.
        /// </note>
        /// </remarks>
        /// <seealso cref="OrthogonalFactor"/>
        [Obsolete("Use the Multiply or Solve methods of the OrthogonalFactor property instead.")]
        public virtual DenseMatrix<T> ApplyQ(MatrixOperationSide side, TransposeOperation operation, DenseMatrix<T> matrix)
        {
            Matrix<T> result;
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            Decompose();

            if (side == MatrixOperationSide.Left)
            {
                if (matrix.RowCount != BaseMatrix.RowCount)
                    throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);
                return OrthogonalFactor.SolveInto(
                    operation ^ TransposeOperation.ConjugateTranspose, matrix, matrix).AsDenseMatrix();
            }
            else
            {
                // A right-side product X*Q is formed as (Q^H * X^H)^H, so X needs as many columns
                // as Q has rows.
                if (matrix.ColumnCount != BaseMatrix.RowCount)
                    throw new DimensionMismatchException(
                        DimensionType.Column, "matrix", DimensionType.Row);
                // This conjugate transpose is a new matrix, so the caller's matrix is not changed
                // on this path, unlike the left-side path.
                result = matrix.ConjugateTranspose();
                return OrthogonalFactor.SolveInto(
                    operation ^ TransposeOperation.ConjugateTranspose,
                    result, result).ConjugateTranspose().AsDenseMatrix();
            }
        }

        /// <summary>
        /// Multiplies the orthogonal factor with the given right side matrix.
        /// </summary>
        /// <param name="operation">
        ///   Determines, whether the inverse or transpose operation should be
        ///   applied.
        /// </param>
        /// <param name="matrix">
        /// The matrix to multiply with.
        /// </param>
        /// <returns>
        /// The product of Q and the given right side matrix.
        /// </returns>
        /// <remarks>
        /// <note type="caution">
        /// This method undoes the column permutation, so the result is in the
        /// original order relative to the decomposed matrix.
        /// </note>
        /// </remarks>
        /// <seealso cref="OrthogonalFactor"/>
        [Obsolete("Use the Multiply or Solve methods of the OrthogonalFactor property instead.")]
        public DenseMatrix<T> ApplyQ(TransposeOperation operation, DenseMatrix<T> matrix)
        {
            return this.ApplyQ(MatrixOperationSide.Left, operation, matrix);
        }

        /// <summary>
        /// Gets or sets a value indicating whether to use column pivoting.
        /// </summary>
        /// <value>
        ///   <see langword="true"/> if the decomposition should use column
        ///   pivoting; <see langword="false"/> if not. The default of this
        ///   property is generally <see langword="false"/>.
        /// </value>
        public bool UseColumnPivoting
        {
            get
            {
                return useColumnPivoting;
            }
            set
            {
                useColumnPivoting = value;
            }
        }

        /// <summary>
        /// Gets the column permutation determined by the decomposition.
        /// </summary>
        /// <value>
        ///   The column permutation of the decomposition.
        /// </value>
        /// <seealso cref="UseColumnPivoting"/>
        public Permutation ColumnPermutation
        {
            get
            {
                Decompose();
                return columnPermutation;
            }
            protected set
            {
                columnPermutation = value;
            }
        }

        /// <summary>
        /// Gets the upper triangular factor determined by the decomposition.
        /// </summary>
        /// <value>
        ///   The upper triangular factor of the QR decomposition.
        /// </value>
        public Matrix<T> UpperTriangularFactor
        {
            get
            {
                Decompose();
                return rightFactor;
            }
            protected set
            {
                rightFactor = value;
            }
        }

        /// <summary>
        /// Gets the upper triangular factor determined by the decomposition,
        /// with its rightmost columns removed as necessary so that its
        /// row and column count match.
        /// </summary>
        /// <value>
        ///   The upper triangular factor of the QR decomposition, trimmed as
        ///   necessary.
        /// </value>
        public Matrix<T> TrimmedUpperTriangularFactor
        {
            get
            {
                Decompose();
                return trimmedRightFactor;
            }
            protected set
            {
                trimmedRightFactor = value;
            }            
        }

        /// <summary>
        /// Gets the orthogonal factor determined by the decomposition.
        /// </summary>
        /// <value>
        ///   The orthogonal factor of this decomposition.
        /// </value>
        public Matrix<T> OrthogonalFactor
        {
            get
            {
                Decompose();
                return leftFactor;
            }
            protected set
            {
                leftFactor = value;
            }
        }


        /// <summary>
        /// Computes the solution of a linear system of equations.
        /// </summary>
        /// <param name="operation">
        /// Indicates the environment the linear operator is used in.
        /// </param>
        /// <param name="rightHandSide">
        /// The right hand side vector to find the solution for.
        /// </param>
        /// <param name="result">
        /// If <paramref name="result"/> is not a <see langword="null"/> reference,
        /// its memory space is reused to store the result. The matrix must
        /// typically have the same properties (for example, band structure or
        /// density) as the right hand side. The element type of <paramref name="result"/>
        /// must be the same as that of the right hand side vector.
        /// </param>
        /// <returns>
        /// A vector that holds the solution to the linear system of equations.
        /// </returns>
        /// <exception cref="DimensionMismatchException">
        /// If the number of columns of the left operand do not match the number
        /// of elements in the right hand side vector.
        /// </exception>
        /// <exception cref="MatrixNotInvertibleException">
        /// If the decomposed matrix is not invertible.
        /// </exception>
        /// <remarks>
        /// <note type="note">
        ///  This method provides the core implementation for the
        /// <see cref="LinearOperator.Solve(TransposeOperation, Vector)" />
        /// method.
        /// </note>
        /// </remarks>
        public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            Decompose();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            
            if (BaseMatrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(
                    DimensionType.Length, "rightHandSide", DimensionType.Row);

            Decompose();

            // Without a transpose, A = Q*R*P^T gives x = P*R^-1*Q^H*b: apply Q first, then R, and
            // undo the permutation last. The order matters.
            if ((operation & TransposeOperation.Transpose) == 0)
            {
                result = OrthogonalFactor.SolveInto(operation, rightHandSide, result);
                result = TrimmedUpperTriangularFactor.SolveInto(operation, result, result);
                // Brings the unknowns back from pivoted column order to the order of the original
                // matrix columns.
                columnPermutation.ApplyInverse((IPermutable)result);
                return result;
            }
            else
            {
                // The transposed system reverses the factor order: permute, then solve with R,
                // then with Q. The copy keeps the caller's right-hand side unchanged.
                result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
                columnPermutation.Apply((IPermutable)result);
                // The solve works in place on result; the value returned here is not needed.
                Vector<T> R = TrimmedUpperTriangularFactor.SolveInto(operation, result, result);
                return OrthogonalFactor.SolveInto(operation, result, result);
            }
        }

        /// <summary>
        /// Computes the solution of a linear system of equations with another matrix as the
        /// right hand side.
        /// </summary>
        /// <param name="operation">
        /// Indicates the environment the linear operator is used in.
        /// </param>
        /// <param name="rightHandSide">
        /// The right hand side matrix to find the solution for.
        /// </param>
        /// <param name="result">
        /// If <paramref name="result"/> is not a <see langword="null"/> reference,
        /// its memory space is reused to store the result. The matrix must
        /// typically have the same properties (for example, band structure or
        /// density) as the right hand side. The element type of <paramref name="result"/>
        /// must be the same as that of the right hand side matrix.
        /// </param>
        /// <returns>
        /// A matrix that holds the solution to the linear system of equations.
        /// </returns>
        /// <exception cref="DimensionMismatchException">
        /// If the number of columns of the left operand do not match the number
        /// of elements in the right hand side vector.
        /// </exception>
        /// <exception cref="MatrixNotInvertibleException">
        /// If the decomposed matrix is not invertible.
        /// </exception>
        /// <remarks>
        /// <note type="note">
        /// This method provides the core implementation for the
        /// <see cref="LinearOperator.Solve(TransposeOperation, Matrix)" />
        /// method.
        /// </note>
        /// </remarks>
        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            Decompose();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

            if (this.BaseMatrix.RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

            this.Decompose();

            if ((operation & TransposeOperation.Transpose) == 0)
            {
                result = this.OrthogonalFactor.SolveInto(operation, rightHandSide, result);
                result = this.TrimmedUpperTriangularFactor.SolveInto(operation, result, result);
                // Rows of the solution correspond to the unknowns, so the inverse permutation is
                // applied to rows, as in the vector overload.
                result.PermuteRows(this.columnPermutation.GetInverse());
                return result;
            }
            else
            {
                result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
                result.PermuteRows(this.columnPermutation);
                Matrix<T> R = this.TrimmedUpperTriangularFactor.SolveInto(operation, result, result);
                return this.OrthogonalFactor.SolveInto(operation, result, result);
            }
        }

        /// <summary>
        /// Finds the inverse of a matrix using the decomposition.
        /// </summary>
        /// <param name="overwrite">
        ///   <see langword="true"/> if the inverse of the decomposed factor may
        ///   be stored in the same memory space; otherwise, <see langword="false"/>.
        /// </param>
        /// <returns>
        ///   A matrix that is the inverse of the decomposed factor.
        /// </returns>
        /// <remarks>
        /// <para>
        ///   <note type="implement">
        ///     <para>
        ///       This method evaluates the inverse of the decomposed matrix by
        ///       solving a linear system of the factors with the identity
        ///       matrix as the right hand side. Derived classes may bypass 
        ///       calculation through the linear system and calculate the inverse
        ///       of the decomposed matrix directly from the factors. 
        ///     </para>
        ///     <para>
        ///       If <paramref name="overwrite"/> is <see langword="false"/>, the method
        ///       has to store the result in a separate <see cref="Matrix{T}"/> object. If
        ///       the decomposed matrix is dense, a <see cref="DenseMatrix{T}"/> must be used,
        ///       others may use the density that is most appropriate.
        ///     </para>
        ///   </note>
        /// </para>
        /// </remarks>
        public override Matrix<T> GetInverse(bool overwrite)
        {
            Decompose();

            // Solves A*X = I. The identity is a temporary, so overwriting it is allowed. The
            // overwrite argument is not passed on, so the result is always a new matrix.
            return Solve(DenseMatrix<T>.GetIdentity(BaseMatrix.RowCount), true);
        }

        /// <summary>
        ///   Estimates the condition number of the matrix
        ///   from the results of the decomposition.
        /// </summary>
        /// <returns>
        ///   An approximation of the condition number of the matrix,
        ///   taken from the upper triangular factor.
        /// </returns>
        public override T EstimateConditionNumber()
        {
            // Q is unitary and so does not change the condition, which leaves R to decide the
            // estimate.
            return UpperTriangularFactor.EstimateConditionNumber();
        }

        /// <summary>
        /// Computes the rank of the decomposed matrix, using a given tolerance.
        /// </summary>
        /// <param name="tolerance">
        /// The tolerance for determining independency of rows or columns.
        /// </param>
        /// <returns>
        /// The number of linearly independent rows or columns of the decomposed matrix.
        /// </returns>
        public override int Rank(T tolerance)
        {
            this.Decompose();

            // A negative tolerance selects the default eps * max(rows, columns) * ||R||_1. For a
            // 100x50 matrix with ||R||_1 = 10 this is eps*1000.
            if (Operations<T>.Sign(tolerance) < 0)
                tolerance = Operations<T>.Multiply.Invoke(
                    Operations<T>.Multiply.Invoke(Operations<T>.Epsilon,
                        Operations<T>.FromInt32.Invoke(Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))),
                    UpperTriangularFactor.OneNorm());

            Vector<T> diagonalElements = this.rightFactor.GetDiagonal(0);
            int rank = 0;
            // Counts the diagonal entries of R whose magnitude reaches the tolerance. Without
            // column pivoting the small entries need not come last, so this is a count, not a
            // prefix length.
            for (int i = 0; i < diagonalElements.Length; i++)
            {
                if (Operations<T>.GreaterThanOrEqual.Invoke(Operations<T>.Abs(diagonalElements[i]), tolerance))
                    rank++;
            }

            return rank;
        }

        /// <summary>
        /// Finds the least squares solution of a typically overdetermined system.
        /// </summary>
        /// <param name="rightHandSide">
        /// The right hand side vector of the system to determine a least squares solution for.
        /// </param>
        /// <returns>
        /// The least squares solution of the system.
        /// </returns>
        public DenseVector<T> LeastSquaresSolve(Vector<T> rightHandSide)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

            if (rightHandSide.Length != BaseMatrix.RowCount)
                throw new DimensionMismatchException(
                    DimensionType.Length, "rightHandSide", DimensionType.Row);

            // ToDenseVector may return a new vector, so overwrite is passed as true;
            // LeastSquaresSolve(DenseVector, bool) has no overwrite of its own to honour here.
            return LeastSquaresSolve(rightHandSide.ToDenseVector(), true);
        }

        /// <summary>
        /// Finds the least squares solution of a typically overdetermined system.
        /// </summary>
        /// <param name="rightHandSide">
        /// The right hand side vector of the system to determine a least squares solution for.
        /// </param>
        /// <param name="overwrite">
        /// If <see langword="true"/>, the method may modify the memory storing the right
        /// hand side to store the result.
        /// </param>
        /// <returns>
        /// A vector holding the least squares solution of the system.
        /// </returns>
        public DenseVector<T> LeastSquaresSolve(DenseVector<T> rightHandSide, bool overwrite)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            DenseVector<T> result;
            if (rightHandSide.Length != BaseMatrix.RowCount)
                throw new DimensionMismatchException(
                    DimensionType.Length, "rightHandSide", DimensionType.Row);

            Decompose();
            result = rightHandSide;
            if (!overwrite)
                result = (DenseVector<T>)rightHandSide.Clone();
            // Applies Q^H to the right-hand side in place; the first n entries then hold the part
            // that lies in the column space.
            OrthogonalFactor.Solve(result, true);
            // Only the first ColumnCount entries enter the square triangular solve; the remaining
            // entries hold the residual components and are dropped.
            result = TrimmedUpperTriangularFactor.Solve(
                (DenseVector<T>)result.GetSubvector(0, BaseMatrix.ColumnCount - 1), true).AsDenseVector();
            columnPermutation.ApplyInverse((IPermutable)result);
            return result;
        }

        /// <summary>
        ///   Gets a list of the decomposed factors.
        /// </summary>
        /// <returns>
        ///   A list of the decomposed factors.
        /// </returns>
        /// <value>
        ///   A read-only list of the decomposed factors.
        /// </value>
        public override ReadOnlyCollection<Matrix<T>> Factors
        {
            get
            {
                Decompose();
                // Built lazily and cached, so later calls return the same collection holding the
                // factors as they were at the first call.
                if (ReferenceEquals(factorList, null))
                    factorList = new ReadOnlyCollection<Matrix<T>>(new Matrix<T>[] { OrthogonalFactor, UpperTriangularFactor });
                return factorList;
            }
        }

        /// <summary>
        /// Gets the determinant of the decomposed matrix.
        /// </summary>
        /// <value>
        /// A value representing the determinant of the decomposed matrix.
        /// </value>
        public override T GetDeterminant()
        {
            Decompose();
            T result = this.rightFactor.GetDeterminant();

            // det(A) = det(Q)*det(R)*sign(P). Q's determinant is taken as 1 here, so only the sign
            // of the permutation adjusts det(R).
            if (columnPermutation.IsEven)
                return result;
            else
                return Operations<T>.Negate.Invoke(result);
        }
    }
}
