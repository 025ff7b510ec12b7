/*
 * Computes a QR factorization of a dense matrix in place in the working matrix O, with optional
 * column pivoting. R is then exposed through the triangular factor properties, and Q through a
 * QMatrix that applies the stored reflectors without holding Q's elements. Decompose does its work
 * once per instance. The QMatrix methods call it again before they touch O and aal, so Q can be
 * used before the outer object is explicitly decomposed. aal is filled while factoring and is
 * passed with O's storage to each Q multiply or solve. An explicit Q is formed only on demand and
 * then cached.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Statistics;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme
{
    internal sealed partial class QRDecompositionImplementation<A> : QRDecomposition<A>
    {
        /// <summary>
        /// Working matrix factored in place: the input itself when it is dense and overwriting is
        /// allowed, otherwise a dense copy.
        /// </summary>
        private DenseMatrix<A> O;
        /// <summary>
        /// Length min(rows, columns); filled by QRDecompose and passed unchanged to the
        /// QROrthogonalMultiply calls and to Q's determinant.
        /// </summary>
        private DenseVector<A> aal;
        /// <summary>
        /// Singularity threshold of rows·ε, set once the matrix is known to be non-null; for
        /// example, 100 rows give 100ε.
        /// </summary>
        private A aam;
        #region Constructors & destructors

        public QRDecompositionImplementation(DenseMatrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            aam = Operations<A>.Epsilon;
            if (object.ReferenceEquals(matrix, null)) throw new ArgumentNullException("matrix");
            aam = Operations<A>.Multiply(Operations<A>.FromInt32(matrix.RowCount), Operations<A>.Epsilon);
        }

        #endregion
        #region Methods

        public override void Decompose()
        {
            if (Done) return;
            // O is created only while it is still null.
            if (null == O)
            {
                if (BaseMatrix is DenseMatrix<A> && Overwrite)
                    O = (DenseMatrix<A>)BaseMatrix;
                else
                    O = BaseMatrix.ToDenseMatrix();
            }
            var storage = O.GetRawStorage();
            aal = Vector<A>.Create(Math.Min(O.RowCount, O.ColumnCount));
            if (UseColumnPivoting)
            {
                var pivots = new int[O.ColumnCount];
                CoreImplementations<A>.Decompositions.QRDecompose(O.RowCount,
                        O.ColumnCount, storage, pivots, aal.Storage.AsArray1D(), out int info);
                // Each pivot index from the core routine is lowered by one before the permutation
                // is built; for example, {2,3,1} becomes {1,2,0}.
                for (int i = 0; i < pivots.Length; i++)
                    pivots[i]--;
                ColumnPermutation = Permutation.FromColumnPivots(pivots);
            }
            else
            {
                CoreImplementations<A>.Decompositions.QRDecompose(O.RowCount,
                        O.ColumnCount, storage, aal.Storage.AsArray1D(), out int info);
                // With no pivoting there is no pivot array, so the permutation is built from the
                // column count alone.
                ColumnPermutation = new Permutation(O.ColumnCount);
            }
            // Writes the factored raw storage back, so O's elements and the diagonal read next
            // reflect the factorization.
            O.SetRawStorage(storage);
            // Marked singular when the smallest absolute diagonal entry of R is below aam.
            if (Operations<A>.LessThan(O.GetDiagonal(0).AbsoluteMin(), aam))
                SetSingular();
            var upper = TriangularMatrix<A>.ExtractUpperTriangle(O);
            UpperTriangularFactor = upper;
            // For tall or square input the trimmed factor keeps only the top columns×columns
            // block, so 5×3 yields 3×3; wide input keeps the whole upper factor.
            if (O.RowCount >= O.ColumnCount)
                TrimmedUpperTriangularFactor = TriangularMatrix<A>.ExtractUpperTriangle(O, O.ColumnCount, O.ColumnCount, MatrixDiagonal.NonUnitDiagonal);
            else
                TrimmedUpperTriangularFactor = upper;
            // Q is not formed here; QMatrix applies the reflectors when it is used.
            OrthogonalFactor = new QMatrix(this);
            Done = true;
        }

        public override A GetDeterminant()
        {
            // CheckSquare runs first, so non-square input is rejected before any factoring.
            CheckSquare();
            Decompose();
            // det(R) is the product of R's diagonal, and Q gives its own determinant.
            return Operations<A>.Multiply(O.GetDiagonal(0).Product(), OrthogonalFactor.GetDeterminant());
        }

        #endregion

        private partial class QMatrix : Matrix<A>
        {
            /// <summary>
            /// The owning decomposition, whose O and aal supply the reflector data.
            /// </summary>
            private QRDecompositionImplementation<A> O;
            /// <summary>
            /// Explicit Q, built by EnsureExplicitMatrix on first need and reused afterwards.
            /// </summary>
            private DenseMatrix<A> aan;

            private DenseVector<A> ApplyToVector(TransposeOperation operation, DenseVector<A> vector)
            {
                if (object.ReferenceEquals(vector, null))
                    throw new ArgumentNullException("vector");
                // The vector must be at least min(rows, columns) long, and its full length is used
                // as the row count of the multiply.
                if (vector.Length < Math.Min(O.BaseMatrix.ColumnCount, O.BaseMatrix.RowCount))
                    throw Vector<A>.CreateTooShortException("vector");
                O.Decompose();
                var storage = vector.GetRawStorage();
                // Applies the k = min(rows, columns) reflectors in place to the vector's storage,
                // viewed as a length×1 column.
                CoreImplementations<A>.Decompositions.QROrthogonalMultiply(MatrixOperationSide.Left, operation, vector.Length, 1,
                    Math.Min(O.O.ColumnCount, O.O.RowCount), O.O.Storage, O.aal.Storage.AsArray1D(),
                    storage.AsArray2DFrom(0, vector.Length), out int info);
                vector.SetRawStorage(storage);
                // Returns the same vector object, which now holds the product.
                return vector;
            }

            private Matrix<A> ApplyToMatrix(MatrixOperationSide side, TransposeOperation operation, Matrix<A> matrix, Matrix<A> result)
            {
                if (object.ReferenceEquals(matrix, null))
                    throw new ArgumentNullException("matrix");
                // Keeps only the transpose bits of the requested operation.
                operation &= Operations<A>.TransposeMask;
                // Q has as many rows as the input matrix, so multiplying from the left needs
                // matching row counts and multiplying from the right needs matching column counts.
                if (side == MatrixOperationSide.Left)
                {
                    if (matrix.RowCount != O.BaseMatrix.RowCount) throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);
                }
                else
                {
                    if (matrix.ColumnCount != O.BaseMatrix.RowCount) throw new DimensionMismatchException(DimensionType.Column, "matrix", 
                        DimensionType.Row);
                }
                O.Decompose();
                // A dense result serves directly as the work buffer; any other result gets a new
                // dense matrix followed by a final copy.
                var dense = result as DenseMatrix<A>;
                if (object.ReferenceEquals(dense, null)) 
                    dense = Matrix<A>.Create(matrix.RowCount, matrix.ColumnCount);
                Matrix<A> copy = matrix.CopyTo(dense);
                // Column-major storage is passed to the core routine as it is.
                if (dense.ElementOrder == MatrixElementOrder.ColumnMajor)
                {
                    CoreImplementations<A>.Decompositions.QROrthogonalMultiply(side, operation, dense.RowCount,
                        dense.ColumnCount, Math.Min(O.O.ColumnCount, O.O.RowCount), O.O.Storage, 
                        O.aal.Storage.AsArray1D(), dense.Storage, out int info);
                }
                else
                {
                    // Row-major storage of M reads as Mᵀ in column-major order, so Q·M is computed
                    // as Mᵀ·Qᵀ by swapping the side, flipping the transpose flag and exchanging
                    // rows and columns. For example, Q applied from the left to a row-major 4×2
                    // matrix becomes Qᵀ applied from the right to a 2×4 column-major view.
                    side = side == MatrixOperationSide.Left ?
                        MatrixOperationSide.Right : MatrixOperationSide.Left;
                    operation = operation == TransposeOperation.None ?
                        TransposeOperation.Transpose : TransposeOperation.None;
                    CoreImplementations<A>.Decompositions.QROrthogonalMultiply(side, operation, dense.ColumnCount,
                        dense.RowCount, Math.Min(O.O.ColumnCount, O.O.RowCount), O.O.Storage, 
                        O.aal.Storage.AsArray1D(), dense.Storage, out int info);
                }
                return dense.CopyTo(result);
            }

            protected override Vector<A> MultiplyAsLeftCore(TransposeOperation transpose, Vector<A> right,
                                                            Vector<A> result)
            {
                // Works in the result's dense storage when it has one; otherwise in a dense copy
                // of the right operand, which is left unchanged.
                var storage = result as DenseVector<A>;
                if (object.ReferenceEquals(storage, null))
                    storage = right.ToDenseVector();
                else
                    right.CopyTo(storage);
                // ApplyToVector changes storage in place, so the product is read back from
                // storage.
                var product = ApplyToVector(transpose, storage);
                return storage.CopyTo(result);
            }

            protected override Matrix<A> MultiplyAsLeftCore(TransposeOperation transpose, Matrix<A> right, 
                                                            Matrix<A> result)
            {
                // Multiplying from the left maps directly to applying the reflectors on the left
                // side.
                return ApplyToMatrix(MatrixOperationSide.Left, transpose, right, result);
            }

            public override Vector<A> SolveInto(TransposeOperation operation, Vector<A> rightHandSide, 
                                                Vector<A> result)
            {
                // Copies rightHandSide into result or into a writable clone, which is then
                // transformed in place.
                result = rightHandSide.CopyToOrClone(result, Mathematics.LinearAlgebra.CloningMethod.AllElementsWritable);
                var storage = result.AsDenseVector();
                // Because Q is orthogonal, Q·x = b is solved as x = Qᵀ·b. XOR with Transpose flips
                // the flag, so None applies Qᵀ and Transpose applies Q.
                var solution = ApplyToVector(operation ^ TransposeOperation.Transpose, storage);
                return storage.CopyTo(result);
            }
            
            public override Matrix<A> SolveInto(TransposeOperation operation, Matrix<A> rightHandSide, Matrix<A> result)
            {
                // The same orthogonal solve as for vectors, applied to all columns at once.
                return ApplyToMatrix(MatrixOperationSide.Left, operation ^ TransposeOperation.Transpose, rightHandSide, result);
            }

            private void EnsureExplicitMatrix()
            {
                if (!object.ReferenceEquals(aan, null)) return;
                // Q is formed by applying the reflectors to a rows×rows identity, with aan as both
                // source and destination, so it is built in place and then cached.
                aan = DenseMatrix<A>.GetIdentity(O.O.RowCount);
                ApplyToMatrix(MatrixOperationSide.Left, TransposeOperation.None, aan, aan);
            }

            public override A[] ToArray(MatrixElementOrder elementOrder)
            {
                // Element arrays need the explicit Q, which is built on the first call.
                EnsureExplicitMatrix();
                return aan.ToArray(elementOrder);
            }

            public override A GetDeterminant()
            {
                // Each reflector with a nonzero scalar has determinant -1.
                O.Decompose();
                A result = Operations<A>.One;
                // For example, aal = {0.5, 0, 1.2} flips the sign twice, giving +1.
                for (int i = 0; i < O.aal.Length; i++)
                    if (!Operations<A>.IsZero(O.aal[i]))
                        result = Operations<A>.Negate(result);
                return result;
            }

            public override Matrix<A> GetInverse(bool overwrite)
            {
                EnsureExplicitMatrix();
                // Q is orthogonal, so its inverse is the transpose of the explicit matrix.
                return aan.Transpose();
            }

            public override A EstimateConditionNumber()
            {
                // An orthogonal matrix has condition number one in the 2-norm, so no estimate is
                // computed.
                return Operations<A>.One;
            }

            public override bool IsSingular()
            {
                // Q is never reported as singular.
                return false;
            }

            public override int Rank(A tolerance)
            {
                // The rank is the row count of the input, which is the order of Q, whatever the
                // tolerance.
                return O.BaseMatrix.RowCount;
            }

            public override A GetValue(int row, int column)
            {
                // Single elements cannot be read; ToArray gives Q's elements instead.
                throw new NotSupportedException();
            }

            public override void SetValue(A value, int row, int column)
            {
                // Q is read-only: setting a value throws, and every element reports itself as not
                // writable.
                throw new InvalidOperationException();
            }

            public override bool IsElementWritable(int row, int column)
            {
                return false;
            }

            public override bool IsSparse
            {
                get { return false; }
            }
        }
    }
}
