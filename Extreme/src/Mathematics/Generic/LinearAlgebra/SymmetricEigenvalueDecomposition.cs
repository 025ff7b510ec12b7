using System;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents an eigendecomposition of a symmetric matrix.
    /// </summary>
    internal class SymmetricEigenvalueDecomposition<A>
        : EigenvalueDecomposition<A>
    {
        #region Fields

        private ReadOnlyCollection<Matrix<A>> factors;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="SymmetricEigenvalueDecomposition{A}"/> class.
        /// </summary>
        /// <param name="matrix">Matrix to be decomposed.</param>
        /// <param name="overwrite"></param>
        public SymmetricEigenvalueDecomposition(SymmetricMatrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }

        #endregion

        #region Methods

        /// <summary>
        /// Performs the actual decompositon.
        /// </summary>
        public override void Decompose()
        {
            // The eigenvalues and eigenvectors are computed once; later calls reuse them.
            if (this.Done) return;

            var matrix = BaseMatrix as SymmetricMatrix<A>;
            if (this.Overwrite)
                matrix = (SymmetricMatrix<A>)BaseMatrix;
            else
                // A copy of the stored triangle: Clone gives a dense matrix.
                matrix = new SymmetricMatrix<A>(matrix.RowCount, matrix.Storage.Values, matrix.StorageTriangle,
                    matrix.Storage.Offset, matrix.Storage.LeadingDimension, false);

            var order = matrix.RowCount;
            // The eigenvectors matrix shares the matrix storage in column-major order, because the
            // eigensolver with 'V' overwrites that storage with the eigenvectors.
            var eigenvectors = Matrix<A>.Create(order, order, matrix.Storage, MatrixElementOrder.ColumnMajor);
            var eigenvalues = Vector<A>.Create(order);
            int info;
            CoreImplementations<A>.Decompositions.SymmetricEigenvalueDecompose(
                'V', matrix.StorageTriangle,
                order, matrix.Storage,
                eigenvalues.Storage.Values,
                out info);
            // Singular only when some eigenvalue is exactly zero; tiny nonzero eigenvalues still
            // allow inversion and solving.
            if (Operations<A>.IsZero(eigenvalues.AbsoluteMin())) this.SetSingular();

            this.Eigenvalues = eigenvalues;
            this.Eigenvectors = eigenvectors;
            this.HasComplexEigenvalues = false;
            this.Done = true;
        }

        /// <summary>
        /// Gets the determinant of the base matrix.
        /// </summary>
        public override A GetDeterminant()
        {
            this.Decompose();

            // The determinant is the product of the eigenvalues.
            return this.Eigenvalues.Product();
        }

        /// <summary>
        /// Retrieves a matrix containing the inverse of the base matrix.
        /// </summary>
        /// <param name="overwrite">Not used. Included for compatibility with base class.</param>
        /// <returns>The inverse of the base matrix.</returns>
        /// <seealso cref="Matrix{A}.Inverse()"/>
        public override Matrix<A> GetInverse(bool overwrite)
        {
            this.Decompose();
            if (this.IsSingular()) throw new MatrixSingularException();

            // Builds the inverse as the sum over k of (1 / lambda_k) v v^T, where v is column k of
            // the eigenvectors. For eigenvalues 2 and 4 the weights are 0.5 and 0.25.
            var eigenvalues = this.Eigenvalues;
            var eigenvectors = this.Eigenvectors;
            var result = Matrix<A>.CreateSymmetric(eigenvalues.Length);
            for (int k = 0; k < eigenvalues.Length; k++)
                result.AddOuterProduct(Operations<A>.Reciprocal(eigenvalues[k]), eigenvectors.GetColumn(k));

            return result;
        }

        /// <summary>
        /// Estimates the condition number of the matrix.
        /// </summary>
        /// <remarks>
        /// <para>When rounding errors are taken into account, any matrix will
        /// some solutions. The condition of a matrix indicates the sensitivity
        /// of the solution of a system of linear equations to errors in the
        /// data.</para>
        /// <para>A matrix with a small condition number is said to be <i>well-conditioned</i>,
        /// which means that its solution is stable. A matrix with a large condition
        /// number is said to be ill-conditioned.</para>
        /// <para>A system of equations with a large condition number is difficult
        /// to solve accurately.</para>
        /// </remarks>
        public override A EstimateConditionNumber()
        {
            this.Decompose();
            var eigenvalues = this.Eigenvalues;
            // Ratio of the largest to the smallest eigenvalue in absolute value; for eigenvalues
            // -5 and 2 this gives 5 / 2 = 2.5.
            return Operations<A>.Abs(Operations<A>.Divide(eigenvalues.AbsoluteMax(), eigenvalues.AbsoluteMin()));
        }

        /// <summary>
        /// Gets the rank of the symmetric matrix.
        /// </summary>
        /// <param name="tolerance"></param>
        /// <returns>The number of eigenvalues with an absolute value
        /// greater than <paramref name="tolerance"/>.</returns>
        public override int Rank(A tolerance)
        {
            int result = 0;
            Vector<A> eigenvalues = this.Eigenvalues;
            for (int i = 0; i < eigenvalues.Length; i++)
                if (!Operations<A>.LessThan(Operations<A>.Abs(eigenvalues[i]), tolerance)) result++;
            return result;
        }

        /// <summary>
        /// Solves the system of linear equations for a single right hand side vector.
        /// </summary>
        /// <param name="operation">Indicates whether to solve the problem as formulated, or the transpose of the problem.</param>
        /// <param name="rightHandSide">A vector containing the right hand side of the system of linear equations.</param>
        /// <param name="result">The destination vector.</param>
        /// <returns>A vector containing the solution of the problem.</returns>
        public override Vector<A> SolveInto(TransposeOperation operation, Vector<A> rightHandSide, Vector<A> result)
        {
            // The input is projected onto the eigenvectors, divided by each eigenvalue, and mapped
            // back with the conjugate-transposed operation. Using result as both input and output
            // of the last multiply assumes MultiplyInto allows that aliasing.
            this.CheckSquare();
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
            if (this.BaseMatrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            // Dimensions are checked before decomposing, so a mismatch throws without the cost of
            // the eigensolver.
            Decompose();
            if (this.IsSingular()) throw new MatrixSingularException();

            var eigenvalues = Eigenvalues;
            var eigenvectors = Eigenvectors;
            // The matrix equals its transpose, so an operation that does not transpose is swapped
            // for the one that does; the first product then projects onto the eigenvectors.
            if (!operation.IsTransposed())
                operation ^= TransposeOperation.ConjugateTranspose;
            result = LinearOperator<A>.MultiplyInto(eigenvectors, operation, rightHandSide, result);
            result = result.ElementwiseDivideInPlace(eigenvalues);
            return LinearOperator<A>.MultiplyInto(eigenvectors, operation ^ TransposeOperation.ConjugateTranspose, result, result);
        }

        /// <summary>
        /// Solves the system of linear equations for one or more right hand sides.
        /// </summary>
        /// <param name="operation">Indicates whether to solve the problem as formulated, or the transpose of the problem.</param>
        /// <param name="rightHandSide">A matrix containing the right hand sides of the system of linear equations.
        /// Each column contains a right hand side.</param>
        /// <param name="result">The destination matrix.</param>
        /// <returns>A matrix containing the solution of the problem.</returns>
        public override Matrix<A> SolveInto(TransposeOperation operation, Matrix<A> rightHandSide, Matrix<A> result)
        {
            this.CheckSquare();
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
            if (this.BaseMatrix.RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
            Decompose();
            if (this.IsSingular()) throw new MatrixSingularException();

            var eigenvalues = this.Eigenvalues;
            var eigenvectors = this.Eigenvectors;
            if (!operation.IsTransposed())
                operation ^= TransposeOperation.ConjugateTranspose;
            result = LinearOperator<A>.MultiplyInto(eigenvectors, operation, rightHandSide, result);
            // Row k of the projected right-hand sides is divided by eigenvalue k, the matrix form
            // of the elementwise division in the vector overload.
            result = result.UnscaleRowsInPlace(eigenvalues);
            return LinearOperator<A>.MultiplyInto(eigenvectors, operation ^ TransposeOperation.ConjugateTranspose, result, result);
        }

        #endregion

        #region Other properties

        /// <summary>
        /// Gets the factors of the symmetric eigendecomposition.
        /// </summary>
        /// <value>
        /// Returns a three-element array containing
        /// <list type="table">
        /// <item><term>Item[0]</term><description>The matrix of eigenvectors.</description></item>
        /// <item><term>Item[1]</term><description>The diagonal matrix containing the eigenvalues.</description></item>
        /// <item><term>Item[2]</term><description>The transpose of the matrix of eigenvectors.</description></item>
        /// </list>
        /// </value>
        public override ReadOnlyCollection<Matrix<A>> Factors
        {
            get
            {
                this.Decompose();

                // The factor list is built once and cached; it holds the eigenvector matrix itself
                // as its first item, so both share the same instance.
                if (ReferenceEquals(this.factors, null))
                {
                    var f = new Matrix<A>[]
                        {
                            this.Eigenvectors,
                            Matrix<A>.CreateDiagonal(this.Eigenvalues),
                            this.Eigenvectors.Transpose()
                        };
                    this.factors = new ReadOnlyCollection<Matrix<A>>(f);
                }
                return this.factors;
            }
        }

        #endregion
    }
}
