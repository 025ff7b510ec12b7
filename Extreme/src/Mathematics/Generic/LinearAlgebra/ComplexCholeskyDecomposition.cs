/*
 * Computes a Cholesky factorization of a complex Hermitian matrix, A = L·Lᴴ, and uses it to solve
 * systems, invert, and estimate determinant, rank and conditioning. TryDecompose factors a shallow
 * copy of the matrix, whose data is cloned unless Overwrite is set. It keeps the triangle in the
 * matrix's own triangle mode and makes the other factor that triangle's conjugate transpose. The
 * solve, inverse and condition methods call Decompose, fetch that stored triangle through
 * GetTriangularFactor, and pass its storage and mode to the matching core routine. oneNorm is
 * saved before factoring for the condition estimate.
 */
using System;
using System.Collections.Generic;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    sealed class ComplexCholeskyDecomposition<A> : CholeskyDecomposition<Complex<A>>
    {
        /// <summary>
        /// singularityThreshold stays at epsilon for the two-argument constructor; only the
        /// one-argument constructor rescales it.
        /// </summary>
        A oneNorm, singularityThreshold = Operations<A>.Epsilon;
        /// <summary>
        /// Built lazily on the first read of Factors and reused afterwards.
        /// </summary>
        ReadOnlyCollection<Matrix<Complex<A>>> factors;

        /// <summary>
        /// Never overwrites the input, and sets the threshold to epsilon times the smaller
        /// dimension, so a 4×4 matrix gives 4·epsilon.
        /// </summary>
        public ComplexCholeskyDecomposition(HermitianMatrix<Complex<A>> matrix)
            : this(matrix, false)
        {
            singularityThreshold = Operations<A>.Multiply(Operations<A>.Epsilon,
                Operations<A>.FromInt32(Math.Min(matrix.RowCount, matrix.ColumnCount)));
        }
        public ComplexCholeskyDecomposition(HermitianMatrix<Complex<A>> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new System.ArgumentNullException("matrix");
        }

        /// <summary>
        /// Prefers the lower factor when it is a TriangularMatrix, otherwise takes the upper one;
        /// tr reports which. The result is null if neither factor is a TriangularMatrix.
        /// </summary>
        TriangularMatrix<Complex<A>> GetTriangularFactor(out MatrixTriangle tr)
        {
            var matrix = LowerTriangularFactor as TriangularMatrix<Complex<A>>;
            tr = MatrixTriangle.Lower;
            if (object.ReferenceEquals(matrix, null))
            {
                matrix = UpperTriangularFactor as TriangularMatrix<Complex<A>>;
                tr = MatrixTriangle.Upper;
            }

            return matrix;
        }

        public override bool TryDecompose()
        {
            if (Done)
                return true;

            HermitianMatrix<Complex<A>> matrix = BaseMatrix as HermitianMatrix<Complex<A>>;
            // Taken before factoring, because with Overwrite the core routine replaces this
            // storage.
            oneNorm = matrix.OneNorm().Re;
            // The shallow copy shares storage with the original; CloneData gives it separate
            // storage when overwriting is not allowed.
            matrix = (HermitianMatrix<Complex<A>>)matrix.ShallowCopy();
            if (!Overwrite)
                matrix.CloneData();

            int n;
            CoreImplementations<A>.Decompositions.CholeskyDecompose(matrix.TriangleMode,
                matrix.RowCount, matrix.Storage, out n);

            // A positive n means the factorization broke down. Returning false without setting
            // Done lets a later call try again.
            if (n > 0)
            {
                return false;
            }

            // A smallest diagonal magnitude at or below the threshold marks the matrix singular,
            // but the factors are still stored.
            A temp = matrix.GetDiagonal().AbsoluteMin().Re;
            if (Operations<A>.LessThanOrEqual(temp, singularityThreshold))
                SetSingular();
            // The factored triangle keeps the matrix's storage mode, and the opposite factor is
            // its conjugate transpose, so A = L·Lᴴ in both branches.
            if (matrix.TriangleMode == MatrixTriangle.Lower)
            {
                Matrix<Complex<A>> lower = matrix.ExtractLowerTriangle();
                LowerTriangularFactor = lower;
                UpperTriangularFactor = lower.ConjugateTranspose();
            }
            else
            {
                Matrix<Complex<A>> upper = matrix.ExtractUpperTriangle();
                UpperTriangularFactor = upper;
                LowerTriangularFactor = upper.ConjugateTranspose();
            }

            Done = true;

            return true;
        }

        public override Vector<Complex<A>> SolveInto(TransposeOperation operation, 
            Vector<Complex<A>> rightHandSide, Vector<Complex<A>> result)
        {
            LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length,
                    "rightHandSide", DimensionType.Column);

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            if (object.ReferenceEquals(result, null))
                result = Vector<Complex<A>>.Create(rightHandSide.Length);
            else
            {
                if (result.Length != rightHandSide.Length)
                    ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");
            }

            // The right-hand side is copied into dense storage that the core solve overwrites with
            // the solution. The final CopyTo puts it into the caller's vector.
            DenseVector<Complex<A>> to = result.AsDenseVector();
            rightHandSide.CopyTo(to);
            MatrixTriangle mf;
            var a = GetTriangularFactor(out mf);

            int n;
            // Viewed as a one-column array so that the multi-column Cholesky solve handles one
            // right-hand side.
            Array1D<Complex<A>> st = to.GetRawStorage();
            CoreImplementations<A>.Decompositions.CholeskySolve(a.TriangleMode, a.RowCount, 1,
                    a.Storage, st.AsArray2DFrom(0, to.Length), out n);

            to.SetRawStorage(st);
            return to.CopyTo(result);
        }

        public override Matrix<Complex<A>> SolveInto(TransposeOperation operation,
            Matrix<Complex<A>> rightHandSide, Matrix<Complex<A>> result)
        {
            LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row,
                    "rightHandSide", DimensionType.Column);

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            if (object.ReferenceEquals(result, null))
                result = Matrix<Complex<A>>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
            else
            {
                if (result.RowCount != rightHandSide.RowCount)
                    throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row, "result");
                if (result.ColumnCount != rightHandSide.ColumnCount)
                    throw new DimensionMismatchException(DimensionType.Column, "rightHandSide", DimensionType.Column, "result");
            }

            // Unlike the band LU solve, the right-hand side is copied in first, and then all
            // columns are solved in one call.
            DenseMatrix<Complex<A>> to = result.AsDenseMatrix();
            rightHandSide.CopyTo(to);
            MatrixTriangle mf;
            var m = GetTriangularFactor(out mf);

            int index;
            Array2D<Complex<A>> st = to.GetRawStorage();
            CoreImplementations<A>.Decompositions.CholeskySolve(m.TriangleMode, m.RowCount, result.ColumnCount,
                    m.Storage, st, out index);
            to.SetRawStorage(st);

            return to.CopyTo(result);
        }

        /// <summary>
        /// Because A = L·Lᴴ, det A = |det L|², so det L = 1+2i gives 5.
        /// </summary>
        public override Complex<A> GetDeterminant()
        {
            return LowerTriangularFactor.GetDeterminant().MagnitudeSquared;
        }

        public override Matrix<Complex<A>> GetInverse(bool overwrite)
        {
            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            MatrixTriangle mf;
            var matrix = GetTriangularFactor(out mf);
            // The core routine inverts in place; without overwrite a clone is used, so the stored
            // factor stays valid.
            if (!overwrite)
                matrix = (TriangularMatrix<Complex<A>>)(matrix.Clone());

            int n;
            CoreImplementations<A>.Decompositions.CholeskyInvert(mf, matrix.RowCount,
                matrix.Storage, out n);

            // The result is read as a Hermitian matrix from the triangle the inversion filled.
            return HermitianMatrix<Complex<A>>.Extract(matrix, matrix.RowCount, 0, 0,
                matrix.TriangleMode);
        }

        public override Complex<A> EstimateConditionNumber()
        {
            Decompose();

            int index;
            A val;
            MatrixTriangle mf;
            var matrix = GetTriangularFactor(out mf);

            CoreImplementations<A>.Decompositions.CholeskyEstimateCondition(mf, matrix.RowCount,
                matrix.Storage, oneNorm, out val, out index);

            // The core routine gives a reciprocal condition estimate, so a value of 0.001 returns
            // 1000.
            return Operations<A>.Reciprocal(val);
        }

        public override int Rank(Complex<A> tolerance)
        {
            Decompose();

            A tol = tolerance.Re;
            // Unlike the band LU version, this recomputes the one-norm from BaseMatrix instead of
            // reusing oneNorm.
            Decomposition<Complex<A>>.SetZeroTolerance(ref tol, BaseMatrix, BaseMatrix.OneNorm().Re);

            Vector<Complex<A>> diagonal = LowerTriangularFactor.GetDiagonal();

            int count = 0;
            // Counts diagonal entries of L whose magnitude is at least tol, so magnitudes 2, 0 and
            // 5 with tol 1e-12 give rank 2.
            for (int i = 0; i < diagonal.Length; i++)
            {
                if (Operations<A>.GreaterThanOrEqual(diagonal[i].Magnitude, tol))
                    count++;
            }

            return count;
        }

        /// <summary>
        /// Gets the factor of a Cholesky factorization.
        /// </summary>
        public override ReadOnlyCollection<Matrix<Complex<A>>> Factors
        {
            get
            {
                Decompose();
                if (object.ReferenceEquals(factors, null))
                {
                    // The pair is L and Lᴴ, whose product reproduces the Hermitian matrix.
                    Matrix<Complex<A>>[] factorArray = new Matrix<Complex<A>>[]
                {
                    LowerTriangularFactor,
                    LowerTriangularFactor.ConjugateTranspose()
                };

                    factors = new ReadOnlyCollection<Matrix<Complex<A>>>(factorArray);
                }

                return factors;
            }
        }
    }
}
