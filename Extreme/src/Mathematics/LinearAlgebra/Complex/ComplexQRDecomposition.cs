using System;
using System.Collections.ObjectModel;
using Extreme.Collections;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// The QR decomposition A = QR of a complex m-by-n matrix, as QRDecomposition is that of a
    /// real one: Q is unitary (m-by-m), R upper triangular. Solve gives the least squares solution.
    /// </summary>
    public class ComplexQRDecomposition : ComplexDecomposition
    {
        private ComplexMatrix orthogonalFactor;
        private ComplexMatrix upperTriangularFactor;
        private ComplexMatrix fullUpperTriangularFactor;
        private ReadOnlyCollection<ComplexMatrix> factors;

        protected internal ComplexQRDecomposition(ComplexMatrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }

        /// <summary>The unitary factor Q (m-by-m).</summary>
        public ComplexMatrix OrthogonalFactor
        {
            get { Decompose(); return orthogonalFactor; }
        }

        /// <summary>
        /// The upper triangle R₁ in the first min(m, n) rows of R: for m ≥ n the square triangle
        /// that the least squares solution is solved with.
        /// </summary>
        public ComplexMatrix UpperTriangularFactor
        {
            get { Decompose(); return upperTriangularFactor; }
        }

        /// <summary>
        /// Householder QR of a dense column-major copy (LAPACK's zgeqrf behind CoreImplementations);
        /// Q is formed by applying the reflectors to the identity.
        /// </summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int m = RowCount, n = ColumnCount, k = Math.Min(m, n);
            ComplexDenseMatrix factored = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            var tau = new Array1D<DoubleComplex>(Math.Max(1, k));
            int info;
            CI.Decompositions.QRDecompose(m, n, factored.Storage, tau, out info);
            ComplexDenseMatrix q = ComplexDenseMatrix.GetIdentity(m);
            CI.Decompositions.QRUnitaryMultiply(MatrixOperationSide.Left, TransposeOperation.None, m, m, k, factored.Storage, tau, q.Storage, out info);
            orthogonalFactor = q;
            upperTriangularFactor = new ComplexTriangularMatrix(MatrixTriangle.Upper, k, n, factored.Storage, MatrixDiagonal.NonUnitDiagonal);
            fullUpperTriangularFactor = ComplexTriangularMatrix.ExtractUpperTriangle(factored);
            for (int i = 0; i < k; i++)
                if (factored[i, i] == DoubleComplex.Zero)
                    SetSingular();
            Done = true;
        }

        /// <summary>The least squares solution of Ax = b: R₁x = (Q^H b)₁ over the first n rows.</summary>
        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            ComplexVector y = orthogonalFactor.MultiplyTranspose(rightHandSide);
            ComplexDenseVector x = y.GetSubvector(0, ColumnCount - 1).ToDenseVector();
            return upperTriangularFactor.Solve(x, true);
        }

        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            ComplexDenseMatrix x = ComplexMatrix.Create(ColumnCount, rightHandSide.ColumnCount);
            for (int j = 0; j < x.ColumnCount; j++)
            {
                ComplexDenseVector column = Solve(rightHandSide.GetColumn(j).ToDenseVector(), true);
                for (int i = 0; i < ColumnCount; i++)
                    x[i, j] = column[i];
            }
            return x;
        }

        /// <summary>Systems with the transpose of a square matrix go to its LU decomposition.</summary>
        public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite)
        {
            return BaseMatrix.GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            return BaseMatrix.GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override DoubleComplex GetDeterminant()
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            return BaseMatrix.GetLUDecomposition().GetDeterminant();
        }

        public override ComplexMatrix GetInverse(bool overwrite)
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            return Solve(ComplexDenseMatrix.GetIdentity(RowCount), true);
        }

        /// <summary>The ratio of the largest to the smallest diagonal element of R in modulus.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            double max = 0.0, min = double.PositiveInfinity;
            for (int i = 0; i < upperTriangularFactor.RowCount; i++)
            {
                double d = DoubleComplex.Abs(upperTriangularFactor[i, i]);
                max = Math.Max(max, d);
                min = Math.Min(min, d);
            }
            return max / min;
        }

        public override int Rank(double tolerance)
        {
            Decompose();
            if (tolerance < 0)
                tolerance = 2.220446049250313e-16 * Math.Max(RowCount, ColumnCount) * BaseMatrix.OneNorm();
            int rank = 0;
            for (int i = 0; i < upperTriangularFactor.RowCount; i++)
                if (DoubleComplex.Abs(upperTriangularFactor[i, i]) > tolerance)
                    rank++;
            return rank;
        }

        /// <summary>Q and the full m-by-n R, whose product is the base matrix.</summary>
        public override ReadOnlyCollection<ComplexMatrix> Factors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(factors, null))
                    factors = new ReadOnlyCollection<ComplexMatrix>(new ComplexMatrix[] { orthogonalFactor, fullUpperTriangularFactor });
                return factors;
            }
        }
    }
}
