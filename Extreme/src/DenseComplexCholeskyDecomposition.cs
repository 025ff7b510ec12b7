/*
 * Computes a Cholesky factorization A = L·Lᴴ of a complex Hermitian matrix and uses it to solve
 * systems and to get the inverse, determinant, condition estimate and rank. TryDecompose saves the
 * matrix's one-norm in a field and factors a copy of the stored triangle in place through core
 * routines. It then checks the diagonal against that norm and stores the triangular factor
 * together with its conjugate transpose. Solve, GetInverse, EstimateConditionNumber and Rank call
 * Decompose first and then pass the stored triangle, found by GetLLTFactor, back to the core
 * routines.
 */
#region Using directives

using System;
using System.Collections.ObjectModel;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Complex;

#endregion Using directives

namespace Extreme
{
    /// <summary>
    /// Factor storage lives in the base-class properties LowerTriangularFactor and
    /// UpperTriangularFactor, which TryDecompose fills as a conjugate-transpose pair.
    /// </summary>
    internal sealed class DenseComplexCholeskyDecomposition :
        ComplexCholeskyDecomposition
    {
        public DenseComplexCholeskyDecomposition(ComplexHermitianMatrix a) : this(a, false)
        {
        }

        /// <summary>
        /// The null check runs only after the base constructor has received a. When overwrite is
        /// true, TryDecompose skips CloneData on its copy of the matrix.
        /// </summary>
        public DenseComplexCholeskyDecomposition(ComplexHermitianMatrix a, bool overwrite) : base(a, overwrite)
        {
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("matrix");
        }

        /// <summary>
        /// One-norm of the matrix before factoring, set only by TryDecompose. It scales the
        /// singularity test and the default rank tolerance, and it is passed to the condition
        /// estimator.
        /// </summary>
        double norm;

        /// <summary>
        /// Gets the triangular factor as a ComplexTriangularMatrix.
        /// </summary>
        private ComplexTriangularMatrix GetLLTFactor(out MatrixTriangle triangle)
        {
            // Prefers the lower factor and falls back to the upper one only when the lower factor
            // is not a ComplexTriangularMatrix. The out triangle tells the core routines which
            // half of Data holds the factor.
            ComplexTriangularMatrix llt = LowerTriangularFactor as ComplexTriangularMatrix;
            triangle = MatrixTriangle.Lower;
            if (object.ReferenceEquals(llt, null))
            {
                llt = UpperTriangularFactor as ComplexTriangularMatrix;
                triangle = MatrixTriangle.Upper;
            }
            return llt;
        }

        /// <summary>
        /// Calculates the decomposition.
        /// </summary>
        /// <returns>true if successful, otherwise false.</returns>
        public override bool TryDecompose()
        {
            // Done is set only on the success path, so a failed attempt is retried on the next
            // call.
            if (Done) return true;

            ComplexHermitianMatrix hh = BaseMatrix as ComplexHermitianMatrix;
            // The norm must be read here, because the factorization below overwrites the data.
            norm = hh.OneNorm();
            // Working on a copy lets CloneData detach storage without touching BaseMatrix when
            // Overwrite is false.
            hh = (ComplexHermitianMatrix)hh.ShallowCopy();

            if (!Overwrite)
                hh.CloneData();

            int info;
            // Factors in place only the triangle named by TriangleMode. A positive info makes this
            // method return false without setting Done or either factor.
            Mathematics.CoreImplementations.Decompositions.CholeskyDecompose(
                hh.TriangleMode, hh.RowCount, hh.Data,
                out info);

            if (info > 0)
            {
                info--;
                return false;
            }

            var d = hh.Data.Diagonal(0);
            // Flags singular when the smallest diagonal magnitude is at most 100 machine epsilons
            // times the norm, e.g. norm 100 gives a threshold of 2.22e-12. The factors are still
            // stored and true is returned.
            double minPivot = double.MaxValue;
            for (int i = 0; i < hh.RowCount; i++)
                minPivot = Math.Min(minPivot, d[i].Magnitude);
            if (minPivot <= 2.220446049250313e-14 * norm)
                SetSingular();

            // The stored triangle becomes the primary factor and the other is its conjugate
            // transpose. For example, lower L = [[2,0],[i,1]] gives upper [[2,-i],[0,1]].
            if (hh.TriangleMode == MatrixTriangle.Lower)
            {
                var llt = ComplexTriangularMatrix.ExtractLowerTriangle(hh);
                LowerTriangularFactor = llt;
                UpperTriangularFactor = llt.ConjugateTranspose();
            }
            else
            {
                var llt = ComplexTriangularMatrix.ExtractUpperTriangle(hh);
                UpperTriangularFactor = llt;
                LowerTriangularFactor = llt.ConjugateTranspose();
            }

            Done = true;
            return true;
        }

        /// <summary>
        /// Solves A * x = b.
        /// </summary>
        /// <param name="rightHandSide">The b.</param>
        /// <returns>The solution x.</returns>
        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            if (object.ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);
            // The arguments are validated before decomposing. A singular flag throws here even
            // though TryDecompose returned true.
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

            // With overwrite, the caller's vector receives the solution.
            ComplexDenseVector x = rightHandSide;
            if (!overwrite)
                x = (ComplexDenseVector)x.Clone();

            var data = x.Data;
            var llt = GetLLTFactor(out var triangle);
            int info;
            // The vector's data is viewed as an n×1 array, so one right-hand side is solved in
            // place against the stored factor.
            Mathematics.CoreImplementations.Decompositions.CholeskySolve(
                triangle, llt.RowCount, 1, llt.Data,
                data.AsArray2DFrom(0, x.Length),
                out info);

            x.Data = data;
            return x;
        }

