using System;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// LU factorization of a compressed-column sparse matrix; any other sparse storage is rejected
    /// when factoring starts.
    /// </summary>
    internal class SparseLUDecomposition<A>
        : Extreme.Mathematics.Generic.LinearAlgebra.LUDecomposition<A>
    {
        #region Fields

        private SparseMatrix<A> factoredMatrix;

        private Permutation inverseRowPermutation;

        private Permutation inverseColumnPermutation;

        private A tolerance;

        private SparseColumnOrdering pivoting;

        private A threshold;

        private int singularRow;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="SparseLUDecomposition{A}"/> class.
        /// </summary>
        /// <param name="matrix">Matrix to be decomposed.</param>
        /// <param name="overwrite"></param>
        public SparseLUDecomposition(SparseMatrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            // Defaults apply before the null check, so the fields are set even when the
            // constructor throws.
            this.tolerance = Operations<A>.Epsilon;
            this.pivoting = SparseColumnOrdering.MinimumDegreeAtA;
            this.threshold = Operations<A>.One;

            if (null == matrix) throw new ArgumentNullException("matrix");

            // Tolerance grows with the smaller dimension, e.g. a 1000 by 300 matrix gets 300 times
            // machine epsilon.
            this.tolerance = Operations<A>.Multiply(
                Operations<A>.Epsilon,
                Operations<A>.FromInt32(Math.Min(matrix.RowCount, matrix.ColumnCount)));
        }

        #endregion

        #region Other properties

        /// <summary>
        /// Gets or sets how rows and columns are ordered.
        /// </summary>
        internal SparseColumnOrdering PivotingStrategy
        {
            get { return this.pivoting; }

            set { this.pivoting = value; }
        }

        /// <summary>
        /// Gets or sets the pivoting threshold.
        /// </summary>
        /// <value>A value between 0 and 1 indicating the maximal acceptable
        /// ratio of the off-diagonal element in a column.</value>
        internal A PivotThreshold
        {
            get { return this.threshold; }

            set { this.threshold = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Performs the actual decompositon; derived classes override this
        /// method.
        /// </summary>
        public override void Decompose()
        {
            // Uses the threshold held in PivotThreshold, which defaults to one.
            this.Decompose(this.threshold);
        }

        /// <summary>
        /// Decomposes the matrix.
        /// </summary>
        public void Decompose(A threshold)
        {
            this.TryDecompose(threshold);
        }

        /// <summary>
        /// Represents the index of the singular row.
        /// </summary>
        internal int SingularRowIndex
        {
            get { return this.singularRow; }
        }

        /// <summary>
        /// Returns false without refactoring once Done is set, so a later call with another
        /// threshold has no effect.
        /// </summary>
        private bool TryDecompose(A threshold)
        {
            if (this.Done) return false;
            if (null == this.factoredMatrix)
            {
                // With overwrite the base matrix itself is factored in place and its contents are
                // lost.
                if (this.Overwrite) this.factoredMatrix = (SparseMatrix<A>)this.BaseMatrix;
                else this.factoredMatrix = (SparseMatrix<A>)this.BaseMatrix.Clone();
            }

            var matrix = this.factoredMatrix as SparseCompressedColumnMatrix<A>;
            if (!ReferenceEquals(matrix, null))
            {
                #region Factorize sparse case

                Permutation rowPermutation = null;
                Permutation columnPermutation = null;
                // Only SparseColumnOrdering.MinimumDegreeAtA requests a fill-reducing column ordering; SparseColumnOrdering.Natural and any other value
                // keep the identity ordering.
                switch (this.pivoting)
                {
                    case SparseColumnOrdering.MinimumDegreeAtA:
                        columnPermutation = matrix.GetColumnOrdering();
                        break;
                    case SparseColumnOrdering.Natural:
                    default:
                        columnPermutation = new Permutation(matrix.ColumnCount);
                        break;
                }

                SparseCompressedColumnMatrix<A> lowerFactor;
                SparseCompressedColumnMatrix<A> upperFactor;
                int info = matrix.YF(threshold, columnPermutation, out lowerFactor, out upperFactor, out rowPermutation);

                // A negative result encodes the singular row as -1 - info, so info = -1 is row 0
                // and info = -4 is row 3.
                if (info < 0)
                {
                    this.SetSingular();
                    this.singularRow = -1 - info;
                }

                // Inverses are stored only when a permutation came back; a null row permutation
                // leaves the old inverse in place.
                if (!ReferenceEquals(rowPermutation, null))
                    this.inverseRowPermutation = rowPermutation.GetInverse();

                if (!ReferenceEquals(columnPermutation, null))
                    this.inverseColumnPermutation = columnPermutation.GetInverse();

                this.LowerTriangularFactor = lowerFactor;
                this.UpperTriangularFactor = upperFactor;
                this.RowPermutation = rowPermutation;
                this.ColumnPermutation = columnPermutation;

                #endregion
            }
            else
            {
                throw new NotSupportedException();
            }

            // Done is set even for a singular factorization, so callers must check IsSingular
            // before solving.
            this.Done = true;
            return true;
        }

        /// <summary>
        /// Solves the system of linear equations A × X = 
        /// <paramref name="rightHandSide"/>.
        /// </summary>
        /// <param name="rightHandSide">A sparse vector containing only the non-zero elements.</param>
        /// <returns>The solution of the linear system.</returns>

        public DenseVector<A> SolveSparse(SparseVector<A> rightHandSide)
        {
            // The dense result has the length of the right-hand side, which assumes a square
            // matrix.
            var result = Vector<A>.Create(rightHandSide.Length);
            var actualLength = this.SolveSparse((ISparseVector<A>)rightHandSide, result);
            return result;
        }

        /// <summary>
        /// Solves the system of linear equations A × X = 
        /// <paramref name="rightHandSide"/>.
        /// </summary>
        /// <param name="rightHandSide">A sparse vector containing only the non-zero elements.</param>
        /// <param name="result">The destination vector.</param>
        /// <returns>The solution of the linear system.</returns>

        internal SparseVector<A> SolveSparse(ISparseVector<A> rightHandSide, SparseVector<A> result)
        {
            var values = new A[((Mathematics.Generic.Vector<A>)rightHandSide).Length];
            var indices = new int[values.Length];
            var length = this.SolveSparse(rightHandSide, values, indices);
            // Sorts the first length indices so the sparse result is filled in index order.
            Array.Sort(indices, 0, length);

            result.EnsureCapacity(length);
            // Clears the destination before the nonzero entries are copied in.
            var resultValues = result.SetValue(Operations<A>.Zero);
            for (int i = 0; i < length; i++)
            {
                var k = indices[i];
                result.AppendEntry(values[k], k);
            }

            return result;
        }

        internal int SolveSparse(ISparseVector<A> rightHandSide, Mathematics.Generic.LinearAlgebra.DenseVector<A> result)
        {
            var indices = new int[result.Length];
            return this.SolveSparse(rightHandSide, result.Storage.Values, indices);
        }

        /// <summary>
        /// Fills values at permuted row positions and returns how many entries of indices are
        /// valid; values must start zeroed at the positions the solve reaches.
        /// </summary>
        internal int SolveSparse(ISparseVector<A> rightHandSide, A[] values, int[] indices)
        {
            // Factors with threshold one on first use; a matrix already factored keeps its earlier
            // threshold.
            this.TryDecompose(Operations<A>.One);

            if (this.IsSingular())
                throw new MatrixSingularException();

            var rhsStorage = rightHandSide.GetStoredEntries();

            var rhsValues = rhsStorage.Values;
            var rhsCount = rhsStorage.Size;
            var rhsFirst = rhsStorage.Beg;
            for (int i = 0; i < rhsCount; i++)
            {
                // Each nonzero is moved to its row position after pivoting, so the triangular
                // solves work in factored order.
                indices[i] = this.RowPermutation[rhsStorage.Indexes[rhsFirst + i]];
                values[indices[i]] = rhsValues[rhsFirst + i];
            }

            var lower = (SparseCompressedColumnMatrix<A>)this.LowerTriangularFactor;
            var upper = (SparseCompressedColumnMatrix<A>)this.UpperTriangularFactor;
            // The lower solve extends the index list with fill-in and returns its new count, which
            // the upper solve then takes as input.
            int n = lower.SymbolicCholesky(rhsCount, indices, values);
            n = upper.SymbolicCholesky(n, indices, values);

            return n;
        }

        #endregion
    }
}
