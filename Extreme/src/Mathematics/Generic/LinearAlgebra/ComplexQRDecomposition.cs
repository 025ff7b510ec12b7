/*
 * Computes and holds the QR factorization of a complex matrix. Decompose factors a dense copy, or
 * with overwrite the caller's dense storage, in place through the core QRDecompose routine,
 * leaving the reflector data in leftFactor and the scalar factors in tau. The upper triangle of
 * that storage becomes R and its trimmed square form. Q is exposed as a ComplexQMatrix that holds
 * no elements of its own: its products and solves pass the same leftFactor and tau to
 * QRUnitaryMultiply. Those products and solves call Decompose first, and it returns at once once
 * Done is set.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Contains a QR decomposition of a complex matrix.
    /// </summary>
    internal sealed partial class ComplexQRDecomposition<A>: QRDecomposition<Complex<A>>
    {
        /// <summary>
        /// Holds the in-place factored storage: R in its upper triangle, and the rest, together
        /// with tau, is what Q's multiplications read.
        /// </summary>
        private DenseMatrix<Complex<A>> leftFactor;
        /// <summary>
        /// One scalar factor per elementary reflector, min(RowCount, ColumnCount) of them.
        /// </summary>
        private DenseVector<Complex<A>> tau;
        private A rankEpsilon = Operations<A>.Epsilon;

        /// <summary>
        /// Initializes a <see cref="ComplexQRDecomposition{A}"/> object from the given
        /// matrix and an overwrite flag.
        /// </summary>
        /// <param name="matrix">
        /// The matrix to be factored.
        /// </param>
        /// <param name="overwrite">
        ///   If <c>true</c>, the decomposition will use the memory holding the
        ///   given matrix instead of creating a copy.
        /// </param>
        public ComplexQRDecomposition(DenseMatrix<Complex<A>> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            // The threshold scales with the row count, so a 5-row matrix uses 5 times epsilon.
            rankEpsilon = Operations<A>.Multiply(
                Operations<A>.FromInt32.Invoke(matrix.RowCount), Operations<A>.Epsilon);
        }

        public override void Decompose()
        {
            if (Done)
                return;

            if (ReferenceEquals(null, leftFactor))
            {
                // Only a dense base matrix with overwrite set shares storage; any other case
                // factors a dense copy so the input is left intact.
                if (this.BaseMatrix is DenseMatrix<Complex<A>> && Overwrite)
                    this.leftFactor = (DenseMatrix<Complex<A>>)this.BaseMatrix;
                else
                    this.leftFactor = this.BaseMatrix.ToDenseMatrix();
            }
            // The raw array is factored in place and handed back by SetRawStorage below, so R and
            // the reflector data end up in leftFactor.
            Array2D<Complex<A>> matrix = leftFactor.GetRawStorage();

            // A 5 by 3 matrix gives 3 reflectors, and a 3 by 5 matrix also gives 3.
            tau = Vector<Complex<A>>
                .Create(Math.Min(leftFactor.RowCount, leftFactor.ColumnCount));
            int info;
            CoreImplementations<A>.Decompositions.QRDecompose(
                leftFactor.RowCount, leftFactor.ColumnCount,
                matrix,
                tau.Storage.AsArray1D(), out info);

            // No pivoting is done here, so the permutation is the identity on the columns.
            ColumnPermutation = new Permutation(leftFactor.ColumnCount);

            leftFactor.SetRawStorage(matrix);

            // The decomposition is marked singular when the real part of the value AbsoluteMin
            // returns for R's diagonal is at most rankEpsilon.
            if (Operations<A>.LessThanOrEqual(leftFactor.GetDiagonal(0).AbsoluteMin().Re, rankEpsilon))
                SetSingular();

            Matrix<Complex<A>> upperTriangle =
                TriangularMatrix<Complex<A>>.ExtractUpperTriangle(leftFactor);
            UpperTriangularFactor = upperTriangle;
            // For a tall or square matrix the trimmed factor is the leading ColumnCount square
            // block; a 5 by 3 input gives a 3 by 3 factor.
            if (leftFactor.RowCount >= leftFactor.ColumnCount)
                TrimmedUpperTriangularFactor = TriangularMatrix<Complex<A>>.ExtractUpperTriangle(
                    leftFactor, leftFactor.ColumnCount, leftFactor.ColumnCount,
                    MatrixDiagonal.NonUnitDiagonal);
            else
                TrimmedUpperTriangularFactor = upperTriangle;
            // Q is built over this object rather than copied, so it reads leftFactor and tau
            // whenever it is applied.
            OrthogonalFactor = new ComplexQMatrix(this);

            // Done is set only after every factor is assigned, so a later call skips the work.
            Done = true;
        }

        /// <summary>
        /// The column permutation is the identity here, so no sign change is needed for it.
        /// </summary>
        public override Complex<A> GetDeterminant()
        {
            Decompose();

            Decompose();
            // det(R) is the product of R's diagonal, and Q gives its own determinant.
            return leftFactor.GetDiagonal(0).Product() * OrthogonalFactor.GetDeterminant();
        }

        #region Internal classes

        // Represents the Q factor.
        private partial class ComplexQMatrix : Matrix<Complex<A>>
        {

            /// <summary>
            /// The owning decomposition, whose leftFactor and tau every multiplication passes to
            /// the core routine.
            /// </summary>
            ComplexQRDecomposition<A> decomposition;

            #region Implementation of Matrix<T> virtual methods
            // Since Q is generally dense, we'll convert
            // the right hand side to dense and transform in place.
            private DenseVector<Complex<A>> MultiplyAsLeft(TransposeOperation transpose,
                DenseVector<Complex<A>> vector)
            {
                int info;
                Array1D<Complex<A>> workArray;

                if (ReferenceEquals(vector, null))
                    throw new ArgumentNullException("vector");

                // The vector must cover at least one entry per reflector; for a 5 by 3 matrix that
                // is length 3 or more.
                if (vector.Length < Math.Min(
                    decomposition.BaseMatrix.ColumnCount, decomposition.BaseMatrix.RowCount))
                    throw new DimensionMismatchException(DimensionType.Length, "vector");
                decomposition.Decompose();
                workArray = vector.GetRawStorage();
                // The vector's storage is treated as a single column of vector.Length rows and
                // overwritten with the product.
                CoreImplementations<A>.Decompositions.QRUnitaryMultiply(
                    MatrixOperationSide.Left, transpose, vector.Length, 1,
                    Math.Min(decomposition.leftFactor.ColumnCount, decomposition.leftFactor.RowCount),
                    decomposition.leftFactor.Storage, decomposition.tau.Storage.AsArray1D(),
                    workArray.AsArray2DFrom(0, vector.Length), out info);

                // The transformed storage goes back into the same vector, so the argument itself
                // is changed and returned.
                vector.SetRawStorage(workArray);
                return vector;
            }

            private Matrix<Complex<A>> Multiply(MatrixOperationSide side,
                TransposeOperation transpose, Matrix<Complex<A>> matrix,
                Matrix<Complex<A>> product)
            {
                int workDimension, info;
                Complex<A>[] work;
                DenseMatrix<Complex<A>> workMatrix;

                if (ReferenceEquals(matrix, null))
                    throw new ArgumentNullException("matrix");

                // Q is square with the base matrix's row count, so a left operand must match it in
                // rows and a right operand in columns.
                if (side == MatrixOperationSide.Left)
                {
                    if (matrix.RowCount != decomposition.BaseMatrix.RowCount)
                        throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);
                    // Sized at 32 entries per column of the operand, so 4 columns give 128.
                    workDimension = 32 * matrix.ColumnCount;
                }
                else
                {
                    if (matrix.ColumnCount != decomposition.BaseMatrix.RowCount)
                        throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Row);
                    workDimension = 32 * matrix.RowCount;
                }
                decomposition.Decompose();
                work = new Complex<A>[workDimension];

                // We first convert the right hand side to dense, if it isn't already.
                workMatrix = product as DenseMatrix<Complex<A>>;
                if (ReferenceEquals(workMatrix, null))
                    workMatrix = Matrix<Complex<A>>.Create(matrix.RowCount, matrix.ColumnCount);

                // The operand is copied so that the in-place transform leaves it unchanged.
                Matrix<Complex<A>> result = matrix.CopyTo(workMatrix);

                if (workMatrix.ElementOrder == MatrixElementOrder.ColumnMajor)
                {
                    CoreImplementations<A>.Decompositions.QRUnitaryMultiply(
                       side, transpose, workMatrix.RowCount, workMatrix.ColumnCount,
                       Math.Min(decomposition.leftFactor.ColumnCount,
                           decomposition.leftFactor.RowCount),
                       decomposition.leftFactor.Storage, decomposition.tau.Storage.AsArray1D(),
                       workMatrix.Storage, out info);
                }
                else
                {
                    MatrixOperationSide newSide;
                    // Row-major storage read by columns holds the transpose, so the routine gets
                    // swapped dimensions and the opposite side.
                    if (side == MatrixOperationSide.Left)
                        newSide = MatrixOperationSide.Right;
                    else
                        newSide = MatrixOperationSide.Left;
                    // The flag switches between None and ConjugateTranspose; any value other than
                    // None becomes None.
                    transpose = transpose == TransposeOperation.None ?
                        TransposeOperation.ConjugateTranspose : TransposeOperation.None;
                    CoreImplementations<A>.Decompositions.QRUnitaryMultiply(
                        newSide, transpose, workMatrix.ColumnCount, workMatrix.RowCount,
                        Math.Min(decomposition.leftFactor.ColumnCount,
                            decomposition.leftFactor.RowCount),
                        decomposition.leftFactor.Storage, decomposition.tau.Storage.AsArray1D(),
                        workMatrix.Storage, out info);
                }
                // The transformed work matrix is copied into the caller's product, which is then
                // returned.
                product = workMatrix.CopyTo(product);

                return product;
            }

            protected override Vector<Complex<A>> MultiplyAsLeftCore(TransposeOperation transpose, Vector<Complex<A>> right, Vector<Complex<A>> result)
            {
                DenseVector<Complex<A>> workVector = result as DenseVector<Complex<A>>;
                // With no dense result vector, a dense copy of the right-hand side is the work
                // vector, so the caller's vector is left unchanged.
                if (ReferenceEquals(workVector, null))
                    workVector = right.ToDenseVector();
                else
                    right.CopyTo(workVector);
                DenseVector<Complex<A>> x = MultiplyAsLeft(transpose, workVector);
                return workVector.CopyTo(result);
            }

            protected override Matrix<Complex<A>> MultiplyAsLeftCore(TransposeOperation transpose, Matrix<Complex<A>> right, Matrix<Complex<A>> result)
            {
                return Multiply(MatrixOperationSide.Left, transpose, right, result);
            }

            public override Vector<Complex<A>> SolveInto(TransposeOperation operation, Vector<Complex<A>> rightHandSide, Vector<Complex<A>> result)
            {
                // The solution is computed in a writable copy of the right-hand side, reusing
                // result when it is given.
                result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
                DenseVector<Complex<A>> denseRhs = result.AsDenseVector();
                // Q is unitary, so its inverse and conjugate transpose are the same
                MultiplyAsLeft(operation ^ TransposeOperation.ConjugateTranspose, denseRhs);
                return denseRhs.CopyTo(result);
            }

            public override Matrix<Complex<A>> SolveInto(TransposeOperation operation, Matrix<Complex<A>> rightHandSide, Matrix<Complex<A>> result)
            {
                // Q is unitary, so its inverse and conjugate transpose are the same
                return Multiply(MatrixOperationSide.Left,
                    operation ^ TransposeOperation.ConjugateTranspose, rightHandSide, result);
            }


            #endregion

            #region Non-virtual methods implemented in terms of virtual methods

            /// <summary>
            /// Builds Q explicitly by applying it to an m by m identity in place, and caches it for
            /// later calls.
            /// </summary>
            void Expand()
            {
                if (!ReferenceEquals(expandedMatrix, null))
                    return;

                expandedMatrix = DenseMatrix<Complex<A>>.GetIdentity(decomposition.leftFactor.RowCount);

                Matrix<Complex<A>> result = Multiply(MatrixOperationSide.Left, TransposeOperation.None,
                    expandedMatrix, expandedMatrix);
            }

            /// <summary>
            /// The cached explicit Q; it stays null until ToArray or GetInverse first needs it.
            /// </summary>
            private DenseMatrix<Complex<A>> expandedMatrix;

            public override Complex<A>[] ToArray(MatrixElementOrder elementOrder)
            {
                Expand();
                return expandedMatrix.ToArray(elementOrder);
            }

            public override Complex<A> GetDeterminant()
            {
                // Q is a product of elementary reflectors, each with determinant -tau/conj(tau),
                // or 1 for a zero tau.
                decomposition.Decompose();
                Complex<A> result = Operations<Complex<A>>.One;
                // A tau of 2 contributes -1, and a tau of 1+i contributes -(1+i)/(1-i), which is
                // -i.
                for (int i = 0; i < decomposition.tau.Length; i++)
                    if (!decomposition.tau[i].IsZero)
                        result = -result * decomposition.tau[i] / Complex<A>.Conjugate(decomposition.tau[i]);
                return result;
            }

            /// <summary>
            /// The inverse of unitary Q is its conjugate transpose, so overwrite has no effect.
            /// </summary>
            public override Matrix<Complex<A>> GetInverse(bool overwrite)
            {
                Expand();
                return expandedMatrix.ConjugateTranspose();
            }
            public override Complex<A> EstimateConditionNumber()
            {
                // A unitary matrix has condition number one.
                return (Complex<A>)Operations<A>.One;
            }

            #endregion

            #region Methods implementing abstract methods at the Matrix class level


            /// <summary>
            /// Returns a value determining if a matrix is singular.
            /// </summary>
            /// <returns>
            /// <see langword="true"/> if the matrix is singular; otherwise, <see langword="false"/>.
            /// </returns>
            public override bool IsSingular()
            {
                // Q is unitary, so it is never reported as singular.
                return false;
            }

            public override int Rank(Complex<A> tolerance)
            {
                // Q is square and unitary, so its rank is its row count for any tolerance.
                return decomposition.BaseMatrix.RowCount;
            }

            #endregion

            #region Matrix<T> abstract methods

            public override Complex<A> GetValue(int row, int column)
            {
                // Q has no stored elements, so single-element reads are refused.
                throw new NotSupportedException();
            }

            public override void SetValue(Complex<A> value, int row, int column)
            {
                // Q is read-only; every element write throws.
                throw new InvalidOperationException();
            }

            public override bool IsElementWritable(int row, int column)
            {
                return false;
            }
            public override bool IsSparse
            {
                get
                {
                    return false;
                }
            }
            #endregion

        }

        #endregion
    }
}