        /// <summary>
        /// Solves A * X = B.
        /// </summary>
        /// <param name="rightHandSide">The B.</param>
        /// <returns>The solution X.</returns>
        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (object.ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Column);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

            ComplexDenseMatrix x = rightHandSide;
            if (!overwrite)
                x = x.ToDenseMatrix();

            var llt = GetLLTFactor(out var triangle);
            var b = x.Data;
            int info;
            // All x.ColumnCount columns of b are solved in place in a single call.
            Mathematics.CoreImplementations.Decompositions.CholeskySolve(
                triangle, llt.RowCount, x.ColumnCount, llt.Data,
                b, out info);
            x.Data = b;
            return x;
        }

        /// <summary>
        /// Solves A' * X = B.
        /// </summary>
        /// <param name="rightHandSide">The B.</param>
        /// <returns>The solution X.</returns>
        public override ComplexDenseMatrix SolveTranspose(
            ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            // Delegates unchanged to Solve, so the result is the solution of A·X = B.
            return Solve(rightHandSide, overwrite);
        }

        /// <summary>
        /// Solves A' * x = b.
        /// </summary>
        /// <param name="rightHandSide">The b.</param>
        /// <returns>The solution x.</returns>
        public override ComplexDenseVector SolveTranspose(
            ComplexDenseVector rightHandSide, bool overwrite)
        {
            // Same delegation as the matrix overload.
            return Solve(rightHandSide, overwrite);
        }

        /// <summary>
        /// Gets the determinant.
        /// </summary>
        /// <returns>The determinant.</returns>
        public override DoubleComplex GetDeterminant()
        {
            // det(A) = det(L)·det(Lᴴ) = |det(L)|². For example, a diagonal of 2 and 3 gives det(L)
            // = 6 and a result of 36. This reads LowerTriangularFactor as it is stored, without
            // calling Decompose.
            return (DoubleComplex)LowerTriangularFactor.GetDeterminant().MagnitudeSquared;
        }

        /// <summary>
        /// Returns the inverse matrix.
        /// </summary>
        /// <returns>The inverse matrix.</returns>
        public override ComplexMatrix GetInverse(bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            var llt = GetLLTFactor(out var triangle);

            // Without overwrite, the factor is cloned so it stays usable for later solves. With
            // overwrite, the inverse is written into the stored factor.
            if (!overwrite)
                llt = (ComplexTriangularMatrix)llt.Clone();

            int info;
            Mathematics.CoreImplementations.Decompositions.CholeskyInvert(
                triangle, llt.RowCount, llt.Data, out info);

            // The inverse is Hermitian, so only the triangle named by llt's TriangleMode is read
            // into the result.
            return ComplexHermitianMatrix.Extract(
                llt, llt.RowCount, 0, 0, llt.TriangleMode);
        }

        /// <summary>
        /// Estimates the condition number of the matrix.
        /// </summary>
        /// <returns>The estimated condition number.</returns>
        public override double EstimateConditionNumber()
        {
            Decompose();
            int info;
            double scale;
            var llt = GetLLTFactor(out var triangle);

            // The routine returns a reciprocal estimate in scale, so the result inverts it. For
            // example, a scale of 0.001 gives 1000.
            Mathematics.CoreImplementations.Decompositions.CholeskyEstimateCondition(
                triangle, llt.RowCount, llt.Data, norm,
                out scale, out info);

            return 1.0 / scale;
        }

        /// <summary>
        /// Gets the effective numerical rank of the matrix under the
        /// specified or, if negative, default tolerance.
        /// </summary>
        /// <param name="tolerance">The threshold.</param>
        /// <returns>the effective numerical rank of the matrix</returns>
        public override int Rank(double tolerance)
        {
            Decompose();
            // The default tolerance is machine epsilon × max(rows, cols) × norm. For example, a
            // 4×4 matrix with norm 10 gives about 8.9e-15.
            if (tolerance < 0.0)
                tolerance = 2.220446049250313e-16 *
                    Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) * norm;

            var llt = LowerTriangularFactor;

            // Rank is read from the diagonal of L, not from any further decomposition.
            var diag = llt.GetDiagonal(0);
            int rank = 0;
            // Counts the diagonal magnitudes above the tolerance. For example, magnitudes 3, 1e-20
            // and 2 under the default tolerance give rank 2.
            for (int i = 0; i < diag.Length; i++)
                if (diag[i].Magnitude > tolerance) rank++;
            return rank;
        }

        /// <summary>
        /// Built on the first access to Factors and reused afterwards.
        /// </summary>
        private ReadOnlyCollection<ComplexMatrix> factors;

        /// <summary>
        /// Gets the factors of the decomposition.
        /// </summary>
        /// <value>A collection of matrix factors.</value>
        public override ReadOnlyCollection<ComplexMatrix> Factors
        {
            get
            {
                Decompose();
                if (object.ReferenceEquals(factors, null))
                {
                    // The order is L then Lᴴ, so multiplying them in sequence reproduces A.
                    ComplexMatrix[] list = new ComplexMatrix[] {
                    LowerTriangularFactor,
                    LowerTriangularFactor.ConjugateTranspose() };
                    factors = new ReadOnlyCollection<ComplexMatrix>(list);
                }
                return factors;
            }
        }
    }
}
